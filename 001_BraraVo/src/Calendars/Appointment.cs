using System;
using System.Drawing;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Drawing.Design;
using System.Windows.Forms;
using BraraVo.Forms.Design;

namespace BraraVo.Calendars
{
	/// <summary>
	/// Represents the Appointment stored in a calendar.
	/// </summary>
	[ComVisible(true)]
	[DesignTimeVisible(false)]
	[TypeConverter(typeof(Converter))]
	public class Appointment: ICloneable, IImageListAccessor
	{
		private bool					allDay;
		private Color					backColor;
		private AppTerminator			beginTerminator;
		private Color					busyColor;
		internal AppointmentCollection	coll;
		private DateTime				dateBegin;
		private DateTime				dateEnd;
		/// <summary>
		/// Represents an empty array of Appointments.
		/// </summary>
		public static readonly Appointment[]	EmptyArray;
		private AppTerminator		endTerminator;
		private Font				font;
		private Color				foreColor;
		private int[]				imageIndexes;
		internal bool				isGhost;
		private bool				linkWithNext;
		private int					progress;
		private Color				progressColor;
		private int					resourceIndex;
		private bool				selected;
		private object				tag;
		private string				text;
		private string				toolTip;

		#region Static Constructor
		static Appointment()
		{
			EmptyArray=new Appointment[0];
		}
		#endregion Static Constructor

		#region Constructors
		/// <summary>
		/// Creates a new instance of the <see cref="Appointment" /> class.
		/// </summary>
		public Appointment()
		{
			text=toolTip="";
			dateBegin=dateEnd=DateTime.MinValue;
			backColor=foreColor=busyColor=Color.Empty;
			progressColor=SystemColors.ScrollBar;
		}
		/// <summary>
		/// Creates a new instance of the <see cref="Appointment" /> class with specified start and end time as well as allDay property value.
		/// </summary>
		public Appointment(DateTime dateBegin, DateTime dateEnd, bool allDay)
			:this(dateBegin, dateEnd, allDay, 0)
		{
		}

		/// <summary>
		/// Creates a new instance of the <see cref="Appointment" /> class with specified start and end time as well as allDay property and resource index values.
		/// </summary>
		public Appointment(DateTime dateBegin, DateTime dateEnd, bool allDay, int resourceIndex)
		{
			text=toolTip="";
			this.dateBegin=this.dateEnd=DateTime.MinValue;
			backColor=foreColor=busyColor=Color.Empty;
			progressColor=SystemColors.ScrollBar;

			this.dateBegin=dateBegin;
			this.dateEnd=dateEnd;
			this.allDay=allDay;
			this.resourceIndex=resourceIndex;
		}

		/// <summary>
		/// Creates a new instance of the <see cref="Appointment" /> class with specified start and end time, allDay property and resource index as well as displayed text.
		/// </summary>
		public Appointment(DateTime dateBegin, DateTime dateEnd, bool allDay, string appText, int resourceIndex)
			:this(dateBegin, dateEnd, allDay, resourceIndex)
		{
			text=appText;
		}

		/// <summary>
		/// Creates a new instance of the <see cref="Appointment" /> class with specified start and end time, allDay property and resource index as well as displayed text and a value of linkWithNext property.
		/// </summary>
		[Obsolete]
		public Appointment(DateTime dateBegin, DateTime dateEnd, bool allDay, string appText, int resourceIndex, bool linkWithNext)
			:this(dateBegin, dateEnd, allDay, appText, resourceIndex)
		{
			this.linkWithNext=linkWithNext;
		}

		[Obsolete]
		public Appointment(DateTime dateBegin, DateTime dateEnd, bool allDay, string appText, int progress, Color progressColor, Color busyColor, Color backColor, Color foreColor, Font font)
			:this(dateBegin, dateEnd, allDay, appText, 0, progress, progressColor, busyColor, backColor, foreColor, font)
		{
		}

		[Obsolete]
		public Appointment(DateTime dateBegin, DateTime dateEnd, bool allDay, string appText, int resourceIndex, int progress, Color progressColor, Color busyColor, Color backColor, Color foreColor, Font font)
			:this(dateBegin, dateEnd, allDay, appText, resourceIndex)
		{
			this.busyColor=busyColor;
			this.backColor=backColor;
			this.foreColor=foreColor;
			this.font=font;
			this.progress=progress;
			this.progressColor=progressColor;
		}

		[Obsolete]
		public Appointment(DateTime dateBegin, DateTime dateEnd, bool allDay, string appText, int resourceIndex, int progress, Color progressColor, Color busyColor, Color backColor, Color foreColor, Font font, bool linkWithNext, AppTerminator beginTerm, AppTerminator endTerm)
			:this(dateBegin, dateEnd, allDay, appText, resourceIndex, progress, progressColor, busyColor, backColor, foreColor, font)
		{
			this.linkWithNext=linkWithNext;
			beginTerminator=beginTerm;
			endTerminator=endTerm;
		}
		#endregion Constructors

		#region Properties
		/// <summary>
		/// Value of <see cref="true" /> denotes an all-day appointmen. Value of <see cref="false" /> denotes an appointment that is not an all-day appointment.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Category("Data")]
		[Description("A value of 'true' denotes an all-day appointmen. A value of 'false' denotes an appointment that is not an all-day appointment.")]
		public bool AllDay
		{
			get{ return allDay; }
			set
			{
				if(allDay!=value)
				{
					allDay=value;
					change(true);
				}
			}
		}

		/// <summary>
		/// Gets or sets a background color of the rectangle the appointment is displayed in.
		/// </summary>
		/// <value>A <see cref="Color" /> structure.</value>
		[Category("Appearance")]
		[Description("Background color of a rectangle an appointment is displayed in.")]
		public Color BackColor
		{
			get{ return backColor; }
			set
			{
				if(backColor!=value)
				{
					backColor=value;
					change(false);
				}
			}
		}

		/// <summary>
		/// Gets or sets a shape of the beginning of a rectangle representing an appointment.
		/// </summary>
		/// <value>
		/// A <see cref="AppTerminator" /> enumeration. 
		/// The default is <see cref="AppTerminator.Normal" />.
		/// </value>
		[Category("Appearance")]
		[Description("Determines a shape of the beginning of a rectangle representing an appointment.")]
		[DefaultValue(AppTerminator.Normal)]
		public AppTerminator BeginTerminator
		{
			get{ return beginTerminator; }
			set
			{
				if(beginTerminator!=value)
				{
					beginTerminator=value;
					change(false);
				}
			}
		}

		/// <summary>
		/// Gets or sets a color of 'busy' marker located on the left side of the appointment.
		/// </summary>
		/// <value>A <see cref="Color" /> structure.</value>
		[Category("Appearance")]
		[Description("Color of a 'busy' marker located on the left side of the appointment.")]
		public Color BusyColor
		{
			get{ return busyColor; }
			set
			{
				if(busyColor!=value)
				{
					busyColor=value;
					change(false);
				}
			}
		}

		/// <summary>
		/// Gets or sets the date and time an appointment starts.
		/// </summary>
		/// <value>A <see cref="DateTime" /> structure.</value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Category("Data")]
		[Description("Date and/or time an appointment starts.")]
		public DateTime DateBegin
		{
			get{ return dateBegin; }
			set
			{
				if(dateBegin!=value)
				{
					dateBegin=value;
					change(true);
				}
			}
		}

		/// <summary>
		/// Gets or sets the date and time an appointment ends.
		/// </summary>
		/// <value>A <see cref="DateTime" /> structure.</value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Category("Data")]
		[Description("Date and/or time an appointment ends.")]
		public DateTime DateEnd
		{
			get{ return dateEnd; }
			set
			{
				if(dateEnd!=value)
				{
					dateEnd=value;
					change(true);
				}
			}
		}

		internal DateTime dateStart
		{
			get{return AllDay?DateBegin.Date:DateBegin;}
		}
		internal DateTime dateStop
		{
			get{return AllDay?DateEnd.Date.AddDays(1):DateEnd;}
		}

		/// <summary>
		/// Gets or sets a shape of the end of a rectangle representing an appointment.
		/// </summary>
		/// <value>
		/// A <see cref="AppTerminator" /> enumeration. 
		/// The default is <see cref="AppTerminator.Normal" />.
		/// </value>
		[Category("Appearance")]
		[Description("Determines a shape of the end of a rectangle representing an appointment.")]
		[DefaultValue(AppTerminator.Normal)]
		public AppTerminator EndTerminator
		{
			get{ return endTerminator; }
			set
			{
				if(endTerminator!=value)
				{
					endTerminator=value;
					change(false);
				}
			}
		}

		/// <summary>
		/// Gets or sets a font an appointment is displayed with.
		/// </summary>
		/// <value>A <see cref="Font" /> structure.</value>
		[Category("Appearance")]
		[Description("A font an appointment is displayed with.")]
		[DefaultValue(null)]
		public Font Font
		{
			get{ return font; }
			set
			{
				if(font!=value)
				{
					font=value;
					change(false);
				}
			}
		}

		/// <summary>
		/// Gets or sets a color of a font an appointment is displayed with.
		/// </summary>
		/// <value>A <see cref="Color" /> structure.</value>
		[Category("Appearance")]
		[Description("A color of a font an appointment is displayed with.")]
		public Color ForeColor
		{
			get{ return foreColor; }
			set
			{
				if(foreColor!=value)
				{
					foreColor=value;
					change(false);
				}
			}
		}
		
		/// <summary>
		/// Gets or sets the image list index value of the first image displayed on an appointment rectangle.
		/// </summary>
		/// <value>
		/// The zero-based index of the image in the <see cref="Calendar.ImageList" />. The default is -1.
		/// </value>
		[Category("Data")]
		[DefaultValue(-1)]
		[Description("Gets or sets the image list index value of the first image displayed on an appointment rectangle.")]
		[Editor(typeof(ImageIndexEditor),typeof(UITypeEditor))]
		[TypeConverter(typeof(ImageIndexConverter))]
		public int ImageIndex
		{
			get
			{
				if(imageIndexes==null || imageIndexes.Length==0)
					return -1;
				return imageIndexes[0];
			}
			set
			{
				int[] ii;
				if(value==-1)
				{
					if(imageIndexes==null || imageIndexes.Length<=1)
						imageIndexes=null;
					else
					{
						imageIndexes[0]=value;
					}
				}
				else if(imageIndexes==null || imageIndexes.Length==0)
				{
					ii=new int[1];
					ii[0]=value;
					imageIndexes=ii;
				}
				else
				{
					imageIndexes[0]=value;
				}
				change(false);
			}
		}

		/// <summary>
		/// Gets or sets the array of image list indexes that refer to graphics in an image list to be displayed on an appointment rectangle.
		/// </summary>
		/// <value>An array of indexes. </value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public int[] ImageIndexes
		{
			get{return imageIndexes;}
			set{imageIndexes=value; change(false);}
		}

		/// <summary>
		/// Gets a valu that indicates whether an appointment item is shown as a ghost object.
		/// </summary>
		/// <value>
		/// A value of <see cref="bool" /> type.
		/// </value>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsGhost
		{
			get{return isGhost;}
		}

		/// <summary>
		/// Gets all adjacent appointments that linked to current one with a <see cref="Appointment.LinkWithNext" /> property or which current item is linked to.
		/// </summary>
		/// <value>An array of <see cref="Appointment" /> objects. </value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public Appointment[] Linked
		{
			get
			{
				if(coll==null)
					return new Appointment[]{this};
				int me=coll.IndexOf(this);
				int start;
				for(start=me;start>0 && coll[start-1].LinkWithNext;start--);
				int end;
				for(end=me;end<coll.Count-1 && coll[end].LinkWithNext;end++);
				Appointment[] res=new Appointment[end-start+1];
				for(int i=0;i<res.Length;i++)
					res[i]=coll[start+i];
				return res;
			}
		}

		/// <summary>
		/// Gets or sets a value that represents whether an appointmen is linked to the next appointment in a collection.
		/// </summary>
		/// <value>
		/// A value of <see cref="bool" /> type.
		/// </value>
		[DefaultValue(false)]
		[Category("Data")]
		[Description("Determines whether an appointment is linked to the next appointment in a collection.")]
		public bool LinkWithNext
		{
			get{ return linkWithNext; }
			set
			{
				if(linkWithNext!=value)
				{
					linkWithNext=value;
					 change(true);
				}
			}
		}

		/// <summary>
		/// Gets the next appointment in a collection this one has <see cref="Appointment.LinkWithNext" /> property being set.
		/// </summary>
		/// <value>
		/// <see cref="Appointment" /> object if <see cref="Appointment.LinkWithNext" /> property is set, otherwise <see cref="null" />.
		/// </value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public Appointment NextLinked
		{
			get
			{
				if(LinkWithNext)
				{
					if(coll!=null)
					{
						int i=coll.IndexOf(this);
						if(0<=i && i < coll.Count-1)
							return coll[i+1];
					}
				}
				return null;
			}
		}

		/// <summary>
		/// Gets the previous appointment in a collection if it is linked to this one via its <see cref="Appointment.LinkWithNext" /> property.
		/// </summary>
		/// <value>
		/// <see cref="Appointment" /> object if the previous appointment has its <see cref="Appointment.LinkWithNext" /> property set, otherwise <see cref="null" />.
		/// </value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public Appointment PreviousLinked
		{
			get
			{
				if(coll!=null)
				{
					int i=coll.IndexOf(this);
					if(i>0 && coll[i-1].LinkWithNext)
						return coll[i-1];
				}
				return null;
			}
		}

		/// <summary>
		/// Gets or sets a degree of implementation of an appointment.
		/// </summary>
		/// <value>
		/// A value from 0 to 100.
		/// </value>
		[DefaultValue(0)]
		[Category("Data")]
		[Description("Determines a degree of implementation of an appointment.")]
		public int Progress
		{
			get{ return progress; }
			set
			{
				if(progress!=value)
				{
					if(!(0<=value && value<=100))
						throw new ArgumentOutOfRangeException("value",value,"Allow values from 0 to 100");
					progress=value;
					change(false);
				}
			}
		}

		/// <summary>
		/// Gets or sets a color of a progress bar an appointment is displayed with.
		/// </summary>
		/// <value>A <see cref="Color" /> structure.</value>
		[Category("Appearance")]
		[Description("A color of a progress bar an appointment is displayed with.")]
		public Color ProgressColor
		{
			get{ return progressColor; }
			set
			{
				if(progressColor!=value)
				{
					progressColor=value;
					change(false);
				}
			}
		}

		/// <summary>
		/// Gets or sets an index of a resource an appointment is assigned to.
		/// </summary>
		/// <value>An int value. The default is 0.</value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[DefaultValue(0)]
		[Category("Data")]
		[Description("Index of a resource appointment is assigned to.")]
		public int ResourceIndex
		{
			get{ return resourceIndex; }
			set
			{
				if(resourceIndex!=value)
				{
					resourceIndex=value;
					change(true);
				}
			}
		}

		/// <summary>
		/// Indicates whether an appointment is a selected one.
		/// </summary>
		/// <value>
		/// A value of <see cref="bool" /> type.
		/// </value>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool Selected
		{
			get
			{
				return selected;
			}
			set
			{
				if(selected!=value)
				{
					selected=value;
					change(false);
					if(coll!=null && coll.calendar!=null)
						coll.calendar.OnSelectionChanged(new AppointmentEventArgs(this, AppointmentChangeReason.SelectionChanged));
				}
			}
		}

		/// <summary>
		/// Gets or sets extra information about the appointment.
		/// </summary>
		/// <value>An <see cref="object" />.</value>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public object Tag
		{
			get{ return tag; }
			set{ tag = value; }
		}

		/// <summary>
		/// Gets or sets a textual description of an appointment displayed in a calendar.
		/// </summary>
		/// <value>
		/// A string value.
		/// </value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Category("Data")]
		[Description("Textual description of an appointment displayed in a calendar.")]
		public string Text
		{
			get{ return text; }
			set
			{
				if(text!=value)
				{
					text=value;
					change(false);
				}
			}
		}

		/// <summary>
		/// Gets or sets the ToolTip text that is displayed when the <see cref="Calendar.ShowToolTips" /> property for the control is <see cref="true" /> and the mouse pointer rests on an appointment.
		/// </summary>
		/// <value>
		/// The ToolTip text to be displayed when the mouse pointer rests on an item with a <see cref="Appointment" />. The default is <see cref="string.Empty" />.
		/// </value>
		[Localizable(true)]
		[Category("Data")]
		[Description("Associates ToolTip text with the appointment.")]
		[DefaultValue("")]
		public string ToolTip
		{
			get{ return toolTip; }
			set
			{
				if(toolTip!=value)
				{
					toolTip=value;			
				}
			}
		}
		#endregion Properties

		#region Methods

		/// <summary>
		/// 	<para>Adds an image to an appointment rectangle adding specified index to the array of indexes in an attached <see cref="ImageList" /> that point to that image. <see cref="Calendar" /> control draws up to three images on each rectangle using <see cref="Appointment.ImageIndexes" /> and <see cref="ImageList" /> of attached <see cref="Calendar" />.</para>
		/// <para>If no <see cref="ImageList" /> is specified no images are drawn. If <see cref="Appointment.ImageIndexes" /> contains value less then zero or greater then number of images in an attached <see cref="ImageList" /> no image is drawn at this position.</para>
		/// </summary>
		/// <param name="imageIndex">The zero-based index of the image in the <see cref="System.Windows.Forms.ImageList" />.</param>
		public void AddImageIndex(int imageIndex)
		{
			if(imageIndexes==null || imageIndexes.Length==0)
				imageIndexes=new int[]{imageIndex};
			else
			{
				int[] res=new int[imageIndexes.Length+1];
				imageIndexes.CopyTo(res,0);
				res[res.Length-1]=imageIndex;
				imageIndexes=res;
			}
			change(false);
		}

		private void change(bool recalc)
		{
			if(coll!=null && coll.calendar!=null)
				coll.calendar.Resync(recalc);
		}
		#endregion Methods

		#region ICloneable Members

		/// <summary>
		/// Creates a copy of a current <see cref="Appointment" /> object. A cloned object is not linked to an source calendar.
		/// </summary>
		/// <returns>A <see cref="Appointment" /> object that is a copy of the current one.</returns>
		public virtual Appointment Clone()
		{
			Appointment res=(Appointment)MemberwiseClone();
			res.coll=null;
			if(imageIndexes!=null)
				res.imageIndexes=(int[])imageIndexes.Clone();
			return res;
		}

		#endregion

		#region Comparison

		/// <summary>
		/// Compares the current instance with another <see cref="Appointment" />.
		/// </summary>
		/// <param name="ap">An <see cref="Appointment" /> to compare with this instance.</param>
		/// <returns>
		/// A 32-bit signed integer that indicates the relative order of the objects being compared.
		/// The return value has the following meanings:
		/// <list type="table">
		/// <listheader><term>Value</term><description>Meaning</description></listheader>
		///	<item><term>Less than zero</term><description>This instance precedes <see paramref="ap" /> in the sort order.</description></item>
		///	<item><term>Zero</term><description>This instance is basically equal to <see paramref="ap" />.</description></item>
		///	<item><term>Greater than zero</term><description>This instance follows <see paramref="ap" /> in the sort order.</description></item>
		/// </list>
		/// </returns>
		public int CompareTo(Appointment ap)
		{
			int res=DateBegin.CompareTo(ap.DateBegin);
			if(res!=0)return res;
			res=DateEnd.CompareTo(ap.DateEnd);
			if(res!=0)return res;
			return Text.CompareTo(ap.Text);
		}

		#endregion

		#region IImageListAccessor Members

		ImageList IImageListAccessor.GetImageList()
		{
			if(coll!=null && coll.calendar!=null)
				return coll.calendar.ImageList;
			return null;
		}

		#endregion

		#region Own class Converter for InstanceDescriptior generation
		internal class Converter:ExpandableObjectConverter
		{
			public Converter() : base()
			{
			}

			private static readonly Type[] constPars;
			static Converter()
			{
				constPars=new Type[]{typeof(DateTime),typeof(DateTime),typeof(bool),typeof(string),typeof(int)};
			}

			public override bool CanConvertTo(ITypeDescriptorContext ctx, Type t)
			{
				if(t==typeof(InstanceDescriptor))
					return true;
				return base.CanConvertTo (ctx, t);
			}

			public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
			{
				if(destinationType==typeof(InstanceDescriptor))
				{
					Appointment ap=(Appointment)value;
					return new InstanceDescriptor(typeof(Appointment).GetConstructor(constPars),new object[]{ap.DateBegin,ap.DateEnd,ap.AllDay, ap.Text, ap.ResourceIndex},false);
				}
				return base.ConvertTo (context, culture, value, destinationType);
			}
		}
		#endregion

		/// <summary>
		/// Checks if a value of <see cref="Appointment.BackColor" /> is set to other than default.
		/// </summary>
		public bool ShouldSerializeBackColor()
		{
			return BackColor!=Color.Empty;
		}
		/// <summary>
		/// Checks if a value of <see cref="Appointment.BusyColor" /> is set to other than default.
		/// </summary>
		public bool ShouldSerializeBusyColor()
		{
			return BusyColor!=Color.Empty;
		}
		/// <summary>
		/// Checks if a value of <see cref="Appointment.ForeColor" /> is set to other than default.
		/// </summary>
		public bool ShouldSerializeForeColor()
		{
			return ForeColor!=Color.Empty;
		}
		/// <summary>
		/// Checks if a value of <see cref="Appointment.ProgressColor" /> is set to other than default.
		/// </summary>
		public bool ShouldSerializeProgressColor()
		{
			return ProgressColor!=SystemColors.ScrollBar;
		}

		/// <summary>
		/// Starts inline editing an appointment.
		/// </summary>
		public void Edit()
		{
			if(coll==null || coll.calendar==null)
				throw new InvalidOperationException();
			coll.calendar.Appointments.UnselectAll();
			Selected=true;
			coll.calendar.startEdit(this);
		}

		/// <summary>
		/// Makes current appointment visible.
		/// </summary>
		public void EnsureVisible()
		{
			if(coll==null || coll.calendar==null)
				throw new InvalidOperationException();
			coll.calendar.EnsureVisible(dateStart, dateStop, ResourceIndex);
		}

		internal Color GetBackColor()
		{
			if(BackColor==Color.Empty && coll!=null && coll.calendar!=null)
				return coll.calendar.BackColor;
			else
				return BackColor;
		}
		internal Color GetForeColor()
		{
			if(ForeColor==Color.Empty && coll!=null && coll.calendar!=null)
				return coll.calendar.ForeColor;
			else
				return ForeColor;
		}

		object ICloneable.Clone()
		{
			return Clone();
		}

		/// <summary>
		/// Changes duration of an appointment, start and end time and all-day event property value.
		/// </summary>
		public void Move(DateTime dateBegin, DateTime dateEnd, bool allDay)
		{
			if(dateBegin!=DateBegin || dateEnd!=DateEnd || allDay!=AllDay)
			{
				this.dateBegin=dateBegin;
				this.dateEnd=dateEnd;
				this.allDay=allDay;
				change(true);
			}
		}

		/// <summary>
		/// Removes specified value of a image index from a list associated with an appointment.
		/// </summary>
		/// <param name="imageIndex">The zero-based index of the image in the <see cref="ImageList" />.</param>
		public void RemoveImageIndex(int imageIndex)
		{
			if(imageIndexes!=null && imageIndexes.Length>0)
			{
				int i=Array.IndexOf(imageIndexes, imageIndex);
				if(i>=0)
				{
					int[] res=null;
					if(imageIndexes.Length>1)
					{
						res=new int[imageIndexes.Length-1];
						if(i>0)
							Array.Copy(imageIndexes,0,res,0,i);
						if(i<imageIndexes.Length-1)
							Array.Copy(imageIndexes,i+1,res,i,imageIndexes.Length-i-1);
					}
					imageIndexes=res;
					change(false);
				}
			}
		}

		/// <summary>
		/// Converts the value of this instance to its equivalent <see cref="string" /> representation in a current culture.
		/// </summary>
		/// <returns>A <see cref="string" /> that contains the <see cref ="DateBegin" /> followed by a text of the current <see cref = "Appointment.Text" />.</returns>
		public override string ToString()
		{
			return ToString(null);
		}
		/// <summary>
		/// Converts the value of this instance to its equivalent <see cref="string" /> representation using a specified culture.
		/// </summary>
		/// <param name="provider">An <see cref="IFormatProvider" /> interface implementation that supplies culture-specific formatting information.</param>
		/// <returns>A <see cref="string" /> that contains the <see cref ="DateBegin" /> followed by a text of the current <see cref = "Appointment.Text" />.</returns>
		public string ToString(IFormatProvider provider)
		{
			if(AllDay)
				return string.Format(provider, "{0:d}: {1}", new object[]{DateBegin,Text});
			else
				return string.Format(provider, "{0}: {1}", new object[]{DateBegin,Text});
		}
	}
}

namespace BraraVo.Calendars
{
	using System;
	using System.Runtime.InteropServices;
	using System.Drawing;
	using System.Windows.Forms;

	/// <summary>
	/// class for passing specific time intervals information
	/// </summary>
	[ComVisible(true)]
	public class GetDayInfoEventArgs:EventArgs
	{
		private readonly BaseCalendar	cal;
		private readonly DateTime		date;
		private bool					freeDay;
		private Color					freeHourColor;
		internal bool					IndividualWorkColor;
		internal ResourceInfo[]			resourcesInfo;
		private TimeSpan				workHourBegin;
		private Color					workHourColor;
		private Color					workHourColorSecond;
		private TimeSpan				workHourEnd;


		/// <summary>
		/// The date/time to which the event relates.
		/// </summary>
		public DateTime Date			{get{return date;}}
		/// <summary>
		/// Indicates if this date should be rendered with FreeHours settings
		/// </summary>
		public bool FreeDay			{get{return freeDay;} set{freeDay=value;}}
		/// <summary>
		/// Specifies the color non-worked hours should be rendered with
		/// </summary>
		public Color FreeHourColor	{get{return freeHourColor;} set{freeHourColor=value;}}
		/// <summary>
		/// Specifies the first work hhour of the day
		/// </summary>
		public TimeSpan WorkHourBegin	{get{return workHourBegin;} set{workHourBegin=cal.round(value, false);}}
		/// <summary>
		/// Specified the first color of the day work hours
		/// </summary>
		public Color WorkHourColor	{get{return workHourColor;} set{if (CalendarTools.Dark(workHourColor)==workHourColorSecond) workHourColorSecond=CalendarTools.Dark(value); workHourColor=value; IndividualWorkColor=true;}}
		/// <summary>
		/// Specifies the second color of the day work hours
		/// </summary>
		public Color WorkHourColorSecond {get{return workHourColorSecond;} set{workHourColorSecond=value;IndividualWorkColor=true;}}
		/// <summary>
		/// Specifies the last work hhour of the day
		/// </summary>
		public TimeSpan WorkHourEnd	{get{return workHourEnd;} set{workHourEnd=cal.round(value, false);}}

		
		/// <summary>
		/// Creates an instance of the <see cref="GetDayInfoEventArgs"/> class.
		/// </summary>
		/// <param name="cal">Calendar the event is coming from.</param>
		/// <param name="date">The date which info is requested.</param>
		public GetDayInfoEventArgs(BaseCalendar cal, DateTime date)
		{
			this.date=date;
			this.cal=cal;
			
			workHourColor=cal.WorkHourColor;
			workHourColorSecond=cal.WorkHourColorSecond;
			freeHourColor=cal.FreeHourColor;
			workHourBegin=cal.WorkHourBegin;
			workHourEnd=cal.WorkHourEnd;

			if (cal.HoursResolution>=HoursResolutions.One)
				switch(cal.FreeDay)
				{
					case FreeDays.Sunday:
						freeDay=(date.DayOfWeek==DayOfWeek.Sunday);
						break;
					case FreeDays.Weekend:
						freeDay=(date.DayOfWeek==DayOfWeek.Saturday || date.DayOfWeek==DayOfWeek.Sunday);
						break;
				}
		}

		/// <summary>
		/// Represents info of a resource.
		/// </summary>
		public class ResourceInfo
		{
			private readonly BaseCalendar	cal;
			private Color					freeHourColor;
			private TimeSpan				workHourBegin;
			private Color					workHourColor;
			private TimeSpan				workHourEnd;

			/// <summary>
			/// Specifies the color non-worked hours should be rendered with
			/// </summary>
			public Color FreeHourColor { get { return freeHourColor; } set { freeHourColor=value; } }
			/// <summary>
			/// Specifies the first work hhour of the day
			/// </summary>
			public TimeSpan WorkHourBegin		{get { return workHourBegin; } set { workHourBegin=cal.round(value, false); }}
			/// <summary>
			/// Specified the color of the day work hours
			/// </summary>
			public Color WorkHourColor		{get{ return workHourColor; } set{ workHourColor=value; }}
			/// <summary>
			/// Specifies the last work hhour of the day
			/// </summary>
			public TimeSpan WorkHourEnd		{get{return workHourEnd;} set{ workHourEnd=cal.round(value, false);}}


			/// <summary>
			/// Creates a new instance of the <see cref="ResourceInfo"/> class.
			/// </summary>
			/// <param name="args">The source to copy info from.</param>
			public ResourceInfo(GetDayInfoEventArgs args)
			{
				cal=args.cal;
				workHourBegin=args.WorkHourBegin;
				workHourEnd=args.WorkHourEnd;
				workHourColor=args.WorkHourColor;
				freeHourColor=args.FreeHourColor;
			}
		}

		/// <summary>
		/// Gets reference to a <see cref="ResourceInfo"/> object that represent specifiec resource info.
		/// </summary>
		/// <param name="resourceIdx">The index fo the calendar resource.</param>
		/// <returns>Reference to a <see cref="ResourceInfo"/> object that represent specifiec resource info.</returns>
		public ResourceInfo GetResourceInfo(int resourceIdx)
		{
			if (!cal.isValidResource(resourceIdx,false))
				throw new IndexOutOfRangeException();

			if (resourcesInfo==null)
				resourcesInfo=new ResourceInfo[cal.Resources.Count];
			if (resourcesInfo[resourceIdx]==null)
				resourcesInfo[resourceIdx]=new ResourceInfo(this);
			return resourcesInfo[resourceIdx];
		}
	}
}

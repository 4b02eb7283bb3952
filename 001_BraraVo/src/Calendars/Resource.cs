using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Design;
using System.Globalization;
using System.Reflection;
using System.Windows.Forms;
using System.Text;
using System.Xml.Serialization;
using System.Runtime.InteropServices;
using BraraVo.Forms.Design;

namespace BraraVo.Calendars
{
    /// <summary>
    /// Represents a single resource for some calendar.
    /// </summary>
    [TypeConverter(typeof(Resource.Converter))]
    [DefaultProperty("Text")]
    [ComVisible(true)]
    [DesignTimeVisible(false)]
    public class Resource : IImageListAccessor
    {
        Color backColor;
        ResourceCollection coll;
        bool forceEmpty;
        ResourceItem resItem;
        ResourceItemCollection subItems;
        object tag;


        /// <summary>
        /// Initializes a new instance of the Resource class.
        /// </summary>
        public Resource()
        {
            backColor = Color.Empty;
        }


        /// <summary>
        /// Initializes a new instance of the Resource class, using given text.
        /// </summary>
        /// <param name="text">Text to display in a resource rectangle</param>
        public Resource(string text)
        {
            backColor = Color.Empty;
            item.Text = text;
        }


        /// <summary>
        /// Initializes a new instance of the Resource class, using given text and background color
        /// </summary>
        /// <param name="text">Text to display in a resource rectangle</param>
        /// <param name="backColor">Resource background color</param>
        public Resource(string text, Color backColor)
            : this(text)
        {
            this.backColor = backColor;
        }

        /// <summary>
        /// Initializes a new instance of the Resource class, using given text, background color 
        /// and flag indicating whether resource drop operation is permitted.
        /// </summary>
        /// <param name="text">Text to display in a resource rectangle</param>
        /// <param name="backColor">Resource background color</param>
        /// <param name="forceEmpty">Flag indicating whether the resource which does not contain any appointments can be dragged there.</param>
        public Resource(string text, Color backColor, bool forceEmpty)
            : this(text, backColor)
        {
            this.forceEmpty = forceEmpty;
        }


        internal void attach(ResourceCollection coll)
        {
            if (this.coll != null)
                throw new InvalidOperationException("Can not add resource object multiple times to ResourceCollection");

            this.coll = coll;
        }


        internal void change()
        {
            if (coll != null)
                coll.resync(false);
        }


        ImageList IImageListAccessor.GetImageList()
        {
            if ((this.coll != null) && (this.coll.parent != null))
            {
                BaseCalendar bc = this.coll.parent as BaseCalendar;
                if (bc != null)
                    return bc.ImageList;

                ResourceGrid rg = this.coll.parent as ResourceGrid;
                if (rg != null)
                    return rg.ImageList;
            }
            return null;
        }

        internal void detach()
        {
            coll = null;
        }


        /// <summary>
        /// Gets or sets resource background color.
        /// </summary>
        [Description("Background color of a rectangle an resource is displayed in.")]
        [Category("Appearance")]
        public Color BackColor
        {
            get
            {
                return backColor;
            }

            set
            {
                if (backColor != value)
                {
                    backColor = value;
                    change();
                }
            }
        }


        /// <summary>
        /// Gets or sets a flag, allowing any elements to be drug and drop to an area, 
        /// which is assigned to the resource without reference to the appointments in the area.
        /// </summary>
        [Description("Prevent dragging an appointment to a resource area.")]
        [DefaultValue(false)]
        [Category("Behavior")]
        public bool ForceEmpty
        {
            get { return forceEmpty; }
            set { forceEmpty = value; }

        }


        /// <summary>
        /// Gets or sets, an index of an image, from image list, which is to be displayed 
        /// in a resource rectangle.
        /// </summary>
        [Description("Gets or sets the image list index value of the image displayed on an resource rectangle.")]
        [Category("Data")]
        [Editor(typeof(ImageIndexEditor), typeof(UITypeEditor))]
        [TypeConverter(typeof(ImageIndexConverter))]
        public int ImageIndex
        {
            get { return item.ImageIndex; }

            set
            {
                if (value != item.ImageIndex)
                {
                    item.ImageIndex = value;
                    change();
                }
            }
        }


        ResourceItem item
        {
            get
            {
                if (subItems == null)
                {
                    if (resItem == null)
                        resItem = new ResourceItem();

                    return resItem;
                }
                else
                {
                    if (SubItems.Count == 0)
                        SubItems.Add(new ResourceItem());

                    return SubItems[0];
                }
            }
        }


        bool simpleItems
        {
            get
            {
                if (subItems != null)
                    return subItems.Count <= 1;
                else return true;
            }
        }


        /// <summary>
        /// A collection of text information displayed in columns for a resource.
        /// </summary>
        [Category("Appearance")]
        [Description("Collection of text information displayed in columns for a resource.")]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content)]
        public ResourceItemCollection SubItems
        {
            get
            {
                if (subItems == null)
                {
                    subItems = new ResourceItemCollection();
                    subItems.resource = this;

                    if (resItem != null)
                    {
                        subItems.Add(resItem);
                        resItem = null;
                    }
                }

                return subItems;
            }
        }



        /// <summary>
        /// Gets or sets, an user specific data associated with a resource.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }


        /// <summary>
        /// Gets or sets, a resource title displayed in a control.
        /// </summary>
        [Description("A resource title displayed in a control.")]
        [Category("Appearance")]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        public string Text
        {
            get { return item.Text; }

            set
            {
                if (value == null)
                    value = "";

                if (item.Text != value)
                {
                    item.Text = value;
                    change();
                }
            }
        }


        /// <summary>
        /// Determines whether BackColor value should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeBackColor()
        {
            return BackColor != Color.Empty;
        }


        /// <summary>
        /// Determines whether ImageIndex value should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeImageIndex()
        {
            if (simpleItems)
                return item.ImageIndex != -1;
            else return false;
        }


        /// <summary>
        /// Determines whether SubItems collection should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeSubItems()
        {
            return !simpleItems;
        }


        /// <summary>
        /// Returns a string that represents the current object.
        /// </summary>
        /// <returns>A string that represents the current object.</returns>
        public override string ToString()
        {
            if (subItems == null)
                return Text;
            else
            {
                StringBuilder sb = new StringBuilder();

                foreach (ResourceItem ri in SubItems)
                {
                    if (sb.Length > 0)
                        sb.Append(" | ");

                    sb.Append(ri.Text);
                }

                return sb.ToString();
            }
        }


        internal class Converter : ExpandableObjectConverter
        {
            private static readonly Type[] constPars0 = new Type[] { };
            private static readonly Type[] constPars1 = new Type[] { typeof(string) };

            public Converter()
            {
            }


            public override bool CanConvertTo(ITypeDescriptorContext ctx, Type t)
            {
                if (t == typeof(InstanceDescriptor))
                    return true;

                return base.CanConvertTo(ctx, t);
            }


            public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
            {
                if (destinationType == typeof(InstanceDescriptor))
                {
                    Resource res = (Resource)value;
                    Type[] tpars;
                    object[] opars;

                    if (!res.simpleItems)
                    {
                        tpars = constPars0;
                        opars = new object[] { };
                    }
                    else
                    {
                        tpars = constPars1;
                        opars = new object[] { res.Text };
                    }

                    ConstructorInfo ci = typeof(Resource).GetConstructor(tpars);
                    return new InstanceDescriptor(ci, opars, false);
                }

                return base.ConvertTo(context, culture, value, destinationType);
            }
        }
    }
}

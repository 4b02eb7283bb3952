/*
 * Describes one calendar resource as a text and an optional image index, and keeps its owning
 * ResourceItemCollection in step with edits. Each setter that really changes a value calls change,
 * which asks the attached collection to resync. An item can be attached to only one collection
 * until it is detached. The nested Converter lets designer code serialization rebuild an item
 * through a public constructor. The image list used by the ImageIndex editor is taken from the
 * resource that owns the collection.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Design;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Globalization;
using System.Windows.Forms;
using BraraVo.Forms.Design;

namespace BraraVo.Calendars {
	///<summary>Encapsulates methods used to define calendar resource.</summary>
	[DefaultProperty("Text")]
	[DesignTimeVisible(false)]
	[ComVisible(true)]
	[TypeConverterAttribute(typeof(ResourceItem.Converter))]
	public class ResourceItem:IImageListAccessor {
		internal class Converter:ExpandableObjectConverter {
			private static readonly Type[] constPars1;
			private static readonly Type[] constPars2;
			static Converter() {
				constPars1 = new Type[] {typeof(string)};
				constPars2 = new Type[] { typeof(string),typeof(int) };
			}
			public Converter() {
			}
			public override bool CanConvertTo(ITypeDescriptorContext ctx,Type t) {
				if(t == typeof(InstanceDescriptor)) return true;
				return base.CanConvertTo(ctx,t);
			}
			public override object ConvertTo(ITypeDescriptorContext context,CultureInfo culture,object value,Type destinationType) {
				if(destinationType == typeof(InstanceDescriptor)) {
					Type[] constPars;
					object[] pars;
					ResourceItem rsItem = (ResourceItem)value;
					// An ImageIndex of -1 is the "no image" default set by the constructors, so
					// the one-argument constructor is emitted; for example, Text "A" with index 2
					// becomes ResourceItem("A", 2) instead.
					if(rsItem.ImageIndex == -1) {
						constPars = constPars1;
						pars = new object[] { rsItem.Text };
					}
					else {
						constPars = constPars2;
						pars = new object[] { rsItem.Text,rsItem.ImageIndex };
					}
					ConstructorInfo ci = typeof(ResourceItem).GetConstructor(constPars);
					// The true flag marks the constructor call as a complete description, which
					// matches Text and ImageIndex being hidden from property-by-property
					// serialization.
					return new InstanceDescriptor(ci,pars,true);
				}
				return base.ConvertTo(context,culture,value,destinationType);
			}
		}
		private ResourceItemCollection coll;
		private int imageIndex;
		private string text;
		///<summary>Specifies the image list index value of the image displayed on an resource rectangle.</summary>
		[Editor(typeof(ImageIndexEditor), typeof(UITypeEditor))]
		[TypeConverter(typeof(ImageIndexConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Category("Data")]
		[Description("Gets or sets the image list index value of the image displayed on an resource rectangle.")]
		public int ImageIndex {
			get {
				return imageIndex;
			}
			set {
				// Assigning the current value does nothing, so the collection resyncs only on a
				// real change.
				if(value != imageIndex) {
					imageIndex = value;
					change();
				}
			}
		}
		///<summary>Specifies the text resource item displayed in predetermined columns.</summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Category("Appearance")]
		[Description("Text resource item displayed in predetermined columns.")]
		public string Text {
			get {
				return text;
			}
			set {
				// Null is stored as an empty string, so assigning null to an item whose text is
				// already empty counts as no change.
				if(value == null)
					value = "";
				if(text != value) {
					text = value;
					change();
				}
			}
		}
		///<summary>Initialize new instance of ResourceItem class.</summary>
		public ResourceItem() {
			text = "";
			imageIndex = -1;
		}
		///<summary>Initialize new instance of ResourceItem class.</summary>
		public ResourceItem(string text) {
			// The field is set directly instead of through Text, so a null argument is not
			// normalised here and no resync is requested.
			this.text = "";
			imageIndex = -1;
			this.text = text;
		}
		///<summary>Initialize new instance of ResourceItem class.</summary>
		public ResourceItem(string text, int imageIndex)
			: this(text) {
			this.imageIndex = imageIndex;
		}
		/// <summary>
		/// An item may belong to only one collection at a time; detach must clear the link before
		/// the item can be attached again.
		/// </summary>
		internal void attach(ResourceItemCollection coll) {
			if(this.coll != null)
				throw new InvalidOperationException("Can not add resource item object multiple times to ResourceItemCollection");
			this.coll = coll;
		}
		private void change() {
			if(coll != null)
				coll.resync();
		}
		/// <summary>
		/// Without a collection, or without a resource behind it, there is no image list to offer.
		/// </summary>
		ImageList IImageListAccessor.GetImageList() {
			if(coll != null && coll.resource != null)
				return ((IImageListAccessor)coll.resource).GetImageList();
			return null;
		}
		internal void detach() {
			this.coll = null;
		}
		///<summary>Retrieves a string representation of the resource item.</summary>
		public override string ToString() {
			return Text;
		}
	}
}

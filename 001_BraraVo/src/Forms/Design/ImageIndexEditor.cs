using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace BraraVo.Forms.Design
{
    class ImageIndexEditor : UITypeEditor
    {
        private UITypeEditor imageEditor;


        public ImageIndexEditor()
        {
            imageEditor = (UITypeEditor)TypeDescriptor.GetEditor(typeof(Image), typeof(UITypeEditor));
        }


        private Image GetImage(ITypeDescriptorContext context, int index)
        {
            Image im = null;

            if (index >= 0)
            {
                IImageListAccessor il = context.Instance as IImageListAccessor;
                if (il != null)
                {
                    ImageList imageList = il.GetImageList();
                    if (imageList != null)
                    {
                        if (index < imageList.Images.Count)
                            im = imageList.Images[index];
                    }
                }
            }

            return im;
        }


        /// <summary>
        /// Paints to indicate the value of the specified object using the specified System.Drawing.Graphics.
        /// </summary>
        /// <param name="e">A System.Drawing.Design.PaintValueEventArgs that indicates what to paint and where to paint it.</param>
        public override void PaintValue(PaintValueEventArgs e)
        {
            if ((imageEditor != null) && (e.Value is int))
            {
                Image im = GetImage(e.Context, (int)e.Value);

                if (im != null)
                    imageEditor.PaintValue(new PaintValueEventArgs(e.Context, im, e.Graphics, e.Bounds));
            }
        }


        /// <summary>
        /// Gets a value indicating whether this editor instance supports painting a representation of an object's value.
        /// </summary>
        /// <param name="context">An System.ComponentModel.ITypeDescriptorContext that indicates the context in which the editor is being invoked.</param>
        /// <returns>true if System.Drawing.Design.UITypeEditor.PaintValue is implemented; otherwise, false.</returns>
        public override bool GetPaintValueSupported(ITypeDescriptorContext context)
        {
            if (imageEditor == null)
                return false;
            else return imageEditor.GetPaintValueSupported(context);
        }
    }
}

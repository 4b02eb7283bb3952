using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;

namespace BraraVo.Calendars
{
    /// <summary>
    /// Defines a column of a ResourceGrid: its caption and which resource item it shows.
    /// </summary>
    [ComVisible(true)]
    [DesignTimeVisible(false)]
    public class ResourceColumn
    {
        private readonly string caption;
        private readonly ContentAlignment captionAlign = ContentAlignment.MiddleCenter;
        private readonly int dataIndex;
        private readonly ImageHAlign imageAlign = ImageHAlign.Left;
        private readonly ContentAlignment textAlign = ContentAlignment.MiddleLeft;
        private readonly int width = 60;

        /// <summary>
        /// Initializes a new instance of the ResourceColumn class with a caption and the index of the resource item it shows.
        /// </summary>
        public ResourceColumn(string caption, int dataIndex)
        {
            this.caption = caption;
            this.dataIndex = dataIndex;
        }

        /// <summary>
        /// Gets the text shown in the header of the column.
        /// </summary>
        public string Caption
        {
            get { return caption; }
        }

        /// <summary>
        /// Gets the alignment of the caption.
        /// </summary>
        public ContentAlignment CaptionAlign
        {
            get { return captionAlign; }
        }

        /// <summary>
        /// Gets the index of the resource item (in Resource.SubItems) shown in the column.
        /// </summary>
        public int DataIndex
        {
            get { return dataIndex; }
        }

        /// <summary>
        /// Gets the place of an image beside the text.
        /// </summary>
        public ImageHAlign ImageAlign
        {
            get { return imageAlign; }
        }

        /// <summary>
        /// Gets the alignment of the text of the resource items.
        /// </summary>
        public ContentAlignment TextAlign
        {
            get { return textAlign; }
        }

        /// <summary>
        /// Gets the width of the column in pixels.
        /// </summary>
        public int Width
        {
            get { return width; }
        }
    }
}

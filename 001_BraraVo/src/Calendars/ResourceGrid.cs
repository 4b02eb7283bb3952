/*
 * A Windows Forms control that draws resources as rows under configurable columns, with a caption
 * header and a horizontal scroll bar that moves the view by whole columns. Painting takes the row
 * height from RowHeight, or from the font height plus 7 when it is zero. It lays columns out left
 * to right from FirstColumn, draws each visible row's background, image and text, and records
 * every cell whose text was cut short in noFittedRes. On mouse move, HitResourceTest and
 * HitColumnTest find the cell under the pointer, and the tip box shows the full text only if the
 * last paint recorded that cell as cut short. Changes to FirstColumn, FirstResource, RowHeight,
 * size and visibility all go through Resync, which repaints, rebuilds the scroll range and
 * notifies an IResyncable parent.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using BraraVo.Calendars.Design;
using BraraVo.Forms;

namespace BraraVo.Calendars
{
	[Designer(typeof(BaseCalendarDesigner)), ComVisible(true)]
	public class ResourceGrid : Control, IResyncable
	{
		#region Fields

		/// <summary>
		/// Column definitions in display order; init gives the collection a back-reference to this
		/// grid.
		/// </summary>
		private ResourceColumnCollection columns = new ResourceColumnCollection();
        /// <summary>
        /// Index of the leftmost drawn column. Scrolling is kept in columns, and initScrollBars
        /// turns it into a pixel offset.
        /// </summary>
        private int firstColumn = 0;
        /// <summary>
        /// Index of the top drawn row. Rows before it get Rectangle.Empty from the public
        /// GetResourceRectangle.
        /// </summary>
        private int firstResource = 0;
        private Color headerColor = SystemColors.Control;
        /// <summary>
        /// When zero, the header is as tall as one row. When positive, a 7-pixel band is drawn
        /// under the header, and rows start at headerHeight + 6.
        /// </summary>
        internal int headerHeight = 0;
        private HScrollBar hScroll;
        private ImageList imageList;
        private Color labelColor = SystemColors.Control;
        private Color labelColorSecond = SystemColors.Control;
        private Color lineColor = SystemColors.ControlDark;
        /// <summary>
        /// Used as a set of cell keys from GetNoFitIndex; the values are always null. It is cleared
        /// at the start of each paint and filled as text is measured.
        /// </summary>
        private Hashtable noFittedRes = new Hashtable();
        private ResourceCollection resources;
		/// <summary>
		/// Zero means the height comes from the font.
		/// </summary>
		private int rowHeight = 0;
        private ScrollBars scrollBars = ScrollBars.Both;
        private Color selectedColor = SystemColors.Highlight;
        /// <summary>
        /// -1 means no resource is selected.
        /// </summary>
        private int selectedResource = -1;
        private TipBox tipBox = new TipBox();
        /// <summary>
        /// The row height used by the most recent paint.
        /// </summary>
        int cacheRowHeight;

		#endregion	

		#region Initialization

		/// <summary>
		/// Creates its own resource collection and sets this grid as that collection's parent.
		/// </summary>
		public ResourceGrid()
		{
			init();
			resources = new ResourceCollection(); 
			resources.parent = this;
		}

		/// <summary>
		/// Uses a collection supplied by the caller; unlike the public constructor, it does not set
		/// the collection's parent here.
		/// </summary>
		internal ResourceGrid(ResourceCollection resources)
		{
			init();
            this.resources = resources;
		}

		private void init()
		{
            columns.grid = this;
			// The control paints itself into a double buffer, repaints fully on resize, and is not
			// marked selectable.
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.ResizeRedraw, true);
			SetStyle(ControlStyles.Selectable, false);
			SetStyle(ControlStyles.UserMouse, true);
			// This is the only scroll bar. Rows scroll through FirstResource, not through a child
			// control.
			hScroll = new HScrollBar();
			hScroll.Scroll += new ScrollEventHandler(HScroll_Scroll);
			Controls.Add(hScroll);
		}

        void IResyncable.Resync(bool reload)
        {
            Resync(reload);
        }

		#endregion

		#region Event Handlers

		/// <summary>
		/// Turns scroll bar events into FirstColumn changes, then overwrites args.NewValue with the
		/// pixel offset of the new first column so the thumb snaps to a column edge. Every column
		/// counts as its Width plus 1 for its separator line.
		/// </summary>
		private void HScroll_Scroll(object sender, ScrollEventArgs args)
		{
			switch(args.Type)
			{
                case ScrollEventType.SmallDecrement:

                    if(this.FirstColumn > 0)
                    {
                        this.FirstColumn--;
                    }

                    break;


                case ScrollEventType.SmallIncrement:

                    // Stops at the last column, so at least one column stays in view.
                    if(this.FirstColumn < columns.Count - 1)
                    {
                        this.FirstColumn++;
                    }

                    break;


                case ScrollEventType.LargeDecrement:


                    // Walks left from the column before the current first one, adding widths until
                    // one page (the control width) is filled. Example: Width 200, all columns 99
                    // wide, FirstColumn 3. Then i = 2 and k = 100; adding column 1 gives 200 >=
                    // 200, so the loop breaks and FirstColumn becomes 2.
                    int i = this.FirstColumn - 1;

                    int k = columns[i].Width + 1;

                    while(i > 0)
                    {
                        k += columns[i - 1].Width + 1; 

                        if(k >= this.Width)
                        {
                            break;
                        }

                        i--;
                    }

                    if(i >= 0)
                    {
                        this.FirstColumn = i;
                    }
                    break;


                case ScrollEventType.LargeIncrement:

                    // Walks right from the current first column, adding widths until the page is
                    // filled or the last column is reached; the column where it stops becomes
                    // first. Example: Width 200, columns 99 wide, FirstColumn 0. Then w = 100 and
                    // j = 1; adding column 1 gives 200, so FirstColumn becomes 1.
                    int j = this.FirstColumn;

                    int w = columns[j++].Width + 1;

                    while(j < columns.Count)
                    {
                        w += columns[j].Width + 1;

                        if(w >= this.Width || j >= columns.Count - 1)
                        {
                            break;
                        }

                        j++;
                    }

                    if(j < columns.Count)
                    {
                        this.FirstColumn = j;
                    }


                    break;


                case ScrollEventType.ThumbPosition:
                    // Leaves FirstColumn as it is; only the pixel position below is recomputed.
                    break;


                case ScrollEventType.ThumbTrack:

                    // Maximum - LargeChange + 1 is the highest value that dragging can reach.
                    // Below it, the pixel value maps to the column that contains it. Example:
                    // columns 99 wide and NewValue 150. Then jj becomes 100 and then 200, ii ends
                    // at 2, and FirstColumn becomes 1.
                    if(args.NewValue != (this.hScroll.Maximum - this.hScroll.LargeChange + 1))
                    {
                        int ii = 0, jj = 0;

                        while(ii < this.Columns.Count && jj < args.NewValue + 1)
                        {
                            jj += columns[ii++].Width + 1;
                        }

                        this.FirstColumn = ii - 1;
                    }
                    else
                    {
                        // At the far right end, picks the first column so that the last columns
                        // fill the width, using the same leftward walk as LargeDecrement but
                        // starting from the last column.
                        int ii = columns.Count - 1;

                        int k2 = columns[ii].Width + 1;

                        while(ii > 0)
                        {
                            k2 += columns[ii - 1].Width + 1; 

                            if(k2 >= this.Width)
                            {
                                break;
                            }

                            ii--;
                        }

                        if(ii >= 0)
                        {
                            this.FirstColumn = ii;
                        }

                    }



                    break;
			}

            // Pixel offset of FirstColumn, which becomes the thumb position. Example: widths 99
            // and 149 with FirstColumn 2 gives 100 + 150 = 250.
            int position = 0;

            for(int k = 0; k < FirstColumn; k++)
            {
                position += this.Columns[k].Width + 1;
            }

            args.NewValue = position;
        }

		#endregion

		#region Properties

        [
        Category("Property Changed"),
        Description("An event raized after the SelectedResource property change"),
        ]
        public event EventHandler SelectedResourceChanged;



		[
		Browsable(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		Category("Data"),
		Description("This property contains a collection of ResourceColumn objects defining ways to display information in corresponding columns of a grid.")
		]
		public ResourceColumnCollection Columns
		{
			get
			{
				return columns;
			}
		}



		[
		DefaultValue(0),
		Category("Appearance"),
		Description("Determines an index of the first column visible in a grid.")
		]
		public int FirstColumn
		{
			get
			{
				return firstColumn;
			}
			set
			{
				if(firstColumn != value)
				{
					firstColumn = value;
					// Passes reload = false to the parent, while FirstResource and RowHeight pass
					// true.
					Resync(false);
				}
			}
		}



		[
		DefaultValue(0),
		Category("Appearance"),
		Description("Determines an index of the first resource visible in a grid.")
		]
		public int FirstResource
		{
			get
			{
				return this.firstResource;
			}
			set
			{
				if(firstResource != value)
				{
					firstResource = value;
					Resync(true);
				}
			}
		}



		[
		Category("Colors"),
		Description("Determines a default header background color of a grid.")
		]
		public Color HeaderColor
		{
			get
			{
				return headerColor;
			}
			set
			{
				if(headerColor != value)
				{
					headerColor = value;
					// A transparent header turns on transparent-background support and makes
					// BackColor transparent. Any other color turns that support off but leaves
					// BackColor as it was.
					if(HeaderColor == Color.Transparent)
					{
						SetStyle(ControlStyles.SupportsTransparentBackColor, true);
						BackColor = Color.Transparent;
					}
					else
					{
						SetStyle(ControlStyles.SupportsTransparentBackColor, false);
					}
					Invalidate();
				}
            }
        }



        /// <summary>
        /// The height kept free at the bottom for the scroll bar. Row layout and hit testing
        /// subtract it, and it is zero while printing or when no horizontal bar is configured.
        /// </summary>
        private int HorizontalScrollBarHeight
        {
            get
            {
                if(IsPrinting ? false : ((this.scrollBars == ScrollBars.Both || this.scrollBars == ScrollBars.Horizontal)))
                {
                    return SystemInformation.HorizontalScrollBarHeight;
                }
                else
                {
                    return 0;
                }
            }
        }
        


		[
		Category("Appearance"),
		DefaultValue(null),
		Description("Gets or sets the ImageList that contains the images displayed in a resource rectangle.")
		]
		public ImageList ImageList
		{
			get
			{
				// Inside a BaseCalendar the calendar's list is used, and the setter below throws,
				// so the two cannot differ.
				if(Parent is BaseCalendar)
				{
					return ((BaseCalendar)Parent).ImageList;
				}
				else
				{
					return imageList;
				}
			}
			set
			{
				if(Parent is BaseCalendar)
				{
					throw new InvalidOperationException("Setting ImageList property is not allowed.");
				}
				imageList = value;
				Invalidate();
			}
		}



        private bool IsPrinting
        {
            get
            {
                if(Parent is BaseCalendar)
                {
                    return ((BaseCalendar)Parent).IsPrinting;
                }
                else
                {
                    return false;
                }
            }
        }



		[
		Category("Colors"),
		Description("Determines a default background color of a grid.")
		]
		public Color LabelColor 
		{
			get
			{
				return labelColor;
			}
			set
			{
				if(labelColor != value)
				{
					// While the second color equals the first (a solid fill), it follows the
					// first. Example: both Control, then LabelColor set to White makes both White.
					// Once they differ, only LabelColor changes.
					if(labelColor == labelColorSecond)
					{
						labelColorSecond = value;
					}
					labelColor = value;
					Invalidate();
				}
			}
		}



		[
		Category("Colors"),
		Description("Second color for a resource label property used for linear gradient")
		]
		public Color LabelColorSecond 
		{
			get
			{
				return labelColorSecond;
			}
			set
			{
				if(labelColorSecond != value)
				{
					labelColorSecond = value;
					Invalidate();
				}
			}
		}



		[
		Category("Colors"),
		Description("Color of grid line, lines separating the resources and columns")
		]
		public Color LineColor
		{
			get
			{
				return lineColor;
			}
			set
			{
				if(lineColor != value)
				{
					lineColor = value;
					Invalidate();
				}
			}
		}



        /// <summary>
        /// False only when printing inside a BaseCalendar whose PrintingMode is not Standard. In
        /// that case the header band and each resource's BackColor are skipped, but the selection
        /// highlight is still drawn.
        /// </summary>
        private bool paintBack
        {
            get
            {
                BaseCalendar cal = Parent as BaseCalendar;

                if(cal == null || !cal.IsPrinting)
                {
                    return true;
                }

                return cal.PrintingMode == PrintingMode.Standard;
            }
        }



		[
		Browsable(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		Category("Data"),
		Description("This property contains a collection of Resource objects representing rows of a grid.")
		]
		public ResourceCollection Resources
		{
			get
			{
				return resources;
			}
		}



		[
		DefaultValue(0),
		Category("Appearance"),
		Description("Determines heights of lines (resources) in pixels.")
		]
		public int RowHeight
		{
			get
			{
				return rowHeight;
			}
			set
			{
				if(rowHeight != value)
				{
					rowHeight = value;
					Resync(true);
				}
			}
		}



		[
		DefaultValue(ScrollBars.Both),
		Category("Appearance"),
		Description("Which scroll bars should appear resource grid control.")
		]
        public ScrollBars ScrollBars
		{
			get
			{
                // While printing the getter reports None. The setter's switch reads this getter,
                // so printing hides the bar whatever value was stored.
                if(!IsPrinting)
                {
				    return scrollBars;
                }
                else
                {
                    return ScrollBars.None;
                }
			}
			set
			{
				if(scrollBars != value)
				{
					scrollBars = value;
					switch(ScrollBars)
					{
                        case ScrollBars.None:
                            hScroll.Visible = false;
                            break;

						case ScrollBars.Horizontal:
                            hScroll.Visible = true;
							break;

						// The grid has no vertical bar, so Vertical hides the horizontal one.
						case ScrollBars.Vertical:
                            hScroll.Visible = false;
							break;
                        
                        case ScrollBars.Both:
                            hScroll.Visible = true;
							break;
					}
					Invalidate();
                    resizeScrollbars();
				}
			}
		}



		[
		Category("Colors"),
		Description("Selected resource's color.")
		]
		public Color SelectedColor
		{
			get
			{
				return selectedColor;
			}
			set
			{
				if(selectedColor != value)
				{
					selectedColor = value;
					Invalidate();
				}
			}
		}



		[
		Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]        
		public int SelectedResource
		{
			get
			{
				// A stored index that is no longer below Resources.Count, for example after
				// resources were removed, reads as -1.
				if(selectedResource >= Resources.Count)
				{
					return -1;
				}
				else
				{
					return selectedResource;
				}
			}
			set
			{
				// Any value is stored, but the event and repaint happen only when it is below
				// Resources.Count; negative values still raise the event.
				if(selectedResource != value)
				{
					selectedResource = value;

					if(selectedResource < Resources.Count)
					{
                        OnSelectedResourceChanged(EventArgs.Empty);
						Invalidate();
					}
				}
			}
		}



		[
		Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]        
		public override string Text
		{
			get
			{
				return base.Text;
			}
		}


		#endregion

		#region Overriden methods

		protected override void OnCreateControl()
		{
			base.OnCreateControl ();
			// Places the scroll bar once the control exists, because OnResize skips that until a
			// handle is created.
			resizeScrollbars();
		}





		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown (e);
			mouseEvent(e);
		}





		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove (e);
			// Selection also follows the pointer while the left button is held, and then the tip
			// box is updated for the cell under the cursor.
			mouseEvent(e);
			setTipBox(e.X, e.Y);
		}



		protected override void OnPaint(PaintEventArgs pe)
		{
            // Cleared first so the tip box only reacts to truncation found in this paint.
            noFittedRes.Clear();
			Graphics graphics = pe.Graphics;


            // The base handler, which raises the Paint event, is skipped while printing.
            if(!IsPrinting)
            {
                base.OnPaint (pe);
            }

            if(RowHeight == 0)
            {
                // Example: a font height of 13.3 gives 13 + 7 = 20 pixels per row.
                cacheRowHeight = (int)Font.GetHeight() + 7;
            }
            else
            {
                cacheRowHeight = RowHeight;
            }

            int invalidateY;


            // y is the bottom of the header; without an explicit header height, the header is one
            // row tall.
            int y = headerHeight;

            if(y == 0)
            {
                y = cacheRowHeight; 
            }

            // invalidateY is the top of the label gradient, just below the header's top line.
            invalidateY = y + 1;


			// Header area

			Rectangle headerLine = new Rectangle(0, y, Width, 7);

            using(Pen pen = new Pen(LineColor))
            {
			    // With an explicit header height, a 7-pixel band under the header is filled and
			    // closed with a line, and the gradient starts below it. This matches the
			    // headerHeight + 7 - 1 row offset in GetResourceRectangle.
			    if(headerHeight > 0)
                {
                    if(paintBack)
                    {
                        using(Brush brush = new SolidBrush(SystemColors.Window))
                        {
							graphics.FillRectangle(brush, headerLine);
                        }
                    }

                    // bottom line

				    graphics.DrawLine(pen, headerLine.Left, headerLine.Bottom - 1, headerLine.Right, headerLine.Bottom - 1);
				    invalidateY = headerLine.Bottom;
			    }

                // top line

			    graphics.DrawLine(pen, headerLine.Left, headerLine.Top, headerLine.Right, headerLine.Top);

            }

            if(HeaderColor != Color.Transparent)
            {
                using(Brush brush = new SolidBrush(HeaderColor))
                {
				    // The fill covers pixels 0 to y - 1, so the line drawn at y stays visible.
				    graphics.FillRectangle(brush, 0, 0, Width, y);
                }
            }

            // The rest of the control, rows included, gets the label gradient; rows then paint
            // over it only where they are selected or have their own back color.
            CalendarTools.FillRectangle(graphics, new Rectangle(0, invalidateY, Width, Height - invalidateY), LabelColor, LabelColorSecond, false);

			
			// Buttons

            int from = 0;
			int invalidateY1 = 0;
			int invalidateY2 = 0;
			int invalidateX2 = Width;

			// from is the left edge of the current column, and the loop stops once it passes the
			// right edge of the control.
			for(int i = FirstColumn; i < Columns.Count && from < Width; i++)
			{
                ResourceColumn column = Columns[i];
	            int to = from + column.Width + 1;

                // The last column stretches to the right edge, and a column that would overflow is
                // cut there. Example: Width 300 and a last column 50 wide starting at 100 gives to
                // = 300.
                if(i == Columns.Count - 1 || to >= invalidateX2)
                {
                    to = invalidateX2;
                }

                using(Pen pen = new Pen(LineColor))
                {
				    using(Pen fontPen = new Pen(ForeColor))
                    {
                        using(Brush fontBrush = new SolidBrush(ForeColor))
                        {
                            //
                            // Caption
                            //
                            
                            using(StringFormat format = new StringFormat(StringFormatFlags.DisplayFormatControl | StringFormatFlags.NoWrap))
                            {
                                format.Trimming = StringTrimming.EllipsisCharacter;
                                CalendarTools.SetAlignment(format, column.CaptionAlign);

                                // One pixel narrower so the caption does not cover the separator
                                // drawn at x = to.
                                Rectangle r = new Rectangle(from, 0, to - from - 1, y);
                                graphics.DrawString(column.Caption, this.Font, fontBrush, r, format);
                                graphics.DrawLine(fontPen, to, 0, to, y );
                            }

                            //
                            // Values
                            //

                            for(int j = FirstResource; j < Resources.Count; j++)
                            {
                                Rectangle r = GetResourceRectangle(j, cacheRowHeight);
                                
                                if(r == Rectangle.Empty)
                                {
                                    break;
                                }

                                bool isSelected = (j == SelectedResource);

                                // The row rectangle spans the full width, so it is narrowed to
                                // this column.
                                r.X = from;
                                r.Width = to - from;

                                Resource resource = Resources[j];

                                string text = "";
                                int imageIndex = -1;

                                // DataIndex 0 shows the resource's own text and image, and 1 to
                                // SubItems.Count - 1 show a sub-item. Any other value leaves the
                                // cell blank.
                                if(column.DataIndex == 0)
                                {
                                    text = resource.Text;
                                    imageIndex = resource.ImageIndex;
                                }
                                else if(0 < column.DataIndex && column.DataIndex < resource.SubItems.Count)
                                {
                                    ResourceItem item = resource.SubItems[column.DataIndex];

                                    text = item.Text;
                                    imageIndex = item.ImageIndex;
                                }

                                // The selection highlight does not depend on paintBack, but a
                                // resource's own BackColor does.
                                if(isSelected || (resource.BackColor != Color.Empty && paintBack))
                                {
                                    using(Brush brush = new SolidBrush(isSelected ? this.SelectedColor : resource.BackColor))
                                    {
                                        graphics.FillRectangle(brush, r);
                                    }
                                }

                                graphics.DrawLine(pen, r.Left, r.Bottom, r.Right, r.Bottom);
                                // invalidateY1 and invalidateY2 track the vertical span of the
                                // drawn rows for the column separator drawn after the row loop.
                                invalidateY2 = r.Bottom;

                                if(j == FirstResource)
                                {
                                    invalidateY1 = r.Top;
                                }

                                // Two pixels of padding on every side for image and text.
                                r.Inflate(-2, -2);

                                if(ImageList != null && imageIndex >= 0)
                                {
                                    int w = ImageList.ImageSize.Width;
                                    int yy = r.Top + (r.Height - ImageList.ImageSize.Height) / 2;

                                    // The image is drawn only if the remaining width is at least
                                    // RootCalendar.requiredWidth; otherwise it is skipped and the
                                    // text keeps the full cell.
                                    if(r.Width - w >= RootCalendar.requiredWidth)
                                    {
                                        int x;

                                        switch(column.ImageAlign)
                                        {
                                            // Image on the left, with the text area moved right
                                            // past it.
                                            case ImageHAlign.Left:
                                                x = r.Left;
                                                r.X += w;
                                                r.Width -= w;
                                                break;

                                            // The text area gives up its right strip and the image
                                            // is drawn in that strip.
                                            case ImageHAlign.Right:
                                                r.Width -= w;
                                                x = r.Right;
                                                break;

                                            // The image is centered at the bottom, with the text
                                            // above it.
                                            case ImageHAlign.Below:
                                                x = r.Left + (r.Width - w) / 2;
                                                r.Height -= ImageList.ImageSize.Height;
                                                yy = r.Bottom;
                                                break;

                                            // The image is centered at the top, with the text
                                            // below it.
                                            case ImageHAlign.Center:
                                                x = r.Left + (r.Width - w) / 2;
                                                yy = r.Top;
                                                r.Y += ImageList.ImageSize.Height;
                                                r.Height -= ImageList.ImageSize.Height;
                                                break;

                                            default:
                                                throw new InvalidOperationException();
                                        }

                                        // Printing draws an Image taken from the list with
                                        // Graphics.DrawImage; on screen ImageList.Draw is used.
                                        if(IsPrinting)
                                        {
                                            Image image = ImageList.Images[imageIndex];
                                            graphics.DrawImage(image, x, yy);
									    }
                                        else
                                        {
                                            ImageList.Draw(graphics, x, yy, imageIndex);
                                        }

                                    }
                                }

                                if(r.Width > 0 && text != "")
                                {
                                    // Selected cells draw their text with the ActiveCaptionText
                                    // system brush instead of ForeColor.
                                    Brush brush = isSelected ? SystemBrushes.ActiveCaptionText : fontBrush;

                                    using(StringFormat format = new StringFormat(StringFormatFlags.DisplayFormatControl | StringFormatFlags.NoWrap))
                                    {
                                        CalendarTools.SetAlignment(format, column.TextAlign);
                                        format.Trimming = StringTrimming.EllipsisCharacter;

                                        graphics.DrawString(text, Font, brush, r, format);

                                        int charactersFitted, linesFilled;

                                        // Measures with the same size and format as the drawing
                                        // call. If fewer characters fit than the text holds, the
                                        // cell key is recorded so hovering can show the full text.
                                        graphics.MeasureString(text, Font, r.Size, format, out charactersFitted, out linesFilled);

                                        if(charactersFitted < text.Length)
                                        {
                                            noFittedRes.Add(GetNoFitIndex(j, i), null);
                                        }
                                    }
                                }
                            }

			                graphics.DrawLine(pen, to, invalidateY1, to, invalidateY2);
                        }
                    }
                }
			    from = to;
            }
		}





        protected override void OnResize(EventArgs e)
        {
            base.OnResize (e);

			// Before the handle exists, scroll bar layout waits for OnCreateControl.
			if(IsHandleCreated)
			{
				resizeScrollbars();
                Resync(true);
			}
        }



        protected virtual void OnSelectedResourceChanged(EventArgs args)
        {
            if(SelectedResourceChanged != null)
            {
                SelectedResourceChanged(this, args);
            }
        }



		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged (e);

			if(Visible)
			{
                resizeScrollbars();
                Resync(true);
            }
		}



		
		private void resizeScrollbars()
		{
			if(Visible)
			{
				// The bar is placed along the bottom edge only when it has a height; the range is
				// recomputed either way.
				int scrollBarHeight = (IsPrinting) ? 0 : HorizontalScrollBarHeight;

				if(scrollBarHeight > 0)
				{
                    hScroll.SetBounds(0, Height - scrollBarHeight, Width, scrollBarHeight);
				}

                initScrollBars();
			}
		}



        /// <summary>
        /// Every layout change goes through here: repaint, recompute the scroll range, then let an
        /// IResyncable parent react with the same reload flag.
        /// </summary>
        internal void Resync(bool reload)
        {
            Invalidate();
            initScrollBars();

            if(Parent is IResyncable)
            {
                ((IResyncable)Parent).Resync(reload);
            }
        }





		/// <summary>
		/// Builds the scroll range in pixels: Maximum is the total width of all columns plus their
		/// lines, and Value is the offset of FirstColumn. Example: widths 99, 149 and 49 with
		/// FirstColumn 1 give Maximum 300 and Value 100. The bar is enabled when the view is
		/// scrolled or the columns are wider than the control.
		/// </summary>
		private void initScrollBars()
		{
            // get possible maximum

			int maximum = 0;
            int value = 0;

			for(int i = 0; i < Columns.Count; i++)
			{
				int w = Columns[i].Width + 1;

				if(i < FirstColumn)
				{
					value += w;
				}

				maximum += w;
			}

			// Both steps are one page, but HScroll_Scroll replaces the resulting value with a
			// column boundary anyway.
			hScroll.SmallChange = Width;
			hScroll.LargeChange = Width;
			hScroll.Minimum = 0;
			hScroll.Maximum = maximum;
			hScroll.Value = value;
			hScroll.Enabled = (FirstColumn > 0) || (Width < maximum);

            System.Console.WriteLine(hScroll.Minimum + " " + hScroll.Maximum + " " + hScroll.Value);
    	}

		/// <summary>
		/// Cell key as row-major order. Example: resource 2, column 3 and 5 columns give 13. Keys
		/// are unique only while the column index stays below Columns.Count.
		/// </summary>
		private int GetNoFitIndex(int resource, int column)
		{
			return resource * this.Columns.Count + column;
		}



		public Rectangle GetResourceRectangle(int index)
		{
            // Unlike the private overload, it checks the index and returns Empty for rows scrolled
            // off the top.
            if(index < 0 || index >= Resources.Count)
            {
                throw new ArgumentOutOfRangeException("index", index, "Argument out of range");
            }

            if(index < FirstResource)
            {
                return Rectangle.Empty;
            }

            // Same row-height fallback as OnPaint, recomputed here because cacheRowHeight exists
            // only after a paint.
            int rowHeight_ = RowHeight;
            
            if(rowHeight_ == 0)
            {
                rowHeight_ = (int)Font.GetHeight() + 7;
            }

            return GetResourceRectangle(index, rowHeight_);
        }



		/// <summary>
		/// The first visible row starts one row height down without a header height, or at
		/// headerHeight + 6 (the band's bottom line) with one. Example: headerHeight 20, row height
		/// 20, FirstResource 0 and index 2 give y = 26 + 40 = 66. A row whose top reaches the
		/// scroll bar returns Empty; a row cut off partway is returned full size.
		/// </summary>
		private Rectangle GetResourceRectangle(int index, int rowHeight_)
		{
            int y;

            if(headerHeight == 0)
            {
                y = rowHeight_;
            }
            else
            {
                y = headerHeight + 7 - 1;
            }

            y += rowHeight_ * (index - FirstResource);

            if(y >= Height - this.HorizontalScrollBarHeight)
            {
                return Rectangle.Empty;
            }

            return new Rectangle(0, y, Width, rowHeight_);
		}



		/// <summary>
		/// Uses the same left-to-right layout as OnPaint and returns a full-height rectangle. It
		/// returns Empty for columns before FirstColumn or past the right edge.
		/// </summary>
		public Rectangle GetColumnRectangle(int column)
		{
            int from = 0;
           
			int to = Width;

            for(int i = FirstColumn; i < Columns.Count && from < Width; i++)
            {
	            int t = from + Columns[i].Width + 1;

                if(i == Columns.Count - 1 || t >= to)
                {
                    t = to;
                }


                if(i == column)
                {
                    return new Rectangle(from, 0, t - from, Height);
                }

			    from = t;
            }

            return Rectangle.Empty;
		}



		/// <summary>
		/// The inverse of GetResourceRectangle: it removes the header offset and divides by the row
		/// height. Example: no header height, row height 20, y = 55 and FirstResource 3 give 35 /
		/// 20 = 1, so the result is 4. It returns -1 over the header, over the scroll bar or past
		/// the last resource.
		/// </summary>
		public int HitResourceTest(int y)
		{
            int rowHeight_ = RowHeight;
            
            if(rowHeight_ == 0)
            {
                rowHeight_ = (int)Font.GetHeight() + 7;
            }

            if(y >= Height - this.HorizontalScrollBarHeight)
            {
                return -1;
            }

            if(headerHeight == 0)
            {
                y -= rowHeight_;
            }
            else
            {
                y -= headerHeight + 7 - 1;
            }

            if(y < 0)
            {
                return -1;
            }

            int i = y / rowHeight_ + FirstResource;

            if(i >= Resources.Count)
            {
                return -1;
            }

			return i;
		}



		/// <summary>
		/// Same column layout as painting, so the last column takes every x up to the right edge.
		/// It returns -1 for x left of 0 or beyond the laid-out columns.
		/// </summary>
		public int HitColumnTest(int x)
		{
            int from = 0;
			int to = Width;

            for(int i = FirstColumn; i < Columns.Count&& from < to; i++)
            {
	            int t = from + Columns[i].Width + 1;

                if(i == Columns.Count - 1 || t >= to)
                {
                    t = to;
                }

                if(from <= x && x < t)
                {
                    return i;
                }

			    from = t;
            }

            return -1;
		}

        /// <summary>
        /// True only with two or more columns whose widths plus lines exceed Width + 1. Example:
        /// Width 200 and two 100-wide columns give 201 - 101 - 101 = -1, so it returns true.
        /// </summary>
        internal bool IsHScrollRequired()
        {
            if(this.Columns.Count > 1)
            {
                int containedColumnWidth = this.Width + 1;

                foreach(ResourceColumn column in this.Columns)
                {
                    containedColumnWidth -= column.Width + 1;

                    if(containedColumnWidth < 0)
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        #endregion

        #region Handling Mouse Events

        // handling mouse events
        private void mouseEvent(MouseEventArgs e)
        {
			// Only the left button selects, and a click outside any row leaves the selection
			// unchanged.
			if(e.Button == MouseButtons.Left)
			{
                int i = HitResourceTest(e.Y);
                
                if(i >= 0)
                {
                    SelectedResource = i;
                }
            }
        }

        /// <summary>
        /// Shows the tip only for cells that the last paint recorded as cut short. The cell's
        /// screen rectangle is the row rectangle intersected with the column rectangle.
        /// </summary>
        private void setTipBox(int x, int y)
        {
            int resourceIndex = HitResourceTest(y);

            if(resourceIndex >= 0)
            {
                Resource resource = Resources[resourceIndex];
                int columnIndex = HitColumnTest(x);

                if(columnIndex >= 0)
                {
                    string caption = "";

                    int dataIndex = Columns[columnIndex].DataIndex;

                    // The tip text is read from SubItems at the column's DataIndex, and only when
                    // that index is in range.
                    if(dataIndex < resource.SubItems.Count && noFittedRes.Contains(GetNoFitIndex(resourceIndex, columnIndex)))
                    {
                        caption = resource.SubItems[dataIndex].Text;
                    }

                    Rectangle rect = GetResourceRectangle(resourceIndex);
                    rect.Intersect(GetColumnRectangle(columnIndex));

                    if(caption == "")
                    {
                        // Calling it with no arguments is the path for cells that need no tip.
                        tipBox.MouseMove();
                    }
                    else
                    {
                        tipBox.MouseMove(RectangleToScreen(rect), caption, Font);
                    }
                }
            }
        }

        #endregion

        #region Hidden properties methods

        /// <summary>
        /// The designer writes a color only when it differs from the default set in the field
        /// initializers.
        /// </summary>
        public bool ShouldSerializeHeaderColor()
        {
            return (headerColor != SystemColors.Control);
        }



        public bool ShouldSerializeLabelColor()
        {
            return (labelColor != SystemColors.Control);
        }



        public bool ShouldSerializeLabelColorSecond()
        {
            // Matches the LabelColor setter, which keeps the second color in step with the first
            // while they are equal.
            return (labelColor != labelColorSecond);
        }


        public bool ShouldSerializeLineColor()
        {
            return (lineColor != SystemColors.ControlDark);
        }



        public bool ShouldSerializeSelectedColor()
        {
            return (selectedColor != SystemColors.Highlight);
        }

        #endregion
	}
}

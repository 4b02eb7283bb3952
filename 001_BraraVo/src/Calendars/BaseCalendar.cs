/*
 * Implements the behaviour shared by the scrollable calendar views. That covers a time-range
 * selection tied to a resource index, keyboard and mouse navigation, in-place text editing,
 * drag-and-drop moving, copying and resizing of appointments, splitting and merging of linked
 * appointments, image-and-text painting helpers, and printing into an arbitrary rectangle. Derived
 * views supply all geometry through the abstract members (hit tests, appointment rectangles,
 * scroll-bar setup), and this class drives those members from the control's input events. All
 * mouse and drag gestures go through the single mouseHandler field, which holds whichever handler
 * object owns the current gesture and is replaced or cleared on mouse-down, drag enter, drop and
 * drag leave. Printing sets printInfo for the length of one paint, so size, scroll-bar and
 * painting properties follow the print rectangle until Print restores the screen state.
 */
namespace BraraVo.Calendars
{
    using BraraVo.Forms;
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    /// <summary>
    /// Abstract base of the calendar views, built on RootCalendar. The constructor is internal, so
    /// only types in this assembly can derive from it, and each derived view must implement the
    /// abstract hit-test, layout and scrolling members declared near the end of the class.
    /// </summary>
    [ComVisible(true)]
    public abstract class BaseCalendar : RootCalendar
    {
        /// <summary>
        /// Backing delegate for HoursResolutionChanged. It is combined and removed under the
        /// instance lock taken by the synchronized accessors, and it is raised by
        /// OnHoursResolutionChanged.
        /// </summary>
        private EventHandler hoursResolutionChanged;
        /// <summary>
        /// Appointment whose content region received the last left press. The delayed-drag handler
        /// starts in-place editing on it. The field is cleared when the press lands on a margin or
        /// marker, and again on every drag-over, so a real drag never ends in editing.
        /// </summary>
        private Appointment canEip;
        /// <summary>
        /// Work-hour defaults of 8:00 and 16:00, set by the static constructor.
        /// ShouldSerializeWorkHourBegin and ShouldSerializeWorkHourEnd compare against them to
        /// decide whether the designer persists the values.
        /// </summary>
        private static TimeSpan defaultHourBegin;
        private static TimeSpan defaultHourEnd;
        /// <summary>
        /// Set together with editControl by startEdit and cleared together by stopEdit. A non-null
        /// editControl is what marks an in-place edit as running.
        /// </summary>
        private Appointment editAppointment;
        private Control editControl;
        private FreeDays freeDay;
        private Color freeHourColor;
        /// <summary>
        /// Chooses which edge of the time selection keyboard or Shift-click growth moves: true
        /// moves the end, false moves the begin. growBy and growTo flip it when the selection would
        /// otherwise collapse or invert.
        /// </summary>
        private bool growEnd;
        private HoursResolutions hoursResolution;
        /// <summary>
        /// Null when the constructor is called without isHScroll, so every use checks it first.
        /// vScroll follows the same rule with isVScroll.
        /// </summary>
        internal readonly HScrollBar hScroll;
        private Color lineColor;
        /// <summary>
        /// The gesture handler that receives forwarded mouse and drag events. It is replaced on
        /// each left mouse-down and drag enter, and cleared after a drop, a drag leave or a
        /// double-click.
        /// </summary>
        internal BaseCalendar.MouseHandler mouseHandler;
        /// <summary>
        /// Appointments whose text did not fully fit the last time they were painted, keyed and
        /// valued by the appointment itself. In ToolTipMode.Text, setToolTip shows a tip for an
        /// appointment without an explicit ToolTip only if it is recorded here.
        /// </summary>
        internal Hashtable noFittedAps;
        internal static readonly TimeSpan OneDay;
        /// <summary>
        /// Non-null only inside Print. While it is set, InternalWidth and InternalHeight report the
        /// print rectangle, IsPrinting is true and ScrollBars reports None.
        /// </summary>
        private BaseCalendar.PrintInfo printInfo;
        private ScrollBars scrollBars;
        private Color selectedAppointmentColor;
        private Color selectedColor;
        private DateTime selectedDateBegin;
        private DateTime selectedDateEnd;
        /// <summary>
        /// Index of the selected resource. updateSelection clamps it, while the SelectedResource
        /// setter rejects out-of-range values by throwing.
        /// </summary>
        internal int selectedResource;
        /// <summary>
        /// Besides controlling week-number display, this value decides in round whether weeks start
        /// on Monday (FirstMonday) or on Sunday (any other value).
        /// </summary>
        private FirstDayOfWeek showWeekNumbers;
        /// <summary>
        /// When true, the next left press inside an appointment splits it at the pressed time.
        /// InvokeSplitAppointment switches it back off.
        /// </summary>
        private bool splitMode;
        /// <summary>
        /// Hover tip window. setToolTip feeds it the appointment text rectangle in screen
        /// coordinates, and blank-area mouse moves call its parameterless MouseMove.
        /// </summary>
        private TipBox tipBox;
        private Color todayMarkerColor;
        private bool todayMarkerVisible;
        internal readonly VScrollBar vScroll;
        private string weekFormat;
        private TimeSpan workHourBegin;
        private Color workHourColor;
        private Color workHourColorSecond;
        private TimeSpan workHourEnd;

        /// <summary>
        /// Raised after HoursResolution changes, before the scroll bars are rebuilt and the view is
        /// resynchronised.
        /// </summary>
        [Category("Property Changed")]
        [Description("An event raized after the HoursResolution property change")]
        public event EventHandler HoursResolutionChanged
        {
            // The add and remove accessors are synchronized on the instance, so concurrent
            // subscriptions cannot lose a delegate during the read-combine-write sequence.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.hoursResolutionChanged = (EventHandler) Delegate.Combine(this.hoursResolutionChanged, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.hoursResolutionChanged = (EventHandler) Delegate.Remove(this.hoursResolutionChanged, value);
            }
        }

        /// <summary>
        /// Sets appearance defaults, the 8:00 to 16:00 work day and half-hour resolution, and an
        /// empty selection. It then creates only the scroll bars requested by isHScroll and
        /// isVScroll and hooks their Scroll events to the derived handlers.
        /// </summary>
        internal BaseCalendar(RootCalendar root, bool isHScroll, bool isVScroll) : base(root)
        {
            this.scrollBars = ScrollBars.Both;
            this.workHourColor = Color.LemonChiffon;
            // The second work colour starts as the darkened primary colour. The WorkHourColor
            // setter, ResetWorkHourColorSecond and ShouldSerializeWorkHourColorSecond all rely on
            // this derived relation.
            this.workHourColorSecond = CalendarTools.Dark(Color.LemonChiffon);
            this.freeHourColor = Color.DarkKhaki;
            this.lineColor = SystemColors.ControlDark;
            this.selectedColor = SystemColors.Highlight;
            this.selectedAppointmentColor = SystemColors.HighlightText;
            this.todayMarkerColor = Color.DarkOrange;
            this.hoursResolution = HoursResolutions.Half;
            this.freeDay = FreeDays.Weekend;
            this.todayMarkerVisible = true;
            this.workHourBegin = defaultHourBegin;
            this.workHourEnd = defaultHourEnd;
            this.weekFormat = "{0}";
            // DateTime.MinValue in both bounds means nothing has been selected yet.
            this.selectedDateBegin = DateTime.MinValue;
            this.selectedDateEnd = DateTime.MinValue;
            this.growEnd = true;
            this.noFittedAps = new Hashtable();
            this.tipBox = new TipBox();
            // Opaque, AllPaintingInWmPaint, OptimizedDoubleBuffer and UserPaint together make the
            // control paint itself completely in OnPaint without a separate background pass.
            // ResizeRedraw repaints on every resize, and Selectable lets the control take focus so
            // the keyboard navigation works.
            base.SetStyle(ControlStyles.Opaque, true);
            base.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            base.SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
            base.SetStyle(ControlStyles.UserPaint, true);
            base.SetStyle(ControlStyles.ResizeRedraw, true);
            base.SetStyle(ControlStyles.Selectable, true);
            base.SetStyle(ControlStyles.UserMouse, true);
            // Each bar is added to Controls only when requested. Its bounds are set later by
            // resizeScrollbars, once the control is visible.
            if (isVScroll)
            {
                this.vScroll = new VScrollBar();
                this.vScroll.Scroll += new ScrollEventHandler(this.vScroll_Scroll);
                base.Controls.Add(this.vScroll);
            }
            if (isHScroll)
            {
                this.hScroll = new HScrollBar();
                this.hScroll.Scroll += new ScrollEventHandler(this.HScroll_Scroll);
                base.Controls.Add(this.hScroll);
            }
        }

        /// <summary>
        /// Lets derived views call the base painting only on screen. During Print the base OnPaint
        /// is skipped, so only the view's own drawing reaches the print graphics.
        /// </summary>
        internal void baseOnPaint(PaintEventArgs pe)
        {
            if (!this.IsPrinting)
            {
                base.OnPaint(pe);
            }
        }

        /// <summary>
        /// Decides whether an appointment may stay where a drag or resize put it. It returns false
        /// when the resource index is invalid (index 0 counts as valid when there are no
        /// resources), when that resource has ForceEmpty set, or when overlap is disallowed and any
        /// member of the appointment's linked chain intersects another appointment. Intersection is
        /// half-open, so 9:00-10:00 next to 10:00-11:00 is allowed.
        /// </summary>
        public bool CheckValidDrop(Appointment ap)
        {
            if (!this.isValidResource(ap.ResourceIndex, true))
            {
                return false;
            }
            // The ForceEmpty check needs resources, because with none the index 0 accepted above
            // does not address any Resources entry.
            if ((base.Resources.Count != 0) && base.Resources[ap.ResourceIndex].ForceEmpty)
            {
                return false;
            }
            if (!this.AllowOverlap)
            {
                foreach (Appointment linked in ap.Linked)
                {
                    foreach (Appointment other in base.Appointments)
                    {
                        // A pair is skipped when it is the same object, or when resources exist
                        // and the two belong to different resources. With no resources every
                        // appointment counts as sharing the single implicit resource.
                        if (((linked == other) || ((base.Resources.Count != 0) && (linked.ResourceIndex != other.ResourceIndex))) || !BaseCalendar.intersected(linked, other))
                        {
                            continue;
                        }
                        return false;
                    }
                }
            }
            return true;
        }

        public bool DrawAppointment(Graphics graphics, Appointment ap)
        {
            return this.DrawAppointment(graphics, ap, DrawAppointmentPart.All);
        }

        public void EnsureSelectionVisible()
        {
            this.EnsureVisible(this.SelectedDateBegin, this.SelectedDateEnd, this.SelectedResource);
        }

        public void EnsureVisible(DateTime date)
        {
            this.EnsureVisible(date, date, this.SelectedResource);
        }

        public void EnsureVisible(int resourceIdx)
        {
            this.EnsureVisible(this.SelectedDateBegin, this.SelectedDateEnd, resourceIdx);
        }

        /// <summary>
        /// Builds the range the derived view needs and lets a parent RootCalendar adjust it.
        /// RequestAppointments is raised only when LastRequest does not already contain that range,
        /// so repeated calls for an unchanged or narrower view raise no new request. The args are
        /// returned in either case.
        /// </summary>
        internal RequestAppointmentsEventArgs forceAppointments()
        {
            RequestAppointmentsEventArgs args = this.CreateRequestAppointmentsArgs();
            RootCalendar parent = this.Parent as RootCalendar;
            if (parent != null)
            {
                parent.CheckRequestParams(args);
            }
            if ((base.LastRequest == null) || !base.LastRequest.Contains(args))
            {
                base.LastRequest = args;
                this.OnRequestAppointments(args);
            }
            return args;
        }

        public Rectangle[] GetAppointmentRectangles(Appointment ap)
        {
            return this.GetAppointmentRectangles(ap, false);
        }

        /// <summary>
        /// By default the horizontal bar spans the full width. Derived views override this to
        /// reserve x1 pixels on the left and x2 on the right, and resizeScrollbars subtracts both.
        /// </summary>
        internal virtual void getHScrollMargin(out int x1, out int x2)
        {
            x2 = 0;
            x1 = 0;
        }

        /// <summary>
        /// The appointment that Tab navigation starts from: the one being edited when edit-in-place
        /// is on (null if none), otherwise the first selected appointment.
        /// </summary>
        private Appointment getSelected()
        {
            if (this.EnableEditInPlace)
            {
                return this.editAppointment;
            }
            return base.Appointments.FirstSelected;
        }

        /// <summary>
        /// Moves the growing edge of the selection by ts. If that would make begin reach or pass
        /// end, the direction flips and both edges widen by the absolute step. Example with growEnd
        /// true, selection 10:00-10:30 and ts -30 min: end becomes 10:00, begin &gt;= end, so begin
        /// becomes 9:30 and end 10:30, and further growth moves the begin.
        /// </summary>
        private void growBy(TimeSpan ts, int resourceIdx)
        {
            DateTime begin = this.SelectedDateBegin;
            DateTime end = this.SelectedDateEnd;
            bool newGrowEnd = this.growEnd;
            if (this.growEnd)
            {
                end += ts;
            }
            else
            {
                begin += ts;
            }
            // The flip keeps the anchor slot selected instead of producing an empty or inverted
            // range.
            if (begin >= end)
            {
                newGrowEnd = !newGrowEnd;
                // ts is made positive so that begin moves back and end moves forward whatever the
                // key direction was.
                if (ts < TimeSpan.Zero)
                {
                    ts = ts.Negate();
                }
                begin -= ts;
                end += ts;
            }
            this.updateSelection(begin, end, resourceIdx, newGrowEnd, true);
        }

        /// <summary>
        /// Moves the growing edge to the slot containing dt, where dt is a slot start and step one
        /// slot. When the edges cross they are swapped so the original anchor slot stays included.
        /// Example with growEnd true, selection 10:00-10:30, step 30 min and dt 9:00: end becomes
        /// 9:30, which is below begin, so the result is 9:00-10:30 and begin now grows.
        /// </summary>
        private void growTo(DateTime dt, TimeSpan step, int resourceIdx)
        {
            DateTime begin = this.SelectedDateBegin;
            DateTime end = this.SelectedDateEnd;
            bool newGrowEnd = this.growEnd;
            if (this.growEnd)
            {
                end = dt + step;
            }
            else
            {
                begin = dt;
            }
            // Inside the swap dt temporarily holds the would-be end. The new end is the old begin
            // plus one step, so the anchor slot stays covered, and the new begin is one step
            // before the would-be end, which is the clicked slot.
            if (begin >= end)
            {
                newGrowEnd = !newGrowEnd;
                dt = end;
                end = begin + step;
                begin = dt - step;
            }
            this.updateSelection(begin, end, resourceIdx, newGrowEnd, true);
        }

        /// <summary>
        /// Returns the first appointment, in collection order, for which any rectangle reported by
        /// the derived view contains the point, or null if none does. With overlapping rectangles
        /// the earlier appointment in the collection wins.
        /// </summary>
        public virtual Appointment HitAppointmentTest(Point pt)
        {
            Rectangle[] rects;
            foreach (Appointment appointment in base.Appointments)
            {
                rects = this.GetAppointmentRectangles(appointment);
                for (int i = 0; i < rects.Length; i++)
                {
                    if (rects[i].Contains(pt))
                    {
                        return appointment;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Overloads that unpack appointment bounds into the four-date form below, reading the
        /// dateStart and dateStop fields directly.
        /// </summary>
        internal static bool intersected(Appointment ap1, Appointment ap2)
        {
            return BaseCalendar.intersected(ap1.dateStart, ap1.dateStop, ap2.dateStart, ap2.dateStop);
        }

        internal static bool intersected(DateTime afrom, DateTime ato, Appointment ap)
        {
            return BaseCalendar.intersected(afrom, ato, ap.dateStart, ap.dateStop);
        }

        /// <summary>
        /// Half-open intersection test: ranges that only touch, such as a ending at 10:00 and b
        /// starting at 10:00, do not intersect. Empty ranges never intersect anything.
        /// </summary>
        internal static bool intersected(DateTime afrom, DateTime ato, DateTime bfrom, DateTime bto)
        {
            return ((afrom < bto) && (bfrom < ato));
        }

        internal override void InvalidateControl()
        {
            base.Invalidate();
        }

        /// <summary>
        /// Raises MergeAppointments first so handlers may cancel. Then, if the second appointment
        /// is still in the collection, it stretches the first appointment over it, removes the
        /// second and raises AppointmentChanged for both. The first appointment takes the second's
        /// DateEnd when the second starts exactly where the first stops, otherwise it takes the
        /// second's DateBegin.
        /// </summary>
        internal void InvokeMergeAppointments(MergeAppointmentsEventArgs args)
        {
            this.OnMergeAppointments(args);
            int index = base.Appointments.IndexOf(args.SecondAppointment);
            if (!args.Cancel && (index >= 0))
            {
                // The predecessor of the removed item is looked up before Remove. Items before
                // index do not shift, so index - 1 still addresses the same object afterwards, and
                // its LinkWithNext flag is written back so it stays linked to whatever now follows
                // it.
                bool previousLinked = (index > 0) && base.Appointments[index - 1].LinkWithNext;
                if (args.Appointment.dateStop == args.SecondAppointment.dateStart)
                {
                    args.Appointment.DateEnd = args.SecondAppointment.DateEnd;
                }
                else
                {
                    args.Appointment.DateBegin = args.SecondAppointment.DateBegin;
                }
                base.Appointments.Remove(args.SecondAppointment);
                if (previousLinked)
                {
                    base.Appointments[index - 1].LinkWithNext = true;
                }
                // Both events carry the Merge reason. The second one reports an appointment that
                // is no longer in the collection.
                this.OnAppointmentChanged(new AppointmentEventArgs(args.Appointment, AppointmentChangeReason.Merge));
                this.OnAppointmentChanged(new AppointmentEventArgs(args.SecondAppointment, AppointmentChangeReason.Merge));
            }
        }

        /// <summary>
        /// Gives handlers the first chance to paint an appointment. If a handler sets UserPaint,
        /// its TextFitted value is trusted. Otherwise the default DrawAppointment result decides
        /// it, and appointments whose text was cut are recorded for ToolTipMode.Text.
        /// </summary>
        internal void InvokePaintAppointment(PaintAppointmentEventArgs args)
        {
            this.OnPaintAppointment(args);
            if (!args.UserPaint)
            {
                args.TextFitted = this.DrawAppointment(args.Graphics, args.Appointment);
            }
            if (!args.TextFitted)
            {
                this.noFittedAps[args.Appointment] = args.Appointment;
            }
        }

        /// <summary>
        /// Splits one appointment into two linked parts at SplitTime unless a handler sets Handled.
        /// The original keeps its begin and gets the new end plus LinkWithNext. A clone begins at
        /// SplitTime, keeps the original end, and is inserted directly after the original so linked
        /// parts stay adjacent in the collection.
        /// </summary>
        internal void InvokeSplitAppointment(SplitAppointmentEventArgs args)
        {
            // Split mode lasts for a single split: it is turned off before the event, even when a
            // handler takes over.
            this.SplitMode = false;
            this.OnSplitAppointment(args);
            if (!args.Handled)
            {
                // The split time must lie strictly inside the appointment. Equal to the start or
                // to the stop throws, because one part would be empty.
                if ((args.Appointment.dateStart >= args.SplitTime) || (args.SplitTime >= args.Appointment.dateStop))
                {
                    throw new InvalidOperationException("Invalid split time");
                }
                DateTime splitTime = args.SplitTime;
                // For all-day appointments the first part's DateEnd is set one day before the
                // split date. Example: splitting an appointment with DateBegin day 1 and DateEnd
                // day 5 at day 3 gives DateEnd day 2 for the first part and DateBegin day 3 for
                // the second.
                if (args.Appointment.AllDay)
                {
                    splitTime = splitTime.AddDays(-1.0);
                }
                // The clone is taken before the original is shortened, so it still carries the
                // full original end.
                Appointment item = args.Appointment.Clone();
                args.Appointment.DateEnd = splitTime;
                args.Appointment.LinkWithNext = true;
                item.DateBegin = args.SplitTime;
                base.Appointments.Insert(base.Appointments.IndexOf(args.Appointment) + 1, item);
                // The mouse-down that caused the split continues by dragging this second part,
                // which OnMouseDown reads back from DragAppointment.
                args.DragAppointment = item;
                this.OnAppointmentChanged(new AppointmentEventArgs(args.Appointment, AppointmentChangeReason.Split));
                this.OnAppointmentChanged(new AppointmentEventArgs(item, AppointmentChangeReason.Split));
            }
        }

        /// <summary>
        /// Plain and Shift arrow keys are declared input keys so they reach OnKeyDown and
        /// processKey instead of being used for focus navigation between controls.
        /// </summary>
        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData)
            {
                case Keys.Left:
                case Keys.Up:
                case Keys.Right:
                case Keys.Down:
                case (Keys.Shift | Keys.Left):
                case (Keys.Shift | Keys.Up):
                case (Keys.Shift | Keys.Right):
                case (Keys.Shift | Keys.Down):
                {
                    return true;
                }
            }
            return base.IsInputKey(keyData);
        }

        /// <summary>
        /// With zeroValid and an empty resource list only index 0 is accepted. Otherwise an index
        /// must fall in 0 to Count-1, so with zero resources and zeroValid false no index is valid.
        /// </summary>
        internal bool isValidResource(int resourceIdx, bool zeroValid)
        {
            // This branch covers both a non-empty resource list and callers that pass zeroValid
            // false, such as the SelectedResource setter.
            if (!zeroValid || (base.Resources.Count != 0))
            {
                return ((resourceIdx >= 0) && (resourceIdx < base.Resources.Count));
            }
            return (resourceIdx == 0);
        }

        /// <summary>
        /// Looks for another appointment on the same resource that touches ap1 exactly: one ending
        /// where ap1 starts when before is true, otherwise one starting where ap1 stops. It builds
        /// merge args for the match and hands them to InvokeMergeAppointments.
        /// </summary>
        private void merge(Appointment ap1, bool before)
        {
            Appointment[] linked = ap1.Linked;
            MergeAppointmentsEventArgs args = null;
            foreach (Appointment other in base.Appointments)
            {
                // Only exact equality of the boundary times counts. A gap of any size, even one
                // second, means no merge.
                if (((ap1.ResourceIndex == other.ResourceIndex) && (ap1 != other)) && (before ? (ap1.dateStart == other.dateStop) : (ap1.dateStop == other.dateStart)))
                {
                    // The third argument is true when the touching appointment is not part of
                    // ap1's linked chain.
                    args = new MergeAppointmentsEventArgs(ap1, other, Array.IndexOf<Appointment>(linked, other) < 0);
                    if (!args.Cancel)
                    {
                        break;
                    }
                }
            }
            // When no touching appointment exists, args stays null and no merge event is raised.
            if (args != null)
            {
                this.InvokeMergeAppointments(args);
            }
        }

        /// <summary>
        /// Collapses the selection to a single slot of length step just beyond the edge in the
        /// direction of ts. Example with step 30 min and selection 10:00-11:00: ts +30 min gives
        /// 11:00-11:30, and ts -30 min gives 9:30-10:00. Growth direction is reset to the end.
        /// </summary>
        private void moveBy(TimeSpan ts, TimeSpan step, int resourceIdx)
        {
            // For forward moves the new slot is measured from the selection end, for backward
            // moves from the selection begin, so a multi-slot selection is always left, never
            // re-entered.
            DateTime begin = (ts > TimeSpan.Zero) ? (this.SelectedDateEnd + ts) - step : (this.SelectedDateBegin + ts);
            this.updateSelection(begin, begin + step, resourceIdx, true, true);
        }

        /// <summary>
        /// Entry point for derived views: with grow (Shift held, or mouse drag) the selection is
        /// extended to the slot at dt, otherwise it jumps to that slot.
        /// </summary>
        internal void moveCursor(bool grow, DateTime dt, TimeSpan cursor, int resourceIdx)
        {
            if (grow)
            {
                this.growTo(dt, cursor, resourceIdx);
            }
            else
            {
                this.moveTo(dt, cursor, resourceIdx);
            }
        }

        /// <summary>
        /// Relative form used for arrow keys: grow extends by ts, otherwise the selection moves by
        /// ts and collapses to one cursor-sized slot.
        /// </summary>
        internal void moveCursor(bool grow, TimeSpan ts, TimeSpan cursor, int resourceIdx)
        {
            if (grow)
            {
                this.growBy(ts, resourceIdx);
            }
            else
            {
                this.moveBy(ts, cursor, resourceIdx);
            }
        }

        /// <summary>
        /// Selects exactly the slot starting at dt and resets growth to the end edge.
        /// </summary>
        private void moveTo(DateTime dt, TimeSpan step, int resourceIdx)
        {
            this.updateSelection(dt, dt + step, resourceIdx, true, true);
        }

        /// <summary>
        /// Once the handle exists, the scroll bars are laid out and their ranges initialised
        /// through initScrollBars.
        /// </summary>
        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            this.resizeScrollbars(true);
        }

        /// <summary>
        /// The handler finishes the gesture and is then dropped, so later mouse events are not
        /// forwarded to a completed drag.
        /// </summary>
        protected override void OnDragDrop(DragEventArgs drgevent)
        {
            base.OnDragDrop(drgevent);
            if (this.mouseHandler != null)
            {
                this.mouseHandler.DragDrop(this, drgevent);
                this.mouseHandler = null;
            }
        }

        /// <summary>
        /// Picks the handler for an incoming drag from the data object in this order: a resize
        /// handler, a move handler packaged by OnMouseDown, or a bare Appointment from another
        /// source. A bare appointment gets a fresh move handler with zero grab offset and outer
        /// set, which forces the copy effect. If none of these is present, mouseHandler stays null
        /// and the drag is ignored.
        /// </summary>
        protected override void OnDragEnter(DragEventArgs drgevent)
        {
            base.OnDragEnter(drgevent);
            // The resize handler is passed directly as the drag data by DoDragDrop in OnMouseDown,
            // so the same object comes back here.
            this.mouseHandler = drgevent.Data.GetData(typeof(BaseCalendar.GrowAppointmentHandler)) as BaseCalendar.MouseHandler;
            if (this.mouseHandler == null)
            {
                this.mouseHandler = drgevent.Data.GetData(typeof(BaseCalendar.DragDropHandler)) as BaseCalendar.DragDropHandler;
                if (this.mouseHandler == null)
                {
                    Appointment ap = drgevent.Data.GetData(typeof(Appointment)) as Appointment;
                    if (ap != null)
                    {
                        this.mouseHandler = new BaseCalendar.DragDropHandler(ap, TimeSpan.Zero, true);
                    }
                }
            }
        }

        /// <summary>
        /// The handler undoes its preview, removing copy clones and restoring the original
        /// position, before it is discarded.
        /// </summary>
        protected override void OnDragLeave(EventArgs e)
        {
            base.OnDragLeave(e);
            if (this.mouseHandler != null)
            {
                this.mouseHandler.DragLeave(this);
                this.mouseHandler = null;
            }
        }

        /// <summary>
        /// Drag coordinates arrive in screen space and are converted to client space before they
        /// reach the handler.
        /// </summary>
        protected override void OnDragOver(DragEventArgs drgevent)
        {
            base.OnDragOver(drgevent);
            if (this.mouseHandler != null)
            {
                this.mouseHandler.DragOver(this, base.PointToClient(new Point(drgevent.X, drgevent.Y)), drgevent);
            }
        }

        /// <summary>
        /// Only handlers can change the cursor during a drag. Without a handler the default drag
        /// cursors stay in use.
        /// </summary>
        protected override void OnGiveFeedback(GiveFeedbackEventArgs gfbevent)
        {
            base.OnGiveFeedback(gfbevent);
            if (this.mouseHandler != null)
            {
                this.mouseHandler.GiveFeedback(this, gfbevent);
            }
        }

        /// <summary>
        /// Standard raise pattern: a null check, then invocation with this control as sender.
        /// </summary>
        protected virtual void OnHoursResolutionChanged(EventArgs args)
        {
            if (this.hoursResolutionChanged != null)
            {
                this.hoursResolutionChanged(this, args);
            }
        }

        /// <summary>
        /// checkSelected first lets the derived view normalise the selection. When processKey
        /// reports the key as handled, the selection is scrolled into view and the key marked
        /// handled, before the base raises KeyDown to subscribers.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            this.checkSelected();
            if (this.processKey(e))
            {
                this.EnsureSelectionVisible();
                e.Handled = true;
            }
            base.OnKeyDown(e);
        }

        /// <summary>
        /// Starts every left-button gesture. A press does nothing if a running in-place edit cannot
        /// be committed. On empty space it moves or, with Shift, grows the time selection. On an
        /// appointment it updates appointment selection and prepares a drag, a resize or a split. A
        /// double-click additionally raises Default.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            // Any handler left over from an earlier gesture is discarded so it cannot receive
            // events meant for this one.
            this.mouseHandler = null;
            Point pt = new Point(e.X, e.Y);
            // stopEdit(false) commits a running edit and returns false only if an Edited handler
            // asks to continue editing, in which case the press is ignored.
            if ((e.Button == MouseButtons.Left) && this.stopEdit(false))
            {
                Appointment ap = this.HitAppointmentTest(pt);
                if (ap == null)
                {
                    // The derived view may normalise the selection before mouseClick turns the
                    // point into a new selection.
                    this.checkSelected();
                    this.mouseClick(e, (Control.ModifierKeys & Keys.Shift) != Keys.None);
                    if (e.Clicks > 1)
                    {
                        this.OnDefault(EventArgs.Empty);
                    }
                }
                else
                {
                    // Only a press on the content region makes the appointment a candidate for
                    // in-place editing. Presses on the marker or margins clear the candidate.
                    AppRegion region = this.HitAppointmentRegion(ap, pt);
                    if (region == AppRegion.Content)
                    {
                        this.canEip = ap;
                    }
                    else
                    {
                        this.canEip = null;
                    }
                    // Without Shift or Ctrl the pressed appointment becomes the only selected one.
                    // With either modifier held, its selection is toggled.
                    if ((Control.ModifierKeys & (Keys.Shift | Keys.Control)) == Keys.None)
                    {
                        base.Appointments.UnselectAll();
                        ap.Selected = true;
                    }
                    else
                    {
                        ap.Selected = !ap.Selected;
                    }
                    // Collapsing the time selection to zero length leaves the appointment
                    // selection as the only visible selection.
                    this.SelectedDateEnd = this.SelectedDateBegin;
                    switch (region)
                    {
                        case AppRegion.Content:
                        case AppRegion.Marker:
                        {
                            DateTime dt = this.HitDateTimeTest(pt);
                            // A split happens only in split mode and only when the pressed time
                            // lies strictly inside the appointment. All-day appointments split at
                            // midnight of the pressed date.
                            if (this.SplitMode && ((ap.dateStart < dt) && (dt < ap.dateStop)))
                            {
                                DateTime splitTime = ap.AllDay ? dt.Date : dt;
                                SplitAppointmentEventArgs args = new SplitAppointmentEventArgs(ap, splitTime);
                                this.InvokeSplitAppointment(args);
                                ap = args.DragAppointment;
                            }
                            // After a split this is the new second part. A split handler that sets
                            // Handled may leave it null, and then no drag is prepared.
                            if (ap != null)
                            {
                                // The data object carries two formats: the move handler, which
                                // records the grab offset between the pressed time and the
                                // appointment start, for calendars of this kind, and the
                                // appointment itself for other drop targets.
                                DataObject data = new DataObject();
                                data.SetData(new BaseCalendar.DragDropHandler(ap, dt - ap.dateStart, false));
                                data.SetData(ap);
                                // The drag does not start yet. DelayDragHandler begins it only
                                // after the mouse moves a few pixels, so a plain click can still
                                // select or start editing.
                                this.mouseHandler = new BaseCalendar.DelayDragHandler(this, e, data);
                            }
                            break;
                        }
                        // Margin presses start a resize drag at once. DoDragDrop does not return
                        // until the drag is dropped or cancelled, and the handler doubles as the
                        // drag data.
                        case AppRegion.BeginMargin:
                        {
                            this.mouseHandler = new BaseCalendar.GrowAppointmentHandler(this, ap, true);
                            this.DoDragDrop(this.mouseHandler, DragDropEffects.All);
                            break;
                        }
                        case AppRegion.EndMargin:
                        {
                            this.mouseHandler = new BaseCalendar.GrowAppointmentHandler(this, ap, false);
                            this.DoDragDrop(this.mouseHandler, DragDropEffects.All);
                            break;
                        }
                    }
                    // On a double-click the prepared gesture is dropped, so no delayed drag or
                    // edit follows, and Default is raised instead.
                    if (e.Clicks > 1)
                    {
                        this.mouseHandler = null;
                        this.OnDefault(EventArgs.Empty);
                    }
                }
            }
        }

        /// <summary>
        /// Forwards mouse moves to an active gesture handler. Otherwise it handles hover: it
        /// chooses the cursor from the region under the pointer and shows the tooltip for the
        /// hovered appointment.
        /// </summary>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            // A handler owns every move until it is cleared, including moves before its drag has
            // actually started.
            if (this.mouseHandler != null)
            {
                this.mouseHandler.MouseMove(this, e);
            }
            else
            {
                Point pt = new Point(e.X, e.Y);
                Appointment ap = this.HitAppointmentTest(pt);
                if (ap == null)
                {
                    base.Cursor = Cursors.Default;
                    // Moving with the left button held over empty space extends the time
                    // selection, in the same way as a Shift-click.
                    if (e.Button == MouseButtons.Left)
                    {
                        this.checkSelected();
                        this.mouseClick(e, true);
                    }
                    // The parameterless call is made whenever the pointer is over empty space.
                    this.tipBox.MouseMove();
                }
                else
                {
                    // Marker shows the move cursor, the margins use the derived view's resize
                    // cursor, and the body shows a cross while split mode is on.
                    switch (this.HitAppointmentRegion(ap, pt))
                    {
                        case AppRegion.Marker:
                        {
                            base.Cursor = Cursors.SizeAll;
                            break;
                        }
                        case AppRegion.BeginMargin:
                        case AppRegion.EndMargin:
                        {
                            base.Cursor = this.getCursorAppearance(pt, ap);
                            break;
                        }
                        default:
                        {
                            if (!this.SplitMode)
                            {
                                base.Cursor = Cursors.Default;
                                break;
                            }
                            base.Cursor = Cursors.Cross;
                            break;
                        }
                    }
                    // The tooltip is refreshed on every move over an appointment, whatever its
                    // region.
                    this.setToolTip(ap);
                }
            }
        }

        /// <summary>
        /// Releasing the button lets a pending DelayDragHandler start in-place editing. The handler
        /// is not cleared here.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (this.mouseHandler != null)
            {
                this.mouseHandler.MouseUp(this, e);
            }
        }

        /// <summary>
        /// Scrolls the vertical bar by the system wheel setting. One notch is 120 delta units, so a
        /// notch toward the user with 3 scroll lines gives lines = 3 and moves Value by 3 ×
        /// SmallChange, clamped to the bar's range.
        /// </summary>
        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (this.vScroll != null)
            {
                // The sign is inverted because a positive delta (wheel away from the user) should
                // scroll toward smaller values, which means up.
                int lines = (-e.Delta * SystemInformation.MouseWheelScrollLines) / 120;
                int value = this.vScroll.Value + (lines * this.vScroll.SmallChange);
                value = Math.Max(value, this.vScroll.Minimum);
                // The upper clamp is Maximum - LargeChange + SmallChange.
                value = Math.Min(value, (this.vScroll.Maximum - this.vScroll.LargeChange) + this.vScroll.SmallChange);
                this.vScroll.Value = value;
                // Assigning Value from code does not raise the bar's Scroll event, so the derived
                // scroll handler is called directly to move the view.
                this.vScroll_Scroll(this, new ScrollEventArgs(ScrollEventType.ThumbPosition, value));
            }
        }

        /// <summary>
        /// A drag is cancelled by Escape or by holding the left and right buttons together. Any
        /// other state keeps the base decision.
        /// </summary>
        protected override void OnQueryContinueDrag(QueryContinueDragEventArgs qcdevent)
        {
            base.OnQueryContinueDrag(qcdevent);
            // Control.MouseButtons is the live button state, not a value from the event args.
            if (qcdevent.EscapePressed || (((Control.MouseButtons & MouseButtons.Left) != MouseButtons.None) && ((Control.MouseButtons & MouseButtons.Right) != MouseButtons.None)))
            {
                qcdevent.Action = DragAction.Cancel;
            }
        }

        /// <summary>
        /// After a resize the scroll bars are moved without re-initialising their ranges, a running
        /// edit is ended, and the view is resynchronised. All of this is skipped before the handle
        /// exists.
        /// </summary>
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            if (base.IsHandleCreated)
            {
                this.resizeScrollbars(false);
                // If the edit cannot be committed, stopEdit(true) ends it without copying the text
                // back.
                if (!this.stopEdit(false))
                {
                    this.stopEdit(true);
                }
                // Resync(true) recomputes the layout for the new size.
                this.Resync(true);
            }
        }

        /// <summary>
        /// Focus cannot leave the control while an in-place edit refuses to commit: cancelling
        /// validation keeps it here.
        /// </summary>
        protected override void OnValidating(CancelEventArgs e)
        {
            if (!this.stopEdit(false))
            {
                e.Cancel = true;
            }
            else
            {
                base.OnValidating(e);
            }
        }

        /// <summary>
        /// Work is done only when the control becomes visible. resizeScrollbars returns early while
        /// hidden, so the scroll bars must be laid out and initialised here.
        /// </summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            if (base.Visible)
            {
                // Date bounds are refreshed before scroll ranges are built, because the scroll
                // bars depend on them.
                this.OnMinMaxChange();
                this.resizeScrollbars(true);
                this.Resync(true);
            }
        }

        /// <summary>
        /// Silently skips indexes outside the image list. On screen it uses ImageList.Draw, while
        /// during printing it fetches the image and draws it through the print Graphics.
        /// </summary>
        internal void PaintImage(Graphics g, Point pt, int idx)
        {
            if ((idx >= 0) && (idx < base.ImageList.Images.Count))
            {
                if (this.IsPrinting)
                {
                    Image image = base.ImageList.Images[idx];
                    g.DrawImage(image, pt);
                }
                else
                {
                    base.ImageList.Draw(g, pt, idx);
                }
            }
        }

        /// <summary>
        /// Convenience overloads for a single image: a negative index becomes a null array, meaning
        /// no image. Tooltip checking is off and the result is discarded.
        /// </summary>
        internal void PaintImageText(Graphics graphics, Rectangle textRt, int imageIndex, ImageHAlign align, string text, ContentAlignment textAlign, Font font, Brush textBrush)
        {
            this.PaintImageText(graphics, textRt, (imageIndex >= 0) ? new int[] { imageIndex } : null, align, text, textAlign, font, textBrush, false);
        }

        internal void PaintImageText(Graphics graphics, Rectangle rt, int imageIndex, ImageTextAlign align, string text, ContentAlignment textAlign, Font font, Brush textBrush)
        {
            this.PaintImageText(graphics, rt, (imageIndex >= 0) ? new int[] { imageIndex } : null, align, text, textAlign, font, textBrush, false);
        }

        /// <summary>
        /// Places images along the text rectangle according to align and shrinks the text area for
        /// each image, then draws the text on one line, trimmed with an ellipsis. It returns false
        /// when no width is left for text, or, with checkTooltip, when not all characters fit. That
        /// false result is how callers learn the text was cut.
        /// </summary>
        internal bool PaintImageText(Graphics graphics, Rectangle textRt, int[] imageIndexies, ImageHAlign align, string text, ContentAlignment textAlign, Font font, Brush textBrush, bool checkTooltip)
        {
            if ((this.ImageList != null) && ((imageIndexies != null) && (imageIndexies.Length > 0)))
            {
                int x;
                // Width and height come from ImageList.ImageSize, so every image is treated as the
                // same size.
                int width = this.ImageList.ImageSize.Width;
                // y starts vertically centred in the rectangle. Only the Below and Center cases
                // change it.
                int y = textRt.Top + ((textRt.Height - this.ImageList.ImageSize.Height) / 2);
                for (int i = 0; i < imageIndexies.Length; i++)
                {
                    int index = imageIndexies[i];
                    if ((textRt.Width - width) < requiredWidth)
                    {
                        break;
                    }
                    // Left: images run left to right and the text starts after them. Example: a
                    // rectangle at x 0, width 100, with two 16-pixel images puts images at 0 and
                    // 16 and text at x 32, width 68. Right: images run right to left from the
                    // right edge. Below and Center: images are centred horizontally and stacked
                    // vertically.
                    switch (align)
                    {
                        case ImageHAlign.Left:
                        {
                            x = textRt.Left;
                            textRt.X += width;
                            textRt.Width -= width;
                            break;
                        }
                        case ImageHAlign.Right:
                        {
                            textRt.Width -= width;
                            x = textRt.Right;
                            break;
                        }
                        // Each image goes at the new bottom of the shrinking text rectangle, so
                        // successive images stack upward from the bottom edge.
                        case ImageHAlign.Below:
                        {
                            x = textRt.Left + ((textRt.Width - width) / 2);
                            textRt.Height -= this.ImageList.ImageSize.Height;
                            y = textRt.Bottom;
                            break;
                        }
                        // Each image goes at the current top and the text moves down by one image
                        // height, so images stack downward from the top.
                        case ImageHAlign.Center:
                        {
                            x = textRt.Left + ((textRt.Width - width) / 2);
                            y = textRt.Top;
                            textRt.Y += this.ImageList.ImageSize.Height;
                            textRt.Height -= this.ImageList.ImageSize.Height;
                            break;
                        }
                        default:
                        {
                            throw new InvalidOperationException();
                        }
                    }
                    this.PaintImage(graphics, new Point(x, y), index);
                }
            }
            // Images can consume all width. Nothing is drawn then and the text counts as not
            // fitted.
            if (textRt.Width <= 0)
            {
                return false;
            }
            // Null and empty text draw nothing but still count as fitted.
            if ((text != null) && (text != ""))
            {
                using (StringFormat format = new StringFormat(StringFormatFlags.DisplayFormatControl | StringFormatFlags.NoWrap))
                {
                    CalendarTools.SetAlignment(format, textAlign);
                    // NoWrap with EllipsisCharacter keeps the text on one line and ends it in
                    // "..." when it is too long.
                    format.Trimming = StringTrimming.EllipsisCharacter;
                    if (font == null)
                    {
                        font = this.Font;
                    }
                    graphics.DrawString(text, font, textBrush, textRt, format);
                    if (checkTooltip)
                    {
                        int charactersFitted;
                        int linesFilled;
                        // Measuring with the same size and format reports how many characters were
                        // laid out. Fewer than the text length means the visible text was cut.
                        graphics.MeasureString(text, font, textRt.Size, format, out charactersFitted, out linesFilled);
                        if (charactersFitted < text.Length)
                        {
                            return false;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Grid-style variant. Images form one row (Top, Bottom, HorizontalCenterAndTop) or one
        /// column (Left, Right) starting at location, while the text rectangle gives up only one
        /// image height or width. The text wraps without an ellipsis, and the return value follows
        /// the same rules as the overload above.
        /// </summary>
        internal bool PaintImageText(Graphics graphics, Rectangle rt, int[] imageIndexies, ImageTextAlign align, string text, ContentAlignment textAlign, Font font, Brush textBrush, bool checkTooltip)
        {
            if ((this.ImageList != null) && ((imageIndexies != null) && (imageIndexies.Length > 0)))
            {
                int width = this.ImageList.ImageSize.Width;
                int height = this.ImageList.ImageSize.Height;
                int right = rt.Right;
                int bottom = rt.Bottom;
                Point location = rt.Location;
                Size size = new Size(width, 0);
                // For Left and Right the step becomes vertical, so images stack downward in a
                // column beside the text. For the row layouts the step stays one image width to
                // the right.
                switch (align)
                {
                    case ImageTextAlign.Top:
                    {
                        rt.Y += height;
                        rt.Height -= height;
                        break;
                    }
                    case ImageTextAlign.Left:
                    {
                        size = new Size(0, height);
                        rt.X += width;
                        rt.Width -= width;
                        break;
                    }
                    case ImageTextAlign.Right:
                    {
                        size = new Size(0, height);
                        rt.Width -= width;
                        location = new Point(rt.Right, rt.Top);
                        break;
                    }
                    case ImageTextAlign.Bottom:
                    {
                        rt.Height -= height;
                        location = new Point(rt.Left, rt.Bottom);
                        break;
                    }
                    // The row is centred: with width 100 and three 16-pixel images, location.X
                    // moves right by (100 - 48) / 2 = 26. Math.Max keeps it at the left edge when
                    // the row is wider than the rectangle.
                    case ImageTextAlign.HorizontalCenterAndTop:
                    {
                        location.X += Math.Max(0, (rt.Width - (width * imageIndexies.Length)) / 2);
                        rt.Y += height;
                        rt.Height -= height;
                        break;
                    }
                }
                // Images stop at the first one that would cross the original right or bottom edge,
                // so overflow is cut rather than clipped.
                foreach (int index in imageIndexies)
                {
                    // right and bottom were captured before the rectangle was shrunk, so images
                    // may use the space given up by the text.
                    if (((location.X + width) > right) || ((location.Y + height) > bottom))
                    {
                        break;
                    }
                    this.PaintImage(graphics, location, index);
                    location += size;
                }
            }
            // A rectangle with no width left means nothing is drawn and the text counts as not
            // fitted.
            if (rt.Width <= 0)
            {
                return false;
            }
            if ((text != null) && (text != ""))
            {
                if (font == null)
                {
                    font = this.Font;
                }
                // Only DisplayFormatControl is set, so long text wraps inside the rectangle
                // instead of being trimmed with an ellipsis.
                using (StringFormat format = new StringFormat(StringFormatFlags.DisplayFormatControl))
                {
                    CalendarTools.SetAlignment(format, textAlign);
                    graphics.DrawString(text, font, textBrush, rt, format);
                    if (checkTooltip)
                    {
                        int charactersFitted;
                        int linesFilled;
                        graphics.MeasureString(text, font, rt.Size, format, out charactersFitted, out linesFilled);
                        if (charactersFitted < text.Length)
                        {
                            return false;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// When both bars are shown, the square where they meet in the bottom-right corner is
        /// covered by neither, so it is filled with the back colour. While printing, ScrollBars
        /// reports None and nothing is filled.
        /// </summary>
        internal void paintScrollbarSpace(Graphics g)
        {
            if (this.ScrollBars == ScrollBars.Both)
            {
                using (Brush brush = new SolidBrush(this.BackColor))
                {
                    g.FillRectangle(brush, (this.InternalWidth - SystemInformation.VerticalScrollBarWidth), (this.InternalHeight - SystemInformation.HorizontalScrollBarHeight), SystemInformation.VerticalScrollBarWidth, SystemInformation.HorizontalScrollBarHeight);
                }
            }
        }

        /// <summary>
        /// Renders the whole view into rect of an external Graphics, such as a printer page. The
        /// clip is narrowed to rect and the origin moved to its corner, so the view's normal
        /// painting at (0,0) lands inside rect. printInfo makes the layout use rect's size. The
        /// finally block restores the screen layout and the caller's transform and clip even when
        /// painting throws.
        /// </summary>
        public void Print(Graphics graphics, Rectangle rect)
        {
            // The Graphics Transform and Clip getters return copies. These copies are reassigned
            // and disposed in the finally block.
            Matrix transform = graphics.Transform;
            Region clip = graphics.Clip;
            try
            {
                using (Region region = clip.Clone())
                {
                    using (Matrix matrix = transform.Clone())
                    {
                        // The existing clip is kept and intersected, so printing never draws
                        // outside an area the caller had already restricted.
                        region.Intersect(rect);
                        graphics.Clip = region;
                        // The translation is applied to a clone of the current transform, so any
                        // scaling already set on the page graphics is kept.
                        matrix.Translate(rect.X, rect.Y);
                        graphics.Transform = matrix;
                        // printInfo must be set before Resync so the derived layout is computed
                        // for the print size with no scroll bars.
                        this.printInfo = new PrintInfo(rect);
                        this.Resync(true);
                        this.OnPaint(new PaintEventArgs(graphics, rect));
                    }
                }
            }
            finally
            {
                // Clearing printInfo before Resync returns the layout to the control's own size
                // and scroll bars.
                this.printInfo = null;
                this.Resync(true);
                graphics.Transform = transform;
                graphics.Clip = clip;
                transform.Dispose();
                clip.Dispose();
            }
        }

        /// <summary>
        /// While an in-place edit runs, Enter commits and Escape cancels it, and both keys are
        /// consumed. Tab and Shift+Tab move between appointments and are consumed only when a move
        /// happens. Otherwise they reach the base and move focus to another control. Enter without
        /// an edit raises Default and still reaches the base.
        /// </summary>
        protected override bool ProcessDialogKey(Keys keyData)
        {
            // During an edit, keys other than Enter and Escape fall through to the Tab handling
            // below. Tab then commits the edit before moving on.
            if (this.editAppointment != null)
            {
                if (keyData != Keys.Return)
                {
                    if (keyData == Keys.Escape)
                    {
                        this.stopEdit(true);
                        return true;
                    }
                }
                else
                {
                    this.stopEdit(false);
                    return true;
                }
            }
            if (keyData == Keys.Tab)
            {
                if (this.selectNext())
                {
                    return true;
                }
            }
            else if (keyData == Keys.Return)
            {
                this.OnDefault(EventArgs.Empty);
            }
            else if ((keyData == (Keys.Shift | Keys.Tab)) && this.selectPrevious())
            {
                return true;
            }
            return base.ProcessDialogKey(keyData);
        }

        /// <summary>
        /// Returns false by default. Derived views override it to handle keys, returning true when
        /// the key changed the selection.
        /// </summary>
        internal virtual bool processKey(KeyEventArgs e)
        {
            return false;
        }

        /// <summary>
        /// Hook for views that decide from the pointer position whether a dragged appointment
        /// becomes all-day. The base keeps its current value.
        /// </summary>
        internal virtual bool recalcAllDayOnDrag(Point pt, Appointment ap)
        {
            return ap.AllDay;
        }

        /// <summary>
        /// Hook that lets views adjust the drag point, for example snapping it, and veto the drop
        /// position by returning false. The base accepts the point unchanged.
        /// </summary>
        internal virtual bool recalcPointOnDrag(ref Point pt)
        {
            return true;
        }

        /// <summary>
        /// Designer reset: restores the second work colour to the darkened primary, so it follows
        /// WorkHourColor again.
        /// </summary>
        public void ResetWorkHourColorSecond()
        {
            this.WorkHourColorSecond = CalendarTools.Dark(this.workHourColor);
        }

        /// <summary>
        /// Lays out the scroll bars inside InternalWidth and InternalHeight. The horizontal bar
        /// runs along the bottom between the margins reported by getHScrollMargin and stops short
        /// of the vertical bar. The vertical bar runs down the right edge and stops above the
        /// horizontal bar. Nothing happens while the control is hidden.
        /// </summary>
        internal void resizeScrollbars(bool withInit)
        {
            if (!base.Visible)
            {
                return;
            }
            // A width of 0 covers three cases: the bar was not created, the ScrollBars setting
            // excludes it, or printing is active. That one value removes the bar from all later
            // arithmetic.
            int vScrollWidth = ((this.vScroll != null) && !this.IsPrinting) ? this.VerticalScrollBarWidth : 0;
            int hScrollHeight = ((this.hScroll != null) && !this.IsPrinting) ? this.HorizontalScrollBarHeight : 0;
            int x = 0;
            int rightMargin = 0;
            // Example: width 500, vertical bar 17, margins 60 and 0 place the horizontal bar at x
            // 60 with width 500 - 17 - 60 - 0 = 423.
            this.getHScrollMargin(out x, out rightMargin);
            // If the margins leave no positive width, the horizontal bar keeps its old bounds.
            int hScrollWidth = ((this.InternalWidth - vScrollWidth) - x) - rightMargin;
            if ((hScrollHeight > 0) && (hScrollWidth > 0))
            {
                this.hScroll.SetBounds(x, this.InternalHeight - hScrollHeight, hScrollWidth, hScrollHeight);
            }
            if (vScrollWidth > 0)
            {
                this.vScroll.SetBounds(this.InternalWidth - vScrollWidth, 0, vScrollWidth, this.InternalHeight - hScrollHeight);
            }
            // initScrollBars recomputes ranges. OnResize skips it because only the geometry
            // changed.
            if (withInit)
            {
                this.initScrollBars();
            }
        }

        /// <summary>
        /// Snaps a date to the display resolution, rounding down or, with up, rounding up. Week and
        /// TwoWeeks snap to the week start and add 7 or 14 days when rounding up, even if the date
        /// was already on a week start. Other resolutions round the time of day to whole steps of
        /// minsResolution.
        /// </summary>
        internal DateTime round(DateTime dt, bool up)
        {
            switch (this.HoursResolution)
            {
                case HoursResolutions.TwoWeeks:
                {
                    // FirstMonday gives a Monday week start, every other setting, including
                    // LocaleSetting, gives a Sunday start.
                    dt = (this.ShowWeekNumbers == FirstDayOfWeek.FirstMonday) ? CalendarTools.GetMondayDate(dt) : CalendarTools.GetSundayDate(dt);
                    if (up)
                    {
                        dt = dt.AddDays(14.0);
                    }
                    return dt;
                }
                case HoursResolutions.Week:
                {
                    dt = (this.ShowWeekNumbers == FirstDayOfWeek.FirstMonday) ? CalendarTools.GetMondayDate(dt) : CalendarTools.GetSundayDate(dt);
                    if (up)
                    {
                        dt = dt.AddDays(7.0);
                    }
                    return dt;
                }
            }
            // Example with a 30-minute step (1800 s): 10:47 is 38820 s. Rounding down gives 38820
            // / 1800 = 21 steps, which is 10:30. Rounding up gives (38820 + 1799) / 1800 = 22
            // steps, which is 11:00. A time already on a step stays unchanged either way.
            int step = (int) this.minsResolution.TotalSeconds;
            int roundUp = up ? (step - 1) : 0;
            // Sub-second parts are dropped by the int cast, and the result is rebuilt from
            // midnight of the same date.
            return dt.Date.AddSeconds(((((int) dt.TimeOfDay.TotalSeconds) + roundUp) / step) * step);
        }

        /// <summary>
        /// Same whole-step rounding for a duration. The work-hour setters use it, so 8:10 rounds
        /// down to 8:00 at half-hour resolution.
        /// </summary>
        internal TimeSpan round(TimeSpan ts, bool up)
        {
            int step = (int) this.minsResolution.TotalSeconds;
            int roundUp = up ? (step - 1) : 0;
            return TimeSpan.FromSeconds(((((int) ts.TotalSeconds) + roundUp) / step) * step);
        }

        /// <summary>
        /// Compares two appointments as they occupy display slots. Example at 30 minutes:
        /// 10:00-10:10 and 10:20-10:40 round to 10:00-10:30 and 10:00-11:00 and therefore count as
        /// intersecting.
        /// </summary>
        internal bool roundIntersected(Appointment ap1, Appointment ap2)
        {
            return BaseCalendar.intersected(this.round(ap1.dateStart, false), this.round(ap1.dateStop, true), this.round(ap2.dateStart, false), this.round(ap2.dateStop, true));
        }

        /// <summary>
        /// Handles focus arriving by Tab. Forward entry focuses the control itself. Backward entry,
        /// from Shift+Tab on the next control, starts at the appointment getPrevious returns for
        /// null, or focuses the control when there is none. Non-directed selection keeps the base
        /// behaviour.
        /// </summary>
        protected override void Select(bool directed, bool forward)
        {
            if (!directed)
            {
                base.Select(directed, forward);
            }
            else if (forward)
            {
                base.Select();
            }
            else
            {
                // Passing null asks the derived view for a starting appointment instead of one
                // relative to a current appointment.
                Appointment previous = this.getPrevious(null);
                if (previous != null)
                {
                    this.selectAppointment(previous);
                }
                else
                {
                    base.Select();
                }
            }
        }

        /// <summary>
        /// With edit-in-place on, the appointment's Edit method is called. Otherwise the control
        /// takes focus and the appointment becomes the only selected one.
        /// </summary>
        private void selectAppointment(Appointment ap)
        {
            if (this.EnableEditInPlace)
            {
                ap.Edit();
            }
            else
            {
                base.Select();
                base.Appointments.UnselectAll();
                ap.Selected = true;
            }
        }

        /// <summary>
        /// Tab step. With no current appointment it starts from getNext(null). Otherwise it first
        /// commits any edit and returns true without moving if that is refused. It returns false at
        /// the end of the sequence so Tab can leave the control.
        /// </summary>
        private bool selectNext()
        {
            Appointment ap = this.getSelected();
            // The null check comes first, so stopEdit is only tried when there is something to
            // move away from.
            if ((ap == null) || this.stopEdit(false))
            {
                ap = this.getNext(ap);
                if (ap == null)
                {
                    // False here lets ProcessDialogKey pass Tab to the base, which moves focus to
                    // the next control.
                    return false;
                }
                this.selectAppointment(ap);
            }
            return true;
        }

        /// <summary>
        /// Shift+Tab step. With no current appointment it returns false so focus leaves the
        /// control. Moving back from the first appointment focuses the calendar body instead of
        /// leaving, and a refused edit keeps everything in place while still consuming the key.
        /// </summary>
        private bool selectPrevious()
        {
            Appointment ap = this.getSelected();
            if (ap == null)
            {
                return false;
            }
            if (this.stopEdit(false))
            {
                ap = this.getPrevious(ap);
                if (ap == null)
                {
                    base.Select();
                }
                else
                {
                    this.selectAppointment(ap);
                }
            }
            return true;
        }

        /// <summary>
        /// Builds and shows the hover tip for an appointment. The text is the appointment's
        /// ToolTip, or its Text when ToolTip is empty, and the tip is anchored on the appointment's
        /// text rectangle in screen coordinates. Modes without a case here show that text
        /// unchanged.
        /// </summary>
        private void setToolTip(Appointment ap)
        {
            string text = ap.ToolTip;
            if (text == "")
            {
                text = ap.Text;
            }
            // Hidden shows nothing. Text shows a tip only for an explicit ToolTip or text that did
            // not fit when painted. FromToText puts a date or time range line above the text.
            switch (this.ToolTipMode)
            {
                case ToolTipMode.Hidden:
                {
                    return;
                }
                case ToolTipMode.Text:
                {
                    // noFittedAps is filled by InvokePaintAppointment, so hovering before the
                    // first paint shows no tip for a non-empty Text.
                    if ((ap.ToolTip == "") && !this.noFittedAps.Contains(ap))
                    {
                        return;
                    }
                    break;
                }
                case ToolTipMode.FromToText:
                {
                    // All-day tips show dates only: one short date when DateBegin equals DateEnd,
                    // otherwise "begin...end".
                    if (ap.AllDay)
                    {
                        if (ap.DateBegin != ap.DateEnd)
                        {
                            text = string.Format("{1:d}...{2:d}\n{0}", text, ap.DateBegin, ap.DateEnd);
                        }
                        else
                        {
                            text = string.Format("{1:d}\n{0}", text, ap.DateBegin);
                        }
                        break;
                    }
                    // Timed appointments show the date once with both times when they start and
                    // end on the same day, and a full date and time on both sides otherwise.
                    if (ap.DateBegin.Date == ap.DateEnd.Date)
                    {
                        text = string.Format("{1:d} {1:t}...{2:t}\n{0}", text, ap.DateBegin, ap.DateEnd);
                        break;
                    }
                    text = string.Format("{1:d} {1:t}...{2:d} {2:t}\n{0}", text, ap.DateBegin, ap.DateEnd);
                    break;
                }
            }
            // The tip uses the appointment's own font when it has one, otherwise the control font.
            Rectangle rectangle = this.GetAppointmentTextRectangle(ap);
            this.tipBox.MouseMove(base.RectangleToScreen(rectangle), text, (ap.Font == null) ? this.Font : ap.Font);
        }

        /// <summary>
        /// Designer persistence: each colour or time is written only when it differs from the
        /// default set in the constructor.
        /// </summary>
        public bool ShouldSerializeFreeHourColor()
        {
            return (this.freeHourColor != Color.DarkKhaki);
        }

        public bool ShouldSerializeLineColor()
        {
            return (this.lineColor != SystemColors.ControlDark);
        }

        public bool ShouldSerializeLocation()
        {
            return this.shouldSerialize();
        }

        public bool ShouldSerializeName()
        {
            return this.shouldSerialize();
        }

        public bool ShouldSerializeSelectedAppointmentColor()
        {
            return (this.selectedAppointmentColor != SystemColors.HighlightText);
        }

        public bool ShouldSerializeSelectedColor()
        {
            return (this.selectedColor != SystemColors.Highlight);
        }

        public bool ShouldSerializeSize()
        {
            return this.shouldSerialize();
        }

        public bool ShouldSerializeTabIndex()
        {
            return this.shouldSerialize();
        }

        public bool ShouldSerializeTodayMarkerColor()
        {
            return (this.TodayMarkerColor != Color.DarkOrange);
        }

        /// <summary>
        /// Visible is persisted only when the control is hidden and shouldSerialize allows it,
        /// since visible is the normal state.
        /// </summary>
        public bool ShouldSerializeVisible()
        {
            if (!this.shouldSerialize())
            {
                return false;
            }
            return !base.Visible;
        }

        public bool ShouldSerializeWorkHourBegin()
        {
            return (this.WorkHourBegin != defaultHourBegin);
        }

        public bool ShouldSerializeWorkHourColor()
        {
            return (this.workHourColor != Color.LemonChiffon);
        }

        /// <summary>
        /// The second work colour is persisted only when it no longer equals the darkened primary
        /// colour, matching ResetWorkHourColorSecond.
        /// </summary>
        public bool ShouldSerializeWorkHourColorSecond()
        {
            return (this.workHourColorSecond != CalendarTools.Dark(this.workHourColor));
        }

        public bool ShouldSerializeWorkHourEnd()
        {
            return (this.WorkHourEnd != defaultHourEnd);
        }

        /// <summary>
        /// Starts in-place editing of app if no edit is running or the running one commits. An
        /// Editing handler may cancel or supply its own editor control. Without one, a borderless
        /// multiline TextBox styled with the appointment's colours and font is created. The editor
        /// is placed over the appointment's text rectangle, added as a child and focused.
        /// </summary>
        internal override void startEdit(Appointment app)
        {
            // A refused commit leaves the current edit running and ignores the request.
            if ((this.editControl == null) || this.stopEdit(false))
            {
                EditAppointmentEventArgs args = new EditAppointmentEventArgs(app);
                this.OnEditing(args);
                if (!args.Cancel)
                {
                    // args.Control is read after the event, so a handler-provided control replaces
                    // the default editor.
                    this.editControl = args.Control;
                    if (this.editControl == null)
                    {
                        this.editControl = new TextBox { Multiline = true, ForeColor = app.GetForeColor(), BackColor = app.GetBackColor(), Font = app.Font, BorderStyle = BorderStyle.None };
                    }
                    // Only the default editor is filled from app.Text. A handler-supplied control
                    // keeps whatever text the handler gave it.
                    if (args.Control == null)
                    {
                        this.editControl.Text = app.Text;
                    }
                    // Bounds come from the derived view's current layout. OnResize ends the edit
                    // rather than moving the editor.
                    this.editControl.Bounds = this.GetAppointmentTextRectangle(app);
                    base.Controls.Add(this.editControl);
                    this.editControl.Select();
                    // editAppointment is set last, after the editor is in place and focused.
                    this.editAppointment = app;
                }
            }
        }

        /// <summary>
        /// Ends the running in-place edit and returns true, or returns true at once when none is
        /// running. Returns false only when an Edited handler sets ContinueEdit. Every caller that
        /// must leave the editing state checks this result.
        /// </summary>
        internal bool stopEdit(bool cancel)
        {
            if (this.editControl != null)
            {
                EditAppointmentEventArgs args = new EditAppointmentEventArgs(this.editAppointment) { Control = this.editControl, Cancel = cancel };
                this.OnEdited(args);
                // With ContinueEdit the editor, the fields and the appointment text stay
                // untouched.
                if (args.ContinueEdit)
                {
                    return false;
                }
                // A handler may null the control to take over cleanup. Then no text is copied and
                // nothing is removed or disposed here.
                if (args.Control != null)
                {
                    if (!args.Cancel)
                    {
                        this.editAppointment.Text = args.Control.Text;
                    }
                    // If the editor holds focus, focus is moved back to the calendar before the
                    // editor is removed.
                    if (args.Control.Focused)
                    {
                        base.Focus();
                    }
                    base.Controls.Remove(args.Control);
                    args.Control.Dispose();
                }
                // AppointmentChanged with EditEnd is raised while the fields are still set, so
                // handlers can still read EditAppointment and EditControl.
                this.OnAppointmentChanged(new AppointmentEventArgs(this.EditAppointment, AppointmentChangeReason.EditEnd));
                this.editControl = null;
                this.editAppointment = null;
            }
            return true;
        }

        /// <summary>
        /// Central selection update for mouse and keyboard. The resource index is clamped instead
        /// of rejected, and ranges outside MinDate to MaxDate are ignored entirely, including
        /// growEnd. A real change repaints the control, but SelectionChanged is raised only when
        /// ensureVisible is true. That flag also scrolls the selection into view.
        /// </summary>
        internal virtual void updateSelection(DateTime dateBegin, DateTime dateEnd, int resource, bool growEnd, bool ensureVisible)
        {
            // The two clamps run in this order, so with zero resources Count - 1 = -1 is raised to
            // 0, the only valid index then.
            if (resource >= base.Resources.Count)
            {
                resource = base.Resources.Count - 1;
            }
            if (resource < 0)
            {
                resource = 0;
            }
            // Both edges must fit: a range that crosses MaxDate even slightly leaves the selection
            // unchanged.
            if ((dateBegin >= this.MinDate) && (dateEnd <= this.MaxDate))
            {
                if (((this.selectedDateBegin != dateBegin) || (this.selectedDateEnd != dateEnd)) || (this.selectedResource != resource))
                {
                    this.selectedDateBegin = dateBegin;
                    this.selectedDateEnd = dateEnd;
                    this.selectedResource = resource;
                    // SelectionChanged fires before the repaint request and before scrolling.
                    if (ensureVisible)
                    {
                        this.OnSelectionChanged(AppointmentEventArgs.SelectionCalendarChange);
                    }
                    base.Invalidate();
                }
                // The growth direction is stored even when the range was unchanged, so a flip in
                // growBy or growTo still takes effect.
                this.growEnd = growEnd;
                if (ensureVisible)
                {
                    this.EnsureSelectionVisible();
                }
            }
        }

        /// <summary>
        /// Does nothing here. Derived views override it to move their view, and OnMouseWheel calls
        /// it directly after changing the bar value.
        /// </summary>
        internal virtual void vScroll_Scroll(object sender, ScrollEventArgs args)
        {
        }

        /// <summary>
        /// First date and time shown and the span shown. Derived views define how these map to the
        /// scroll position.
        /// </summary>
        internal abstract DateTime VisibleFirstDateTime { get; set; }

        internal abstract TimeSpan VisibleTimeSpan { get; set; }

        /// <summary>
        /// Called before keyboard and mouse selection changes so the derived view can bring the
        /// selection into a state it can extend.
        /// </summary>
        internal abstract void checkSelected();

        /// <summary>
        /// Describes the range a view needs appointments for. forceAppointments compares it with
        /// LastRequest.
        /// </summary>
        internal abstract RequestAppointmentsEventArgs CreateRequestAppointmentsArgs();

        public abstract bool DrawAppointment(Graphics graphics, Appointment ap, DrawAppointmentPart part);

        public abstract Rectangle[] GetAppointmentRectangles(Appointment ap, bool onlyTextRegion);

        public abstract Rectangle GetAppointmentTextRectangle(Appointment ap);

        internal abstract Cursor getCursorAppearance(Point pt, Appointment ap);

        /// <summary>
        /// Tab-order neighbours of ap among the appointments. Both are called with null to get a
        /// starting appointment, and a null result means there is none in that direction.
        /// </summary>
        internal abstract Appointment getNext(Appointment ap);

        internal abstract Appointment getPrevious(Appointment ap);

        /// <summary>
        /// Classifies the point within the appointment's area into the regions of AppRegion.
        /// OnMouseDown and OnMouseMove act on the result.
        /// </summary>
        internal abstract BaseCalendar.AppRegion HitAppointmentRegion(Appointment ap, Point pt);

        /// <summary>
        /// The date and time under a client point. The drag handlers treat DateTime.MinValue as no
        /// date at that point and leave the appointment unmoved.
        /// </summary>
        public abstract DateTime HitDateTimeTest(Point pt);

        /// <summary>
        /// The resource index under a point. Drag code applies it only when isValidResource accepts
        /// it.
        /// </summary>
        public abstract int HitResourceTest(Point pt);

        protected abstract void HScroll_Scroll(object sender, ScrollEventArgs args);

        /// <summary>
        /// Recomputes scroll-bar ranges. It runs after resolution and work-hour changes and
        /// whenever resizeScrollbars is asked to initialise.
        /// </summary>
        internal abstract void initScrollBars();

        /// <summary>
        /// Converts a click into a selection. grow is true for Shift-clicks and for drags with the
        /// left button held over empty space.
        /// </summary>
        internal abstract void mouseClick(MouseEventArgs e, bool grow);

        /// <summary>
        /// The appointment being edited in place, or null when no edit runs.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Appointment EditAppointment
        {
            get
            {
                return this.editAppointment;
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Control EditControl
        {
            get
            {
                return this.editControl;
            }
        }

        /// <summary>
        /// Changing the free-day set only repaints. No relayout or scroll update is needed.
        /// </summary>
        [DefaultValue(FreeDays.Weekend)]
        [Category("Appearance")]
        [Description("Determines which days are holidays (do not contain working hours).")]
        public FreeDays FreeDay
        {
            get
            {
                return this.freeDay;
            }
            set
            {
                if (this.freeDay != value)
                {
                    this.freeDay = value;
                    this.Invalidate();
                }
            }
        }

        [Category("Colors")]
        [Description("Background color for free hours, outside workdays.")]
        public Color FreeHourColor
        {
            get
            {
                return this.freeHourColor;
            }
            set
            {
                if (this.freeHourColor != value)
                {
                    this.freeHourColor = value;
                    this.Invalidate();
                }
            }
        }

        /// <summary>
        /// Reports 0 while printing or when the ScrollBars setting excludes the horizontal bar,
        /// even if the bar object exists. Layout code can therefore subtract this value
        /// unconditionally.
        /// </summary>
        internal int HorizontalScrollBarHeight
        {
            get
            {
                if (this.IsPrinting || ((this.scrollBars != ScrollBars.Both) && (this.scrollBars != ScrollBars.Horizontal)))
                {
                    return 0;
                }
                return SystemInformation.HorizontalScrollBarHeight;
            }
        }

        /// <summary>
        /// Changing the resolution raises the event, rebuilds the scroll ranges and resynchronises,
        /// in that order. round and minsResolution read the new value immediately.
        /// </summary>
        [Description("Sets the hour resolution, that is the resolution the hours are displayed with.")]
        [Category("Appearance")]
        [DefaultValue(HoursResolutions.Half)]
        public HoursResolutions HoursResolution
        {
            get
            {
                return this.hoursResolution;
            }
            set
            {
                // Assigning the current value does nothing, so no event fires.
                if (value != this.hoursResolution)
                {
                    this.hoursResolution = value;
                    this.OnHoursResolutionChanged(EventArgs.Empty);
                    this.initScrollBars();
                    this.Resync(true);
                }
            }
        }

        /// <summary>
        /// InternalWidth and InternalHeight report the print rectangle's size during Print and the
        /// control size otherwise. Layout code should use these instead of Width and Height.
        /// </summary>
        internal int InternalHeight
        {
            get
            {
                if (this.printInfo != null)
                {
                    return this.printInfo.Height;
                }
                return base.Height;
            }
        }

        internal int InternalWidth
        {
            get
            {
                if (this.printInfo != null)
                {
                    return this.printInfo.Width;
                }
                return base.Width;
            }
        }

        /// <summary>
        /// True only between the start and the end of a Print call.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool IsPrinting
        {
            get
            {
                return (this.printInfo != null);
            }
        }

        [Description("Color of day grid, lines separating the hours etc.")]
        [Category("Colors")]
        public virtual Color LineColor
        {
            get
            {
                return this.lineColor;
            }
            set
            {
                if (this.lineColor != value)
                {
                    this.lineColor = value;
                    this.Invalidate();
                }
            }
        }

        [Category("Layout")]
        [Description("Gets or sets the coordinates of the upper-left corner of the control relative to the upper-left corner of its container.")]
        public Point Location
        {
            get
            {
                return base.Location;
            }
            set
            {
                base.Location = value;
            }
        }

        /// <summary>
        /// The length of one display slot, computed by CalendarTools from the current
        /// HoursResolution on every read. The rounding and resizing code uses it as its step.
        /// </summary>
        internal TimeSpan minsResolution
        {
            get
            {
                return CalendarTools.CalcMinsResolution(this.HoursResolution);
            }
        }

        [Description("Gets or sets the name of the control.")]
        [Category("Design")]
        public string Name
        {
            get
            {
                return base.Name;
            }
            set
            {
                base.Name = value;
            }
        }

        /// <summary>
        /// The background is always painted on screen. While printing it is painted only in the
        /// Standard printing mode.
        /// </summary>
        internal bool paintBack
        {
            get
            {
                return !this.IsPrinting || (this.PrintingMode == PrintingMode.Standard);
            }
        }

        /// <summary>
        /// Never below 1, so an empty resource list still counts as one resource.
        /// </summary>
        internal int ResCount
        {
            get
            {
                return Math.Max(base.Resources.Count, 1);
            }
        }

        /// <summary>
        /// The getter reports None while printing, regardless of the stored setting.
        /// </summary>
        [DefaultValue(ScrollBars.Both)]
        [Description("Which scroll bars should appear calendar control.")]
        [Category("Appearance")]
        public ScrollBars ScrollBars
        {
            get
            {
                // The stored field stays unchanged during printing, so the screen setting returns
                // after Print finishes.
                if (this.IsPrinting)
                {
                    return ScrollBars.None;
                }
                return this.scrollBars;
            }
            set
            {
                if (this.scrollBars != value)
                {
                    this.scrollBars = value;
                    // Only bars created by the constructor are shown or hidden. Requesting a bar
                    // that was never created has no effect.
                    switch (this.ScrollBars)
                    {
                        case ScrollBars.None:
                        {
                            if (this.vScroll != null)
                            {
                                this.vScroll.Visible = false;
                            }
                            if (this.hScroll != null)
                            {
                                this.hScroll.Visible = false;
                            }
                            break;
                        }
                        case ScrollBars.Horizontal:
                        {
                            if (this.vScroll != null)
                            {
                                this.vScroll.Visible = false;
                            }
                            if (this.hScroll != null)
                            {
                                this.hScroll.Visible = true;
                            }
                            break;
                        }
                        case ScrollBars.Vertical:
                        {
                            if (this.vScroll != null)
                            {
                                this.vScroll.Visible = true;
                            }
                            if (this.hScroll != null)
                            {
                                this.hScroll.Visible = false;
                            }
                            break;
                        }
                        case ScrollBars.Both:
                        {
                            if (this.vScroll != null)
                            {
                                this.vScroll.Visible = true;
                            }
                            if (this.hScroll != null)
                            {
                                this.hScroll.Visible = true;
                            }
                            break;
                        }
                    }
                    // The repaint and the layout with range re-initialisation follow every real
                    // change of the setting.
                    this.Invalidate();
                    this.resizeScrollbars(true);
                }
            }
        }

        [Description("Selected appointments color.")]
        [Category("Colors")]
        public Color SelectedAppointmentColor
        {
            get
            {
                return this.selectedAppointmentColor;
            }
            set
            {
                if (this.selectedAppointmentColor != value)
                {
                    this.selectedAppointmentColor = value;
                    this.Invalidate();
                }
            }
        }

        [Description("Selected hours color")]
        [Category("Colors")]
        public Color SelectedColor
        {
            get
            {
                return this.selectedColor;
            }
            set
            {
                if (this.selectedColor != value)
                {
                    this.selectedColor = value;
                    this.Invalidate();
                }
            }
        }

        /// <summary>
        /// Unlike updateSelection, these setters do not check MinDate or MaxDate, leave growEnd
        /// alone and always raise SelectionChanged on change.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public DateTime SelectedDateBegin
        {
            get
            {
                return this.selectedDateBegin;
            }
            // Setting both edges raises SelectionChanged once per edge that changes.
            set
            {
                if (this.selectedDateBegin != value)
                {
                    this.selectedDateBegin = value;
                    this.OnSelectionChanged(AppointmentEventArgs.SelectionCalendarChange);
                    base.Invalidate();
                }
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public DateTime SelectedDateEnd
        {
            get
            {
                return this.selectedDateEnd;
            }
            set
            {
                if (this.selectedDateEnd != value)
                {
                    this.selectedDateEnd = value;
                    this.OnSelectionChanged(AppointmentEventArgs.SelectionCalendarChange);
                    base.Invalidate();
                }
            }
        }

        /// <summary>
        /// The setter validates strictly: with resources, the index must be in range, and with
        /// none, any different value throws. updateSelection instead clamps silently.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public int SelectedResource
        {
            get
            {
                return this.selectedResource;
            }
            set
            {
                if (this.selectedResource != value)
                {
                    // zeroValid is false, so with an empty resource list even 0 is rejected,
                    // although 0 is the starting value.
                    if (!this.isValidResource(value, false))
                    {
                        throw new ArgumentOutOfRangeException("value");
                    }
                    this.selectedResource = value;
                    this.OnSelectionChanged(AppointmentEventArgs.SelectionCalendarChange);
                    base.Invalidate();
                }
            }
        }

        /// <summary>
        /// At Week or TwoWeeks resolution an assignment of LocaleSetting is ignored silently. Other
        /// values and other resolutions apply and trigger a relayout.
        /// </summary>
        [Category("Appearance")]
        [DefaultValue(FirstDayOfWeek.LocaleSetting)]
        [Description("Displays week numbers in a header.")]
        [Localizable(true)]
        public FirstDayOfWeek ShowWeekNumbers
        {
            get
            {
                return this.showWeekNumbers;
            }
            set
            {
                // The same value is never reapplied, so Resync only runs on a real change.
                if ((((this.HoursResolution != HoursResolutions.Week) && (this.HoursResolution != HoursResolutions.TwoWeeks)) || (value != FirstDayOfWeek.LocaleSetting)) && (value != this.showWeekNumbers))
                {
                    this.showWeekNumbers = value;
                    this.Resync(true);
                    base.Invalidate();
                }
            }
        }

        [Category("Layout")]
        [Description("Gets or sets the height and width of the control.")]
        public Size Size
        {
            get
            {
                return base.Size;
            }
            set
            {
                base.Size = value;
            }
        }

        /// <summary>
        /// A plain flag with no repaint. OnMouseDown reads it for the next press and
        /// InvokeSplitAppointment resets it.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public bool SplitMode
        {
            get
            {
                return this.splitMode;
            }
            set
            {
                this.splitMode = value;
            }
        }

        [Description("Gets or sets the tab order of the control within its container.")]
        [Category("Behavior")]
        public int TabIndex
        {
            get
            {
                return base.TabIndex;
            }
            set
            {
                base.TabIndex = value;
            }
        }

        [Description("The today and current time marker color.")]
        [Category("Colors")]
        public Color TodayMarkerColor
        {
            get
            {
                return this.todayMarkerColor;
            }
            set
            {
                if (this.todayMarkerColor != value)
                {
                    this.todayMarkerColor = value;
                    this.Invalidate();
                }
            }
        }

        [DefaultValue(true)]
        [Category("Appearance")]
        [Description("Determines whether today's and current time marker should be visible.")]
        public bool TodayMarkerVisible
        {
            get
            {
                return this.todayMarkerVisible;
            }
            set
            {
                if (this.todayMarkerVisible != value)
                {
                    this.todayMarkerVisible = value;
                    this.Invalidate();
                }
            }
        }

        internal int VerticalScrollBarWidth
        {
            get
            {
                if (this.IsPrinting || ((this.scrollBars != ScrollBars.Both) && (this.scrollBars != ScrollBars.Vertical)))
                {
                    return 0;
                }
                return SystemInformation.VerticalScrollBarWidth;
            }
        }

        [Category("Behavior")]
        [Description("Gets or sets a value that indicates whether a server control is rendered as UI on the page.")]
        public bool Visible
        {
            get
            {
                return base.Visible;
            }
            set
            {
                base.Visible = value;
            }
        }

        [DefaultValue("{0}")]
        [Localizable(true)]
        [Category("Appearance")]
        [Description("A format of a week number displayed on a calendar.")]
        public string WeekFormat
        {
            get
            {
                return this.weekFormat;
            }
            set
            {
                if (value != this.weekFormat)
                {
                    this.weekFormat = value;
                    this.Invalidate();
                }
            }
        }

        /// <summary>
        /// The value is rounded down to the current slot size before comparison. Example: 8:10
        /// becomes 8:00 at half-hour resolution. A change also rebuilds the scroll ranges, which
        /// the WorkHourEnd setter does not do.
        /// </summary>
        [Category("Behavior")]
        [Description("The first working hour within a day")]
        public TimeSpan WorkHourBegin
        {
            get
            {
                return this.workHourBegin;
            }
            set
            {
                // Because rounding happens first, an assignment that rounds to the stored value
                // causes no update.
                value = this.round(value, false);
                if (this.workHourBegin != value)
                {
                    this.workHourBegin = value;
                    this.initScrollBars();
                    this.Invalidate();
                }
            }
        }

        /// <summary>
        /// When the primary colour changes, the second colour is re-derived only if it still equals
        /// the darkened old primary. A second colour set explicitly is kept.
        /// </summary>
        [Description("Background color for workdays (Monday to Friday, 8:00...16:00)")]
        [Category("Colors")]
        public Color WorkHourColor
        {
            get
            {
                return this.workHourColor;
            }
            set
            {
                if (this.workHourColor != value)
                {
                    // This comparison must run before workHourColor is overwritten, since it needs
                    // the old primary.
                    if (this.workHourColorSecond == CalendarTools.Dark(this.workHourColor))
                    {
                        this.workHourColorSecond = CalendarTools.Dark(value);
                    }
                    this.workHourColor = value;
                    this.Invalidate();
                }
            }
        }

        [Description("Background color for workdays (Monday to Friday, 8:00...16:00)")]
        [Category("Colors")]
        public Color WorkHourColorSecond
        {
            get
            {
                return this.workHourColorSecond;
            }
            set
            {
                if (this.workHourColorSecond != value)
                {
                    this.workHourColorSecond = value;
                    this.Invalidate();
                }
            }
        }

        /// <summary>
        /// Rounded down like WorkHourBegin. A change only repaints.
        /// </summary>
        [Description("The last working hour within a day")]
        [Category("Behavior")]
        public TimeSpan WorkHourEnd
        {
            get
            {
                return this.workHourEnd;
            }
            set
            {
                value = this.round(value, false);
                if (this.workHourEnd != value)
                {
                    this.workHourEnd = value;
                    this.Invalidate();
                }
            }
        }

        /// <summary>
        /// The static constructor runs before any instance is created, so the constructor and the
        /// ShouldSerialize methods can rely on these defaults.
        /// </summary>
        static BaseCalendar()
        {
            BaseCalendar.OneDay = new TimeSpan(1, 0, 0, 0);
            BaseCalendar.defaultHourBegin = new TimeSpan(8, 0, 0);
            BaseCalendar.defaultHourEnd = new TimeSpan(16, 0, 0);
        }

        /// <summary>
        /// Parts of an appointment reported by HitAppointmentRegion. Content and Marker start a
        /// move drag (Content can also start in-place editing), the two margins start a resize of
        /// the begin or end edge, and None is what no case above handles.
        /// </summary>
        internal enum AppRegion
        {
            None,
            Content,
            Marker,
            BeginMargin,
            EndMargin
        }

        /// <summary>
        /// Base of the gesture handlers. Every callback is a no-op, so a subclass overrides only
        /// the events it needs. The calendar forwards events to whichever instance is in its
        /// mouseHandler field.
        /// </summary>
        internal abstract class MouseHandler
        {
            protected MouseHandler()
            {
            }

            public virtual void DragDrop(BaseCalendar calendar, DragEventArgs drgevent)
            {
            }

            public virtual void DragLeave(BaseCalendar calendar)
            {
            }

            public virtual void DragOver(BaseCalendar calendar, Point pt, DragEventArgs drgevent)
            {
            }

            public virtual void GiveFeedback(BaseCalendar calendar, GiveFeedbackEventArgs gfbevent)
            {
            }

            public virtual void MouseMove(BaseCalendar calendar, MouseEventArgs e)
            {
            }

            public virtual void MouseUp(BaseCalendar calendar, MouseEventArgs e)
            {
            }
        }

        /// <summary>
        /// Waits after a press on an appointment body. Moving more than deltaDrag pixels with the
        /// left button starts the real drag. Releasing the button after the one-second timer has
        /// elapsed, or the timer elapsing after release, starts in-place editing instead.
        /// </summary>
        private class DelayDragHandler : BaseCalendar.MouseHandler
        {
            /// <summary>
            /// Pixel tolerance on each axis before pointer movement counts as a drag.
            /// </summary>
            private const int deltaDrag = 3;
            private readonly BaseCalendar calendar;
            private readonly DataObject dataObject;
            private bool isUp;
            private readonly Point mouseDownPoint;
            /// <summary>
            /// One-shot timer. The tick stops it, and MouseUp uses timer.Enabled to see whether the
            /// second has already passed.
            /// </summary>
            private readonly Timer timer;

            /// <summary>
            /// Records the press point and the prepared drag data, and starts the one-second timer
            /// at once.
            /// </summary>
            public DelayDragHandler(BaseCalendar calendar, MouseEventArgs e, DataObject data)
            {
                this.mouseDownPoint = new Point(e.X, e.Y);
                this.dataObject = data;
                this.calendar = calendar;
                this.timer = new Timer();
                // Editing starts no sooner than one second after the press, so a quick click or a
                // double-click does not open the editor.
                this.timer.Interval = 1000;
                this.timer.Tick += new EventHandler(this.timer_Tick);
                this.timer.Start();
            }

            /// <summary>
            /// Editing requires all of these: edit-in-place enabled, a press on the content region
            /// (canEip set), the appointment still belonging to this calendar's collection, and
            /// exactly one selected appointment.
            /// </summary>
            private void edit()
            {
                // canEip is cleared by any drag-over, so a drag that has started cannot end in
                // editing.
                if ((this.calendar.EnableEditInPlace && (this.calendar.canEip != null)) && ((this.calendar.canEip.coll == this.calendar.Appointments) && (this.calendar.Appointments.SelectedCount == 1)))
                {
                    this.calendar.startEdit(this.calendar.canEip);
                }
            }

            /// <summary>
            /// DoDragDrop does not return until the drop or cancel, and it allows both copy and
            /// move. The move handler in the data object is then picked up by OnDragEnter.
            /// </summary>
            public override void MouseMove(BaseCalendar calendar, MouseEventArgs e)
            {
                if ((e.Button == MouseButtons.Left) && ((Math.Abs(this.mouseDownPoint.X - e.X) > deltaDrag) || (Math.Abs(this.mouseDownPoint.Y - e.Y) > deltaDrag)))
                {
                    calendar.DoDragDrop(this.dataObject, DragDropEffects.Copy | DragDropEffects.Move);
                }
            }

            /// <summary>
            /// A release before the timer ends only records isUp, and the tick starts the edit
            /// later. A release after it starts the edit at once.
            /// </summary>
            public override void MouseUp(BaseCalendar calendar, MouseEventArgs e)
            {
                this.isUp = true;
                base.MouseUp(calendar, e);
                if (!this.timer.Enabled)
                {
                    this.edit();
                }
            }

            /// <summary>
            /// The tick edits only if this is still the current handler, since a double-click or a
            /// new press clears or replaces it, and only if the button has been released.
            /// </summary>
            private void timer_Tick(object sender, EventArgs e)
            {
                this.timer.Stop();
                if ((this.calendar.mouseHandler == this) && this.isUp)
                {
                    this.edit();
                }
            }
        }

        /// <summary>
        /// Moves or copies an appointment together with its whole linked chain during a drag. It
        /// keeps the starting state so the drag can be undone on leave or on an invalid drop. In
        /// copy mode the chain is cloned into the collection and the clones are moved while the
        /// originals return to their saved place.
        /// </summary>
        private class DragDropHandler : BaseCalendar.MouseHandler
        {
            /// <summary>
            /// The appointment originally grabbed. Base stays fixed, while Changes may switch to
            /// clones.
            /// </summary>
            private readonly Appointment Base;
            /// <summary>
            /// The chain being moved: Base.Linked, or clones of it in copy mode. thisIdx is the
            /// grabbed member's position in it.
            /// </summary>
            private Appointment[] Changes;
            /// <summary>
            /// Start of the first chain member at drag start. Move uses it to position the whole
            /// chain from the grabbed member's target time.
            /// </summary>
            private readonly DateTime dateZero;
            /// <summary>
            /// Offset between the grabbed time and the grabbed appointment's start, so the
            /// appointment keeps its grab point under the pointer.
            /// </summary>
            private readonly TimeSpan Delta;
            /// <summary>
            /// True for appointments dragged in from outside, which are always copied.
            /// </summary>
            public readonly bool Outer;
            /// <summary>
            /// State restored by Restore: the grabbed appointment's original start, all-day flag
            /// and resource.
            /// </summary>
            private readonly bool saveAllDay;
            private readonly DateTime saveBegin;
            private readonly int saveResource;
            private readonly int thisIdx;
            /// <summary>
            /// Mirrors the ghost state of the chain: false while the current position is rejected.
            /// SetValid keeps the two in step.
            /// </summary>
            public bool Valid;

            /// <summary>
            /// Captures the chain and the starting state. The grabbed appointment must be a member
            /// of its own Linked array, or thisIdx is -1.
            /// </summary>
            public DragDropHandler(Appointment ap, TimeSpan delta, bool outer)
            {
                this.Valid = true;
                this.Base = ap;
                this.Changes = ap.Linked;
                this.Delta = delta;
                this.Outer = outer;
                // Linked[0] is taken as the first member of the chain, in order.
                this.dateZero = this.Changes[0].DateBegin;
                this.thisIdx = Array.IndexOf<Appointment>(this.Changes, this.Base);
                this.saveBegin = ap.DateBegin;
                this.saveAllDay = ap.AllDay;
                this.saveResource = ap.ResourceIndex;
            }

            /// <summary>
            /// The grabbed member in the chain being moved, which is the clone of it in copy mode.
            /// </summary>
            public Appointment Appointment
            {
                get
                {
                    return this.Changes[this.thisIdx];
                }
            }

            /// <summary>
            /// Creates the copy clones only once: if Changes already differs from Base at thisIdx,
            /// clones exist and nothing happens. Clones are added to the collection in chain order,
            /// the originals are restored to their saved place, and the clones become the moved
            /// chain.
            /// </summary>
            public void Clone(AppointmentCollection aps)
            {
                if (this.Base == this.Changes[this.thisIdx])
                {
                    Appointment[] clones = new Appointment[this.Changes.Length];
                    for (int i = clones.Length - 1; i >= 0; i--)
                    {
                        clones[i] = this.Changes[i].Clone();
                    }
                    aps.AddRange(clones);
                    // Restore runs while Changes still holds the originals, so the originals go
                    // back before the clones take over.
                    this.Restore();
                    this.Changes = clones;
                }
            }

            /// <summary>
            /// SetValid(true) returns true only when the drag ended while invalid. That case drops
            /// the clones and restores the original position. A valid drop reports the change and
            /// tries to merge the grabbed appointment with appointments touching either end.
            /// </summary>
            public override void DragDrop(BaseCalendar calendar, DragEventArgs drgevent)
            {
                if (this.SetValid(true))
                {
                    this.UndoClone(calendar.Appointments);
                    this.Restore();
                }
                else
                {
                    calendar.OnAppointmentChanged(new AppointmentEventArgs(this.Appointment, AppointmentChangeReason.DragDrop));
                    calendar.merge(this.Appointment, true);
                    calendar.merge(this.Appointment, false);
                }
            }

            /// <summary>
            /// Leaving the control undoes copy clones and returns the originals to their starting
            /// time and resource.
            /// </summary>
            public override void DragLeave(BaseCalendar calendar)
            {
                this.UndoClone(calendar.Appointments);
                this.Restore();
            }

            /// <summary>
            /// Runs on every pointer move during the drag. It picks copy or move, repositions the
            /// chain to the time and resource under the pointer, then validates the position and
            /// shows invalid positions as ghosts.
            /// </summary>
            public override void DragOver(BaseCalendar calendar, Point pt, DragEventArgs drgevent)
            {
                Point point = pt;
                // recalcPointOnDrag may adjust the point and may reject it. A rejection skips the
                // validity query below.
                bool valid = calendar.recalcPointOnDrag(ref point);
                // A drag that reaches here can no longer turn into in-place editing.
                calendar.canEip = null;
                // Bit 8 of KeyState is the Ctrl key in WinForms drag events. Ctrl held, or an
                // outer source, means copy, anything else means move.
                drgevent.Effect = (((drgevent.KeyState & 8) != 0) || this.Outer) ? DragDropEffects.Copy : DragDropEffects.Move;
                bool copy = drgevent.Effect == DragDropEffects.Copy;
                // Copy mode creates clones once. Switching back to move removes them, so toggling
                // Ctrl during the drag switches between the two modes.
                if (copy)
                {
                    this.Clone(calendar.Appointments);
                }
                else
                {
                    this.UndoClone(calendar.Appointments);
                }
                DateTime dt = calendar.HitDateTimeTest(point);
                // Outside any date the chain keeps its last position.
                if (dt != DateTime.MinValue)
                {
                    this.Move(dt, calendar.recalcAllDayOnDrag(point, this.Appointment));
                }
                int resourceIndex = calendar.HitResourceTest(point);
                // The resource changes only when resources exist and the pointer is over a valid
                // one. An empty resource list keeps index 0.
                if ((calendar.Resources.Count != 0) && calendar.isValidResource(resourceIndex, false))
                {
                    this.Move(resourceIndex);
                }
                // CheckValidDrop gives the default answer, and a QueryAppointmentDrag handler may
                // override it.
                if (valid)
                {
                    QueryAppointmentDragEventArgs args = new QueryAppointmentDragEventArgs(this.Appointment, calendar.CheckValidDrop(this.Appointment), copy);
                    calendar.OnQueryAppointmentDrag(args);
                    valid = args.Valid;
                }
                // A repaint is requested when validity flips, since ghost drawing changes then.
                if (this.SetValid(valid))
                {
                    calendar.Invalidate();
                }
            }

            /// <summary>
            /// The appointment start implied by a pointer at dt. Example: Delta 0:30 and dt 10:00
            /// give 9:30. GetEnd adds the grabbed appointment's current length.
            /// </summary>
            public DateTime GetBegin(DateTime dt)
            {
                return dt - this.Delta;
            }

            public DateTime GetEnd(DateTime dt)
            {
                Appointment ap = this.Appointment;
                return (dt - this.Delta) + (ap.DateEnd - ap.DateBegin);
            }

            /// <summary>
            /// The cursor is overridden only for invalid positions. Valid positions keep the
            /// default copy or move cursor.
            /// </summary>
            public override void GiveFeedback(BaseCalendar calendar, GiveFeedbackEventArgs gfbevent)
            {
                if (!this.Valid)
                {
                    gfbevent.UseDefaultCursors = false;
                    calendar.Cursor = Cursors.No;
                }
            }

            /// <summary>
            /// Changes the resource of the grabbed member only. Other chain members keep theirs.
            /// </summary>
            public void Move(int resourceIndex)
            {
                this.Changes[this.thisIdx].ResourceIndex = resourceIndex;
            }

            /// <summary>
            /// Places the chain so the grabbed member starts at the time implied by dt, keeping
            /// every member's length and the gaps between them. Example: chain A 9:00-10:00 and B
            /// 11:00-12:00, grabbed B at 11:15 (Delta 0:15). A pointer at 14:15 gives dt 14:00,
            /// shifted by 9:00 - 11:00 to 12:00. A becomes 12:00-13:00, then B gets the 1-hour gap
            /// and becomes 14:00-15:00.
            /// </summary>
            public void Move(DateTime dt, bool allDay)
            {
                // All-day moves ignore the grab offset and take dt as the target start.
                if (!allDay)
                {
                    dt -= this.Delta;
                }
                // This shift turns the grabbed member's target start into the first member's
                // start.
                dt += this.dateZero - this.saveBegin;
                DateTime lastStop = DateTime.MinValue;
                // Members are moved in chain order. Each gap is read from its old dateStart and
                // the previous member's old dateStop, captured before that member moved.
                foreach (Appointment ap in this.Changes)
                {
                    if (lastStop != DateTime.MinValue)
                    {
                        // Gaps are preserved from the second member on, so relative spacing in the
                        // chain survives the move.
                        dt += ap.dateStart - lastStop;
                    }
                    lastStop = ap.dateStop;
                    TimeSpan length = ap.dateStop - ap.dateStart;
                    ap.Move(dt, dt + length, allDay);
                    dt += length;
                    // In all-day mode an extra day is added after each member before placing the
                    // next one.
                    if (allDay)
                    {
                        dt = dt.AddDays(1.0);
                    }
                }
            }

            /// <summary>
            /// Returns the grabbed member to its saved start and resource. For timed appointments
            /// Delta is added back because Move subtracts it.
            /// </summary>
            public void Restore()
            {
                this.Move(this.saveAllDay ? this.saveBegin : (this.saveBegin + this.Delta), this.saveAllDay);
                this.Move(this.saveResource);
            }

            /// <summary>
            /// Updates Valid and the ghost flag of every chain member, returning true only on a
            /// real change. Callers use that result to decide on repainting or on undoing a drop.
            /// </summary>
            public bool SetValid(bool valid)
            {
                if (this.Valid == valid)
                {
                    return false;
                }
                this.Valid = valid;
                foreach (Appointment ap in this.Changes)
                {
                    ap.isGhost = !this.Valid;
                }
                return true;
            }

            /// <summary>
            /// Removes copy clones from the collection and switches back to the original chain. It
            /// does nothing when no clones exist. It does not move the originals, so callers that
            /// need the start position also call Restore.
            /// </summary>
            public void UndoClone(AppointmentCollection aps)
            {
                if (this.Base != this.Changes[this.thisIdx])
                {
                    foreach (Appointment ap in this.Changes)
                    {
                        aps.Remove(ap);
                    }
                    this.Changes = this.Base.Linked;
                }
            }
        }

        /// <summary>
        /// Resizes an appointment by dragging its begin or end margin, adjusting linked neighbours
        /// according to the calendar's GrowMode. It is created in OnMouseDown and doubles as the
        /// drag data for DoDragDrop.
        /// </summary>
        internal class GrowAppointmentHandler : BaseCalendar.MouseHandler
        {
            public readonly Appointment Appointment;
            public readonly bool Begin;
            /// <summary>
            /// Start holds the dragged edge's original value (DateBegin or DateEnd), which Restore
            /// returns to.
            /// </summary>
            private readonly BaseCalendar calendar;
            private readonly DateTime Start;
            public bool Valid;

            public GrowAppointmentHandler(BaseCalendar calendar, Appointment ap, bool begin)
            {
                this.Valid = true;
                this.calendar = calendar;
                this.Appointment = ap;
                this.Begin = begin;
                this.Start = begin ? ap.DateBegin : ap.DateEnd;
            }

            /// <summary>
            /// As in the move handler, SetValid(true) returns true only for an invalid drop, which
            /// restores the edge. A valid drop reports the change and tries a merge only at the
            /// edge that was dragged.
            /// </summary>
            public override void DragDrop(BaseCalendar calendar, DragEventArgs drgevent)
            {
                if (this.SetValid(true))
                {
                    this.Restore();
                }
                else
                {
                    calendar.OnAppointmentChanged(new AppointmentEventArgs(this.Appointment, AppointmentChangeReason.Grow));
                    calendar.merge(this.Appointment, this.Begin);
                }
            }

            public override void DragLeave(BaseCalendar calendar)
            {
                this.Restore();
            }

            /// <summary>
            /// Acts only when the pointer is over a date. The effect mirrors whatever the source
            /// allows, the edge follows the hovered slot, and validity is checked as in the move
            /// handler.
            /// </summary>
            public override void DragOver(BaseCalendar calendar, Point pt, DragEventArgs drgevent)
            {
                Point point = pt;
                bool valid = calendar.recalcPointOnDrag(ref point);
                DateTime dt = calendar.HitDateTimeTest(point);
                if (dt != DateTime.MinValue)
                {
                    drgevent.Effect = drgevent.AllowedEffect;
                    this.GrowTo(dt, calendar.minsResolution);
                    if (valid)
                    {
                        QueryAppointmentDragEventArgs args = new QueryAppointmentDragEventArgs(this.Appointment, calendar.CheckValidDrop(this.Appointment), false);
                        calendar.OnQueryAppointmentDrag(args);
                        valid = args.Valid;
                    }
                    if (this.SetValid(valid))
                    {
                        calendar.Invalidate();
                    }
                }
            }

            /// <summary>
            /// Default cursors are always replaced: No while invalid, otherwise the derived view's
            /// resize cursor, computed for the point (0,0).
            /// </summary>
            public override void GiveFeedback(BaseCalendar calendar, GiveFeedbackEventArgs gfbevent)
            {
                gfbevent.UseDefaultCursors = false;
                if (!this.Valid)
                {
                    calendar.Cursor = Cursors.No;
                }
                else
                {
                    calendar.Cursor = calendar.getCursorAppearance(Point.Empty, this.Appointment);
                }
            }

            /// <summary>
            /// Moves the dragged edge to the slot at dt. The begin edge applies only while it stays
            /// before the end, and the end edge only while it stays after the begin. How linked
            /// neighbours react depends on GrowMode. Restore calls this with a zero step to return
            /// the edge exactly to Start.
            /// </summary>
            public void GrowTo(DateTime dt, TimeSpan step)
            {
                // Begin edge: dt is used as the new start directly.
                if (this.Begin)
                {
                    if (this.Appointment.DateEnd > dt)
                    {
                        // In every mode except ProjectWithSpace, a previous linked appointment
                        // limits how far back the begin may go, so the previous appointment keeps
                        // at least one step and the original gap is kept.
                        if (this.calendar.GrowMode != GrowMode.ProjectWithSpace)
                        {
                            Appointment previous = this.Appointment.PreviousLinked;
                            if (previous != null)
                            {
                                TimeSpan space = this.Appointment.DateBegin - previous.DateEnd;
                                // Example: previous 8:00-9:00, this 9:30-11:00, gap 0:30, step
                                // 0:30. Dragging the begin to 8:15 is clamped to 9:00.
                                if (dt < (previous.DateBegin + step + space))
                                {
                                    dt = (previous.DateBegin + step) + space;
                                }
                                // In ProjectWithSpaceIncreasable the previous appointment is never
                                // changed, and a begin that would end up before its end is
                                // refused.
                                if (this.calendar.GrowMode == GrowMode.ProjectWithSpaceIncreasable)
                                {
                                    if (dt < previous.DateEnd)
                                    {
                                        return;
                                    }
                                }
                                else
                                {
                                    // In the other modes the previous appointment's end follows
                                    // the new begin minus the gap. In the example above it becomes
                                    // 8:30. The drag is refused if that would leave the previous
                                    // appointment empty.
                                    if (previous.DateBegin >= (dt - space))
                                    {
                                        return;
                                    }
                                    previous.DateEnd = dt - space;
                                }
                            }
                        }
                        // ChangeLinkTime changes only this begin, so the duration changes. Other
                        // modes shift this appointment and all later linked ones, keeping lengths
                        // and gaps.
                        if (this.calendar.GrowMode == GrowMode.ChangeLinkTime)
                        {
                            this.Appointment.DateBegin = dt;
                        }
                        else
                        {
                            Appointment[] linked = this.Appointment.Linked;
                            DateTime lastStop = DateTime.MinValue;
                            // The loop starts at this appointment. The gap before each later
                            // member is taken from old positions before that member moves.
                            for (int i = Array.IndexOf<Appointment>(linked, this.Appointment); i < linked.Length; i++)
                            {
                                Appointment ap = linked[i];
                                if (lastStop != DateTime.MinValue)
                                {
                                    dt += ap.dateStart - lastStop;
                                }
                                lastStop = ap.dateStop;
                                TimeSpan length = ap.DateEnd - ap.DateBegin;
                                ap.Move(dt, dt + length, ap.AllDay);
                                dt = ap.DateEnd;
                            }
                        }
                    }
                }
                else
                {
                    // End edge: dt is a slot start, so one step is added to reach the slot's end.
                    dt += step;
                    if (this.Appointment.DateBegin < dt)
                    {
                        // In ChangeLinkTime the next linked appointment's begin follows the new
                        // end plus the gap, clamped so the next keeps at least one step. Example:
                        // next 12:00-13:00, gap 0:30, step 0:30 clamps the end at 12:00 - 0:30...
                        // end = 13:00 - 0:30 - 0:30 = 12:00.
                        if (this.calendar.GrowMode == GrowMode.ChangeLinkTime)
                        {
                            Appointment next = this.Appointment.NextLinked;
                            if (next != null)
                            {
                                TimeSpan space = next.DateBegin - this.Appointment.DateEnd;
                                if (dt > ((next.DateEnd - step) - space))
                                {
                                    dt = (next.DateEnd - step) - space;
                                }
                                next.DateBegin = dt + space;
                            }
                        }
                        else
                        {
                            // In the other modes every later linked appointment is shifted by the
                            // change of this end, keeping each one's length and the gaps between
                            // them.
                            DateTime moved = dt;
                            Appointment[] linked = this.Appointment.Linked;
                            DateTime lastStop = this.Appointment.dateStop;
                            for (int i = Array.IndexOf<Appointment>(linked, this.Appointment) + 1; i < linked.Length; i++)
                            {
                                Appointment ap = linked[i];
                                moved += ap.dateStart - lastStop;
                                lastStop = ap.dateStop;
                                TimeSpan length = ap.DateEnd - ap.DateBegin;
                                ap.Move(moved, moved + length, ap.AllDay);
                                moved = ap.DateEnd;
                            }
                        }
                        // This end is set after the neighbours have been adjusted.
                        this.Appointment.DateEnd = dt;
                    }
                }
            }

            public void Restore()
            {
                this.GrowTo(this.Start, TimeSpan.Zero);
            }

            /// <summary>
            /// Same contract as the move handler's SetValid, applied to the whole linked chain of
            /// the resized appointment.
            /// </summary>
            public bool SetValid(bool valid)
            {
                if (valid == this.Valid)
                {
                    return false;
                }
                this.Valid = valid;
                foreach (Appointment ap in this.Appointment.Linked)
                {
                    ap.isGhost = !this.Valid;
                }
                return true;
            }
        }

        /// <summary>
        /// Holds the print rectangle for the duration of Print. Only its width and height are read,
        /// because Print applies the rectangle's position through the Graphics transform.
        /// </summary>
        private class PrintInfo
        {
            private readonly Rectangle rt;

            public PrintInfo(Rectangle rt)
            {
                this.rt = rt;
            }

            public int Height
            {
                get
                {
                    return this.rt.Height;
                }
            }

            public int Width
            {
                get
                {
                    return this.rt.Width;
                }
            }
        }
    }
}

using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;
using System.Globalization;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using BraraVo.Forms.Design;

namespace BraraVo.Calendars
{
    /// <summary>
    /// Defines a root class for calendar controls
    /// </summary>
    [ComVisible(true)]
    public abstract class RootCalendar : Control, IResyncable
    {
        internal const int requiredWidth = 40;

        /// <summary>
        /// A maximal, possible value of date property.
        /// </summary>
        public static readonly DateTime MaxDateTime = new DateTime(2100, 1, 1);
        /// <summary>
        /// A minimal, possible value of date property. 
        /// </summary>
        public static readonly DateTime MinDateTime = new DateTime(1900, 1, 1);

        private readonly PropertiesContainer pc;


        /// <summary>
        /// Initializes a new instance of the RootCalendar class.
        /// </summary>
        /// <param name="root"></param>
        protected RootCalendar(RootCalendar root)
        {
            AllowDrop = true;

            if (root == null)
            {
                pc = new PropertiesContainer();
                Appointments.calendar = this;
                Resources.parent = this;
            }
            else
                pc = root.pc;
        }

        #region properties

        /// <summary>
        /// Gets or sets a value indicating whether drag-and-drop operations are allowed in the control.
        /// </summary>
        [DefaultValue(true)]
        new public bool AllowDrop
        {
            get { return base.AllowDrop; }
            set { base.AllowDrop = value; }
        }


        /// <summary>
        /// Gets or sets a value indicating whether appointments can overlay each other.
        /// </summary>
        [Description("Allows to overlay appointments during Drag&Drop.")]
        [Category("Behavior")]
        public bool AllowOverlap
        {
            get { return pc.allowOverlap; }
            set { pc.allowOverlap = value; }
        }


        internal bool AMPM
        {
            get
            {
                switch (this.AmPmMode)
                {
                    case AmPmMode.AmPm:
                        return true;

                    case AmPmMode.Hours24:
                        return false;

                    default:
                        return DateTimeFormatInfo.CurrentInfo.ShortTimePattern.IndexOf("tt") >= 0;
                }
            }
        }


        /// <summary>
        /// Gets or sets a value determining how the time is displayed.
        /// </summary>
        [Description("Determines a format system uses to display time.")]
        [Category("Appearance")]
        public AmPmMode AmPmMode
        {
            get { return pc.amPmMode; }
            set
            {
                pc.amPmMode = value;
                InvalidateControl();
            }
        }


        /// <summary>
        /// Gets a collection of RootAppointment objects assigned to a calendar.
        /// </summary>
        [Description("A list of appointments displayed in a calendar")]
        [Category("Data")]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content)]
        public AppointmentCollection Appointments
        {
            get { return pc.appointments; }
        }


        /// <summary>
        /// Gets or sets a value indicating whether the text of an appointment is editable.
        /// </summary>
        [Description("Value of 'true' enables editing an appointment text in a control")]
        [Category("Behavior")]
        public bool EnableEditInPlace
        {
            get { return pc.enableEditInPlace; }
            set { pc.enableEditInPlace = value; }
        }


        /// <summary>
        /// Gets or sets a value indicating the  
        /// how begin and/or end date/time of a linked appointment located in a common contact 
        /// point of two linked appointments is changed.
        /// </summary>
        [Description("Determines how a date/time of a linked appointment located at a point of contact of two linked appointmets is changed.")]
        [Category("Behavior")]
        public GrowMode GrowMode
        {
            get { return pc.growMode; }
            set { pc.growMode = value; }
        }


        [Category("Appearance")]
        [Description("Gets or sets the ImageList that contains the images displayed in an appointment rectangle.")]
        public ImageList ImageList
        {
            get { return pc.imageList; }

            set
            {
                pc.imageList = value;
                InvalidateControl();
            }
        }


        internal RequestAppointmentsEventArgs LastRequest
        {
            get { return pc.lastRequest; }
            set { pc.lastRequest = value; }
        }


        /// <summary>
        /// Gets or sets the maximum date supported by the control.
        /// </summary>
        [Description("Gets or sets the maximum date and time to be displayed in a calendar.")]
        [Category("Appearance")]
        public DateTime MaxDate
        {
            get { return pc.maxDate; }
            set
            {
                pc.maxDate = value;
                if (pc.minDate > value)
                    pc.minDate = value.AddDays(-1);
                OnMinMaxChange();
                InvalidateControl();
            }
        }


        /// <summary>
        /// Gets or sets the minimum date supported by the control.
        /// </summary>
        [Description("Gets or sets the minimum date and time to be displayed in a calendar.")]
        [Category("Appearance")]
        public DateTime MinDate
        {
            get { return pc.minDate; }
            set
            {
                pc.minDate = value;
                if (pc.maxDate < value)
                    pc.maxDate = value.AddDays(1);
                OnMinMaxChange();
                InvalidateControl();
            }
        }


        /// <summary>
        /// Gets or sets a value determining the way a calendar control is printed.
        /// </summary>
        [Description("Określa sposób drukowania kalendarza, które elementy mają być drukowane.")]
        [Category("Appearance")]
        public PrintingMode PrintingMode
        {
            get { return pc.printingMode; }
            set { pc.printingMode = value; }
        }


        /// <summary>
        /// A list of resources displayed in a control.
        /// </summary>
        [Description("A list of resources displayed in a control.")]
        [Category("Data")]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content)]
        public ResourceCollection Resources
        {
            get { return pc.resources; }
        }


        /// <summary>
        /// Hides a Text from a designer.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        new public string Text
        {
            get { return base.Text; }
        }


        /// <summary>
        /// Gets or sets a value indicating what pieces of information are to be showed on ToolTip.
        /// </summary>
        [Description("Określa zawartość ToolTip, który pojamia się po umieszczeniu kursora myszy nad appointment.")]
        [Category("Behavior")]
        public ToolTipMode ToolTipMode
        {
            get { return pc.toolTipMode; }
            set { pc.toolTipMode = value; }
        }

        #endregion


        #region events

        AppointmentEventHandler fAppointmentChanged;

        /// <summary>
        /// Occurs after changing an appointment datetime or text.
        /// </summary>
        [Category("Action")]
        [Description("Called upon an appointment datetime or text has changed.")]
        public event AppointmentEventHandler AppointmentChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { fAppointmentChanged += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { fAppointmentChanged -= value; }
        }


        EventHandler fDefault;

        /// <summary>
        /// Occurs when appointment default Open action is required.
        /// </summary>
        [Category("Action")]
        [Description("Called by an appointment object’s standard Open action.")]
        public event EventHandler Default
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { fDefault += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { fDefault -= value; }
        }


        EditAppointmentEventHandler fEdited;

        /// <summary>
        /// Occurs after executing an edit operation standard for a calendar.
        /// </summary>
        public event EditAppointmentEventHandler Edited
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { fEdited += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { fEdited -= value; }
        }


        EditAppointmentEventHandler fEditing;

        /// <summary>
        /// Occurs before executing standard edit operation. 
        /// </summary>
        public event EditAppointmentEventHandler Editing
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { fEditing += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { fEditing -= value; }
        }


        EventHandler fFirstDateChanged;

        /// <summary>
        /// Occurs after changing FirstDate property. 
        /// </summary>
        [Category("Property Changed")]
        [Description("An event raised, after a FirstDate property is changed")]
        public event EventHandler FirstDateChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { fFirstDateChanged += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { fFirstDateChanged -= value; }
        }


        GetDayInfoEventHandler fGetDayInfo;

        /// <summary>
        /// Raised when a some day is be being paint. 
        /// </summary>
        [Description("Provides detailed information on a day displayed in a calendar.")]
        [Category("Appearance")]
        public event GetDayInfoEventHandler GetDayInfo
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { fGetDayInfo += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { fGetDayInfo -= value; }
        }


        MergeAppointmentsEventHandler fMergeAppointments;

        /// <summary>
        /// Occurs before a two adjacent appointments are joined into one appointment.
        /// </summary>
        [Category("Action")]
        [Description("Called during merging two adjacent appointments.")]
        public event MergeAppointmentsEventHandler MergeAppointments
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { fMergeAppointments += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { fMergeAppointments -= value; }
        }


        PaintAppointmentEventHandler fPaintAppointment;

        /// <summary>
        /// Occurs before painting an appointment if AppointmentViews are 
        /// attached to a calendar control.
        /// </summary>
        [Category("Appearance")]
        [Description("This event enable you to create your own method of painting an appointment in a calendar.")]
        public event PaintAppointmentEventHandler PaintAppointment
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { fPaintAppointment += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { fPaintAppointment -= value; }
        }


        QueryAppointmentDragEventHandler fQueryAppointmentDrag;

        /// <summary>
        /// Raised , every time an appointment is dragged over a calendar. 
        /// </summary>
        [Description("Checks correctness of a drag&drop operation")]
        [Category("Drag Drop")]
        public event QueryAppointmentDragEventHandler QueryAppointmentDrag
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { fQueryAppointmentDrag += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { fQueryAppointmentDrag -= value; }
        }


        RequestAppointmentsEventHandler fRequestAppointments;

        /// <summary>
        /// Required, when new appointments are to be read into Appointments collection.
        /// </summary>
        [Description("Called, when new appointments are to be read into Appointments collection.")]
        [Category("Data")]
        public event RequestAppointmentsEventHandler RequestAppointments
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { fRequestAppointments += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { fRequestAppointments -= value; }
        }


        AppointmentEventHandler fSelectionChanged;

        /// <summary>
        /// Occurs after changing a selection of days or appointments. 
        /// </summary>
        [Description("An event raised, when selected days or appointments are changed.")]
        [Category("Property Changed")]
        public event AppointmentEventHandler SelectionChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { fSelectionChanged += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { fSelectionChanged -= value; }
        }


        SplitAppointmentEventHandler fSplitAppointment;

        /// <summary>
        /// Called by a calendar control before an appointment is split into two one.
        /// </summary>
        [Category("Action")]
        [Description("Called during an appointment split operation.")]
        public event SplitAppointmentEventHandler SplitAppointment
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { fSplitAppointment += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { fSplitAppointment -= value; }
        }
        #endregion


        #region methods

        /// <summary>
        /// Changes current timespan of displayed positions to requested.
        /// </summary>
        public abstract void EnsureVisible(DateTime dateFrom, DateTime dateTo, int resourceIdx);

        internal virtual void CheckRequestParams(RequestAppointmentsEventArgs args)
        {
        }


        void IResyncable.Resync(bool recalc)
        {
            Resync(recalc);
        }

        internal abstract void InvalidateControl();


        /// <summary>
        /// Raises the AppointmentChanged event.
        /// </summary>
        protected virtual void OnAppointmentChanged(AppointmentEventArgs args)
        {
            if (fAppointmentChanged != null)
                fAppointmentChanged(this, args);

            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnAppointmentChanged(args);
        }


        /// <summary>
        /// Raises control's OnCreateControl method.
        /// </summary>
        protected override void OnCreateControl()
        {
            base.OnCreateControl();
        }


        /// <summary>
        /// Raises the Default event.
        /// </summary>
        protected virtual void OnDefault(EventArgs args)
        {
            if (fDefault != null)
                fDefault(this, args);

            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnDefault(args);
        }


        /// <summary>
        /// Raises the Edited event.
        /// </summary>
        protected virtual void OnEdited(EditAppointmentEventArgs args)
        {
            if (fEdited != null)
                fEdited(this, args);

            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnEdited(args);
        }


        /// <summary>
        /// Raises the Editing event.
        /// </summary>
        protected virtual void OnEditing(EditAppointmentEventArgs args)
        {
            if (fEditing != null)
                fEditing(this, args);

            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnEditing(args);
        }


        /// <summary>
        /// Raises the FirstDateChanged event.
        /// </summary>
        protected virtual void OnFirstDateChanged(EventArgs args)
        {
            if (fFirstDateChanged != null)
                fFirstDateChanged(this, args);

            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnFirstDateChanged(args);
        }


        /// <summary>
        /// Raises the GetDayInfo event.
        /// </summary>
        protected virtual void OnGetDayInfo(GetDayInfoEventArgs args)
        {
            if (fGetDayInfo != null)
                fGetDayInfo(this, args);

            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnGetDayInfo(args);
        }


        /// <summary>
        /// Raises the MergeAppointments event.
        /// </summary>
        protected virtual void OnMergeAppointments(MergeAppointmentsEventArgs args)
        {
            if (fMergeAppointments != null)
                fMergeAppointments(this, args);

            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnMergeAppointments(args);
        }


        /// <summary>
        /// Raises the PaintAppointment event.
        /// </summary>
        /// <param name="args"></param>
        protected void OnPaintAppointment(PaintAppointmentEventArgs args)
        {
            if (fPaintAppointment != null)
                fPaintAppointment(this, args);

            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnPaintAppointment(args);
        }


        /// <summary>
        /// Raises the QueryAppointmentDrag event.
        /// </summary>
        protected virtual void OnQueryAppointmentDrag(QueryAppointmentDragEventArgs args)
        {
            if (fQueryAppointmentDrag != null)
                fQueryAppointmentDrag(this, args);

            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnQueryAppointmentDrag(args);
        }


        /// <summary>
        /// Raises the RequestAppointments event.
        /// </summary>
        protected virtual void OnRequestAppointments(RequestAppointmentsEventArgs args)
        {
            if (fRequestAppointments != null)
                fRequestAppointments(this, args);

            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnRequestAppointments(args);
        }


        /// <summary>
        /// Raises the SelectionChanged event.
        /// </summary>
        protected internal virtual void OnSelectionChanged(AppointmentEventArgs args)
        {
            if (fSelectionChanged != null)
                fSelectionChanged(this, args);

            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnSelectionChanged(args);
        }


        /// <summary>
        /// Raises the SplitAppointment event.
        /// </summary>
        protected virtual void OnSplitAppointment(SplitAppointmentEventArgs args)
        {
            if (fSplitAppointment != null)
                fSplitAppointment(this, args);

            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnSplitAppointment(args);
        }


        internal abstract void OnMinMaxChange();


        /// <summary>
        /// Resets AllowOverlap property to its default value.
        /// </summary>
        public void ResetAllowOverlap()
        {
            AllowOverlap = true;
        }


        /// <summary>
        /// Resets AmPmMode property to its default value.
        /// </summary>
        public void ResetAmPmMode()
        {
            AmPmMode = AmPmMode.System;
        }


        /// <summary>
        /// Resets EnableEditInPlace property to its default value.
        /// </summary>
        public void ResetEnableEditInPlace()
        {
            EnableEditInPlace = true;
        }


        /// <summary>
        /// Resets GrowMode property to its default value.
        /// </summary>
        public void ResetGrowMode()
        {
            GrowMode = GrowMode.ChangeLinkTime;
        }


        /// <summary>
        /// Resets ImageList property to its default value.
        /// </summary>
        public void ResetImageList()
        {
            ImageList = null;
        }


        /// <summary>
        /// Resets MaxDate property to its default value.
        /// </summary>
        public void ResetMaxDate()
        {
            MaxDate = MaxDateTime;
        }


        /// <summary>
        /// Resets MinDate property to its default value.
        /// </summary>
        public void ResetMinDate()
        {
            MinDate = MinDateTime;
        }


        /// <summary>
        /// Resets PrintingMode property to its default value.
        /// </summary>
        public void ResetPrintingMode()
        {
            PrintingMode = PrintingMode.Standard;
        }


        /// <summary>
        /// Resets a ToolTipMode property to its default value.
        /// </summary>
        public void ResetToolTipMode()
        {
            ToolTipMode = ToolTipMode.Text;
        }


        internal void Resync(bool recalc)
        {
            RootCalendar rc = Parent as RootCalendar;

            if (rc != null)
                rc.OnResync(recalc);
            else OnResync(recalc);
        }

        internal abstract void OnResync(bool recalc);

        internal bool shouldSerialize()
        {
            return !(Parent is RootCalendar);
        }


        /// <summary>
        /// Determines whether AllowDrop value should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeAllowDrop()
        {
            return !(Parent is RootCalendar) && !AllowDrop;
        }


        /// <summary>
        /// Determines whether AllowOverlap value should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeAllowOverlap()
        {
            return !(Parent is RootCalendar) && !AllowOverlap;
        }


        /// <summary>
        /// Determines whether AMPM value should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeAmPmMode()
        {
            return !(Parent is RootCalendar) && AmPmMode != AmPmMode.System;
        }


        /// <summary>
        /// Determines whether Appointments collection should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeAppointments()
        {
            return shouldSerialize();
        }


        /// <summary>
        /// Determines whether EnableEditInPlace value should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeEnableEditInPlace()
        {
            return !(Parent is RootCalendar) && !EnableEditInPlace;
        }


        /// <summary>
        /// Determines whether GrowMode value should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeGrowMode()
        {
            return !(Parent is RootCalendar) && GrowMode != GrowMode.ChangeLinkTime;
        }


        /// <summary>
        /// Determines whether ImageList value should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeImageList()
        {
            return !(Parent is RootCalendar) && ImageList != null;
        }


        /// <summary>
        /// Determines whether MaxDate value should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeMaxDate()
        {
            return !(Parent is RootCalendar) && MaxDate != MaxDateTime;
        }


        /// <summary>
        /// Determines whether MinDate value should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeMinDate()
        {
            return !(Parent is RootCalendar) && MinDate != MinDateTime;
        }


        /// <summary>
        /// Determines whether PrintingMode value should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializePrintingMode()
        {
            return !(Parent is RootCalendar) && PrintingMode != PrintingMode.Standard;
        }


        /// <summary>
        /// Determines whether Resources collection should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeResources()
        {
            return shouldSerialize();
        }


        /// <summary>
        /// Determines whether ToolTipMode value should be sirialized in InitializeComponents method.
        /// </summary>
        /// <returns>Value of 'true' indicates that serialization is required.</returns>
        public bool ShouldSerializeToolTipMode()
        {
            return !(Parent is RootCalendar) && ToolTipMode != ToolTipMode.Text;
        }


        internal abstract void startEdit(Appointment app);


        class PropertiesContainer
        {
            public bool allowOverlap;
            public AmPmMode amPmMode;
            public readonly AppointmentCollection appointments;
            public bool enableEditInPlace;
            public GrowMode growMode;
            public ImageList imageList;
            public RequestAppointmentsEventArgs lastRequest;

            public DateTime maxDate;
            public DateTime minDate;
            public PrintingMode printingMode;
            public readonly ResourceCollection resources;
            public ToolTipMode toolTipMode;


            public PropertiesContainer()
            {
                allowOverlap = true;
                enableEditInPlace = true;
                toolTipMode = ToolTipMode.Text;

                minDate = MinDateTime;
                maxDate = MaxDateTime;
                appointments = new AppointmentCollection();
                resources = new ResourceCollection();
            }
        }
        #endregion


    }
}

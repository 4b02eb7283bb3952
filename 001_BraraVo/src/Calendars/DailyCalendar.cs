/*
 * Renders a calendar in which each column is one date for one resource, with a band of all-day
 * appointments above a grid of time rows anchored to the bottom edge. initHoursDays splits the
 * appointments into all-day and timed lists, and itemsInit gives them side-by-side lanes. These
 * cached results stay until OnResync clears them. GetRegionRectangle, GetColumn and
 * getColumnsRectangle turn dates, resources and times into pixels from the current control size,
 * and the hit tests reverse that mapping for clicks, drags and keyboard moves. FirstDate,
 * FirstResource, FirstHour and FirstHourOfDay set the visible window, and their setters resync and
 * rebuild the scroll bars.
 */
namespace BraraVo.Calendars
{
  using System;
  using System.Drawing;
  using System.Drawing.Drawing2D;
  using System.Collections;
  using System.ComponentModel;
  using System.Windows.Forms;
  using System.Runtime.InteropServices;

  /// <summary>
  /// Summary description for DailyCalendar.
  /// </summary>
  [ComVisible(true),Guid("AFFCA82A-4BDD-4f48-A03D-60A35A15018C"),
  ToolboxItem(true),
  Designer(typeof(BraraVo.Calendars.Design.BaseCalendarDesigner))]
  public class DailyCalendar : BraraVo.Calendars.BaseCalendar
  {

    #region Private constructs

    /// <summary>
    /// Lane placement for one appointment, filled by itemsInit at the same index the appointment
    /// has in its sorted list. Index is the lane the appointment occupies within its resource.
    /// Count is the number of lanes used by its group of overlapping appointments, so its drawn
    /// width is the column width divided by Count.
    /// </summary>
    private struct CurrentItem
    {
      public int Index;
      public int Count;
    }

    /// <summary>
    /// Screen areas that HitTest reports and GetRegionRectangle lays out; the hours label runs down
    /// the left edge, and the others sit to its right.
    /// </summary>
    public enum Regions
    {
      HoursLabel,
      ResourcesLabel,
      DaysLabel,
      HoursWorkspace,
      DaysWorkspace
    }

    #endregion

    #region Private fields

    /// <summary>
    /// The colors come in pairs that give a gradient's start and end; the setter of each first
    /// color moves its second color along while the two are still equal.
    /// </summary>
    private Color daysWorkspaceColor;
    private Color daysWorkspaceColorSecond;
    private Color daysLabelColor;
    private Color daysLabelColorSecond;
    private Color hoursLabelColor;
    private Color hoursLabelColorSecond;
    private Color resourcesLabelColor;
    private Color resourcesLabelColorSecond;
    private Color selectedDayColor;

    /// <summary>
    /// Number of columns shown side by side; a column is one date for one resource, so with three
    /// resources six columns cover two days.
    /// </summary>
    private int visibleColumns;
    /// <summary>
    /// Leftmost visible date; the FirstDate setter rejects any time part, while setFirst writes the
    /// field directly.
    /// </summary>
    private System.DateTime firstDate;
    private int firstResource;
    /// <summary>
    /// Time of the top visible row, kept under one day and passed through round by the FirstHour
    /// setter.
    /// </summary>
    private TimeSpan firstHour;
    /// <summary>
    /// Offset at which every column's day begins: the column for a date covers that date plus this
    /// offset up to the same time on the next date, which is why many methods subtract it before
    /// taking .Date.
    /// </summary>
    private TimeSpan firstHourOfDay;
    private bool allDayVisible;
    private bool allowDateChange;
    private bool showFullDay;
    private ContentAlignment textAlign;
    private ContentAlignment textAllDayAlign;
    private ContentAlignment textHeaderAlign;
    private string dateLabelFormat;
    private ImageTextAlign imageAlign;
    private ImageHAlign resourceImageAlign;

    /// <summary>
    /// Default top row, shared by the constructor, ShouldSerializeFirstHour and ResetFirstHour so
    /// that all three agree.
    /// </summary>
    private static TimeSpan defaultHour = new TimeSpan(7, 0, 0);
    /// <summary>
    /// Shared empty list that both caches point to when nothing is loaded; itemsHours and itemsDays
    /// are not rebuilt in that case.
    /// </summary>
    private static readonly ArrayList EmptyArray = new ArrayList(0);

    /// <summary>
    /// Pixel height of one time row; all hour-grid geometry and hit testing are whole multiples of
    /// it.
    /// </summary>
    private const int hourTaskHeight = 19;
    /// <summary>
    /// Pixel height of one all-day lane; the all-day band reserves this times the lane count.
    /// </summary>
    private const int dayTaskHeight = 21;
    /// <summary>
    /// The value -1 means the all-day lane count has not been computed yet; the DayTaskCount getter
    /// then rebuilds both appointment caches.
    /// </summary>
    private int dayTaskCount = -1;
    /// <summary>
    /// When zero, measures derives the label height from the font instead.
    /// </summary>
    private int daysLabelHeight;
    /// <summary>
    /// Height of the day label row, and also of the resource label row when there is one; measures
    /// refreshes it at the start of every paint.
    /// </summary>
    private int labelHeight;

    /// <summary>
    /// Cached appointment lists for the hour grid and for the all-day band, null until
    /// initHoursDays runs. itemsHours and itemsDays line up index by index with them after
    /// itemsInit sorts them.
    /// </summary>
    private ArrayList currentHours, currentDays;
    private CurrentItem[] itemsHours, itemsDays;

    /// <summary>
    /// Width of the busy strip on the left of timed appointments, and height of the grips drawn
    /// above and below a selected one; the hit tests and the drag correction rely on the same
    /// value.
    /// </summary>
    public const int MarkerWidth = 6;

    #endregion

    #region Private methods

    /// <summary>
    /// Sorts arr in place, then sweeps it once, keeping for each resource an array of the
    /// appointments that hold each lane. When a new appointment arrives, lanes whose holder has
    /// ended are freed; once all are free the group is closed and its members get Count. Example: A
    /// 9:00–10:00, B 9:30–11:00 and C 10:00–11:00 on one resource give A lane 0 and B lane 1; at C,
    /// A's lane frees but B stays, so C takes lane 0, all three end with Count 2, and the method
    /// returns 2.
    /// </summary>
    private int itemsInit(ArrayList arr, out CurrentItem[] items)
    {
      // The sweep relies on the order that Appointment.CompareTo gives. items is indexed by sorted
      // position, and callers later find an appointment's entry with IndexOf on this same, now
      // sorted, list.
      arr.Sort(new AppointmentComparer());
      int resCount = ResCount;
      // Each resource starts with one lane; null marks a free lane, and the array only grows, by
      // one slot at a time, when every lane is busy.
      Appointment[][] appsInRes = new Appointment[resCount][];
      for (int i = 0; i < appsInRes.Length; i++)
        appsInRes[i] = new Appointment[1];
      items = new CurrentItem[arr.Count];
      // lastPos is the lane count of the resource's open group, curFirst is the sorted position
      // where that group began, and curArrPos is how many lanes are occupied right now.
      int[] lastPos = new int[resCount];
      int[] curFirst = new int[resCount];
      int[] curArrPos = new int[resCount];
      for (int i = 0; i < arr.Count; i++)
      {
        Appointment ap = (Appointment)arr[i];
        int ri = ap.ResourceIndex;
        // An appointment whose resource index is past ResCount gets no lane, and its items entry
        // keeps Index 0 and Count 0.
        if (ri >= appsInRes.Length)
          continue;
        Appointment[] resApps = appsInRes[ri];
        // Frees every lane whose appointment, rounded, stops no later than the new one starts, and
        // stops scanning once no lane is occupied.
        for (int j = 0; j < resApps.Length && curArrPos[ri] > 0; j++)
        {
          if (resApps[j] != null && round(resApps[j].dateStop, true) <= round(ap.dateStart, false))
          {
            resApps[j] = null;
            // The last busy lane just freed, so the group is closed: every appointment of this
            // resource from curFirst up to the current one gets the group's lane count, and the
            // next group counts from zero.
            if (--curArrPos[ri] == 0)
            {
              int pos = curFirst[ri];
              for (; pos < i; pos++)
              {
                Appointment u = (Appointment)arr[pos];
                if (u.ResourceIndex == ri)
                  items[pos].Count = lastPos[ri];
              }
              curFirst[ri] = pos;
              lastPos[ri] = 0;
            }
          }
        }
        // Takes the lowest free lane, so appointments fill lanes from the left and a group only
        // widens when it has to.
        int itemIndex = Array.IndexOf(resApps, null);
        if (itemIndex < 0)
        {
          itemIndex = resApps.Length;
          Appointment[] newResApps = new Appointment[resApps.Length + 1];
          resApps.CopyTo(newResApps, 0);
          appsInRes[ri] = resApps = newResApps;
        }
        resApps[itemIndex] = ap;
        items[i].Index = itemIndex;
        // lastPos tracks the highest lane used in the open group plus one, and that becomes every
        // member's Count.
        if (itemIndex >= lastPos[ri])
        {
          lastPos[ri] = itemIndex + 1;
        }
        curArrPos[ri]++;
      }
      // Closes the groups still open when the list runs out, giving their remaining members the
      // current lane count.
      for (int ri = 0; ri < resCount; ri++)
      {
        int pos = curFirst[ri];
        for (; pos < arr.Count; pos++)
        {
          Appointment u = (Appointment)arr[pos];
          if (u.ResourceIndex == ri)
            items[pos].Count = lastPos[ri];
        }
      }

      // Returns the largest lane array over all resources, which is the widest group anywhere. For
      // the all-day list this becomes the band's lane count.
      int max = appsInRes[0].Length;
      for (int i = 1; i < resCount; i++)
      {
        if (appsInRes[i].Length > max)
          max = appsInRes[i].Length;
      }
      return max;
    }

    /// <summary>
    /// Both caches are rebuilt only while the control is visible or printing and has appointments;
    /// otherwise both point at the shared empty list and the band has zero lanes. Appointments that
    /// e.Check rejects are left out. All-day appointments go to the band only when AllDayVisible is
    /// set, and otherwise they are laid out in the hour grid. The timed list's return value is
    /// dropped because only per-group lane counts matter there.
    /// </summary>
    private void initHoursDays()
    {
      if (Visible || IsPrinting)
      {
        RequestAppointmentsEventArgs e = forceAppointments();
        if (Appointments.Count != 0)
        {
          currentHours = new ArrayList();
          currentDays = new ArrayList();
          foreach (Appointment ap in Appointments)
          {
            if (!e.Check(ap))
              continue;
            (ap.AllDay && AllDayVisible ? currentDays : currentHours).Add(ap);
          }
          dayTaskCount = itemsInit(currentDays, out itemsDays);
          itemsInit(currentHours, out itemsHours);
          return;
        }
      }
      currentHours = currentDays = EmptyArray;
      dayTaskCount = 0;
    }

    /// <summary>
    /// Number of whole time rows that fit below the labels, the all-day band and the scroll bar.
    /// Example: height 400, labels of 20 and 20, two band lanes (42) and a scroll bar of 17 leave
    /// 301 pixels, which is 15 rows of 19. The result is also capped at one day of rows, for
    /// instance 48 at a 30-minute resolution.
    /// </summary>
    private int hourItemCount
    {
      get
      {
        int height = InternalHeight - labelHeight;
        if (this.isResourceBar)
          height -= labelHeight;
        // The band always reserves at least one lane while visible, even with no all-day
        // appointments.
        if (AllDayVisible)
          height -= Math.Max(DayTaskCount, 1) * dayTaskHeight;
        height -= HorizontalScrollBarHeight;
        int visibleItems = height / hourTaskHeight;
        int maxItems = (int)CalendarTools.Div(OneDay, minsResolution, true);
        return Math.Max(0, Math.Min(visibleItems, maxItems));
      }
    }

    /// <summary>
    /// Width left for content once the vertical scroll bar is taken off.
    /// </summary>
    private int clientWidth
    {
      get
      {
        return InternalWidth - VerticalScrollBarWidth;
      }
    }

    /// <summary>
    /// If both selection ends fall on midnight, the selection is treated as whole days and the
    /// keyboard moves in one-day steps; otherwise it moves one resolution step.
    /// </summary>
    private TimeSpan cursorTime
    {
      get
      {
        if (SelectedDateBegin.TimeOfDay == TimeSpan.Zero && SelectedDateEnd.TimeOfDay == TimeSpan.Zero)
          return OneDay;
        return minsResolution;
      }
    }

    /// <summary>
    /// Accessing CurrentHours, CurrentDays or DayTaskCount after OnResync has cleared the caches
    /// triggers a rebuild through initHoursDays.
    /// </summary>
    private ArrayList CurrentHours
    {
      get
      {
        if (currentHours == null)
          initHoursDays();
        return currentHours;
      }
    }

    private ArrayList CurrentDays
    {
      get
      {
        if (currentDays == null)
          initHoursDays();
        return currentDays;
      }
    }

    private int DayTaskCount
    {
      get
      {
        if (dayTaskCount == -1)
          initHoursDays();
        return dayTaskCount;
      }
    }

    /// <summary>
    /// The resource label row and per-resource column stepping exist only when Resources is not
    /// empty.
    /// </summary>
    private bool isResourceBar
    {
      get
      {
        return Resources.Count > 0;
      }
    }

    /// <summary>
    /// The all-day band is the strip between the label rows and the hour grid, and it takes
    /// whatever height the whole rows of the grid leave. Example: height 400, 15 rows (285), labels
    /// 20 and 20 and a scroll bar of 17 leave a band of 58 pixels.
    /// </summary>
    private Rectangle getDaysWorkspaceRt()
    {
      int spaceHeight = hourItemCount * hourTaskHeight;
      int addHeight = isResourceBar ? labelHeight : 0;
      return new Rectangle(hoursLabelWidth, labelHeight + addHeight,
        Math.Max(0, clientWidth - hoursLabelWidth),
        Math.Max(0, InternalHeight - spaceHeight - addHeight - labelHeight
        - HorizontalScrollBarHeight));
    }

    /// <summary>
    /// Uses DaysLabelHeight when it is set, otherwise the measured height of a sample date string
    /// in the control font plus 6 pixels of padding.
    /// </summary>
    private void measures(Graphics g)
    {
      this.labelHeight = DaysLabelHeight != 0 ? DaysLabelHeight : (int)g.MeasureString
        ("2002-12-31", Font).Height + 6;
    }

    /// <summary>
    /// With recalc, clears the appointment caches and the lane count so that the next access
    /// rebuilds them, and pulls firstResource back inside the current resource count. The
    /// invalidate happens in every case.
    /// </summary>
    internal override void OnResync(bool recalc)
    {
      if (recalc)
      {
        currentHours = currentDays = null;
        dayTaskCount = -1;
        if (firstResource >= ResCount)
          firstResource = ResCount - 1;
      }
      Invalidate();
    }

    private TimeSpan hourMinus(TimeSpan ts)
    {
      if (this.FirstHourOfDay != TimeSpan.Zero)
      {
        ts -= this.FirstHourOfDay;
        if (ts < TimeSpan.Zero)
          ts = ts.Add(OneDay);
      }
      return ts;
    }

    /// <summary>
    /// Steps to the next column in display order: the next resource on the same date, then resource
    /// 0 of the following date. Example with three resources: (Mon, 2) becomes (Tue, 0). Without
    /// resources, it just moves one day.
    /// </summary>
    private void Increment(ref DateTime date, ref int resourceIndex)
    {
      if (isResourceBar)
      {
        if (++resourceIndex < Resources.Count)
          return;
        resourceIndex = 0;
        date = date.AddDays(1);
      }
      else
        date = date.AddDays(1);
    }

    /// <summary>
    /// Mirror of Increment: (Tue, 0) with three resources becomes (Mon, 2).
    /// </summary>
    private void Decrement(ref DateTime date, ref int resourceIndex)
    {
      if (isResourceBar)
      {
        if (--resourceIndex >= 0)
          return;
        resourceIndex = Resources.Count - 1;
        date = date.AddDays(-1);
      }
      else
        date = date.AddDays(-1);
    }

    /// <summary>
    /// Moves the selected resource by delta. It returns true when the caller must move the date as
    /// well: when there are no resources, or when the index wraps past either end, in which case
    /// resourceIndex holds the wrapped value but SelectedResource is left unchanged. Otherwise it
    /// sets SelectedResource itself and returns false.
    /// </summary>
    private bool addColumnIndex(int delta, out int resourceIndex)
    {
      resourceIndex = SelectedResource;
      if (!isResourceBar)
        return true;
      resourceIndex += delta;
      if (resourceIndex >= Resources.Count)
      {
        resourceIndex = 0;
        return true;
      }
      if (resourceIndex < 0)
      {
        resourceIndex = Resources.Count - 1;
        return true;
      }
      SelectedResource = resourceIndex;
      return false;
    }

    /// <summary>
    /// Moves the left edge to a date and resource without the property setters' checks, doing
    /// nothing when nothing changes or when stopEdit(false) refuses. The scroll handler passes
    /// false so the bar it is dragging is not rebuilt in the middle of a drag.
    /// </summary>
    private void setFirst(DateTime dt, int r, bool withScrollbars)
    {
      if ((FirstDate == dt && FirstResource == r) || !stopEdit(false))
        return;
      firstResource = r;
      firstDate = dt;
      Resync(true);
      OnFirstDateChanged(EventArgs.Empty);
      if (withScrollbars)
        initScrollBars();
    }

    #endregion

    #region Protected methods

    /// <summary>
    /// The paint order matters: the hour grid goes first, then the labels, the all-day band and the
    /// link lines are drawn over it, and the base painting comes last.
    /// </summary>
    protected override void OnPaint(PaintEventArgs pe)
    {
      this.noFittedAps.Clear();
      Graphics g = pe.Graphics;
      // labelHeight must be refreshed before any region rectangle is computed, since every region
      // depends on it.
      measures(g);
      this.paintHoursWorkspace(g);
      this.paintHoursLabel(g);
      this.paintDaysLabel(g);
      this.paintResourcesLabel(g);
      this.paintDaysWorkspace(g);
      this.paintLinks(g);
      this.paintScrollbarSpace(g);
      baseOnPaint(pe);
    }

    protected virtual void OnFirstHourChanged(EventArgs args)
    {
      if (this.FirstHourChanged != null)
        FirstHourChanged(this, args);
    }

    protected virtual void OnVisibleColumnsChanged(EventArgs args)
    {
      if (this.VisibleColumnsChanged != null)
        VisibleColumnsChanged(this, args);
    }

    /// <summary>
    /// Assigning FirstHour to itself sends it back through the setter, which rounds it to the new
    /// resolution and realigns the scroll bars.
    /// </summary>
    protected override void OnHoursResolutionChanged(EventArgs args)
    {
      base.OnHoursResolutionChanged(args);
      FirstHour = FirstHour;
    }

    /// <summary>
    /// Jumps back to MinDate when FirstDate falls before it, or when MaxDate sits within the
    /// visible columns.
    /// </summary>
    internal override void OnMinMaxChange()
    {
      if (FirstDate < MinDate.Date || VisibleColumns >= GetColumn(MaxDate.Date, 0))
        FirstDate = MinDate.Date;
    }

    /// <summary>
    /// When nothing is selected, selects a zero-length point at the top visible row of the first
    /// visible date.
    /// </summary>
    internal override void checkSelected()
    {
      if (SelectedDateBegin == DateTime.MinValue)
      {
        SelectedDateBegin = FirstDate.Add(FirstHour);
        SelectedDateEnd = SelectedDateBegin;
      }
    }

    /// <summary>
    /// The scroll value is a column index counted from MinDate: NewValue / ResCount is the day
    /// offset and the remainder is the resource. Example with three resources: value 7 gives
    /// MinDate plus two days, resource 1, or resource 0 when ShowFullDay is set. When the drag ends
    /// within the outer tenth of the range at either side, and date changes are allowed, the scroll
    /// window is re-centred.
    /// </summary>
    protected override void HScroll_Scroll(object sender, ScrollEventArgs args)
    {
      if ((args.Type != ScrollEventType.EndScroll))
      {
        DateTime newFirstDate = MinDate.AddDays(args.NewValue / this.ResCount);
        int i = ShowFullDay ? 0 : args.NewValue % this.ResCount;
        this.setFirst(newFirstDate, i, false);
      }
      else if (this.AllowDateChange)
      {
        int currentValue = hScroll.Value - hScroll.Minimum;
        int range = hScroll.Maximum - hScroll.Minimum;
        bool change = false;
        if (currentValue < range / 10)
          change = true;
        if (currentValue + hScroll.LargeChange > range - range / 10)
          change = true;
        if (change)
          this.initScrollBars();
      }
    }

    /// <summary>
    /// The scroll value is seconds from FirstHourOfDay, wrapped into one day. Example: a
    /// FirstHourOfDay of 6:00 and a value of 72000 (20 hours) give 26:00, which wraps to 2:00.
    /// </summary>
    internal override void vScroll_Scroll(object sender, ScrollEventArgs args)
    {
      TimeSpan hour = TimeSpan.FromSeconds(args.NewValue);
      hour += FirstHourOfDay;
      if (hour >= OneDay)
        hour -= OneDay;
      FirstHour = hour;
    }

    /// <summary>
    /// Rebuilds both scroll bars from the current window. Horizontal positions are column indexes
    /// from MinDate. With date changes allowed, the bar covers a sliding window of 40 columns each
    /// side of the current one, clamped to the MinDate..MaxDate range. Example: ResCount 2 and
    /// first index 100 give minimum 60 and maximum 142. Without date changes, the range is confined
    /// to the days currently shown.
    /// </summary>
    internal override void initScrollBars()
    {
      int dayScroll = 40;
      TimeSpan span1 = (FirstDate - MinDate);
      int firstIndex = ResCount * (int)span1.TotalDays + FirstResource;
      if (this.AllowDateChange)
      {
        this.hScroll.Minimum = Math.Max(firstIndex - dayScroll, 0);
        TimeSpan span2 = (MaxDate - MinDate);
        int maxIndex = ResCount * (int)span2.TotalDays;
        this.hScroll.Maximum = Math.Min(firstIndex + dayScroll + ResCount, maxIndex);
      }
      else
      {
        TimeSpan daysSpan = FirstDate.Date - MinDate.Date;
        this.hScroll.Minimum = ResCount * (int)daysSpan.TotalDays;
        // visDays rounds the visible columns up to whole days: 5 columns over 2 resources gives 3
        // days.
        int visDays = ((VisibleColumns - 1) / ResCount + 1);
        this.hScroll.Maximum = hScroll.Minimum + visDays * ResCount - 1;
      }
      this.hScroll.Value = firstIndex;
      this.hScroll.LargeChange = VisibleColumns;
      this.hScroll.SmallChange = this.ShowFullDay ? this.Resources.Count : 1;
      CalendarTools.CheckScroll(this.hScroll, true);

      // Vertical positions are seconds from FirstHourOfDay across one day. The bar is disabled
      // when the visible rows already cover a whole day, or when there are no rows or no grid
      // width.
      int firstPos = (int)this.FirstHourOfDay.TotalSeconds;
      int visItems = hourItemCount;
      int sMins = (int)minsResolution.TotalSeconds;
      int visSecs = sMins * visItems;
      this.vScroll.Enabled = (visSecs < 24 * 60 * 60);
      if (this.vScroll.Enabled)
      {
        this.vScroll.Minimum = 0;
        this.vScroll.Maximum = 60 * 60 * 24;
        this.vScroll.Value = (int)FirstHour.TotalSeconds - firstPos;
        this.vScroll.SmallChange = sMins;
        this.vScroll.LargeChange = visSecs;
        this.vScroll.Enabled = visItems > 0
          && GetRegionRectangle(Regions.HoursWorkspace).Width > 0;
      }

      // Pulls FirstHour back so that the last row ends no later than one day past FirstHourOfDay.
      // Example: FirstHourOfDay 0, 16 rows of 30 minutes (28800 s) and FirstHour 20:00 give 72000
      // + 28800 > 86400, so FirstHour becomes 57600 s, which is 16:00.
      if ((int)(FirstHour.TotalSeconds) + visSecs > 60 * 60 * 24 + firstPos)
        FirstHour = TimeSpan.FromSeconds(60 * 60 * 24 + firstPos - visSecs);
    }

    #endregion

    #region Public methods

    #region Hit tests

    /// <summary>
    /// The regions are tested in a fixed order, and any point outside the four tested rectangles,
    /// the scroll bar area included, counts as DaysLabel.
    /// </summary>
    public DailyCalendar.Regions HitTest(Point pt)
    {
      Rectangle dwRt = this.GetRegionRectangle(DailyCalendar.Regions.DaysWorkspace);
      if (dwRt.Contains(pt))
        return DailyCalendar.Regions.DaysWorkspace;

      Rectangle resRt = GetRegionRectangle(DailyCalendar.Regions.ResourcesLabel);
      if (resRt.Contains(pt))
        return DailyCalendar.Regions.ResourcesLabel;

      Rectangle hoursLabelRt = GetRegionRectangle(DailyCalendar.Regions.HoursLabel);
      if (hoursLabelRt.Contains(pt))
        return Regions.HoursLabel;

      Rectangle hwRt = GetRegionRectangle(Regions.HoursWorkspace);
      if (hwRt.Contains(pt))
        return Regions.HoursWorkspace;

      return DailyCalendar.Regions.DaysLabel;
    }

    /// <summary>
    /// Combines the column date with the row time. Times before FirstHourOfDay belong to the next
    /// calendar day, because a column runs past midnight up to FirstHourOfDay. A point outside the
    /// hour grid yields the column date at midnight, and a point outside every column yields
    /// DateTime.MinValue.
    /// </summary>
    public override DateTime HitDateTimeTest(Point pt)
    {
      DateTime dt = hitDayTest(pt);
      if (dt == DateTime.MinValue)
        return DateTime.MinValue;
      TimeSpan ts = HitHourTest(pt);
      if (ts == TimeSpan.MinValue)
        ts = TimeSpan.Zero;
      else if (ts < this.FirstHourOfDay)
        ts += OneDay;
      return dt + ts;
    }

    /// <summary>
    /// Walks dates from FirstDate until a day rectangle contains the point, and gives up once the
    /// rectangles start past the control's width.
    /// </summary>
    private System.DateTime hitDayTest(Point pt)
    {
      DateTime dt = FirstDate;
      while (true)
      {
        Rectangle rt = GetDayRectangle(dt);
        if (rt.Left > InternalWidth)
          return DateTime.MinValue;
        if (rt.Contains(pt))
          return dt;
        dt = dt.AddDays(1);
      }
    }

    /// <summary>
    /// Walks the columns in display order from the first visible one. It returns 0 rather than a
    /// failure value once the columns pass the right edge.
    /// </summary>
    public override int HitResourceTest(Point pt)
    {
      Rectangle wrt = new Rectangle(this.hoursLabelWidth, 0,
        this.InternalWidth - this.hoursLabelWidth - this.VerticalScrollBarWidth, this.InternalHeight);
      DateTime dt = FirstDate;
      int res = FirstResource;
      while (true)
      {
        Rectangle rt = getResourceRectangle(wrt, dt, res);
        if (rt.Contains(pt))
          return res;
        if (rt.Left > wrt.Right)
          return 0;
        Increment(ref dt, ref res);
      }
    }

    /// <summary>
    /// Timed appointments resize vertically and all-day ones horizontally.
    /// </summary>
    internal override Cursor getCursorAppearance(Point pt, Appointment ap)
    {
      if (!ap.AllDay)
        return Cursors.SizeNS;
      else
        return Cursors.SizeWE;
    }

    /// <summary>
    /// When date changes are not allowed, a selection is dropped if it starts before FirstDate, or
    /// ends later than the day after the last visible column's date.
    /// </summary>
    internal override void updateSelection(System.DateTime dateBegin, System.DateTime dateEnd,
      int resource, bool growEnd, bool ensureSelection)
    {
      if (!this.AllowDateChange)
      {
        if (dateBegin.Date < FirstDate)
          return;
        else
        {
          DateTime dt = FirstDate;
          int res = FirstResource;
          // This runs VisibleColumns − 1 times, so dt ends on the last visible column's date.
          for (int i = this.VisibleColumns; --i > 0; )
            Increment(ref dt, ref res);
          if (dateEnd > dt.AddDays(1))
            return;
        }
      }
      base.updateSelection(dateBegin, dateEnd, resource, growEnd, ensureSelection);
    }

    /// <summary>
    /// Rows are anchored to the bottom edge, so wHeight is the top of the grid. Example: height
    /// 400, 15 rows (285) and a scroll bar of 17 give 98; a Y of 150 is (150 − 98) / 19 = row 2, so
    /// the result is FirstHour plus two resolution steps. The result is not wrapped at one day.
    /// </summary>
    private TimeSpan HitHourTest(Point pt)
    {
      if ((pt.X < 0) || (pt.X >= clientWidth))
        return TimeSpan.MinValue;
      int tasks = hourItemCount;
      int wHeight = InternalHeight - tasks * hourTaskHeight - HorizontalScrollBarHeight;
      if (pt.Y < wHeight)
        return TimeSpan.MinValue;
      pt.Y -= wHeight;
      pt.Y /= hourTaskHeight;
      return FirstHour + CalendarTools.Mul(minsResolution, pt.Y);
    }

    /// <summary>
    /// With the all-day band hidden, a drag over the label rows is refused. While an edge of a
    /// selected timed appointment is being dragged, the point is shifted by MarkerWidth to cancel
    /// out the grip that getHoursRt adds above or below that appointment.
    /// </summary>
    internal override bool recalcPointOnDrag(ref Point pt)
    {
      if (!this.AllDayVisible)
      {
        DailyCalendar.Regions r = this.HitTest(pt);
        if (r == DailyCalendar.Regions.ResourcesLabel || r == Regions.DaysLabel)
          return false;
      }
      BaseCalendar.GrowAppointmentHandler gh = this.mouseHandler as BaseCalendar.GrowAppointmentHandler;
      if (gh != null && !gh.Appointment.AllDay && gh.Appointment.Selected)
      {
        if (gh.Begin)
          pt.Y += MarkerWidth;
        else
          pt.Y -= MarkerWidth;
      }
      return true;
    }

    /// <summary>
    /// The dragged appointment becomes all-day only when the band is shown and the point lies over
    /// the band or the day labels.
    /// </summary>
    internal override bool recalcAllDayOnDrag(Point pt, Appointment ap)
    {
      if (!this.AllDayVisible)
        return false;
      DailyCalendar.Regions r = this.HitTest(pt);
      return r == Regions.DaysWorkspace || r == Regions.DaysLabel;
    }

    /// <summary>
    /// Selected appointments are tested first because they are painted last, on top. A click on an
    /// overlap therefore hits the one the user sees. Only the list for the region under the point
    /// is searched.
    /// </summary>
    public override Appointment HitAppointmentTest(Point pt)
    {
      if (HitTest(pt) == Regions.DaysWorkspace)
      {
        foreach (Appointment ap in CurrentDays)
        {
          if (!ap.Selected)
            continue;
          Rectangle[] rects = GetAppointmentRectangles(ap);
          for (int i = 0; i < rects.Length; i++)
          {
            Rectangle rt = rects[i];
            if (rt.Contains(pt))
              return ap;
          }
        }
        foreach (Appointment ap in CurrentDays)
        {
          if (ap.Selected)
            continue;
          Rectangle[] rects = GetAppointmentRectangles(ap);
          for (int i = 0; i < rects.Length; i++)
          {
            Rectangle rt = rects[i];
            if (rt.Contains(pt))
              return ap;
          }
        }
      }
      else
      {
        foreach (Appointment ap in CurrentHours)
        {
          if (!ap.Selected)
            continue;
          Rectangle[] rects = GetAppointmentRectangles(ap);
          for (int i = 0; i < rects.Length; i++)
          {
            Rectangle rt = rects[i];
            if (rt.Contains(pt))
              return ap;
          }
        }
        foreach (Appointment ap in CurrentHours)
        {
          if (ap.Selected)
            continue;
          Rectangle[] rects = GetAppointmentRectangles(ap);
          for (int i = 0; i < rects.Length; i++)
          {
            Rectangle rt = rects[i];
            if (rt.Contains(pt))
              return ap;
          }
        }
      }
      return null;
    }

    /// <summary>
    /// isFirst and isLast tell whether the appointment's true start and end fall inside the visible
    /// columns; only then can the matching outer rectangle offer a resize margin. For all-day
    /// appointments the margins are half a marker wide at the left and right ends. For timed ones
    /// the left MarkerWidth strip is the Marker region, and the top and bottom margins are a full
    /// marker tall when selected and half a marker otherwise.
    /// </summary>
    internal override AppRegion HitAppointmentRegion(Appointment ap, Point pt)
    {
      Rectangle[] rects = GetAppointmentRectangles(ap);
      System.DateTime firstTime = ap.DateBegin - FirstHourOfDay;
      bool isFirst = GetColumn(firstTime.Date, ap.ResourceIndex) >= 0;
      System.DateTime lastTime = ap.DateEnd - FirstHourOfDay;
      bool isLast = GetColumn(lastTime.Date, ap.ResourceIndex) < VisibleColumns;
      for (int i = 0; i < rects.Length; i++)
      {
        Rectangle rt = rects[i];
        if (rt.Contains(pt))
        {
          if (ap.AllDay)
          {
            if (isFirst && i == 0 && rt.Left <= pt.X && pt.X < rt.Left + MarkerWidth / 2
                && ap.dateStart >= FirstDate)
              return AppRegion.BeginMargin;
            else if (isLast && i == rects.Length - 1 && rt.Right - MarkerWidth / 2 <= pt.X && pt.X < rt.Right
                && ap.dateStop <= FirstDate.AddDays(VisibleColumns))
              return AppRegion.EndMargin;
          }
          else
          {
            if (rt.X <= pt.X && pt.X < rt.X + MarkerWidth)
              return AppRegion.Marker;
            int marginHeight = ap.Selected ? MarkerWidth : MarkerWidth / 2;
            if (rt.Top <= pt.Y && pt.Y < rt.Top + marginHeight && i == 0)
              return AppRegion.BeginMargin;
            else if (rt.Bottom - marginHeight <= pt.Y && pt.Y < rt.Bottom
                && i == rects.Length - 1)
              return AppRegion.EndMargin;
          }
          return AppRegion.Content;
        }
      }
      return AppRegion.None;
    }

    #endregion

    /// <summary>
    /// Scrolls horizontally and then vertically so that the range shows. With ShowFullDay the whole
    /// day's set of resources is targeted. The dates are shifted by FirstHourOfDay so they match
    /// column dates, and an end exactly on a column boundary counts as the previous column. If both
    /// ends lie past the right edge, the window is moved so that the end lands in the last column.
    /// If the start lies before the left edge, the window starts there.
    /// </summary>
    public override void EnsureVisible(DateTime dateFrom, DateTime dateTo, int resourceIdx)
    {
      int lastResource = resourceIdx;
      if (ShowFullDay)
      {
        resourceIdx = 0;
        lastResource = Resources.Count - 1;
      }
      dateFrom -= FirstHourOfDay;
      dateTo -= FirstHourOfDay;
      if (dateTo.TimeOfDay == TimeSpan.Zero)
        dateTo = dateTo.AddDays(-1);
      int lastColumn = GetColumn(dateTo.Date, lastResource);
      if (lastColumn >= VisibleColumns && GetColumn(dateFrom.Date, resourceIdx) >= VisibleColumns)
      {
        DateTime dt = dateTo.Date;
        int res = lastResource;
        for (int i = VisibleColumns; --i > 0; )
          Decrement(ref dt, ref res);
        setFirst(dt, res, true);
      }
      if (GetColumn(dateFrom.Date, resourceIdx) < 0)
        setFirst(dateFrom.Date, resourceIdx, true);
      // Only ranges with a time part move the top row. The end is brought into view first and the
      // start second, so the start wins when the range is taller than the grid. A range spanning
      // dates uses the end of the day as its end.
      if (dateFrom.TimeOfDay != TimeSpan.Zero || dateTo.TimeOfDay != TimeSpan.Zero)
      {
        TimeSpan endTime = dateFrom.Date != dateTo.Date ? OneDay : dateTo.TimeOfDay;
        if (endTime > FirstHour + VisibleHours - FirstHourOfDay)
          FirstHour = endTime - VisibleHours + FirstHourOfDay;
        if (dateFrom.TimeOfDay < FirstHour - FirstHourOfDay)
          FirstHour = dateFrom.TimeOfDay + FirstHourOfDay;
      }
    }

    /// <summary>
    /// Order for next and previous navigation: all-day appointments first, then timed ones.
    /// Stepping past the end of one list continues in the other, and null is returned past the last
    /// one.
    /// </summary>
    internal override Appointment getNext(Appointment ap)
    {
      if (ap == null)
      {
        if (CurrentDays.Count > 0)
          return (Appointment)CurrentDays[0];
        if (CurrentHours.Count > 0)
          return (Appointment)CurrentHours[0];
      }
      else
      {
        int index = CurrentDays.IndexOf(ap);
        if (index >= 0)
        {
          index++;
          if (index < CurrentDays.Count)
            return (Appointment)CurrentDays[index];
          index = 0;
        }
        else
          index = CurrentHours.IndexOf(ap) + 1;
        if (index < CurrentHours.Count)
          return (Appointment)CurrentHours[index];
      }
      return null;
    }

    internal override Appointment getPrevious(Appointment ap)
    {
      if (ap == null)
      {
        if (CurrentHours.Count > 0)
          return (Appointment)CurrentHours[CurrentHours.Count - 1];
        if (CurrentDays.Count > 0)
          return (Appointment)CurrentDays[CurrentDays.Count - 1];
      }
      else
      {
        int index = CurrentHours.IndexOf(ap);
        if (index > 0)
          return (Appointment)CurrentHours[index - 1];
        // From the first timed appointment, navigation moves back to the last all-day one. An
        // appointment that is in neither list yields null.
        if (index == 0)
          index = CurrentDays.Count;
        else
          index = CurrentDays.IndexOf(ap);
        if (--index >= 0)
          return (Appointment)CurrentDays[index];
      }
      return null;
    }

    /// <summary>
    /// Layout: the day labels run along the top, with the resource labels under them when there are
    /// resources, then the all-day band, and then the hour grid anchored to the bottom above the
    /// horizontal scroll bar. The hours label runs down the left edge for the full height.
    /// </summary>
    public Rectangle GetRegionRectangle(DailyCalendar.Regions region)
    {
      switch (region)
      {
        case DailyCalendar.Regions.HoursLabel:
          return new Rectangle(Point.Empty,
           new Size(this.hoursLabelWidth, this.InternalHeight - this.HorizontalScrollBarHeight));
        case DailyCalendar.Regions.ResourcesLabel:
          if (this.isResourceBar)
            return new Rectangle(this.hoursLabelWidth, this.labelHeight,
              Math.Max(0, this.clientWidth - this.hoursLabelWidth), this.labelHeight);
          else
            return Rectangle.Empty;
        case DailyCalendar.Regions.DaysLabel:
          return new Rectangle(hoursLabelWidth, 0,
            Math.Max(0, this.clientWidth - this.hoursLabelWidth), this.labelHeight);
        case DailyCalendar.Regions.HoursWorkspace:
          int spaceHeight = this.hourItemCount * hourTaskHeight;
          return new Rectangle(new Point(this.hoursLabelWidth,
            this.InternalHeight - spaceHeight - this.HorizontalScrollBarHeight),
            new Size(Math.Max(0, this.clientWidth - this.hoursLabelWidth),
            spaceHeight));
        case DailyCalendar.Regions.DaysWorkspace:
          if (!this.AllDayVisible)
            return Rectangle.Empty;
          return this.getDaysWorkspaceRt();
        default:
          throw new ArgumentException("Unexpected value", "region");
      }
    }

    /// <summary>
    /// Columns are laid out date by date, with ResCount per date, counted from the leftmost column.
    /// Example: ResCount 3 and FirstResource 1 put resource 0 of the next date at 1×3 − 1 + 0 = 2.
    /// Negative results or results of VisibleColumns and above are off screen.
    /// </summary>
    private int GetColumn(DateTime date, int resourceIndex)
    {
      TimeSpan ts = date - FirstDate;
      int firstIndex = (int)ts.TotalDays;
      return firstIndex * ResCount - FirstResource + resourceIndex;
    }

    /// <summary>
    /// Each column gets rt.Width / VisibleColumns pixels, and ends outside the visible range clamp
    /// to the rectangle's edges, so the last column also absorbs the remainder. Example: width 301
    /// over 3 columns gives 100 per column, and columns 2 to 3 span 100..301.
    /// </summary>
    private Rectangle getColumnsRectangle(Rectangle rt, int from, int to)
    {
      int r = VisibleColumns;
      int width = rt.Width / r;
      int x = from <= 0 ? rt.Left : (rt.Left + width * from);
      int b = to >= r ? rt.Right : (rt.Left + width * to);
      return new Rectangle(x, rt.Top, b - x, rt.Height);
    }

    /// <summary>
    /// A day spans from its resource 0 column up to the next day's resource 0 column, so it covers
    /// all of that day's resources.
    /// </summary>
    private Rectangle getDayRectangle(Rectangle rt, DateTime date)
    {
      return getColumnsRectangle(rt, GetColumn(date, 0), GetColumn(date.AddDays(1), 0));
    }

    /// <summary>
    /// The area right of the hours label, down the full height.
    /// </summary>
    public Rectangle GetDayRectangle(DateTime date)
    {
      Rectangle wrt = this.GetRegionRectangle(Regions.HoursLabel);
      wrt.X = wrt.Right;
      wrt.Width = this.clientWidth - wrt.X;
      return this.getDayRectangle(wrt, date);
    }

    public Rectangle GetDayRectangle(DateTime date, Regions region)
    {
      if (region == Regions.HoursLabel)
        throw new ArgumentException("Unexpected region.", "region");
      return this.getDayRectangle(this.GetRegionRectangle(region), date);
    }

    /// <summary>
    /// A single column for one date and resource within rt.
    /// </summary>
    private Rectangle getResourceRectangle(Rectangle rt, DateTime date, int resourceIndex)
    {
      int firstIndex = GetColumn(date, resourceIndex);
      return getColumnsRectangle(rt, firstIndex, firstIndex + 1);
    }

    public Rectangle GetResourceRectangle(DateTime date, int resourceIndex)
    {
      Rectangle wrt = this.GetRegionRectangle(Regions.HoursLabel);
      wrt.X = wrt.Right;
      wrt.Width = this.clientWidth - wrt.X;
      return this.getResourceRectangle(wrt, date, resourceIndex);
    }

    /// <summary>
    /// Row rectangle for a time. Times before FirstHourOfDay are treated as the next day. With
    /// inner set, rows above or below the visible grid give Rectangle.Empty, and otherwise the
    /// rectangle is placed off the grid. Example: 15 rows, FirstHour 8:00 and 30-minute rows put
    /// 9:00 at n = 2, whose top is 13 rows above the grid bottom. roundToRes does not affect the
    /// result.
    /// </summary>
    public Rectangle GetHourRectangle(TimeSpan hour, bool inner, bool roundToRes)
    {
      if (hour < this.FirstHourOfDay)
        hour += OneDay;
      hour -= FirstHour;
      if (inner && hour < TimeSpan.Zero)
        return Rectangle.Empty;

      int n = (int)CalendarTools.Div(hour, minsResolution, true);
      int maxItems = this.hourItemCount;

      if (inner && n >= maxItems)
        return Rectangle.Empty;

      return new Rectangle(0, InternalHeight - (maxItems - n) * hourTaskHeight
        - HorizontalScrollBarHeight, clientWidth, hourTaskHeight);
    }

    /// <summary>
    /// Like GetHourRectangle but with a fractional row, so a time between row lines maps to a pixel
    /// between them; the busy strips and link lines use it.
    /// </summary>
    public int GetHourTopPoint(TimeSpan hour)
    {
      if (hour < this.FirstHourOfDay)
        hour += OneDay;
      hour -= FirstHour;
      double n = CalendarTools.Div(hour, minsResolution, true);
      int maxItems = this.hourItemCount;
      return this.InternalHeight -
        (int)((maxItems - n) * hourTaskHeight) - this.HorizontalScrollBarHeight - 1;
    }

    /// <summary>
    /// Timed appointments, and all-day ones while the band is hidden, get one rectangle per visible
    /// day they touch. In the band, a calendar with resources also uses one rectangle per day
    /// column, while a calendar without resources uses one rectangle spanning the days.
    /// </summary>
    public override Rectangle[] GetAppointmentRectangles(Appointment ap, bool onlyTextRegion)
    {
      if (!ap.AllDay || !this.AllDayVisible)
        return getHoursRt(ap, onlyTextRegion);
      if (isResourceBar)
        return getAllDayRt(ap, onlyTextRegion);
      return new Rectangle[] { getAllDayRtNoResource(ap, onlyTextRegion)};
    }

    /// <summary>
    /// Text area of the first rectangle: all-day boxes lose one pixel at the top left, and timed
    /// boxes also skip the left busy strip and, when selected, both grips.
    /// </summary>
    public override Rectangle GetAppointmentTextRectangle(Appointment ap)
    {
      Rectangle[] rt1 = GetAppointmentRectangles(ap);
      if (rt1.Length == 0)
        return Rectangle.Empty;
      Rectangle wrt = rt1[0];
      if (ap.AllDay)
      {
        wrt.X += 1;
        wrt.Y += 1;
        wrt.Width -= 1;
        wrt.Height -= 1;
        return wrt;
      }
      wrt.Y += 1;
      wrt.Height -= 1;
      if (ap.Selected)
      {
        wrt.Y += MarkerWidth;
        wrt.Height -= 2 * MarkerWidth;
      }
      wrt.X += 7;
      wrt.Width -= 7;
      return wrt;
    }

    /// <summary>
    /// Builds one rectangle per visible day of the appointment, moving ResCount columns on each
    /// step so that it stays on the same resource. Each slice runs from the later of the day's
    /// start and the appointment's start to the earlier of the day's end and the appointment's end.
    /// Horizontally the slice gets its lane's share of the column. An appointment missing from
    /// CurrentHours gets none.
    /// </summary>
    private Rectangle[] getHoursRt(Appointment ap, bool onlyTextRegion)
    {
      int rs;
      DateTime firstDate;
      Rectangle[] rects = new Rectangle[this.calcFirstLastColumns(ap, out rs, out firstDate)];
      if (rects.Length > 0)
      {
        DateTime start = ap.dateStart - this.FirstHourOfDay;
        DateTime stop = ap.dateStop - this.FirstHourOfDay;
        int r1 = this.GetColumn(start.Date, ap.ResourceIndex);
        int r2 = this.GetColumn(stop.Date, ap.ResourceIndex);
        Rectangle wr = this.GetRegionRectangle(DailyCalendar.Regions.HoursWorkspace);
        int ind = this.CurrentHours.IndexOf(ap);
        if (ind < 0)
          return new Rectangle[0];
        for (int m = 0; m < rects.Length; m++)
        {
          DateTime tm1 = firstDate.AddDays(m);
          if (tm1 < start)
            tm1 = start;
          TimeSpan ts1 = tm1.TimeOfDay;
          DateTime tm2 = firstDate.AddDays(m + 1);
          // The end is capped a minute short of stop plus one resolution step, so an end inside a
          // row still reaches into that row. Example: a 10:00 stop with 30-minute rows caps at
          // 10:29.
          if (tm2 > stop.AddMinutes(-1) + this.minsResolution)
            tm2 = stop.AddMinutes(-1) + this.minsResolution;
          TimeSpan ts2 = tm2.TimeOfDay;
          // A time of day of zero here means the slice runs to the column boundary, so it is taken
          // as a full day.
          if (ts2 == TimeSpan.Zero)
            ts2 = OneDay;
          Rectangle rt1 = Rectangle.Empty;
          if (ts1 < ts2)
          {
            Rectangle rt2 = this.GetHourRectangle(ts1 + FirstHourOfDay, false, true);
            if (rt2 != Rectangle.Empty)
            {
              Rectangle rt3 = this.GetHourRectangle(ts2 + FirstHourOfDay, false, true);
              if (rt3 != Rectangle.Empty)
              {
                rt1 = this.getColumnsRectangle(wr, rs, rs + 1);
                // Lane geometry: a 200-pixel column with Count 2 gives lanes 100 wide. Lane 1
                // starts 100 pixels in and is drawn 96 wide, leaving a 4-pixel gap.
                int wd = rt1.Width / Math.Max(this.itemsHours[ind].Count, 1);
                rt1.X += wd * this.itemsHours[ind].Index;
                rt1.Width = wd - 4;
                rt1.Y = rt2.Top - 1;
                rt1.Height = rt3.Top - rt2.Top;
              }
            }
          }
          if (onlyTextRegion)
          {
            rt1.Y += 1;
            rt1.Height -= 1;
            rt1.X += 7;
            rt1.Width -= 5;
          }
          else
          {
            if (ap.Selected)
            {
              // A selected appointment grows by MarkerWidth to make room for its grips: upward in
              // its start column (except when its first slice begins at the column top), and
              // downward in its end column.
              if (rs == r1 && (m != 0 || ts1 != TimeSpan.Zero))
              {
                rt1.Y -= MarkerWidth;
                rt1.Height += MarkerWidth;
              }
              if (rs == r2)
              {
                rt1.Height += MarkerWidth;
              }
            }
          }
          rects[m] = rt1;
          rs += this.ResCount;
        }
      }
      return rects;
    }

    /// <summary>
    /// One box per visible day column of the appointment's resource. It is inset 4 pixels at the
    /// sides and placed in its lane: lane 2 sits 2 + 2×21 pixels below the band top, with a fixed
    /// height of 18.
    /// </summary>
    private Rectangle[] getAllDayRt(Appointment ap, bool onlyTextRegion)
    {
      int rs;
      DateTime firstDate;
      Rectangle[] rects = new Rectangle[calcFirstLastColumns(ap, out rs, out firstDate)];
      if (rects.Length > 0)
      {
        int resInd = this.CurrentDays.IndexOf(ap);
        Rectangle rt = GetRegionRectangle(Regions.DaysWorkspace);
        for (int i = 0; i < rects.Length; i++)
        {
          Rectangle rt1 = getColumnsRectangle(rt, rs, rs + 1);
          rects[i] = new Rectangle(rt1.Left + 4,
            rt1.Top + 2 + itemsDays[resInd].Index * dayTaskHeight, rt1.Width - 8, 18);
          if (onlyTextRegion)
            rects[i].Inflate(-1, -1);
          rs += this.ResCount;
        }
      }
      return rects;
    }

    /// <summary>
    /// A single box from the appointment's start column to its stop column, clamped to the visible
    /// ones, for calendars without resources. It uses the same lane offset and height as
    /// getAllDayRt.
    /// </summary>
    private Rectangle getAllDayRtNoResource(Appointment ap, bool onlyTextRegion)
    {
      int resInd = this.CurrentDays.IndexOf(ap);
      int r1 = Math.Max(0, this.GetColumn(ap.dateStart, 0));
      int r2 = Math.Min(this.VisibleColumns, this.GetColumn(ap.dateStop, 0));
      Rectangle rt = this.getColumnsRectangle(this.GetRegionRectangle(DailyCalendar.Regions.DaysWorkspace), r1, r2);
      rt = new Rectangle(rt.Left + 4, rt.Top + 2 + this.itemsDays[resInd].Index
        * dayTaskHeight, rt.Width - 8, 18);
      if (onlyTextRegion)
        rt.Inflate(-1, -1);
      return rt;
    }

    #endregion

    #region Public properties

    #region Properties hidden from designer

    /// <summary>
    /// The hours label is wider at Second resolution, where its labels carry minutes and seconds.
    /// </summary>
    private int hoursLabelWidth
    {
      get
      {
        if (HoursResolution == HoursResolutions.Second)
          return 65;
        return 50;
      }
    }

    /// <summary>
    /// Visible days are the whole days of columns, at least one: 5 columns over 2 resources gives 2
    /// days. The setter turns days back into columns.
    /// </summary>
    internal override TimeSpan VisibleTimeSpan
    {
      get
      {
        return TimeSpan.FromDays(Math.Max(this.VisibleColumns / this.ResCount, 1));
      }
      set
      {
        this.VisibleColumns = (int)value.TotalDays * this.ResCount;
      }
    }

    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
    public TimeSpan VisibleHours
    {
      get
      {
        // The time covered by the grid: rows times resolution, for example 15 rows of 30 minutes
        // is 7.5 hours.
        return CalendarTools.Mul(minsResolution, this.hourItemCount);
      }
    }

    /// <summary>
    /// This method is provided to support the .NET Framework infrastructure.
    /// Using it is not recommended. Instead, use the FirstHour property.
    /// </summary>
    public bool ShouldSerializeFirstHour()
    {
      return this.FirstHour != defaultHour;
    }

    /// <summary>
    /// This method is provided to support the .NET Framework infrastructure.
    /// Using it is not recommended. Instead, use the FirstHourOfDay property.
    /// </summary>
    public bool ShouldSerializeFirstHourOfDay()
    {
      return this.FirstHourOfDay != TimeSpan.Zero;
    }

    /// <summary>
    /// This method is provided to support the .NET Framework infrastructure.
    /// Using it is not recommended. Instead, use the FirstDate property.
    /// </summary>
    public bool ShouldSerializeFirstDate()
    {
      return this.FirstDate != DateTime.Today;
    }

    /// <summary>
    /// This method is provided to support the .NET Framework infrastructure.
    /// Using it is not recommended. Instead, use the SelectedDayColor property.
    /// </summary>
    public bool ShouldSerializeSelectedDayColor()
    {
      return selectedDayColor != SystemColors.Window;
    }

    /// <summary>
    /// This method is provided to support the .NET Framework infrastructure.
    /// Using it is not recommended. Instead, use the DaysLabelColor property.
    /// </summary>
    public bool ShouldSerializeDaysLabelColor()
    {
      return daysLabelColor != SystemColors.Control;
    }

    /// <summary>
    /// This method is provided to support the .NET Framework infrastructure.
    /// Using it is not recommended. Instead, use the DaysLabelColorSecond property.
    /// </summary>
    public bool ShouldSerializeDaysLabelColorSecond()
    {
      // Each second gradient color defaults to its first color, so it is written only when the two
      // differ.
      return daysLabelColor != daysLabelColorSecond;
    }

    /// <summary>
    /// This method is provided to support the .NET Framework infrastructure.
    /// Using it is not recommended. Instead, use the DaysWorkspaceColor property.
    /// </summary>
    public bool ShouldSerializeDaysWorkspaceColor()
    {
      return daysWorkspaceColor != SystemColors.ControlDark;
    }

    /// <summary>
    /// This method is provided to support the .NET Framework infrastructure.
    /// Using it is not recommended. Instead, use the DaysWorkspaceColorSecond property.
    /// </summary>
    public bool ShouldSerializeDaysWorkspaceColorSecond()
    {
      return daysWorkspaceColor != daysWorkspaceColorSecond;
    }

    /// <summary>
    /// This method is provided to support the .NET Framework infrastructure.
    /// Using it is not recommended. Instead, use the HoursLabelColor property.
    /// </summary>
    public bool ShouldSerializeHoursLabelColor()
    {
      return hoursLabelColor != SystemColors.Control;
    }

    /// <summary>
    /// This method is provided to support the .NET Framework infrastructure.
    /// Using it is not recommended. Instead, use the HoursLabelColorSecond property.
    /// </summary>
    public bool ShouldSerializeHoursLabelColorSecond()
    {
      return hoursLabelColor != hoursLabelColorSecond;
    }

    /// <summary>
    /// This method is provided to support the .NET Framework infrastructure.
    /// Using it is not recommended. Instead, use the ResourcesLabelColor property.
    /// </summary>
    public bool ShouldSerializeResourcesLabelColor()
    {
      return resourcesLabelColor != SystemColors.Control;
    }

    /// <summary>
    /// This method is provided to support the .NET Framework infrastructure.
    /// Using it is not recommended. Instead, use the ResourcesLabelColorSecond property.
    /// </summary>
    public bool ShouldSerializeResourcesLabelColorSecond()
    {
      return resourcesLabelColor != resourcesLabelColorSecond;
    }

    [DefaultValue(1), Category("Behavior"),
    Description("A number of columns displayed simultaneously in a calendar.")]
    public int VisibleColumns
    {
      get
      {
        return visibleColumns;
      }
      set
      {
        // Values below 1 throw, since column widths are divided by this count.
        if (visibleColumns == value)
          return;
        if (value < 1)
          throw new ArgumentException();
        visibleColumns = value;
        OnVisibleColumnsChanged(EventArgs.Empty);
        Resync(true);
      }
    }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete, Browsable(false)]
    public int VisibleDays
    {
      get
      {
        return VisibleColumns;
      }
      set
      {
        VisibleColumns = value;
      }
    }

    [DefaultValue(1), Category("Appearance"),
    Description("Determines a portion of an appointment rectangle to draw images in.")]
    public ImageTextAlign ImageAlign
    {
      get
      {
        return imageAlign;
      }
      set
      {
        imageAlign = value;
        Invalidate();
      }
    }

    [DefaultValue(0), Category("Appearance"),
    Description("Determines a portion of a resource rectangle to draw images in.")]
    public ImageHAlign ResourceImageAlign
    {
      get
      {
        return resourceImageAlign;
      }
      set
      {
        resourceImageAlign = value;
        Invalidate();
      }
    }

    [Obsolete("Functionality is not supported"), DefaultValue(0), Category("Behavior"),
     Description("Denotes a minimum witdth of a day. After it is reached, the number of days in a calendar is decreased.")]
    public int MinDayWidth
    {
      get
      {
        return 0;
      }
      set
      {
      }
    }
    #endregion

    #region Evented properties

    [DefaultValue(true), Category("Appearance"),
    Description("Display a rectangle containing all-day appointments in an upper portion of a control.")]
    public bool AllDayVisible
    {
      get
      {
        return allDayVisible;
      }
      set
      {
        if (this.allDayVisible == value)
          return;
        allDayVisible = value;
        Resync(true);
      }
    }

    [DefaultValue(true), Category("Behavior"),
    Description("Allows for changing a current date while a control is being used.")]
    public bool AllowDateChange
    {
      get
      {
        return allowDateChange;
      }
      set
      {
        if (allowDateChange == value)
          return;
        allowDateChange = value;
        // Keeps the vertical bar as it is, and shows the horizontal bar only while date changes
        // are allowed.
        ScrollBars = (ScrollBars & ScrollBars.Vertical) |
        (allowDateChange ? ScrollBars.Horizontal : 0);
      }
    }

    [DefaultValue(false), Category("Appearance"),
    Description("Forces displaying a day on a calendar starting always at the first resource.")]
    public bool ShowFullDay
    {
      get
      {
        return showFullDay;
      }
      set
      {
        if (showFullDay == value)
          return;
        showFullDay = value;
        // The scroll step and value depend on this flag, so the bars are rebuilt.
        initScrollBars();
      }
    }

    [Category("Property Changed"), Description
       ("An event raized after the FirstHour property change")]
    public event EventHandler FirstHourChanged;

    [Category("Data"),
    Description("Date displayed in a calendar. If it is more than one day, the first displayed day.")]
    public DateTime FirstDate
    {
      get
      {
        return firstDate;
      }
      set
      {
        if (firstDate == value)
          return;
        // Dates with a time part throw; time offsets belong to FirstHour and FirstHourOfDay.
        if (value.TimeOfDay != TimeSpan.Zero)
          throw new ArgumentException("Time part of FirstDate property is not allowed.");
        if (!stopEdit(false))
          return;
        firstDate = value;
        Resync(true);
        OnFirstDateChanged(EventArgs.Empty);
        initScrollBars();
      }
    }

    [Category("Data"),
    Description("An hour displayed as the first (first from the top).")]
    public TimeSpan FirstHour
    {
      get
      {
        return firstHour;
      }
      set
      {
        // Drops whole days and then rounds: 25:30 becomes 1:30. Setting the value it already has,
        // or a refusal from stopEdit(false), leaves everything unchanged.
        if (value.TotalDays >= 1)
          value -= TimeSpan.FromDays((int)value.TotalDays);
        value = round(value, false);
        if (firstHour == value || !stopEdit(false))
          return;
        firstHour = value;

        // initScrollBars may clamp FirstHour again through this same setter when the new top row
        // would run the grid past the end of the day.
        OnFirstHourChanged(EventArgs.Empty);
        initScrollBars();
        Resync(true);
        Invalidate();
      }
    }

    [Category("Data"),
    Description("Gets of sets and hou the day begins.")]
    public TimeSpan FirstHourOfDay
    {
      get
      {
        return firstHourOfDay;
      }
      set
      {
        if (firstHourOfDay == value)
          return;
        // The value must lie within one day. The top row is pushed down to it when it would
        // otherwise start earlier.
        if (value < TimeSpan.Zero || value >= OneDay)
          throw new ArgumentException("Value for property FirstHourOfDay is not allowed.");
        if (!stopEdit(false))
          return;
        firstHourOfDay = value;
        if (FirstHour < value)
          FirstHour = value;
        Resync(true);
        initScrollBars();
      }
    }

    internal override DateTime VisibleFirstDateTime
    {
      get
      {
        return FirstDate;
      }
      set
      {
        FirstDate = value.Date;
      }
    }

    [DefaultValue(0), Category("Data"),
    Description("Resource displayed in a calendar. If it is more than one day and resource, the first displayed from the left.")]
    public int FirstResource
    {
      get
      {
        return firstResource;
      }
      set
      {
        // Must be a valid resource position, from 0 up to ResCount − 1; out-of-range values throw.
        if (value < 0 || value >= ResCount)
          throw new ArgumentOutOfRangeException("value");
        if (firstResource == value || !stopEdit(false))
          return;
        firstResource = value;
        Resync(true);
        initScrollBars();
      }
    }

    [Category("Property Changed"), Description("An event raised, after a VisibleColumns property is changed")]
    public event EventHandler VisibleColumnsChanged;
    [Browsable(false), Obsolete]
    public event EventHandler VisibleDaysChanged;

    [Category("Appearance"), DefaultValue(ContentAlignment.TopLeft),
    Description("Gets or sets the alignment of text in the appointment box.")]
    public ContentAlignment TextAlign
    {
      get
      {
        return textAlign;
      }
      set
      {
        if (textAlign == value)
          return;
        textAlign = value;
        Invalidate();
      }
    }

    [Category("Appearance"), DefaultValue(ContentAlignment.MiddleCenter),
    Description("Gets or sets the alignment of text in an all-day appointment box.")]
    public ContentAlignment TextAllDayAlign
    {
      get
      {
        return textAllDayAlign;
      }
      set
      {
        if (textAllDayAlign == value)
          return;
        textAllDayAlign = value;
        Invalidate();
      }
    }

    [Category("Appearance"), DefaultValue(ContentAlignment.MiddleCenter),
    Description("Gets or sets the alignment of text in resources and days label boxes.")]
    public ContentAlignment TextHeaderAlign
    {
      get
      {
        return textHeaderAlign;
      }
      set
      {
        if (textHeaderAlign == value)
          return;
        textHeaderAlign = value;
        Invalidate();
      }
    }

    [Localizable(true), Category("Appearance"), DefaultValue("{0:m}"),
    Description("Day display format in the upper portion of a calendar")]
    public string DateLabelFormat
    {
      get
      {
        return dateLabelFormat;
      }
      set
      {
        if (dateLabelFormat == value)
          return;
        dateLabelFormat = value;
        Invalidate();
      }
    }

    [Category("Appearance"), Description("This event enable you to create your own method of painting a day label in a daily calendar.")]
    public event PaintLabelEventHandler PaintDayLabel;

    protected virtual void OnPaintDayLabel(PaintLabelEventArgs args)
    {
      if (PaintDayLabel != null)
        PaintDayLabel(this, args);
    }

    [Category("Behavior"), DefaultValue(0),
    Description("Określa wysokość labela zawierajacego datę znajdującego się w nagłówku listy.")]
    public int DaysLabelHeight
    {
      get
      {
        return daysLabelHeight;
      }
      set
      {
        daysLabelHeight = value;
        Invalidate();
      }
    }

    [Category("Colors"), Description("Resource label color")]
    public Color ResourcesLabelColor
    {
      get
      {
        return resourcesLabelColor;
      }
      set
      {
        if (resourcesLabelColor == value)
          return;
        // While the gradient is flat, its second color follows the first; the other first-color
        // setters below do the same.
        if (resourcesLabelColor == resourcesLabelColorSecond)
          resourcesLabelColorSecond = value;
        resourcesLabelColor = value;
        Invalidate();
      }
    }

    [Category("Colors"), Description("Second color for a resource label property used for linear gradient")]
    public Color ResourcesLabelColorSecond
    {
      get
      {
        return resourcesLabelColorSecond;
      }
      set
      {
        if (resourcesLabelColorSecond == value)
          return;
        resourcesLabelColorSecond = value;
        Invalidate();
      }
    }

    [Category("Colors"), Description("Selected day color")]
    public Color SelectedDayColor
    {
      get
      {
        return selectedDayColor;
      }
      set
      {
        if (selectedDayColor == value)
          return;
        selectedDayColor = value;
        Invalidate();
      }
    }

    [Category("Colors"), Description("A color of an hour bar")]
    public Color HoursLabelColor
    {
      get
      {
        return hoursLabelColor;
      }
      set
      {
        if (hoursLabelColor == value)
          return;
        if (hoursLabelColor == hoursLabelColorSecond)
          hoursLabelColorSecond = value;
        hoursLabelColor = value;
        Invalidate();
      }
    }

    [Category("Colors"), Description("Second color for an hour bar used for a linear gradient")]
    public Color HoursLabelColorSecond
    {
      get
      {
        return hoursLabelColorSecond;
      }
      set
      {
        if (hoursLabelColorSecond == value)
          return;
        hoursLabelColorSecond = value;
        Invalidate();
      }
    }

    [Category("Colors"), Description("Background color for a day located it an upper portion of a calendar, over the hours.")]
    public Color DaysWorkspaceColor
    {
      get
      {
        return daysWorkspaceColor;
      }
      set
      {
        if (daysWorkspaceColor == value)
          return;
        if (daysWorkspaceColor == daysWorkspaceColorSecond)
          daysWorkspaceColorSecond = value;
        daysWorkspaceColor = value;
        Invalidate();
      }
    }

    [Category("Colors"), Description("Second color for a day property used for a linear gradient")]
    public Color DaysWorkspaceColorSecond
    {
      get
      {
        return daysWorkspaceColorSecond;
      }
      set
      {
        if (daysWorkspaceColorSecond == value)
          return;
        daysWorkspaceColorSecond = value;
        Invalidate();
      }
    }

    [Category("Colors"), Description("Day label color")]
    public Color DaysLabelColor
    {
      get
      {
        return daysLabelColor;
      }
      set
      {
        if (daysLabelColor == value)
          return;
        if (daysLabelColor == daysLabelColorSecond)
          daysLabelColorSecond = value;
        daysLabelColor = value;
        Invalidate();
      }
    }

    [Category("Colors"), Description("Second color for a day label property used for linear gradient")]
    public Color DaysLabelColorSecond
    {
      get
      {
        return daysLabelColorSecond;
      }
      set
      {
        if (daysLabelColorSecond == value)
          return;
        daysLabelColorSecond = value;
        Invalidate();
      }
    }

    #endregion

    #region Custom Designer serialization
    public void ResetFirstDate()
    {
      this.FirstDate = DateTime.Today;
    }

    public void ResetFirstHour()
    {
      this.FirstHour = defaultHour;
    }

    public void ResetFirstHourOfDay()
    {
      this.FirstHourOfDay = TimeSpan.Zero;
    }
    #endregion

    #endregion

    #region Constructors

    public DailyCalendar()
      : this(null)
    {
    }

    /// <summary>
    /// The defaults set here match what the ShouldSerialize and Reset members treat as the
    /// defaults. labelHeight is only a starting value until the first paint measures it.
    /// </summary>
    internal DailyCalendar(RootCalendar root)
      : base(root, true, true)
    {
      this.hoursLabelColor = this.hoursLabelColorSecond = SystemColors.Control;
      this.daysLabelColor = this.daysLabelColorSecond = SystemColors.Control;
      this.resourcesLabelColor = this.resourcesLabelColorSecond = SystemColors.Control;
      this.daysWorkspaceColor = this.daysWorkspaceColorSecond = SystemColors.ControlDark;
      this.selectedDayColor = SystemColors.Window;
      this.visibleColumns = 1;
      this.firstHour = defaultHour;
      this.firstHourOfDay = TimeSpan.Zero;
      this.textAlign = ContentAlignment.TopLeft;
      this.textAllDayAlign = ContentAlignment.MiddleCenter;
      this.textHeaderAlign = ContentAlignment.MiddleCenter;
      this.allowDateChange = true;
      this.allDayVisible = true;
      this.imageAlign = ImageTextAlign.Left;
      this.firstDate = DateTime.Today;
      this.dateLabelFormat = "{0:m}";
      this.labelHeight = 20;
      this.dayTaskCount = -1;
      this.Size = new Size(150, 200);
    }

    #endregion

    /// <summary>
    /// Requests the appointments from the first column's top row to the last column's date plus
    /// FirstHour and VisibleHours.
    /// </summary>
    internal override RequestAppointmentsEventArgs CreateRequestAppointmentsArgs()
    {
      int curDayTaskCount = this.dayTaskCount;
      RequestAppointmentsEventArgs result;
      try
      {
        // While this is zero, DayTaskCount returns it directly instead of calling initHoursDays,
        // so VisibleHours counts the band as a single lane; the finally block restores the cached
        // count even if something throws.
        this.dayTaskCount = 0;
        DateTime nextDate = this.FirstDate;
        int nextResource = this.FirstResource;
        // This runs VisibleColumns − 1 times, so nextDate ends on the last visible column's date.
        for (int i = this.VisibleColumns - 1; --i >= 0; )
          Increment(ref nextDate, ref nextResource);
        result = new RequestAppointmentsEventArgs(this.FirstDate + this.FirstHour,
          nextDate + this.FirstHour + this.VisibleHours, 0, int.MaxValue);
      }
      finally
      {
        this.dayTaskCount = curDayTaskCount;
      }
      return result;
    }

    #region DrawAppointment
    /// <summary>
    /// Draws the frames, the text, or both, depending on part. It returns false if any text call
    /// reports that it did not draw.
    /// </summary>
    public override bool DrawAppointment(Graphics graphics, Appointment ap, DrawAppointmentPart part)
    {
      bool result = true;
      Color fColor = ap.GetForeColor();
      Color bsColor = ap.BusyColor == Color.Empty ? SystemColors.Window : ap.BusyColor;
      // Selected all-day boxes use the selection color; when the back is not painted, a white fill
      // is used instead.
      Color bkColor = ap.AllDay && ap.Selected ? SelectedAppointmentColor : ap.GetBackColor();
      if (!paintBack)
        bkColor = Color.White;
      Color pbColor = ap.ProgressColor;
      bool isGhost = ap.IsGhost;
      // Ghost appointments use the same colors at a fixed partial alpha.
      if (isGhost)
      {
        fColor = Color.FromArgb(102, fColor);
        bsColor = Color.FromArgb(102, bsColor);
        bkColor = Color.FromArgb(102, bkColor);
        pbColor = Color.FromArgb(102, pbColor);
      }

      using (Brush foreBrush = new SolidBrush(fColor))
      using (Pen p1 = new Pen(ap.AllDay ?
          ControlPaint.Dark(DaysLabelColorSecond) : LineColor))
      using (SolidBrush boardBrush = new SolidBrush(bsColor))
      using (SolidBrush backBrush = new SolidBrush(bkColor))
      {
        // firstInSpan and lastInSpan tell whether the true start and end fall in visible columns,
        // which decides where the closing edges and busy-strip ends are drawn.
        System.DateTime t1 = ap.DateBegin - FirstHourOfDay;
        bool firstInSpan = (GetColumn(t1.Date, ap.ResourceIndex) >= 0);
        System.DateTime t2 = ap.DateEnd - FirstHourOfDay;
        bool lastInSpan = (GetColumn(t2.Date, ap.ResourceIndex) < VisibleColumns);
        Rectangle[] rects = GetAppointmentRectangles(ap);
        for (int i = 0; i < rects.Length; i++)
        {
          Rectangle rt = rects[i];
          // Draw vertical bars
          if (!ap.AllDay)
          {
            if (ap.Selected)
            {
              // A selected timed appointment gets a grip inside the top of its first rectangle and
              // inside the bottom of its last one, and the body shrinks by those grips.
              if (i == 0)
              {
                if (part != DrawAppointmentPart.Text)
                {
                  Rectangle rt1 = new Rectangle(rt.X, rt.Y, rt.Width, MarkerWidth);
                  graphics.FillRectangle(boardBrush, rt1);
                  graphics.DrawRectangle(p1, rt1);
                }
                rt.Y = rt.Y + MarkerWidth;
                rt.Height -= MarkerWidth;
              }
              if (i == rects.Length - 1)
              {
                if (part != DrawAppointmentPart.Text)
                {
                  Rectangle rt1 = new Rectangle(rt.X, rt.Bottom - MarkerWidth, rt.Width, MarkerWidth);
                  graphics.FillRectangle(boardBrush, rt1);
                  graphics.DrawRectangle(p1, rt1);
                }
                rt.Height -= MarkerWidth;
              }
            }

            if (part != DrawAppointmentPart.Text)
            {
              // The busy strip starts at the real begin time only in the first slice of a visible
              // start; otherwise it runs from the column's day start. Likewise it stops at the
              // real end only in the last slice.
              int begHPoint = GetHourTopPoint(
                firstInSpan && i == 0 ? ap.DateBegin.TimeOfDay : FirstHourOfDay);
              int endHPoint = GetHourTopPoint(
                lastInSpan && i == rects.Length - 1 ? ap.DateEnd.TimeOfDay :
                FirstHourOfDay + OneDay);
              graphics.FillRectangle(boardBrush, new Rectangle(rt.Left, begHPoint, MarkerWidth, endHPoint - begHPoint));
              graphics.DrawLine(p1, rt.Left, rt.Top, rt.Left, rt.Bottom);
              graphics.DrawLine(p1, rt.Left + MarkerWidth, rt.Top, rt.Left + MarkerWidth, rt.Bottom);
              graphics.DrawLine(p1, rt.Left, begHPoint, rt.Left + MarkerWidth, begHPoint);
              graphics.DrawLine(p1, rt.Left, endHPoint, rt.Left + MarkerWidth, endHPoint);
              graphics.DrawLine(p1, rt.Left, rt.Top, rt.Left + MarkerWidth, rt.Top);
              graphics.DrawLine(p1, rt.Left, rt.Bottom, rt.Left + MarkerWidth, rt.Bottom);
            }
            rt.X += MarkerWidth;
            rt.Width -= MarkerWidth;
          }
          if (part != DrawAppointmentPart.Text)
          {
            int pw = 0;
            if (ap.Progress > 0)
            {
              // The progress fill covers the percentage of the width from the left: 40 percent of
              // a 100-pixel box is 40 pixels, and the back color fills the rest.
              pw = rt.Width * ap.Progress / 100;
              using (Brush progressBrush = new SolidBrush(pbColor))
                graphics.FillRectangle(progressBrush, rt.Left, rt.Top, pw, rt.Height);
            }
            graphics.FillRectangle(backBrush, rt.Left + pw, rt.Top, rt.Width - pw, rt.Height);

            if (ap.AllDay)
            {
              graphics.DrawLine(p1, rt.Left, rt.Top, rt.Right, rt.Top);
              graphics.DrawLine(p1, rt.Left, rt.Bottom, rt.Right, rt.Bottom);
              // All-day boxes split across columns draw side edges only where the appointment
              // really starts or ends.
              if (firstInSpan && i == 0)
                graphics.DrawLine(p1, rt.Left, rt.Top, rt.Left, rt.Bottom);
              if (lastInSpan && i == rects.Length - 1)
                graphics.DrawLine(p1, rt.Right, rt.Top, rt.Right, rt.Bottom);
            }
            else
              graphics.DrawRectangle(p1, rt);
          }
          if (part != DrawAppointmentPart.Frames)
          {
            // The text area is inset by 2 and then widened by one pixel on each side.
            rt.Inflate(-2, -2);
            rt.X -= 1;
            rt.Width += 2;
            bool drawn = this.ToolTipMode == ToolTipMode.Text
              && ap.ToolTip == "";
            if (ap.AllDay)
              drawn = PaintImageText(graphics, rt, ap.ImageIndexes,
                ImageAlign == ImageTextAlign.Left || ImageAlign == ImageTextAlign.Right ?
                ImageHAlign.Below : ImageHAlign.Right,
                ap.Text, TextAllDayAlign,
                ap.Font,
                foreBrush, drawn);
            else
              drawn = PaintImageText(graphics, rt, ap.ImageIndexes, ImageAlign, ap.Text,
                TextAlign, ap.Font,
                foreBrush, drawn);
            if (!drawn)
              result = false;
          }
        }
        return result;
      }
    }
    #endregion

    #region Keyboard handling
    /// <summary>
    /// Up and Down move by one resolution step, and Left and Right move to the neighbouring column.
    /// addColumnIndex changes only the resource when that is possible, so the date moves only on a
    /// wrap. Home and End go to the work hours, and with Control to the date's bounds. Shift
    /// extends the selection. Unhandled keys return false.
    /// </summary>
    internal override bool processKey(KeyEventArgs e)
    {
      int res;
      switch (e.KeyData)
      {
        case Keys.Up:
        case Keys.Up | Keys.Shift:
          moveCursor(e.Shift, this.minsResolution.Negate(), this.cursorTime,
            this.SelectedResource);
          return true;
        case Keys.Down:
        case Keys.Down | Keys.Shift:
          moveCursor(e.Shift, this.minsResolution, this.cursorTime, this.SelectedResource);
          return true;
        case Keys.Left:
        case Keys.Left | Keys.Shift:
          if (addColumnIndex(-1, out res))
            moveCursor(e.Shift, OneDay.Negate(), this.cursorTime, res);
          return true;
        case Keys.Right:
        case Keys.Right | Keys.Shift:
          if (addColumnIndex(1, out res))
            moveCursor(e.Shift, OneDay, this.cursorTime, res);
          return true;
        case Keys.End | Keys.Control:
        case Keys.End | Keys.Control | Keys.Shift:
          moveCursor(e.Shift, this.SelectedDateEnd.Date - minsResolution,
            cursorTime, this.SelectedResource);
          return true;
        case Keys.Home | Keys.Control:
        case Keys.Home | Keys.Control | Keys.Shift:
          moveCursor(e.Shift, this.SelectedDateBegin.Date,
            cursorTime, this.SelectedResource);
          return true;
        case Keys.Home:
        case Keys.Home | Keys.Shift:
          moveCursor(e.Shift, this.SelectedDateBegin.Date + WorkHourBegin,
            cursorTime, this.SelectedResource);
          return true;
        case Keys.End:
        case Keys.End | Keys.Shift:
          moveCursor(e.Shift, this.SelectedDateEnd.Date + WorkHourEnd - minsResolution,
            cursorTime, this.SelectedResource);
          return true;
        default:
          return false;
      }
    }
    #endregion

    #region Mouse handling
    /// <summary>
    /// Clicks in the hour grid select one row on the hit resource. Clicks in the band or the
    /// resource labels select the whole day, but only when the band is shown. Clicks on the day
    /// label select the day from FirstHourOfDay. A click outside every column, or outside the grid
    /// rows, does nothing.
    /// </summary>
    internal override void mouseClick(MouseEventArgs e, bool grow)
    {
      Point pt = new Point(e.X, e.Y);
      DateTime date = this.hitDayTest(pt);
      if (date != DateTime.MinValue)
      {
        TimeSpan timeSpan = OneDay;
        int resInd = -1;
        DailyCalendar.Regions reg = this.HitTest(pt);
        switch (reg)
        {
          case Regions.HoursLabel:
          case Regions.HoursWorkspace:
            TimeSpan hour = this.HitHourTest(pt);
            if (hour == TimeSpan.MinValue)
              return;
            if (reg == DailyCalendar.Regions.HoursWorkspace)
              resInd = this.HitResourceTest(pt);
            date = date + hour;
            timeSpan = minsResolution;
            break;
          case Regions.ResourcesLabel:
          case Regions.DaysWorkspace:
            if (!AllDayVisible)
              return;
            resInd = this.HitResourceTest(pt);
            break;
          case DailyCalendar.Regions.DaysLabel:
            date = date + this.FirstHourOfDay;
            break;
        }
        // Regions without a resource of their own keep the current selected resource.
        if (resInd < 0)
          resInd = this.SelectedResource;
        Appointments.UnselectAll();
        this.moveCursor(grow, date, timeSpan, resInd);
      }
    }
    #endregion
    
    #region Private painting methods
    /// <summary>
    /// Fills the row, then walks the visible columns in display order, drawing a raised cell with
    /// the resource's image and text for each.
    /// </summary>
    private void paintResourcesLabel(Graphics g)
    {
      Rectangle rt = GetRegionRectangle(DailyCalendar.Regions.ResourcesLabel);
      if (rt.Width > 0)
      {
        using (Pen p2 = new Pen(ControlPaint.Dark(ResourcesLabelColorSecond), 1.0F))
        using (Brush foreBrush = new SolidBrush(ForeColor))
        {
          if (paintBack)
            CalendarTools.FillRectangle(g, rt, ResourcesLabelColor, ResourcesLabelColorSecond, true);
          DateTime date = FirstDate;
          int res = FirstResource;
          while (GetColumn(date, res) < VisibleColumns)
          {
            Rectangle rt1 = getResourceRectangle(rt, date, res);
            if (rt1.Left > rt.Right)
              return;
            CalendarTools.DrawBorder3D(g, rt1);
            Resource r = this.Resources[res];
            rt1.Inflate(-2, -2);
            this.PaintImageText(g, rt1, r.ImageIndex, resourceImageAlign, r.Text, this.TextHeaderAlign,
              null, foreBrush);
            Increment(ref date, ref res);
          }
        }
      }
    }

    #region PaintDaysLabel
    /// <summary>
    /// Day labels, one per visible date. For each date the PaintDayLabel handlers get a chance
    /// first, and UserPaint is reset so that one handler's choice does not carry over to the next
    /// date. Unless a handler painted it, the label gets a gradient, a today marker line near its
    /// bottom and the date text in DateLabelFormat.
    /// </summary>
    private void paintDaysLabel(Graphics g)
    {
      Rectangle rt = GetRegionRectangle(DailyCalendar.Regions.DaysLabel);
      if (rt.Width > 0)
      {
        DateTime today = DateTime.Today;
        using (Pen p2 = new Pen(ControlPaint.Dark(DaysLabelColorSecond), 1.0F))
        using (StringFormat sf = new StringFormat(StringFormatFlags.DisplayFormatControl))
        using (Brush foreBrush = new SolidBrush(ForeColor))
        {
          CalendarTools.SetAlignment(sf, TextHeaderAlign);
          // With an automatic label height the text stays on one line and is cut off with an
          // ellipsis.
          if (this.DaysLabelHeight == 0)
          {
            sf.Trimming = StringTrimming.EllipsisCharacter;
            sf.FormatFlags |= StringFormatFlags.NoWrap;
          }

          PaintLabelEventArgs args = new PaintLabelEventArgs(g);
          DateTime date = FirstDate;
          while (GetColumn(date, 0) < VisibleColumns)
          {
            Rectangle rt1 = getDayRectangle(rt, date);
            if (rt1.Left > rt.Right)
              return;
            args.date = date;
            args.UserPaint = false;
            OnPaintDayLabel(args);
            if (!args.UserPaint)
            {
              Color c2 = DaysLabelColorSecond;
              bool isMarker = this.TodayMarkerVisible && date == today;
              if (isMarker)
              {
                c2 = ControlPaint.LightLight(this.TodayMarkerColor);
              }
              if (this.paintBack)
              {
                CalendarTools.FillRectangle(g, rt1, DaysLabelColor, c2, true);
              }
              if (isMarker)
              {
                using (Pen p1 = new Pen(this.TodayMarkerColor))
                {
                  g.DrawLine(p1, rt1.Left, rt1.Bottom - 3, rt1.Right, rt1.Bottom - 3);
                }
              }
              CalendarTools.DrawBorder3D(g, rt1);
              rt1.Inflate(-2, -2);
              if (rt1.Width > 0)
                g.DrawString(string.Format(DateLabelFormat, date), Font, foreBrush, rt1, sf);
            }
            date = date.AddDays(1);
          }
        }
      }
    }
    #endregion

    #region PaintDaysWorkspace
    /// <summary>
    /// Fills the whole band, then draws each column's divider and highlights columns whose full day
    /// lies inside the selection on the selected resource, and then paints the all-day
    /// appointments. With the band hidden, only the fill is drawn.
    /// </summary>
    private void paintDaysWorkspace(Graphics g)
    {
      Rectangle rt = getDaysWorkspaceRt();
      if (rt.Width > 0 && rt.Height > 0)
      {
        using (Brush selectedBrush = new SolidBrush(SelectedDayColor))
        using (Pen p2 = new Pen(ControlPaint.Dark(DaysLabelColorSecond), 1.0F))
        {
          if (paintBack)
            CalendarTools.FillRectangle(g, rt, DaysWorkspaceColor,
              DaysWorkspaceColorSecond, true);
          if (!AllDayVisible)
            return;
          DateTime date = FirstDate;
          int res = FirstResource;
          while (true)
          {
            Rectangle rt1 = getResourceRectangle(rt, date, res);
            if (rt1.Left > rt.Right)
              break;
            rt1.Width -= 1;
            rt1.X += 1;
            if (paintBack && SelectedDateBegin <= date && date.AddDays(1)
                <= SelectedDateEnd && res == SelectedResource)
              g.FillRectangle(selectedBrush, rt1);
            g.DrawLine(p2, rt1.Right, rt1.Top, rt1.Right, rt1.Bottom);
            Increment(ref date, ref res);
          }
          foreach (Appointment l in CurrentDays)
            InvokePaintAppointment(new PaintAppointmentEventArgs(g, l));
        }
      }
    }
    #endregion

    #region PaintHoursLabel
    /// <summary>
    /// The current time gets a line with a 10-pixel fade above it. Rows are walked upward from one
    /// below the grid to one above it. Full-hour lines get a long tick and a large numeral, other
    /// marked times a shorter tick with small minute text. Which times count as marked depends on
    /// the resolution: at Minute resolution every tenth minute gets the long tick and every fifth
    /// the small text.
    /// </summary>
    private void paintHoursLabel(Graphics g)
    {
      using (System.Drawing.Font f1 = new Font("Arial",
        (this.HoursResolution == HoursResolutions.One ? 12 : 18)))
      using (System.Drawing.Font f2 = new Font("Arial",
        (this.HoursResolution == HoursResolutions.One ? 7 : 9)))
      using (Brush foreBrush = new SolidBrush(ForeColor))
      using (Pen p2 = new Pen(ControlPaint.Dark(HoursLabelColorSecond), 1.0F))
      {
        bool ampm = AMPM;
        Rectangle rt = GetRegionRectangle(DailyCalendar.Regions.HoursLabel);
        if (paintBack)
        {
          CalendarTools.FillRectangle(g, rt, HoursLabelColor, HoursLabelColorSecond, false);
        }
        if (this.TodayMarkerVisible)
        {
          int ind = GetHourTopPoint(System.DateTime.Now.TimeOfDay);
          Color c2 = System.Windows.Forms.ControlPaint.LightLight(this.TodayMarkerColor);
          CalendarTools.FillRectangle(g, new Rectangle(rt.Left, ind - 10, rt.Width, 10),
              Color.FromArgb(0, c2), c2, true);
          using (Pen p1 = new Pen(TodayMarkerColor))
          {
            g.DrawLine(p1, rt.Left, ind, rt.Right, ind);
          }
        }

        TimeSpan step = minsResolution;
        string prevText = null;
        string prevFinal = null;
        int prevTop = 0;
        for (int j = hourItemCount; j >= -1; j--)
        {
          TimeSpan ts = FirstHour + CalendarTools.Mul(step, j);
          // Stops before times earlier than midnight, which can occur for the row above the top.
          if (ts < TimeSpan.Zero)
            break;
          string finalText = ts.Minutes.ToString("00");
          bool drawl, draws;
          switch (HoursResolution)
          {
            case HoursResolutions.Minute:
              drawl = ts.Minutes % 10 == 0;
              draws = ts.Minutes % 5 == 0;
              break;
            case HoursResolutions.QuarterMinute:
              draws = ts.Seconds == 0;
              drawl = ts.Minutes % 5 == 0 && draws;
              break;
            case HoursResolutions.Second:
              draws = ts.Seconds % 5 == 0;
              drawl = ts.Seconds % 15 == 0;
              finalText = ts.Minutes.ToString("00") + ":" + ts.Seconds.ToString("00");
              break;
            default:
              drawl = ts.Minutes == 0;
              draws = ts.Minutes == 30 && this.HoursResolution != HoursResolutions.Half;
              break;
          }
          Rectangle rt2 = GetHourRectangle(ts, false, true);
          if (j == 0)
            rt.Height = rt.Top + rt2.Top - 1;
          // The tick start gives its length: from the left edge for full hours, from 15 for minor
          // marks and from 29 otherwise.
          int start = 29;
          if (drawl)
            start = 0;
          else if (draws)
            start = 15;
          g.DrawLine(p2, start, rt2.Top - 1, this.hoursLabelWidth - 5, rt2.Top - 1);
          if (drawl)
          {
            int d = (this.HoursResolution == HoursResolutions.One ? 0 : 2);
            int hours = ts.Hours;
            if (ampm)
            {
              if (hours == 0)
                hours = 12;
              else if (hours > 12)
                hours -= 12;
            }
            string s = hours.ToString();
            SizeF sSize = g.MeasureString(s, f1);
            float len = sSize.Width;
            g.DrawString(s, f1, foreBrush, 32 - len, rt2.Top + d);
            // Each hour's small minute text is drawn only when the next hour up is reached, so the
            // topmost visible hour keeps its text for the end. With AM/PM, that topmost text
            // becomes am or pm, as does the text at midnight and noon.
            if (ts >= this.FirstHour)
            {
              if (prevText != null)
                g.DrawString(prevFinal, f2, foreBrush, 27,
                  prevTop);
              prevText = prevFinal = finalText;
              prevTop = rt2.Top + d + 1;
              if (ampm && ts.Minutes == 0 && ts.Seconds == 0)
              {
                prevText = (0 <= ts.Hours && ts.Hours < 12 ? "am" : "pm");
                if (ts.Hours % 12 == 0)
                {
                  prevFinal = prevText;
                }
              }
            }
          }
          else
          {
            if (draws)
              g.DrawString(finalText, f2, foreBrush, 27, rt2.Top + 3);
          }
        }
        if (prevText != null)
          g.DrawString(prevText, f2, foreBrush, 27,
            prevTop);
        // The closing line at the bottom gets the long tick when the grid ends on a full hour.
        TimeSpan endHour = FirstHour + CalendarTools.Mul(step, hourItemCount);
        bool start2 = endHour.Minutes == 0;
        g.DrawLine(p2, start2 ? 0 : 29,
          InternalHeight - 1, this.hoursLabelWidth - 5, InternalHeight - 1);
        if (paintBack)
        {
          CalendarTools.FillRectangle(g, rt, HoursLabelColor, HoursLabelColorSecond, false);
        }
      }
    }
    #endregion

    #region PaintHoursWorkspace
    /// <summary>
    /// Paints the columns one at a time. Per-date information from OnGetDayInfo is fetched once per
    /// date and reused for that date's resources. Each row then takes the first brush that applies:
    /// the selection color, then the resource or work-hour color, then nothing for plain work hours
    /// (the gradient shows through), and the free-hour color otherwise. Unselected appointments are
    /// painted before selected ones so that the selected ones end up on top.
    /// </summary>
    private void paintHoursWorkspace(Graphics g)
    {
      Rectangle rt = GetRegionRectangle(DailyCalendar.Regions.HoursWorkspace);
      if (rt.Width > 0 && rt.Height > 0)
      {
        using (Brush selectedBrush = new SolidBrush(this.SelectedColor))
        using (Pen p2 = new Pen(LineColor, 1.0F))
        using (Pen p3 = new Pen(LineColor, 1.0F))
        {
          p3.DashStyle = DashStyle.Dot;
          // sp is true only for time-of-day selections; whole-day selections are shown in the
          // all-day band instead.
          bool sp = SelectedDateBegin.TimeOfDay != TimeSpan.Zero ||
            SelectedDateEnd.TimeOfDay != TimeSpan.Zero;
          int visc = this.VisibleColumns;
          DateTime date = FirstDate;
          int res = FirstResource;
          GetDayInfoEventArgs args = null;
          GetDayInfoEventArgs.ResourceInfo dayRec = null;
          for (int j = 0; j < visc; j++)
          {
            Rectangle rt1 = getResourceRectangle(rt, date, res);
            g.DrawLine(p2, rt1.Right - 1, rt1.Top, rt1.Right - 1, rt1.Bottom);
            Resource r = 0 <= res && res < Resources.Count ? Resources[res] : null;
            if (args == null || args.Date != date)
            {
              args = new GetDayInfoEventArgs(this, date);
              OnGetDayInfo(args);
              dayRec = new GetDayInfoEventArgs.ResourceInfo(args);
            }
            GetDayInfoEventArgs.ResourceInfo rsInfo =
              args.resourcesInfo == null ? null : args.resourcesInfo[res];
            if (paintBack && rt1.Width > 0)
            {
              CalendarTools.FillRectangle(g, rt1, args.WorkHourColor,
                args.WorkHourColorSecond, true);
            }
            Color backColor = SystemColors.Window;
            // The busy strip takes its color from the last all-day appointment in the list that
            // covers this date on this resource and has a busy color.
            for (int i = CurrentDays.Count - 1; i >= 0; i--)
            {
              Appointment c = (Appointment)CurrentDays[i];
              if (c.dateStart <= date && date < c.dateStop
                  && c.BusyColor != Color.Empty && c.ResourceIndex == res)
              {
                backColor = c.BusyColor;
                break;
              }
            }
            Color taskColor = Color.Empty;
            // A resource's own back color overrides the per-resource work-hour color and applies
            // to every row, work hours or not.
            bool hasInfo = r != null && r.BackColor != Color.Empty;
            if (hasInfo)
            {
              taskColor = r.BackColor;
            }
            else
            {
              if (rsInfo != null)
              {
                taskColor = rsInfo.WorkHourColor;
              }
            }
            if (rsInfo == null)
              rsInfo = dayRec;
            using (Brush unusedBrush = new SolidBrush(rsInfo.FreeHourColor))
            using (Brush selUsedBrush = new SolidBrush(backColor))
            using (Brush usedBrush = taskColor == Color.Empty ? null : new SolidBrush(taskColor))
            {
              TimeSpan tinc = minsResolution;
              int visc2 = hourItemCount;
              for (int i = 0; i < visc2; i++)
              {
                TimeSpan tm = FirstHour + CalendarTools.Mul(tinc, i);
                DateTime hourStart = date.Add(tm);
                bool workHour;
                if (rsInfo != null)
                {
                  workHour = rsInfo.WorkHourBegin <= tm && tm < rsInfo.WorkHourEnd;
                }
                else
                {
                  workHour = args.WorkHourBegin <= tm && tm < args.WorkHourEnd;
                }
                // Free days have no work hours.
                if (workHour && args.FreeDay)
                  workHour = false;
                Rectangle rt2 = GetHourRectangle(tm, true, true);
                rt2.Intersect(rt1);
                bool paint = true;
                Brush theBrush = unusedBrush;
                if (sp && SelectedDateBegin <= hourStart && hourStart < SelectedDateEnd
                    && res == SelectedResource)
                {
                  theBrush = selectedBrush;
                }
                else if (usedBrush != null && (workHour || hasInfo))
                {
                  theBrush = usedBrush;
                }
                else if (workHour)
                {
                  paint = false;
                }
                if (paint && paintBack && rt2.Width > 0)
                  g.FillRectangle(theBrush, rt2);
              }
              // Full-hour lines are solid and the others dotted, each drawn one pixel above its
              // row.
              for (int i = hourItemCount - 1; i >= 0; i--)
              {
                TimeSpan tm = FirstHour + CalendarTools.Mul(tinc, i);
                Rectangle rt2 = GetHourRectangle(tm, true, true);
                rt2.Intersect(rt1);
                bool fullHour = (tm.Minutes == 0 && tm.Seconds == 0);
                g.DrawLine(fullHour ? p2 : p3,
                  rt2.Left, rt2.Top - 1, rt2.Right, rt2.Top - 1);
              }
              if (!paintBack)
              {
                rt1.Y -= 1;
                g.DrawLine(p2, rt1.Left, rt1.Top, rt1.Right, rt1.Top);
              }
              // The left MarkerWidth strip of every column shows the busy color behind the
              // appointments' own strips.
              g.FillRectangle(selUsedBrush,
                new Rectangle(rt1.Location, new Size(MarkerWidth, rt1.Height)));
              g.DrawLine(p2, rt1.Left, rt1.Top, rt1.Left, rt1.Bottom);
              g.DrawLine(p2, rt1.Left + MarkerWidth, rt1.Top,
                rt1.Left + MarkerWidth, rt1.Bottom);
            }
            Increment(ref date, ref res);
          }
          foreach (Appointment l in CurrentHours)
            if (!l.Selected)
              InvokePaintAppointment(new PaintAppointmentEventArgs(g, l));
          foreach (Appointment l in CurrentHours)
            if (l.Selected)
              InvokePaintAppointment(new PaintAppointmentEventArgs(g, l));
        }
      }
    }
    #endregion

    #region PaintLinks
    /// <summary>
    /// Draws a dashed line between consecutive appointments in the collection when the first is
    /// linked to the next and neither is all-day. It runs from where the first one ends to where
    /// the second one begins. Links whose target point lies outside the grid are skipped.
    /// </summary>
    private void paintLinks(Graphics g)
    {
      Rectangle rt = GetRegionRectangle(DailyCalendar.Regions.HoursWorkspace);
      using (Pen p2 = new Pen(ControlPaint.Dark(this.LineColor), 2.0f))
      {
        p2.DashStyle = DashStyle.Dash;
        for (int i = 0; i < Appointments.Count - 1; i++)
        {
          Appointment ap1 = Appointments[i];
          Appointment ap2 = Appointments[i + 1];
          if (!ap1.LinkWithNext || ap1.AllDay || ap2.AllDay)
            continue;
          int y1 = GetHourTopPoint(ap1.DateEnd.TimeOfDay);
          int y2 = GetHourTopPoint(ap2.DateBegin.TimeOfDay);

          if (y2 < rt.Top - 2 || y2 > rt.Bottom)
            continue;

          // Puts the lower resource index first so the line is drawn left to right.
          if (ap1.ResourceIndex > ap2.ResourceIndex)
          {
            Appointment t = ap1;
            ap1 = ap2;
            ap2 = t;
          }

          int c1 = GetColumn(ap1.dateStop.Date, ap1.ResourceIndex);
          if (c1 >= VisibleColumns)
            continue;
          int x1;
          // An end before the visible columns starts the line at the grid's left edge; an end past
          // them skips the link.
          if (c1 < 0)
            x1 = rt.Left;
          else
          {
            Rectangle[] aprt = GetAppointmentRectangles(ap1);
            if (aprt.Length == 0)
              continue;
            x1 = aprt[aprt.Length - 1].Left;
          }

          int c2 = GetColumn(ap2.dateStart.Date, ap2.ResourceIndex);
          if (c2 < 0)
            continue;
          int x2;
          // A start before the visible columns skips the link; a start past them ends the line at
          // the grid's right edge.
          if (c2 >= VisibleColumns)
            x2 = rt.Right;
          else
          {
            Rectangle[] aprt = GetAppointmentRectangles(ap2);
            if (aprt.Length == 0)
              continue;
            x2 = aprt[0].Right;
          }

          g.DrawLine(p2, x1, y1, x2, y2);
        }
      }

    }
    #endregion

    #endregion

    #region Private nested classes

    /// <summary>
    /// Sorts by Appointment.CompareTo for itemsInit.
    /// </summary>
    private class AppointmentComparer : System.Collections.IComparer
    {
      #region IComparer Members

      public int Compare(
        object x,
        object y
        )
      {
        Appointment a1 = (Appointment)x;
        Appointment a2 = (Appointment)y;
        return a1.CompareTo(a2);
      }

      #endregion

    }

    #endregion

    #region Private measuring methods
    /// <summary>
    /// Walks the appointment's column dates, shifted by FirstHourOfDay, and counts the run of
    /// visible columns on its resource. It reports the first visible column and its date, and stops
    /// at the first column that is off screen after the run. Example: 22:00 Monday to 2:00
    /// Wednesday, with FirstDate Tuesday and one column, gives Monday at −1, Tuesday at 0 (first)
    /// and Wednesday at 1, so the count is 1. When no day is visible it returns 0 and firstCol
    /// stays Int32.MinValue.
    /// </summary>
    private int calcFirstLastColumns(Appointment ap, out int firstCol, out
      System.DateTime firstDate)
    {
      firstCol = Int32.MinValue;
      firstDate = DateTime.MinValue;
      int vis = VisibleColumns;
      int count = 0;
      for (DateTime dt = (ap.DateEnd - FirstHourOfDay).Date,
             d = (ap.DateBegin
             - FirstHourOfDay).Date
             ; d <= dt; d = d.AddDays(1))
      {
        int c = GetColumn(d, ap.ResourceIndex);
        if (0 <= c && c < vis)
        {
          if (firstCol == Int32.MinValue)
          {
            firstCol = c;
            firstDate = d;
          }
          count++;
        }
        else if (firstCol != Int32.MinValue)
          break;
      }
      return count;
    }

    #endregion
  }
}

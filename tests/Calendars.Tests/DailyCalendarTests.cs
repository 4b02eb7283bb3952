/*
 * Runs the day view inside a shown form: xUnit builds a fresh instance per test, so the
 * constructor sets up three overlapping appointments on one day and Dispose closes the form
 * afterwards. Each test drives input through the Day wrappers around protected handlers, then
 * checks appointment times, selection, owning collections, resources and scrolling. Drags are
 * replayed by calling the drag events directly with the payload the control would hand to
 * DoDragDrop, so no modal drag loop runs.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BraraVo.Calendars;
using Xunit;

namespace Calendars.Tests
{
    // The day view set up as TestCalendar sets it up, with its protected input handlers opened.
    class Day : DailyCalendar
    {
        public void Down(Point p, int clicks = 1) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, clicks, p.X, p.Y, 0)); }
        public void Up(Point p) { OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)); }
        /// <summary>
        /// The wheel event always lands at client point (10, 100); only the delta varies, and a
        /// negative delta scrolls towards later hours.
        /// </summary>
        public void Wheel(int delta) { OnMouseWheel(new MouseEventArgs(MouseButtons.None, 0, 10, 100, delta)); }
        public bool Key(Keys k) { return ProcessDialogKey(k); }
        /// <summary>
        /// Calls the scroll handler with the wanted new value, so the day changes without moving
        /// the scroll bar itself first.
        /// </summary>
        public void ScrollDays(int value) { HScroll_Scroll(hScroll, new ScrollEventArgs(ScrollEventType.SmallIncrement, value)); }

        // Drags what data holds from p0 to p1 and drops it there, as DoDragDrop does.
        public void Drag(IDataObject data, Point p0, Point p1)
        {
            // Two passes: the start point gets DragEnter and DragOver, and the end point gets
            // DragOver and then DragDrop.
            foreach (Point p in new[] { p0, p1 })
            {
                // Drag events carry screen coordinates, unlike mouse events, so the client point
                // is converted first.
                Point s = PointToScreen(p);
                // Key state 1 marks the left button as held during the drag.
                var e = new DragEventArgs(data, 1, s.X, s.Y, DragDropEffects.All, DragDropEffects.None);
                if (p == p0) OnDragEnter(e);
                OnDragOver(e);
                if (p == p1) OnDragDrop(e);
            }
        }
    }

    public sealed class DailyCalendarTests : IDisposable
    {
        /// <summary>
        /// The form is large enough for the control: 190 + 421 = 611 fits in 623 pixels and 12 +
        /// 420 = 432 fits in 444.
        /// </summary>
        readonly Form form = new Form { ClientSize = new Size(623, 444) };
        readonly Day dc = new Day { Location = new Point(190, 12), Size = new Size(421, 420) };
        readonly Appointment a1, a2, a3;

        public DailyCalendarTests()
        {
            dc.HoursResolution = HoursResolutions.Minutes30;
            form.Controls.Add(dc);
            // Showing the form creates the window handles, which PointToScreen and the hit tests
            // need.
            form.Show();
            dc.WorkHourEnd = new TimeSpan(17, 0, 0);
            // a1 runs 8:00-10:00, a2 9:00-11:00 and a3 9:30-12:00, so all three overlap between
            // 9:30 and 10:00 and need three lanes.
            a1 = new Appointment(new DateTime(2005, 7, 15, 8, 0, 0), new DateTime(2005, 7, 15, 10, 0, 0), false, "测试", 0);
            a2 = new Appointment(new DateTime(2005, 7, 15, 9, 0, 0), new DateTime(2005, 7, 15, 11, 0, 0), false, "打电话给李四", 0);
            a3 = new Appointment(new DateTime(2005, 7, 15, 9, 30, 0), new DateTime(2005, 7, 15, 12, 0, 0), false, "准备约见客户", 0);
            dc.Appointments.Add(a1);
            dc.Appointments.AddRange(new[] { a2, a3 });
            dc.Resources.Add(new Resource("王小明"));
            dc.FirstDate = new DateTime(2005, 7, 15);
            // Lets pending window messages run before the test begins.
            Application.DoEvents();
        }

        public void Dispose() { form.Dispose(); }

        /// <summary>
        /// Takes the first rectangle only; an appointment outside the visible days has none, so
        /// this would throw for it.
        /// </summary>
        Rectangle Rect(Appointment ap) { return dc.GetAppointmentRectangles(ap)[0]; }
        static Point Middle(Rectangle r) { return new Point(r.X + r.Width / 2, r.Y + r.Height / 2); }
        // A point of the content of ap at the given time of day.
        Point At(Appointment ap, double hours) { return new Point(Middle(Rect(ap)).X, dc.GetHourTopPoint(TimeSpan.FromHours(hours)) + 5); }

        [Fact]
        public void DayViewShowsOverlappingAppointmentsSideBySide()
        {
            Rectangle r1 = Rect(a1), r2 = Rect(a2), r3 = Rect(a3);
            Assert.True(r1.Right <= r2.Left && r2.Right <= r3.Left);
            Assert.True(r1.Top < r2.Top && r2.Top < r3.Top && r1.Bottom < r3.Bottom);
            Assert.Same(a2, dc.HitAppointmentTest(Middle(r2)));

            // A removed appointment leaves the view; the others keep their collection.
            dc.Appointments.Remove(a2);
            Assert.Null(dc.HitAppointmentTest(Middle(r2)));
            // Removal clears the removed appointment's owner reference.
            Assert.Null(a2.coll);
            Assert.Same(dc.Appointments, a3.coll);
        }

        [Fact]
        public void ClickSelectsOneAppointment()
        {
            int changes = 0;
            // Only events that carry an appointment are counted; two clicks are expected to
            // produce three such events.
            dc.SelectionChanged += (s, e) => { if (e.Appointment != null) changes++; };
            dc.Down(Middle(Rect(a1)));
            dc.Down(Middle(Rect(a2)));
            Assert.Equal(new[] { false, true, false }, dc.Appointments.Cast<Appointment>().Select(a => a.Selected));
            Assert.Same(a2, dc.Appointments.FirstSelected);
            Assert.Equal(1, dc.Appointments.SelectedCount);
            Assert.Equal(3, changes);
        }

        [Fact]
        public void DragMovesAppointment()
        {
            // Starts from a reason other than DragDrop, so the later assert proves the handler
            // ran.
            AppointmentChangeReason reason = AppointmentChangeReason.ClassRegards;
            dc.AppointmentChanged += (s, e) => reason = e.Reason;
            Point p0 = At(a2, 9.5);
            dc.Down(p0);
            // Mouse down stores the drag payload in a private field of the mouse handler;
            // reflection fetches it because DoDragDrop is never called.
            var data = (IDataObject)dc.mouseHandler.GetType().GetField("dataObject", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(dc.mouseHandler);
            // Grabbed at 9:30 and dropped at 13:30, a2 shifts by four hours from 9:00-11:00 to
            // 13:00-15:00 and keeps its length.
            dc.Drag(data, p0, new Point(p0.X, dc.GetHourTopPoint(TimeSpan.FromHours(13.5)) + 5));
            Assert.Equal(new DateTime(2005, 7, 15, 13, 0, 0), a2.DateBegin);
            Assert.Equal(new DateTime(2005, 7, 15, 15, 0, 0), a2.DateEnd);
            Assert.Equal(AppointmentChangeReason.DragDrop, reason);
            // The count stays at 3, so the drag moved a2 rather than copying it.
            Assert.Equal(3, dc.Appointments.Count);
        }

        [Fact]
        public void DragOfEndMarginResizesAppointment()
        {
            Rectangle r = Rect(a3);
            // One pixel above the bottom edge falls in the end margin, which starts a resize
            // instead of a move.
            Point p0 = new Point(r.X + r.Width / 2, r.Bottom - 1);
            Assert.Equal(BaseCalendar.AppRegion.EndMargin, dc.HitAppointmentRegion(a3, p0));
            // The resize payload is built directly, as the control would build it for this region.
            var grow = new BaseCalendar.GrowAppointmentHandler(dc, a3, false);
            dc.Drag(new DataObject(grow), p0, new Point(p0.X, dc.GetHourTopPoint(TimeSpan.FromHours(14)) + 5));
            Assert.Equal(new DateTime(2005, 7, 15, 9, 30, 0), a3.DateBegin);
            // The drop point lies in the 14:00-14:30 slot, so the end snaps to 14:30 while the
            // start stays at 9:30.
            Assert.Equal(new DateTime(2005, 7, 15, 14, 30, 0), a3.DateEnd);
        }

        [Fact]
        public void ClickEditsTextInPlaceEnterKeepsEscapeCancels()
        {
            Point p = Middle(Rect(a3));
            dc.Down(p);
            dc.Up(p);
            // In-place editing does not start at once, so messages are pumped for up to 40 × 50 ms
            // = 2 seconds until the editor exists.
            for (int i = 0; i < 40 && dc.EditControl == null; i++)
            {
                System.Threading.Thread.Sleep(50);
                Application.DoEvents();
            }
            Assert.Equal("准备约见客户", dc.EditControl.Text);
            dc.EditControl.Text = "见客户";
            // ProcessDialogKey returns true for a key it handled; Return keeps the new text and
            // closes the editor.
            Assert.True(dc.Key(Keys.Return));
            Assert.Null(dc.EditControl);
            Assert.Equal("见客户", a3.Text);

            // Edit opens the editor without a click and also moves the selection from a3 to a1.
            a1.Edit();
            dc.EditControl.Text = "x";
            Assert.True(dc.Key(Keys.Escape));
            Assert.Null(dc.EditControl);
            Assert.Equal("测试", a1.Text);
            Assert.True(a1.Selected);
            Assert.False(a3.Selected);
        }

        [Fact]
        public void WheelScrollsHoursAndScrollBarScrollsDays()
        {
            TimeSpan first = dc.FirstHour;
            // A wheel delta of -120 moves the first shown hour later.
            dc.Wheel(-120);
            Assert.True(dc.FirstHour > first);
            int top = Rect(a1).Top;
            dc.Wheel(120);
            Assert.Equal(first, dc.FirstHour);
            // Scrolling back up moves a1 down again, below the top measured while scrolled.
            Assert.True(Rect(a1).Top > top);

            // One step to the right shows the next day, on which a1 has no rectangle.
            dc.ScrollDays(dc.hScroll.Value + 1);
            Assert.Equal(new DateTime(2005, 7, 16), dc.FirstDate);
            Assert.Empty(dc.GetAppointmentRectangles(a1));
        }

        [Fact]
        public void RemovingOrClearingResourcesKeepsFirstResourceInRange()
        {
            dc.Resources.Add(new Resource("李四"));
            // With resource 1 first, removing it or clearing the list pulls FirstResource back to
            // 0.
            dc.FirstResource = 1;
            dc.Resources.RemoveAt(1);
            Assert.Equal(0, dc.FirstResource);

            dc.Resources.Add(new Resource("李四"));
            dc.FirstResource = 1;
            dc.Resources.Clear();
            Assert.Equal(0, dc.FirstResource);
        }

        [Fact]
        public void AppointmentSelectedBeforeAddingAndCloneKeepsOwnImages()
        {
            var ap = new Appointment(new DateTime(2005, 7, 15, 13, 0, 0), new DateTime(2005, 7, 15, 14, 0, 0), false, "开会", 0);
            // Selected before it joins the collection, the appointment is still reported by
            // FirstSelected afterwards.
            ap.Selected = true;
            dc.Appointments.Add(ap);
            Assert.Same(ap, dc.Appointments.FirstSelected);

            a1.AddImageIndex(1);
            a1.AddImageIndex(2);
            // The clone owns its own image list: setting ImageIndex replaces its first entry (3,
            // 2) and leaves a1 at (1, 2).
            Appointment copy = a1.Clone();
            copy.ImageIndex = 3;
            Assert.Equal(new[] { 1, 2 }, a1.ImageIndexes);
            Assert.Equal(new[] { 3, 2 }, copy.ImageIndexes);
        }

        [Fact]
        public void DayStartAfterFirstHourShowsDayStart()
        {
            // A day start of 8:00 puts 8:00 at the top and resets the vertical scroll bar to 0.
            dc.FirstHourOfDay = new TimeSpan(8, 0, 0);
            Assert.Equal(new TimeSpan(8, 0, 0), dc.FirstHour);
            Assert.Equal(0, dc.vScroll.Value);
        }

        [Fact]
        public void ClickInSplitModeSplitsAppointment()
        {
            dc.SplitMode = true;
            // Clicking a1 (8:00-10:00) at 9:00 splits it into 8:00-9:00 and 9:00-10:00, and one
            // click turns split mode off.
            dc.Down(At(a1, 9));
            Assert.False(dc.SplitMode);
            Assert.Equal(4, dc.Appointments.Count);
            // The second part is inserted at index 1, right after a1, and both parts list each
            // other as linked.
            Appointment second = dc.Appointments[1];
            Assert.Equal(new DateTime(2005, 7, 15, 9, 0, 0), a1.DateEnd);
            Assert.True(a1.LinkWithNext);
            Assert.Equal(new DateTime(2005, 7, 15, 9, 0, 0), second.DateBegin);
            Assert.Equal(new DateTime(2005, 7, 15, 10, 0, 0), second.DateEnd);
            Assert.Equal(new[] { a1, second }, second.Linked);
            Assert.Same(dc.Appointments, second.coll);
        }
    }
}

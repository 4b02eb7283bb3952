/*
 * Runs the resource grid inside a shown form with two columns and two resources, added after the
 * form is shown. Grid opens mouse-down input and calls the private horizontal scroll handler
 * through reflection. The tests check row hit testing, how a click selects a resource, and how the
 * scroll bar steps through the columns.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using BraraVo.Calendars;
using Xunit;

namespace Calendars.Tests
{
    class Grid : ResourceGrid
    {
        public void Down(int x, int y) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
        public void Scroll(ScrollEventType type)
        {
            // The handler is private, so it is called by reflection; the new value is 0, so the
            // step must come from the event type.
            typeof(ResourceGrid).GetMethod("HScroll_Scroll", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(this, new object[] { this, new ScrollEventArgs(type, 0) });
        }
    }

    public sealed class ResourceGridTests : IDisposable
    {
        readonly Form form = new Form { ClientSize = new Size(623, 444) };
        /// <summary>
        /// At 98 pixels wide the grid needs a horizontal scroll bar to reach its second column.
        /// </summary>
        readonly Grid rg = new Grid { Location = new Point(32, 30), Size = new Size(98, 319) };

        public ResourceGridTests()
        {
            form.Controls.Add(rg);
            form.Show();
            // As TestCalendar fills its grid.
            rg.Columns.Add(new ResourceColumn("任务", 0));
            rg.Columns.Add(new ResourceColumn("说明", 1));
            rg.Resources.Add(new Resource("测试任务一", Color.Blue));
            rg.Resources.Add(new Resource("测试任务二", Color.Yellow));
            Application.DoEvents();
        }

        public void Dispose() { form.Dispose(); }

        [Fact]
        public void RowsAreHitAndClickSelectsResource()
        {
            int changed = 0;
            rg.SelectedResourceChanged += (s, e) => changed++;
            Rectangle r0 = rg.GetResourceRectangle(0), r1 = rg.GetResourceRectangle(1);
            // Rows are adjacent: the first row ends where the second begins.
            Assert.Equal(r0.Bottom, r1.Top);
            Assert.Equal(0, rg.HitResourceTest(r0.Top + 1));
            Assert.Equal(-1, rg.HitResourceTest(r1.Bottom + 1));
            Assert.Equal(-1, rg.SelectedResource);

            rg.Down(10, r1.Top + 2);
            Assert.Equal(1, rg.SelectedResource);
            // A click below the last row hits no resource, so the selection stays at 1 and only
            // one change is raised.
            rg.Down(10, r1.Bottom + 2);
            Assert.Equal(1, rg.SelectedResource);
            Assert.Equal(1, changed);
        }

        [Fact]
        public void ScrollBarScrollsColumns()
        {
            Assert.True(rg.IsHScrollRequired());
            // x = 1 hits the first visible column, which changes as the grid scrolls.
            Assert.Equal(0, rg.HitColumnTest(1));
            rg.Scroll(ScrollEventType.SmallIncrement);
            Assert.Equal(1, rg.FirstColumn);
            Assert.Equal(1, rg.HitColumnTest(1));
            // At the last column another increment leaves FirstColumn at 1.
            rg.Scroll(ScrollEventType.SmallIncrement);
            Assert.Equal(1, rg.FirstColumn);
            rg.Scroll(ScrollEventType.SmallDecrement);
            Assert.Equal(0, rg.FirstColumn);
        }
    }
}

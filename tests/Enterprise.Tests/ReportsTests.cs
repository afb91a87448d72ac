using System;
using System.Drawing;
using System.Windows.Forms;
using ComponentGo.Calendars;
using Xunit;

namespace Enterprise.Tests
{
    public class ReportsTests
    {
        class ClickableCalendar : DailyCalendar
        {
            public void Click(Point p) => OnMouseClick(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0));
        }

        [Fact]
        public void CalendarRaisesDateTimeClickForTheClickedSlot()
        {
            var cal = new ClickableCalendar { Size = new Size(250, 600), FirstDate = new DateTime(2024, 5, 6), WorkHourBegin = TimeSpan.Zero, WorkHourEnd = TimeSpan.FromHours(24) };
            cal.Resources.Add(new Resource { Text = "Bay 1" });
            cal.Resources.Add(new Resource { Text = "Bay 2" });
            DateTimeClickEventArgs got = null;
            cal.DateTimeClick += (s, e) => got = e;

            // 50 px time column, then two 100 px bay columns; a 20 px header, then one 20 px row per hour
            cal.Click(new Point(50 + 100 + 10, 20 + 9 * 20 + 5));

            Assert.Equal(new DateTime(2024, 5, 6, 9, 0, 0), got.DateTime);
            Assert.Equal(1, got.ResourceIndex);
        }
    }
}

// Stand-in for the commercial ComponentGo.Calendars library (the DailyCalendar day planner), which no registry here
// serves: only the members TalvaTix's fAppointment/fHmuAppointment set and handle. The day of FirstDate is drawn as
// hour rows (WorkHourBegin..WorkHourEnd, fitted to the height) by one column per resource, with the
// appointments as blocks; clicking a slot raises DateTimeClick, double-clicking an appointment raises Editing.
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ComponentGo.Calendars
{
    [Flags]
    public enum HoursResolutions { Hours1 = 2048 }

    [Flags]
    public enum BehaviorOptions
    {
        DisableEditInThePlace = 2, AllowMoveAppointment = 4, MouseDragMoveAppointment = 8,
        SwapAppointmentsOnDrop = 16, SynchronizeAppointments = 32, SynchronizeTimeSelection = 64
    }

    public enum AppointmentDragMode { None }

    public enum FreeDays { None }

    public enum DefaultAppointmentIcons { None }

    public class Appointment
    {
        public DateTime Start { get; set; }
        public DateTime End { get; set; }
        public TimeSpan Duration { get { return End - Start; } set { End = Start + value; } }
        public string Text { get; set; }
        public object Tag { get; set; }
        public Color BackColor { get; set; } = Color.LightSteelBlue;
        public int ResourceIndex { get; set; }
        public bool LinkWithNext { get; set; }
    }

    public class AppointmentCollection : Collection<Appointment>
    {
        /// <summary>The first appointment (in order of addition) that covers dt, or null.</summary>
        public Appointment FindFirst(DateTime dt) => this.FirstOrDefault(a => a.Start <= dt && dt < a.End);
    }

    public class Resource
    {
        internal ResourceCollection Owner;
        public string Text { get; set; }
        public object Tag { get; set; }
        public int Index => Owner == null ? -1 : Owner.IndexOf(this);
    }

    public class ResourceCollection : Collection<Resource>
    {
        protected override void InsertItem(int index, Resource item) { item.Owner = this; base.InsertItem(index, item); }
        protected override void ClearItems() { foreach (Resource r in this) r.Owner = null; base.ClearItems(); }
    }

    public class DateTimeClickEventArgs : EventArgs
    {
        public DateTimeClickEventArgs(DateTime dt, int iResourceIndex) { DateTime = dt; ResourceIndex = iResourceIndex; }
        public DateTime DateTime { get; }
        public int ResourceIndex { get; }
    }

    public class EditAppointmentEventArgs : EventArgs
    {
        public EditAppointmentEventArgs(Appointment appointment) { Appointment = appointment; }
        public Appointment Appointment { get; }
        public bool Cancel { get; set; }
    }

    public class DailyCalendar : Control
    {
        const int k_HeaderHeight = 20, k_TimeWidth = 50;

        public DailyCalendar()
        {
            DoubleBuffered = true;
            ResizeRedraw = true;
        }

        DateTime m_dtFirstDate = DateTime.Today;

        public AppointmentCollection Appointments { get; } = new AppointmentCollection();
        public ResourceCollection Resources { get; } = new ResourceCollection();
        public Color FreeHourColor { get; set; } = Color.LightGray;
        public DateTime FirstDate { get { return m_dtFirstDate; } set { m_dtFirstDate = value; Invalidate(); } }
        public DateTime SelectedDateBegin { get; set; }
        public DateTime SelectedDateEnd { get; set; }
        public BehaviorOptions BehaviorsOptions { get; set; }
        public HoursResolutions AvailableResolutions { get; set; } = HoursResolutions.Hours1;
        /// <summary>
        /// This stub ignores HoursResolution and AvailableResolutions and always draws one-hour
        /// rows (Step), whereas the library sizes its time rows by the chosen resolution.
        /// </summary>
        public HoursResolutions HoursResolution { get; set; } = HoursResolutions.Hours1;
        public AppointmentDragMode DragMode { get; set; }
        public FreeDays FreeDay { get; set; }
        public DefaultAppointmentIcons DefaultIcons { get; set; }
        public TimeSpan WorkHourBegin { get; set; } = new TimeSpan(8, 0, 0);
        public TimeSpan WorkHourEnd { get; set; } = new TimeSpan(17, 0, 0);
        public string DateLabelFormat { get; set; }
        /// <summary>
        /// AllDayVisible, TodayMarkerVisible and ShowShadows are only stored in this stub; nothing
        /// here draws an all-day area, a today marker or shadows, unlike the library's planner,
        /// which shows these when they are set.
        /// </summary>
        public bool AllDayVisible { get; set; }
        public bool TodayMarkerVisible { get; set; }
        public bool ShowShadows { get; set; }
        public int CalendarVersion { get; set; }
        public int BlankSpaceOffset { get; set; }
        public bool AllowDateChange { get; set; }

        public event EventHandler<DateTimeClickEventArgs> DateTimeClick;
        public event EventHandler<EditAppointmentEventArgs> Editing;

        /// <summary>One row per hour (the callers set Hours1).</summary>
        static readonly TimeSpan Step = TimeSpan.FromHours(1);

        int ColumnCount => Math.Max(1, Resources.Count);

        /// <summary>The hour rows share the height below the header, so the whole work day stays in view.</summary>
        int RowHeight => Math.Max(1, (ClientSize.Height - k_HeaderHeight) / Math.Max(1, (int)Math.Ceiling((WorkHourEnd - WorkHourBegin).Ticks / (double)Step.Ticks)));

        int ColumnWidth => Math.Max(1, (ClientSize.Width - k_TimeWidth) / ColumnCount);

        /// <summary>The slot time and resource column under a point; false outside the grid.</summary>
        bool HitTest(Point pt, out DateTime dt, out int iResource)
        {
            int iRow = (pt.Y - k_HeaderHeight) / RowHeight, iCol = (pt.X - k_TimeWidth) / ColumnWidth;
            dt = FirstDate.Date + WorkHourBegin + TimeSpan.FromTicks(Step.Ticks * iRow);
            iResource = Resources.Count == 0 ? -1 : iCol;
            return pt.Y >= k_HeaderHeight && pt.X >= k_TimeWidth && iCol < ColumnCount && dt < FirstDate.Date + WorkHourEnd;
        }

        Rectangle BlockOf(Appointment a)
        {
            DateTime dayBegin = FirstDate.Date + WorkHourBegin;
            double y0 = (a.Start - dayBegin).Ticks / (double)Step.Ticks, y1 = (a.End - dayBegin).Ticks / (double)Step.Ticks;
            return new Rectangle(k_TimeWidth + Math.Max(0, a.ResourceIndex) * ColumnWidth, k_HeaderHeight + (int)(y0 * RowHeight),
                                 ColumnWidth - 2, Math.Max(1, (int)((y1 - y0) * RowHeight)));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(BackColor);
            for (int c = 0; c < Resources.Count; c++)
                g.DrawString(Resources[c].Text, Font, Brushes.Black, k_TimeWidth + c * ColumnWidth, 2);
            int iRow = 0;
            for (TimeSpan t = WorkHourBegin; t < WorkHourEnd; t += Step, iRow++)
            {
                int y = k_HeaderHeight + iRow * RowHeight;
                g.DrawLine(Pens.Gray, 0, y, ClientSize.Width, y);
                g.DrawString(FirstDate.Date.Add(t).ToShortTimeString(), Font, Brushes.Black, 2, y + 2);
            }
            foreach (Appointment a in Appointments.Where(x => x.ResourceIndex >= 0 && x.End > x.Start && x.Start.Date == FirstDate.Date))
            {
                Rectangle r = BlockOf(a);
                using (var b = new SolidBrush(a.BackColor))
                    g.FillRectangle(b, r);
                g.DrawRectangle(Pens.DimGray, r);
                g.DrawString(a.Text, Font, Brushes.Black, r);
            }
        }

        /// <summary>
        /// The stub raises DateTimeClick only for clicks inside the hour grid and keeps no
        /// selection, so SelectedDateBegin and SelectedDateEnd change only when the caller sets
        /// them; it has no mouse dragging either, so the move options in BehaviorsOptions have no
        /// effect here.
        /// </summary>
        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (HitTest(e.Location, out DateTime dt, out int iResource))
                DateTimeClick?.Invoke(this, new DateTimeClickEventArgs(dt, iResource));
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            Appointment a = Appointments.LastOrDefault(x => x.ResourceIndex >= 0 && BlockOf(x).Contains(e.Location) && x.Start.Date == FirstDate.Date);
            if (a == null)
                return;
            var args = new EditAppointmentEventArgs(a);
            Editing?.Invoke(this, args);
            if (args.Cancel || (BehaviorsOptions & BehaviorOptions.DisableEditInThePlace) != 0)
                return;
            // in-place edit of the appointment's text
            var box = new TextBox { Bounds = BlockOf(a), Text = a.Text };
            box.Leave += (s, ev) => { a.Text = box.Text; Controls.Remove(box); box.Dispose(); Invalidate(); };
            Controls.Add(box);
            box.Focus();
        }
    }
}

using System;
using System.Drawing;
using System.Windows.Forms;

namespace PlusClientHelper
{
    /// <summary>
    /// A grid column whose cells draw their integer value (0-100) as a progress bar
    /// (TalvaTix fHMU_Service shows each service step's progress in it).
    /// </summary>
    public class DataGridViewProgressColumn : DataGridViewColumn
    {
        public DataGridViewProgressColumn() : base(new DataGridViewProgressCell()) { }
    }

    internal class DataGridViewProgressCell : DataGridViewTextBoxCell
    {
        public DataGridViewProgressCell() { ValueType = typeof(int); }

        protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates cellState,
            object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            int percent = value is int i ? Math.Max(0, Math.Min(100, i)) : 0;
            // Background (the cell style's BackColor) and border as usual, then the bar and its percentage.
            base.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, "", errorText, cellStyle, advancedBorderStyle,
                paintParts & ~DataGridViewPaintParts.ContentForeground);
            Rectangle bar = new Rectangle(cellBounds.X + 2, cellBounds.Y + 2, (cellBounds.Width - 5) * percent / 100, cellBounds.Height - 5);
            if (bar.Width > 0) graphics.FillRectangle(Brushes.LimeGreen, bar);
            TextRenderer.DrawText(graphics, percent + "%", cellStyle.Font, cellBounds, cellStyle.ForeColor,
                TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }
    }
}

''' <summary>
''' A month calendar that raises DoubleClick when a day is double-clicked; the plain control does
''' not raise it. fCalendar takes the double-clicked day as the chosen date.
''' </summary>
Public Class ExtendedMonthCalendar
    Inherits MonthCalendar

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left AndAlso e.Clicks = 2 AndAlso HitTest(e.Location).HitArea = MonthCalendar.HitArea.Date Then
            OnDoubleClick(EventArgs.Empty)
        End If
    End Sub

End Class

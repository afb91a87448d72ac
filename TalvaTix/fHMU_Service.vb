' Shows a service run as a grid of named steps, each with a status cell, and serves as the view
' behind IMMUServiceView. Once shown, the form raises ServiceStarted and closes as soon as the
' handlers return, so the whole run happens inside that event. During the run the handler calls
' BindSteps first, then UpdateProgress and SetDeviceStateText. The current row is kept between
' calls, so later reports can omit the step name.
Imports TalvaTix.BaseForms
Imports TalvaTix.Presenters
Imports TalvaTix.Views.Services
Imports PlusClientData
Public Class fHMU_Service : Implements IMMUServiceView

    ''' <summary>
    ''' Row that progress updates land on. It is Nothing until BindSteps sets it to row 0, and it
    ''' moves when a step name matches or a step fails.
    ''' </summary>
    Private m_idgvCurrentRecord As DataGridViewRow

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        ' Event handlers run synchronously, so the form stays open for the whole run and closes
        ' only after they return.
        RaiseEvent ServiceStarted(Me, EventArgs.Empty)
        Me.Close()
    End Sub

#Region "Implements Interface"

    Public Shadows Sub ShowMessageBox(message As String) Implements IMMUServiceView.ShowMessageBox
        MessageBox.Show(message)
    End Sub

    Public Sub UpdateProgress(progress As Integer, name As String, result As eServiceStepResult) Implements IMMUServiceView.UpdateProgress

        'Find Correct Grid Row Order
        If String.IsNullOrEmpty(name) = False Then

            ' An empty or unmatched name keeps the current row, so the same step can be updated
            ' without naming it again.
            For Each row As DataGridViewRow In Me.dgvServiceItems.Rows

                Dim rowName As Object = row.Cells(0).Value

                If rowName IsNot Nothing Then

                    If name = rowName.ToString Then
                        m_idgvCurrentRecord = row
                        Exit For
                    End If

                End If

            Next

        End If

        ' Both failure kinds paint the status cell red and move to the following row. On the last
        ' row the current row stays put.
        If result = eServiceStepResult.Fail OrElse result = eServiceStepResult.FailWithContinue Then
            'change color red
            m_idgvCurrentRecord.Cells(1).Style.BackColor = Color.Red

            'Move to next row
            If Me.dgvServiceItems.Rows.Count > m_idgvCurrentRecord.Index + 1 Then
                m_idgvCurrentRecord = Me.dgvServiceItems.Rows(m_idgvCurrentRecord.Index + 1)
            End If

            Application.DoEvents()

        ElseIf result = eServiceStepResult.Skip Then

            ' A skipped step turns gray and shows zero, and the current row does not advance.
            m_idgvCurrentRecord.Cells(1).Style.BackColor = Color.LightGray
            m_idgvCurrentRecord.Cells(1).Value = 0
            Application.DoEvents()

        Else 'Processing

            ' Any other result counts as progress and writes the number into column 1.
            m_idgvCurrentRecord.Cells(1).Value = progress
            Application.DoEvents()

        End If


    End Sub

    Public Sub SetDeviceStateText(text As String) Implements IMMUServiceView.SetDeviceStateText
        lblDeviceState.Text = text
        Application.DoEvents()
    End Sub

    Public Sub BindSteps(steps As List(Of String)) Implements IMMUServiceView.BindSteps
        dgvServiceItems.Rows.Clear()
        For Each step1 As String In steps
            dgvServiceItems.Rows.Add(step1, 0)
        Next

        ' steps must hold at least one entry, because row 0 becomes the current row.
        m_idgvCurrentRecord = dgvServiceItems.Rows(0)

        ' Sizes the form to the rows: a RowCount of 5 gives 29*5+150 = 295 pixels, and the grid
        ' gets 295-100 = 195.
        Me.Height = 29 * dgvServiceItems.RowCount + 150

        Me.dgvServiceItems.Height = Me.Height - 100

        Me.Refresh()
    End Sub

    Public Event ServiceStarted As EventHandler Implements IMMUServiceView.ServiceStarted

    Public Sub SetupDisplay(text As String) Implements IMMUServiceView.SetupDisplay
        Me.LblDeviceStateStatic.Text = text
    End Sub

#End Region

End Class

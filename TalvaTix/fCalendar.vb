''' <summary>
''' Dialog for picking one date: the caller sets and reads DateSelected, which maps onto the month
''' calendar's selection, and the form closes from the Close button or a double-click. Titles come
''' from the client language resources.
''' </summary>
Public Class fCalendar

    Private ReadOnly m_oClientData As PlusClientData.IClientData

    Friend Property DateSelected As Date
        Get
            Return Me.mcCalendar.SelectionStart
        End Get
        Set(ByVal value As Date)
            Me.mcCalendar.SetDate(value)
        End Set
    End Property

    Private Sub fCalendar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetupDisplay()
        ' With only one date allowed, SelectionStart in DateSelected is the whole selection.
        Me.mcCalendar.MaxSelectionCount = 1
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub mcCalendar_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mcCalendar.DoubleClick
        Me.Close()
    End Sub

    Private Sub SetupDisplay()

        Me.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LABEL_CalibrationDueDate)
        btnClose.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LABEL_Close)

    End Sub

    Sub New(ByVal oClientData As PlusClientData.IClientData)
        m_oClientData = oClientData
        InitializeComponent()
    End Sub
End Class

''' <summary>
''' A form that rebuilds an event log from two JSON texts. On load it sets its title, labels and
''' button caption from the language resources of the client data given to the constructor. Clicking
''' rebuild creates a new FC250 handler with that client data and passes the events and images text
''' boxes to CreateEventlogFromJson.
''' </summary>
Public Class fRebuildEventlogFromLLF
    Dim m_oClientData As PlusClientData.IClientData
    Private Sub btnRebuild_Click(sender As System.Object, e As System.EventArgs) Handles btnRebuild.Click

        Dim dh As New PlusDeviceHandler.FC250(m_oClientData)
        dh.CreateEventlogFromJson(txtEventsJson.Text, txtImagesJson.Text)
    End Sub

    Public Sub New(oClientData As PlusClientData.IClientData)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_oClientData = oClientData
    End Sub

    Private Sub fRebuildEventlogFromLLF_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        SetupDisplay()
    End Sub

    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.REBUILD_EVENTLOG_FROM_LLF)
        lblEvents.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.JSON_EVENTS)
        lblImages.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.JSON_IMAGES)
        btnRebuild.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.STR_REBUILD)
    End Sub
End Class

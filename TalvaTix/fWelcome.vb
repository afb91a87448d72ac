''' <summary>
''' The welcome window shown after an online login while the ShowWelcome setting is on, and from
''' Help › Welcome. Its check box turns that setting on or off.
''' </summary>
Public Class fWelcome

    ''' <summary>
    ''' Read only for the m_sPlusVersion text in lblVersion; the constructor makes the form an MDI
    ''' child of the same fMain.
    ''' </summary>
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData

    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As PlusClientData.IClientData)
        InitializeComponent()
        m_fMainForm = fMainForm
        m_oClientData = oClientData
        MdiParent = fMainForm
    End Sub

    Private Sub fWelcome_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' With no login record the welcome and location labels keep their designer text, while the
        ' version line and the check box are still filled.
        If m_oClientData.LoginDR IsNot Nothing Then
            lblWelcome.Text = "Welcome, " & m_oClientData.LoginDR.FullName
            lblLocation.Text = m_oClientData.GetLocationName(m_oClientData.GetLocationIDCur())
        End If
        lblVersion.Text = "Version " & m_fMainForm.m_sPlusVersion & If(m_oClientData.IsOnline(), " (online)", " (offline)")
        chkShowWelcome.Checked = m_oClientData.SettingsGeneral.ShowWelcome
    End Sub

    Private Sub chkShowWelcome_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowWelcome.CheckedChanged
        ' Setting Checked in Load raises this handler, but the value then equals the setting, so
        ' nothing is saved; only a user's change writes the setting and saves it.
        If m_oClientData.SettingsGeneral.ShowWelcome <> chkShowWelcome.Checked Then
            m_oClientData.SettingsGeneral.ShowWelcome = chkShowWelcome.Checked
            m_oClientData.SettingsGeneral.SaveSettingsGen()
        End If
    End Sub

    Private Sub butClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butClose.Click
        Me.Close()
    End Sub

End Class

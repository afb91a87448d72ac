' Lets the user choose the interface language from a fixed list of English, French, Spanish and
' Russian. On load, the captions come from the client's current language resource. Each change of
' selection rebuilds the captions from a resource for the chosen language, so the form previews
' that language. Continue stores the chosen language ID in the general settings, saves them and
' hides the form. The constructor must receive the client data before Load runs, because Load
' reads its LangResource.
Imports PlusCommon.ExtensionMethods
Imports PlusResource

Public Class fSelectLanguage
    Private ReadOnly m_oClientData As PlusClientData.IClientData

    Private Sub fSelectLanguage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LSACL_fSelLangTitle)
        lblSelLang.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LSACL_fSelLangTitle)
        butContinue.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Continue)
        LoadLanguages()
    End Sub

    ''' <summary>
    ''' Each cTupleID is built from a LanguageID value, and the combo binds to its Description and
    ''' ID properties.
    ''' </summary>
    Private Sub LoadLanguages()
        Dim iLanguages As New List(Of PlusCommon.cTupleID)
        iLanguages.Add(New PlusCommon.cTupleID(PlusCommon.LanguageID.English))
        iLanguages.Add(New PlusCommon.cTupleID(PlusCommon.LanguageID.French))
        iLanguages.Add(New PlusCommon.cTupleID(PlusCommon.LanguageID.Spanish))
        iLanguages.Add(New PlusCommon.cTupleID(PlusCommon.LanguageID.Russian))


        ' The display and value members are set before DataSource, so the first bound item already
        ' shows its Description and exposes its ID as SelectedValue.
        cboLanguage.DisplayMember = "Description"
        cboLanguage.ValueMember = "ID"
        cboLanguage.DataSource = iLanguages.ToListDupe
    End Sub

    Private Sub butContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butContinue.Click
        Dim oSettings As PlusClientData.cSettingsGeneral = m_oClientData.SettingsGeneral
        ' SelectedValue holds the ID of the chosen entry. It is turned into text and mapped back
        ' to a language ID before the settings are persisted.
        oSettings.LanguageID = PlusCommon.cLanguage.GetLanguageID(CStr(cboLanguage.SelectedValue))
        oSettings.SaveSettingsGen()
        Me.Hide()
    End Sub

    Private Sub cboLanguage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLanguage.SelectedIndexChanged
        ' A throwaway resource for the selected language supplies only these captions, and the
        ' client's own LangResource stays unchanged until Continue saves the settings.
        Dim oRes As cResource = New cResource(PlusCommon.cLanguage.GetLanguageID(CStr(cboLanguage.SelectedValue)), "USA")
        Me.Text = oRes.GetTextC(ResTextClient.LSACL_fSelLangTitle)
        lblSelLang.Text = oRes.GetTextC(ResTextClient.LSACL_fSelLangTitle)
        butContinue.Text = oRes.GetTextC(ResTextClient.LSACL_fSelLangCont)
        oRes = Nothing
    End Sub

    Public Sub New(ByVal oClientData As PlusClientData.IClientData)
        InitializeComponent()

        m_oClientData = oClientData

    End Sub


    Private Sub SetupDisplay()


        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LSACL_fSelLangTitle)
        lblSelLang.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LSACL_fSelLangTitle)
        butContinue.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LSACL_fSelLangCont)

    End Sub

End Class

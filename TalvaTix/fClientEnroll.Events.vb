' Handles the events of the client enrollment form. On load the form checks a security token, then
' binds the drop-downs, sets up the display and fills the add fields, all while m_bIsLoading is
' set so the state and program-type change handlers skip their work. Choosing a country rebinds
' the matching state list. Choosing a program type marks the conviction fields as required or not
' and applies that program's defaults. Save and Cancel end the edit, and Updated reports the
' outcome to the caller.
Imports PlusBusi.cClientCommon
Imports PlusCommon
Imports PlusDomain
Imports System.Windows.Forms
Imports PlusClientData

Partial Public Class fClientEnroll
    Inherits System.Windows.Forms.Form

#Region "Member Variables"

#End Region

#Region "PROPERTIES"
    Public Property ClientID() As Long
        Get
            Return m_iClientID
        End Get
        Set(ByVal value As Long)
            m_iClientID = value
        End Set
    End Property

    ''' <summary>
    ''' Cancel sets this to False. Because the form hides rather than closes, the caller can still
    ''' read it afterwards.
    ''' </summary>
    Public Property Updated() As Boolean
        Get
            Return m_bUpdated
        End Get
        Set(ByVal value As Boolean)
            m_bUpdated = value
        End Set
    End Property

#End Region

#Region "EVENTS"

    ''' <summary>
    ''' Skipped during load. Otherwise the county list is rebuilt for the chosen state's ID.
    ''' </summary>
    Private Sub cbConvictedState_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbConvictedState.SelectedValueChanged
        If m_bIsLoading Then Return
        BindConvictedCountyList(CInt(cbConvictedState.SelectedValue))
    End Sub
    ''' <summary>
    ''' Has no m_bIsLoading check, so it also runs whenever the selection changes during load. The
    ''' home state combo is rebound with that country's states.
    ''' </summary>
    Private Sub cbHomeCountry_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbHomeCountry.SelectedIndexChanged
        Dim oCountry As CountryDO = DirectCast(cbHomeCountry.SelectedItem, CountryDO)
        Dim iCountryID As CountryID = CType(oCountry.CountryID, CountryID)

        'clear the state drop-down.
        Dim lsStates As List(Of StateDO) = m_oClientData.GetDataStatic.GetStateList(iCountryID)
        BindCombo(cbHomeState, lsStates.ToListDupe, "Name", "ShortName", False)
    End Sub
    ''' <summary>
    ''' Mirrors the home-country handler for the billing address combos.
    ''' </summary>
    Private Sub cbbillCountry_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbBillCountry.SelectedIndexChanged
        Dim oCountry As CountryDO = DirectCast(cbBillCountry.SelectedItem, CountryDO)
        Dim iCountryID As CountryID = CType(oCountry.CountryID, CountryID)

        'clear the state drop-down.
        Dim lsStates As List(Of StateDO) = m_oClientData.GetDataStatic.GetStateList(iCountryID)
        BindCombo(cbBillState, lsStates.ToListDupe, "Name", "ShortName", False)
    End Sub
    ''' <summary>
    ''' Any exception from SaveForm is logged with the flag False and not rethrown, so a failed save
    ''' never escapes the click.
    ''' </summary>
    Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click
        Try
            SaveForm()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub
    ''' <summary>
    ''' Hide instead of Close keeps the instance and its properties available to the caller.
    ''' </summary>
    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        m_bUpdated = False
        Me.Hide()
    End Sub
    Private Sub cbProgramType_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbProgramType.SelectedValueChanged
        If m_bIsLoading Then Return

        ' The "* " prefix marks a label as required. Checking the first two characters keeps
        ' repeated changes from doubling it, for example "County" becomes "* County" and then back
        ' to "County".
        If IsConvictionCountyRequired(CType(CInt(cbProgramType.SelectedValue), ProgramTypeID)) Then
            If lblCountyConviction.Text.Substring(0, 2) <> "* " Then lblCountyConviction.Text = "* " & lblCountyConviction.Text
            If lblStateConviction.Text.Substring(0, 2) <> "* " Then lblStateConviction.Text = "* " & lblStateConviction.Text
        Else
            If lblCountyConviction.Text.Substring(0, 2) = "* " Then lblCountyConviction.Text = lblCountyConviction.Text.Substring(2, lblCountyConviction.Text.Length - 2)
            If lblStateConviction.Text.Substring(0, 2) = "* " Then lblStateConviction.Text = lblStateConviction.Text.Substring(2, lblStateConviction.Text.Length - 2)
        End If
        ' The defaults are looked up by program type ID. If none match, the fee group, interval
        ' and option fields keep their current values.
        Dim oProgType As ProgramTypeDefault = DirectCast(m_colProgramDefaults.FirstOrDefault(Function(x) x.ProgramTypeID = CInt(cbProgramType.SelectedValue)), ProgramTypeDefault)
        If oProgType IsNot Nothing Then
            Me.cbFeeGroup.SelectedValue = DirectCast(oProgType, ProgramTypeDefaultDO).FeeGroupID
            Me.txtMonInt.Text = CStr(DirectCast(oProgType, ProgramTypeDefaultDO).MonIntvl)
            Me.cbMonitoringInterval.SelectedValue = DirectCast(oProgType, ProgramTypeDefaultDO).MonIntvlUnit
            Me.cbOptionSetting.SelectedValue = DirectCast(oProgType, ProgramTypeDefaultDO).OptionSettingID
        End If
    End Sub

#End Region

#Region "METHODS"
    ''' <summary>
    ''' The security check comes first. m_bIsLoading stays True through binding and population so
    ''' the guarded change handlers do not react to the values being loaded.
    ''' </summary>
    Private Sub fClientEnroll_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The permission is checked before anything is bound. Without the token the form is closed
        ' and no drop-downs or fields are filled.
        ProcessSecurity()
        If Not m_bAllowOfflineClientEnroll Then
            Me.Close()
            Return
        End If

        m_bIsLoading = True

        BindDropDowns()

        SetupDisplay()

        PopulateAdd()
        m_bIsLoading = False
    End Sub
    Private Sub ProcessSecurity()
        ' Load reads this flag to decide whether the form may stay open.
        m_bAllowOfflineClientEnroll = m_oClientData.HasToken(SecTokID.OfflineClientEnroll)
    End Sub

    ''' <summary>
    ''' Client drop-downs are bound before vehicle drop-downs.
    ''' </summary>
    Private Sub BindDropDowns()
        BindClientDropDowns()
        BindVehicleDropDowns()
    End Sub

#End Region

End Class

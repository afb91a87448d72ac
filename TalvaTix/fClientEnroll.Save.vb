' Builds client, vehicle, enrollment and client-option records from the enrollment form's
' controls, validates them together, and stores them as manifest objects for enrollment while
' offline. SaveForm drives the process: it assigns the client and vehicle IDs when needed, fills
' each record through the Load… functions, gathers all validation errors into one list, and writes
' nothing unless that list is empty. The client and vehicle are written first because the names
' returned for them are stored on the enrollment record, which is written after them. The
' combo-box event handlers rebind the option, program and fee group lists from cached collections
' when the conviction state or fee group type changes, and SetupDisplay sets the localized
' captions.
Imports System.ServiceModel

Imports PlusBusi
Imports PlusClientData
Imports BRIDEVEL_DeviceCommon
Imports PlusDomain
Imports Ionic.Zip
Imports System.IO
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusClientHelper
Imports System.Text.RegularExpressions
Imports Omu.ValueInjecter

Partial Public Class fClientEnroll
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    ''' <summary>
    ''' Set to False when validation fails and to True only after every manifest object is written,
    ''' so after the form hides it shows whether the enrollment was stored.
    ''' </summary>
    Dim m_bUpdated As Boolean = False
    ''' <summary>
    ''' Copied as is into the client's ClientStatusID; it stays 0 unless other code changes it.
    ''' </summary>
    Dim m_iClientStatusID As Integer = 0
    ''' <summary>
    ''' When False, SaveForm returns without validating or writing anything.
    ''' </summary>
    Private m_bAllowOfflineClientEnroll As Boolean = True
    ''' <summary>
    ''' While True, changing the fee group type does not rebind the fee group list.
    ''' </summary>
    Private m_bIsLoading As Boolean = False
    Private m_colProgramDefaults As New List(Of PlusDomain.ProgramTypeDefaultDO)
    ''' <summary>
    ''' State-specific option and program rows, filtered by ConvictionStateID whenever the
    ''' conviction state changes; if no row matches, the handler falls back to m_colOptionAll or
    ''' m_colProgramAll.
    ''' </summary>
    Private m_colStateOption As List(Of cStateOptionDR) = New List(Of cStateOptionDR)
    Private m_colStateProgram As List(Of cStateProgramDR) = New List(Of cStateProgramDR)
    ''' <summary>
    ''' Fallback lists bound when the selected conviction state has no state-specific rows.
    ''' </summary>
    Private m_colOptionAll As List(Of OptionSetting) = New List(Of OptionSetting)()
    Private m_colProgramAll As List(Of cTupleID) = New List(Of cTupleID)()
    ''' <summary>
    ''' Every fee group known to the form; UpdateFeeGroupOptions shows only the ones whose type
    ''' matches the selected fee group type.
    ''' </summary>
    Private m_feeGroups As List(Of PlusDataTransfer.cFeeGroupDR) = New List(Of PlusDataTransfer.cFeeGroupDR)()
#End Region

    ''' <summary>
    ''' m_oClientData must be assigned before the general settings are read, because the location ID
    ''' is taken from it.
    ''' </summary>
    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As IClientData)

        m_fMainForm = fMainForm

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.StartPosition = FormStartPosition.CenterScreen

        ' Add any initialization after the InitializeComponent() call.
        m_oClientData = oClientData

        ' The location ID read here is later used for client ID assignment, DL validation, record
        ' ownership and the jurisdiction option lookup.
        Dim oGeneralSetting As cSettingsGeneral = m_oClientData.SettingsGeneral
        m_iLocationID = oGeneralSetting.LocationID

    End Sub

    ''' <summary>
    ''' Each caption comes from LangResource.GetTextC with a ResTextClient key; home and billing
    ''' city share ClientCity, and both state labels use ClientHomeState.
    ''' </summary>
    Private Sub SetupDisplay()
        lblBillAddress.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientBillingAddress)
        lblBillCity.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientCity)
        lblBillState.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientHomeState)
        lblBillZip.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientHomeZip)
        lblCaseNum.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientCaseNum)
        lblCellPhone.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientCellPhone)
        lblCity.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientCity)
        lblDL.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientDL)
        lblIssueState.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientDLState)
        lblDOB.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientDOB)
        lblFeeGroup.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientFeeGroup)
        lblFirstName.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientFirstName)
        lblAddress.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientHomeAddress)
        lblHomePhone.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientHomePhone)
        lblLastName.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientLastName)
        lblMidName.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientMidName)
        lblSuffix.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientSuffix)
        lblOptionFile.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientOption)
        lblProgType.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientProgramType)
        ckLossProtection.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientProtPlan)
        lblSex.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientSex)
        lblState.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientHomeState)
        lblExt.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientWorkExt)
        lblWorkPhone.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientWorkPhone)
        lblZip.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientHomeZip)
        lblPerfLanguage.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientPreferredLanguage)
        lblEmail.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientEmail)
        lblEmployer.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientEmployer)
        lblProgApprovalDate.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientProgApproval)
        lblProgEOPEligibleDate.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientEOPEligibleDate)
        lblStateConviction.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientStateConviction)
        lblCountyConviction.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientCountyConviction)
        lblReferral.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientReferral)
        lblCourtName.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientCourtName)
        ckIndigent.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientIndigent)

        lblMonitorDiscount.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientDiscount)
        lblPeriod.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientPeriod)
        lblInstallFee.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientInstallFee)
        lblMonitorFee.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientMonitorFee)
        lblRemovalFee.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientRemovalFee)

        lblCountry.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientHomeCountry)
        lblPreferredContact.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientPreferredContact)
        lblComments.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientComments)
        lblHowHear.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientHowHear)
        lblPromotion.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientPromo)

        lblColor.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.VehicleColor)
        lblYear.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.VehicleYear)
        lblEngineRun.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.VehicleEngineRun)
        lblLicPlate.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.VehicleLICPlate)
        lblMake.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.VehicleMake)
        lblModel.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.VehicleModel)
        lblPlateState.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.VehiclePlateState)
        lblRegisteredTo.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.VehicleRegisteredTo)
        lblVIN.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.VehicleVIN)
        ckRemoteStart.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.VehicleRemoteStart)

        lblMonInterval.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientMonInterval)
        lblFeeGroupType.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientFeeGroupType)

        Me.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.FormEnrollClient)
        grpClient.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.FormEnrollClientClientInfo)
        grpVehicle.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.FormEnrollClientVehicleInfo)
        grpBilling.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientBillingInfo)

        butCancel.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ButtonCancel)
        butSave.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ButtonSave)
    End Sub

    ''' <summary>
    ''' Nothing is written until the client, vehicle and enrollment records all pass validation; on
    ''' failure the errors are shown and the form stays open.
    ''' </summary>
    Private Sub SaveForm()

        If m_bAllowOfflineClientEnroll Then

            Dim oSettingsLocation As PlusClientData.cSettingsLocation = m_oClientData.GetSettingsLocation(m_iLocationID)

            ' A new client takes the next ID from the location settings, and the vehicle ID is
            ' derived from it, e.g. client 42 gives vehicle 42*100+1 = 4201. Because the ID is
            ' assigned before validation, a retry after a failed validation reuses the same IDs.
            If m_iClientID <= 0 Then
                m_iClientID = oSettingsLocation.SaveNextClientID()
                m_iVehicleID = (m_iClientID * 100) + 1
            End If

            Dim lsClientErrors As New List(Of String)
            ' Called before validation so the client ID assigned above is already on the record.
            Dim oClient As PlusBusi.cClient = LoadClientObject()
            'Get basic fields on the client object in order for validation to be successful
            oClient.LoadRequiredServiceClientFields()
            ' lsClientErrors is passed to every validator, and the validation error list built
            ' here gets the DL check, vehicle and enrollment errors merged into it.
            Dim validationErrors As List(Of cValidationError) = oClient.ValidateClient(lsClientErrors)
            m_oClientData.LocalDLValidate(m_iLocationID, oClient, validationErrors)

            Dim oVehicle As PlusBusi.cVehicle = LoadVehicleObject()
            'Get basic fields on the vehicle object in order for validation to be successful
            oVehicle.LoadRequiredVehicleServiceFields()
            cValidationError.JoinCollections(validationErrors, oVehicle.ValidateVehicle(lsClientErrors))

            Dim oEnroll As PlusBusi.cClientEnrollOffline = LoadEnrollObject()
            cValidationError.JoinCollections(validationErrors, oEnroll.ValidateClientEnroll(lsClientErrors))

            ' Any error at all stops the save, with the messages joined one per line.
            If validationErrors.Count > 0 Then
                Dim sErrMsg As String = cValidationError.ToStringCollection(validationErrors, vbCrLf)
                m_bUpdated = False
                MsgBox(sErrMsg, MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.EnrollClientError))
                Exit Sub
            End If

            'Manifest
            Dim sClient As String
            Dim sVehicle As String

            ' The manifest objects below are written only after every validation has passed.
            Dim oManifestWork As PlusClientData.cManifestWork = m_oClientData.GetManifestWork()

            ' SaveManifestObject returns a string for each stored object; the client and vehicle
            ' strings are placed on the enrollment record, so these two must be written before it.
            sClient = oManifestWork.SaveManifestObject(ManifestItemType.ClientObj, oClient, WebUserID.None)
            sVehicle = oManifestWork.SaveManifestObject(ManifestItemType.VehicleObj, oVehicle, WebUserID.None)
            ' LocationID and the two file references are set only here, after validation, and not
            ' in LoadEnrollObject.
            oEnroll.LocationID = m_iLocationID
            oEnroll.ClientFile = sClient
            oEnroll.VehicleFile = sVehicle

            oManifestWork.SaveManifestObject(ManifestItemType.ClientEnrollOfflineObj, oEnroll, WebUserID.None)

            ' The option record is built from the validated client's type and ID, so it refers to
            ' the same client as the records above.
            Dim oClientOption As BRIDEVEL_DeviceCommon.cClientOptionDR = LoadClientOptionObject(oClient.ClientTypeID, oClient.ClientID)
            oManifestWork.SaveManifestObject(ManifestItemType.ClientOptionObj, oClientOption, WebUserID.None)

            m_bUpdated = True

            ' The form is hidden, not closed, after a successful save.
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Text boxes are trimmed and combo values are assigned directly from SelectedValue;
    ''' ClientTypeID is always Self.
    ''' </summary>
    Private Function LoadClientObject() As PlusBusi.cClient

        Dim oClient As PlusBusi.cClient = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cClient)(m_oClientData.GetJurInfo, Nothing)

        oClient.ClientID = m_iClientID
        oClient.ClientTypeID = ClientTypeID.Self
        oClient.ClientStatusID = m_iClientStatusID
        oClient.LocationID = m_iLocationID
        oClient.FirstName = txtFName.Text.Trim.ToString
        oClient.MidName = txtMName.Text.Trim.ToString
        oClient.LastName = txtLName.Text.Trim.ToString
        oClient.NameSuffixID = cbSuffix.SelectedValue
        oClient.Sex = cbSex.SelectedValue
        oClient.HomeAddr1 = txtHomeAddress1.Text.Trim.ToString
        oClient.HomeAddr2 = txtHomeAddress2.Text.Trim.ToString
        oClient.City = txtHomeCity.Text.Trim.ToString
        oClient.State = cbHomeState.SelectedValue
        oClient.Zip = txtHomeZip.Text.Trim.ToString
        oClient.BillAddr1 = txtBillAddress1.Text.Trim.ToString
        oClient.BillAddr2 = txtBillAddress2.Text.Trim.ToString
        oClient.BillCity = txtBillCity.Text.Trim.ToString
        oClient.BillState = cbBillState.SelectedValue
        oClient.BillZip = txtBillZip.Text.Trim.ToString
        oClient.WorkPhone = txtWorkPhone.Text.Trim.ToString
        oClient.WorkExtension = txtWorkExt.Text.Trim.ToString
        oClient.HomePhone = txtHomePhone.Text.Trim.ToString
        oClient.CellPhone = txtCellPhone.Text.Trim.ToString
        oClient.DLNum = txtDL.Text.Trim.ToString
        oClient.DLState = cbIssueState.SelectedValue
        oClient.ProgramTypeID = cbProgramType.SelectedValue
        oClient.FeeGroupID = cbFeeGroup.SelectedValue
        oClient.FeeGroupTypeID = cbFeeGroupType.SelectedValue
        oClient.CaseNum = txtCaseNum.Text.Trim.ToString
        ' LossProtection and ProtPlan both take the value of the same checkbox.
        oClient.LossProtection = ckLossProtection.Checked
        oClient.ProtPlan = ckLossProtection.Checked
        oClient.OptionSettingID = cbOptionSetting.SelectedValue
        oClient.Country = cbHomeCountry.SelectedValue
        oClient.BillCountry = cbBillCountry.SelectedValue
        oClient.LanguageID = cbPreferredLanguage.SelectedValue
        oClient.Email = txtEmail.Text.Trim.ToString()
        oClient.Employer = txtEmployer.Text.Trim.ToString()
        ' Unlike the other text fields, Referral is stored without trimming.
        oClient.Referral = txtReferral.Text
        oClient.ConvictionStateID = cbConvictedState.SelectedValue
        oClient.ConvictionCountyID = cbConvictedCounty.SelectedValue

        oClient.MonitorDiscount = cbMonitorDiscount.SelectedValue
        oClient.Indigent = ckIndigent.Checked
        oClient.CourtName = txtCourtName.Text.Trim.ToString()
        oClient.Period = txtPeriod.Text.Trim.ToString()
        oClient.InstallFee = txtInstallFee.Text.Trim.ToString()
        oClient.MonitorFee = txtMonitorFee.Text.Trim.ToString()
        oClient.RemovalFee = txtRemovalFee.Text.Trim.ToString()
        oClient.MonIntvlUnit = cbMonitoringInterval.SelectedValue
        oClient.MonIntvl = txtMonInt.Text.Trim.ToString()
        oClient.PreferredContactID = cbPreferredContact.SelectedValue

        ' All three dates are cleared first and set only when their picker's checkbox is ticked,
        ' so the value shown by an unticked picker is never saved.
        oClient.DOB = Nothing 'don't save the default DOB value
        oClient.ProgApprovalDate = Nothing
        oClient.ProgEOPEligibleDate = Nothing
        If (dtDOB.Checked) Then
            oClient.DOB = dtDOB.Value
        End If

        If (dtProgApprovalDate.Checked) Then
            oClient.ProgApprovalDate = dtProgApprovalDate.Value
        End If

        If (dtProgEOPEligibleDate.Checked) Then
            oClient.ProgEOPEligibleDate = dtProgEOPEligibleDate.Value
        End If

        Return oClient

    End Function

    ''' <summary>
    ''' A vehicle ID of 0 is derived with the same formula SaveForm uses, e.g. client 7 gives 701;
    ''' an ID that is already set is kept.
    ''' </summary>
    Private Function LoadVehicleObject() As PlusBusi.cVehicle

        If m_iVehicleID = 0 Then
            m_iVehicleID = (m_iClientID * 100) + 1
        End If

        Dim oVehicle As PlusBusi.cVehicle = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cVehicle)(m_oClientData.GetJurInfo, Nothing)

        With oVehicle

            .VehicleID = m_iVehicleID
            .Model = txtModel.Text.Trim.ToString
            .VehYear = txtYear.Text.Trim.ToString
            .Color = txtColor.Text.Trim.ToString
            .LicensePlate = txtLicPlate.Text.Trim.ToString
            .VIN = txtVIN.Text.Trim.ToString
            .Owner = txtRegisteredTo.Text.Trim.ToString
            .ClientID = m_iClientID
            .LocationID = m_iLocationID
            ' A combo value of "0" (or an empty engine-run value) means nothing was chosen, so the
            ' property keeps the default the new object was created with.
            If cbMakeID.SelectedValue.ToString <> "0" Then
                .VehicleMakeID = cbMakeID.SelectedValue.ToString
            End If
            If cbPlateState.SelectedValue.ToString <> "0" Then
                .IssuingState = cbPlateState.SelectedValue.ToString
            End If
            If cbEngineRun.SelectedValue.ToString <> String.Empty Then
                .Engine_Run = cbEngineRun.SelectedValue.ToString
            End If
            .RemoteStart = ckRemoteStart.Checked
            ' Every vehicle gets the fixed value 308 here.
            .MinTachFreq = 308

            ' Both voltage settings come from the jurisdiction data, not from the form.
            .VoltRunLevel = m_oClientData.GetJurDO.VoltRunLevel
            .VoltRunRise = m_oClientData.GetJurDO.VoltRunRise

        End With

        Return oVehicle

    End Function

    ''' <summary>
    ''' Only the client ID, comments, promotion and hear-about choices come from the form; SaveForm
    ''' fills in the rest after validation.
    ''' </summary>
    Private Function LoadEnrollObject() As PlusBusi.cClientEnrollOffline


        Dim oClientEnroll As PlusBusi.cClientEnrollOffline = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cClientEnrollOffline)(m_oClientData.GetJurInfo, Nothing)
        With oClientEnroll
            .ClientID = m_iClientID
            .Comments = txtComments.Text.Trim.ToString

            ' A value of "0" means no promotion or source was chosen, so the ID is left unset.
            If cbPromo.SelectedValue.ToString <> "0" Then
                .PromoID = cbPromo.SelectedValue.ToString
            End If
            If cbHearAbout.SelectedValue.ToString <> "0" Then
                .HearAboutID = cbHearAbout.SelectedValue.ToString
            End If

        End With

        Return oClientEnroll

    End Function

    ''' <summary>
    ''' Picks the first jurisdiction option whose jurisdiction and client type match. When it finds
    ''' one, the new record is nulled, the matching properties are copied across with InjectFrom,
    ''' and then the ClientID is set. When none matches, a new empty record without a ClientID is
    ''' returned and SaveForm still writes it.
    ''' </summary>
    Private Function LoadClientOptionObject(ByVal iClientType As ClientTypeID, ByVal iClientID As Long) As cClientOptionDR
        Dim oJurisdictionOption As cJurisdictionOptionDR = m_oClientData.GetDataStatic.GetJurisdictionOptionList(m_iLocationID).FirstOrDefault(Function(x) x.JurisdictionID = CType(m_oClientData.GetJurisdictionID, Integer) And CType(iClientType, Integer) = x.ClientTypeId)
        Dim oClientOption As New cClientOptionDR()

        If Not oJurisdictionOption Is Nothing Then
            oClientOption.SetToNull()
            oClientOption.InjectFrom(Of PlusBusiCommon.cObjectInjection)(oJurisdictionOption)
            oClientOption.ClientID = iClientID
        End If

        Return oClientOption
    End Function

#Region " Events "


    ''' <summary>
    ''' Rebinds the option and program combos to the selected state's rows, or to the full lists if
    ''' the state has none, then tries to keep the earlier selection. E.g. with option 5 selected
    ''' and a state offering 3 and 7 (7 default), 5 is not found, so 7 is selected.
    ''' </summary>
    Private Sub cbConvictedState_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbConvictedState.SelectedIndexChanged
        'Make sure the Option and Program controls are populated based on what speific data has been attached

        Dim cStateOptions As List(Of cStateOptionDR) = m_colStateOption.Where(Function(x) x.ConvictionStateID = cbConvictedState.SelectedValue).ToList()
        ' Remains -1 when the state's rows have no default option.
        Dim iOptionSelected As Integer = -1
        Dim iCurrentOption As Integer = cbOptionSetting.SelectedValue
        Dim iCurrentProgram As Integer = cbProgramType.SelectedValue


        If cStateOptions.Any Then
            'Bind all options for the state to the combobox and set the default
            BindCombo(cbOptionSetting, cStateOptions, "Description", "OptionSettingID", True)
            Dim oDefaultOption As cStateOptionDR = cStateOptions.FirstOrDefault(Function(x) x.IsDefault)
            If oDefaultOption IsNot Nothing Then
                iOptionSelected = oDefaultOption.OptionSettingID
            End If
        Else
            'Bind all default options to the combobox and set the default
            BindCombo(cbOptionSetting, m_colOptionAll, "Description", "OptionSettingID", True)
            ' When no state-specific options exist, the default is the first entry in the full
            ' list marked DefaultSetting.
            iOptionSelected = m_colOptionAll.FirstOrDefault(Function(x) x.DefaultSetting).OptionSettingID
        End If

        'Set the default or keep what is currently selected
        cbOptionSetting.SelectedValue = iCurrentOption
        ' Restoring a value that is not in the new list leaves no selection, and in that case the
        ' state or list default is used instead.
        If cbOptionSetting.SelectedValue Is Nothing OrElse cbOptionSetting.SelectedValue.ToString = -1 Then
            cbOptionSetting.SelectedValue = iOptionSelected
        End If

        Dim cStateProgram As List(Of cStateProgramDR) = m_colStateProgram.Where(Function(x) x.ConvictionStateID = cbConvictedState.SelectedValue).ToList()
        ' When no state-specific programs exist this stays -1, so an earlier program that is not
        ' found is replaced by -1 and not by a real default.
        Dim iProgramSelected As Integer = -1

        If cStateProgram.Any Then
            'Bind all programs for the state to the combobox and set the default
            BindCombo(cbProgramType, cStateProgram, "Description", "ProgramTypeID", False)
            iProgramSelected = cStateProgram.FirstOrDefault(Function(x) x.IsDefault).ProgramTypeID
        Else
            'Bind all default programs to the combobox and set the default
            BindCombo(cbProgramType, m_colProgramAll, "Description", "ID", False)
        End If

        ' The program change handler is detached while the selection is restored, so these
        ' programmatic changes don't trigger it; it is attached again afterwards.
        RemoveHandler cbProgramType.SelectedValueChanged, AddressOf cbProgramType_SelectedValueChanged
        cbProgramType.SelectedValue = iCurrentProgram
        If cbProgramType.SelectedValue Is Nothing OrElse cbProgramType.SelectedValue.ToString = -1 Then
            cbProgramType.SelectedValue = iProgramSelected
        End If
        AddHandler cbProgramType.SelectedValueChanged, AddressOf cbProgramType_SelectedValueChanged

    End Sub

    ''' <summary>
    ''' Ignored during loading; otherwise the fee group list is filtered by the type's integer
    ''' value.
    ''' </summary>
    Private Sub cbFeeGroupType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbFeeGroupType.SelectedIndexChanged
        If Not m_bIsLoading Then
            Me.UpdateFeeGroupOptions(CInt(cbFeeGroupType.SelectedValue))
        End If
    End Sub

    ''' <summary>
    ''' Only fee groups whose FeeGroupTypeId equals the chosen type are offered. An unknown type
    ''' leaves just the no-fee-group entry.
    ''' </summary>
    Private Sub UpdateFeeGroupOptions(feeGroupTypeId As Integer)
        ' Get the fee groups that belong to the selected Fee Group Type
        Dim typeFeeGroups = m_feeGroups.Where(Function(x) x.FeeGroupTypeId = feeGroupTypeId).ToList()
        ' Add the no-fee-group item (FeeGroupId 0) to the top of the list
        typeFeeGroups.Insert(0, New PlusDataTransfer.cFeeGroupDR() With {.Description = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientFeeGroupNone)})

        ' The placeholder and the matching groups are bound with Description shown and FeeGroupId
        ' as the selected value.
        BindCombo(Me.cbFeeGroup, typeFeeGroups, "Description", "FeeGroupId", True)
    End Sub

#End Region

End Class

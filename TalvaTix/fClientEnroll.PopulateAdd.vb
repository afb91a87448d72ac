' Prepares the enrollment form for adding a new client. It creates empty client, vehicle and
' offline-enrollment business objects for the current jurisdiction and loads each object's field
' lists. It then binds each business value to its form control and label through SetupField,
' passing that field's show and required flags. After the bindings it applies location,
' jurisdiction and option-setting defaults to several controls. Finally it keeps the new client
' and several static lookup lists in form fields, which other members of the form use after this
' routine has run.
Imports PlusBusi
Imports PlusClientData
Imports PlusCommon
Imports PlusCommon.Alert
Imports PlusDataTransfer
Imports PlusDomain
Imports PlusBusiCommon
Imports PlusBusiCommon.BusiApp
Imports PlusResource
Imports PlusCommon.Util
Imports PlusCommon.Util.StrUtil
Imports PlusCommon.Util.ConvUtil
Imports PlusCommon.Util.MathUtil
Imports PlusCommon.Util.ThreadUtil


Partial Public Class fClientEnroll
    Inherits Form

    ''' <summary>
    ''' Runs in three phases: object creation and field binding, then default values, then caching
    ''' into member fields. Each default assignment comes after the SetupField calls, so a default
    ''' set here replaces whatever SetupField put into that control.
    ''' </summary>
    Private Sub PopulateAdd()

        '--------------------------------------
        ' Create a new client
        '--------------------------------------
        Dim oClient As cClient = cPlusBusiBase.Create(Of cClient)(m_oClientData.GetJurInfo, Nothing)
        ' If Create returns Nothing, none of the client controls are configured and
        ' m_iClientStatusID is left unchanged. m_oClient is still assigned at the end, so it
        ' becomes Nothing.
        If Not oClient Is Nothing Then
            ' All three field lists are loaded before the first IsShowField or IsRequiredField
            ' query below.
            oClient.LoadRequiredClientFields()
            oClient.LoadRequiredServiceClientFields()
            oClient.LoadGetClientFields()
            ' SetupField gets the business value, the control, a field name, the show flag, the
            ' offline-enroll permission, the label and the required flag.
            ' m_bAllowOfflineClientEnroll is passed unchanged to every call in this routine.
            SetupField(oClient.FirstName, txtFName, "FirstName", oClient.IsShowField("FirstName"), m_bAllowOfflineClientEnroll, lblFirstName, oClient.IsRequiredField("FirstName"))
            SetupField(oClient.MidName, txtMName, "MidName", oClient.IsShowField("MidName"), m_bAllowOfflineClientEnroll, lblMidName, oClient.IsRequiredField("MidName"))
            SetupField(oClient.LastName, txtLName, "LastName", oClient.IsShowField("LastName"), m_bAllowOfflineClientEnroll, lblLastName, oClient.IsRequiredField("LastName"))

            SetupField(oClient.NameSuffixID, cbSuffix, "NameSuffixID", oClient.IsShowField("NameSuffixID"), m_bAllowOfflineClientEnroll, lblSuffix, oClient.IsRequiredField("NameSuffixID"))
            SetupField(oClient.Sex, cbSex, "Sex", oClient.IsShowField("Sex"), m_bAllowOfflineClientEnroll, lblSex, oClient.IsRequiredField("Sex"))

            ' The field name passed here ("Addr1", "Addr2") is not the key used for the show and
            ' required lookups ("HomeAddr1", "HomeAddr2"). Both address lines share lblAddress.
            SetupField(oClient.HomeAddr1, txtHomeAddress1, "Addr1", oClient.IsShowField("HomeAddr1"), m_bAllowOfflineClientEnroll, lblAddress, oClient.IsRequiredField("HomeAddr1"))
            SetupField(oClient.HomeAddr2, txtHomeAddress2, "Addr2", oClient.IsShowField("HomeAddr2"), m_bAllowOfflineClientEnroll, lblAddress, oClient.IsRequiredField("HomeAddr2"))
            SetupField(oClient.City, txtHomeCity, "City", oClient.IsShowField("City"), m_bAllowOfflineClientEnroll, lblCity, oClient.IsRequiredField("City"))
            SetupField(oClient.Zip, txtHomeZip, "Zip", oClient.IsShowField("Zip"), m_bAllowOfflineClientEnroll, lblZip, oClient.IsRequiredField("Zip"))
            SetupField(oClient.State, cbHomeState, "State", oClient.IsShowField("State"), m_bAllowOfflineClientEnroll, lblState, oClient.IsRequiredField("State"))
            SetupField(oClient.Country, cbHomeCountry, "Country", oClient.IsShowField("Country"), m_bAllowOfflineClientEnroll, lblCountry, oClient.IsRequiredField("Country"))

            ' As with the home address, both billing address lines share one label,
            ' lblBillAddress.
            SetupField(oClient.BillAddr1, txtBillAddress1, "BillAddr1", oClient.IsShowField("BillAddr1"), m_bAllowOfflineClientEnroll, lblBillAddress, oClient.IsRequiredField("BillAddr1"))
            SetupField(oClient.BillAddr2, txtBillAddress2, "BillAddr2", oClient.IsShowField("BillAddr2"), m_bAllowOfflineClientEnroll, lblBillAddress, oClient.IsRequiredField("BillAddr2"))
            SetupField(oClient.BillCity, txtBillCity, "BillCity", oClient.IsShowField("BillCity"), m_bAllowOfflineClientEnroll, lblBillCity, oClient.IsRequiredField("BillCity"))
            SetupField(oClient.BillZip, txtBillZip, "BillZip", oClient.IsShowField("BillZip"), m_bAllowOfflineClientEnroll, lblBillZip, oClient.IsRequiredField("BillZip"))
            SetupField(oClient.BillState, cbBillState, "BillState", oClient.IsShowField("BillState"), m_bAllowOfflineClientEnroll, lblBillState, oClient.IsRequiredField("BillState"))
            SetupField(oClient.BillCountry, cbBillCountry, "BillCountry", oClient.IsShowField("BillCountry"), m_bAllowOfflineClientEnroll, lblBillCountry, oClient.IsRequiredField("BillCountry"))

            SetupField(oClient.WorkPhone, txtWorkPhone, "WorkPhone", oClient.IsShowField("WorkPhone"), m_bAllowOfflineClientEnroll, lblWorkPhone, oClient.IsRequiredField("WorkPhone"))
            ' The work extension is tied to lblWorkPhone, so one label serves both the phone
            ' number and the extension controls.
            SetupField(oClient.WorkExtension, txtWorkExt, "WorkExtension", oClient.IsShowField("WorkExtension"), m_bAllowOfflineClientEnroll, lblWorkPhone, oClient.IsRequiredField("WorkExtension"))
            SetupField(oClient.HomePhone, txtHomePhone, "HomePhone", oClient.IsShowField("HomePhone"), m_bAllowOfflineClientEnroll, lblHomePhone, oClient.IsRequiredField("HomePhone"))
            SetupField(oClient.CellPhone, txtCellPhone, "CellPhone", oClient.IsShowField("CellPhone"), m_bAllowOfflineClientEnroll, lblCellPhone, oClient.IsRequiredField("CellPhone"))

            SetupField(oClient.DLNum, txtDL, "DLNum", oClient.IsShowField("DLNum"), m_bAllowOfflineClientEnroll, lblDL, oClient.IsRequiredField("DLNum"))
            SetupField(oClient.DLState, cbIssueState, "DLState", oClient.IsShowField("DLState"), m_bAllowOfflineClientEnroll, lblIssueState, oClient.IsRequiredField("DLState"))

            SetupField(oClient.ProgramTypeID, cbProgramType, "ProgramTypeID", oClient.IsShowField("ProgramTypeID"), m_bAllowOfflineClientEnroll, lblProgType, oClient.IsRequiredField("ProgramTypeID"))
            SetupField(oClient.FeeGroupID, cbFeeGroup, "FeeGroupID", oClient.IsShowField("FeeGroupID"), m_bAllowOfflineClientEnroll, lblFeeGroup, oClient.IsRequiredField("FeeGroupID"))
            SetupField(oClient.OptionSettingID, cbOptionSetting, "OptionSettingID", oClient.IsShowField("OptionSettingID"), m_bAllowOfflineClientEnroll, lblOptionFile, oClient.IsRequiredField("OptionSettingID"))

            SetupField(oClient.CaseNum, txtCaseNum, "CaseNum", oClient.IsShowField("CaseNum"), m_bAllowOfflineClientEnroll, lblCaseNum, oClient.IsRequiredField("CaseNum"))

            SetupField(oClient.LanguageID, cbPreferredLanguage, "LanguageID", oClient.IsShowField("LanguageID"), m_bAllowOfflineClientEnroll, lblPerfLanguage, oClient.IsRequiredField("LanguageID"))

            SetupField(oClient.Email, txtEmail, "Email", oClient.IsShowField("Email"), m_bAllowOfflineClientEnroll, lblEmail, oClient.IsRequiredField("Email"))

            SetupField(oClient.Employer, txtEmployer, "Employer", oClient.IsShowField("Employer"), m_bAllowOfflineClientEnroll, lblEmployer, oClient.IsRequiredField("Employer"))

            ' The conviction state and county pass "StateID" and "CountyID" as field names, but
            ' their visibility and required lookups use "ConvictionStateID" and
            ' "ConvictionCountyID".
            SetupField(oClient.ConvictionStateID, cbConvictedState, "StateID", oClient.IsShowField("ConvictionStateID"), m_bAllowOfflineClientEnroll, lblStateConviction, oClient.IsRequiredField("ConvictionStateID"))
            SetupField(oClient.ConvictionCountyID, cbConvictedCounty, "CountyID", oClient.IsShowField("ConvictionCountyID"), m_bAllowOfflineClientEnroll, lblCountyConviction, oClient.IsRequiredField("ConvictionCountyID"))

            SetupField(oClient.Referral, txtReferral, "Referral", oClient.IsShowField("Referral"), m_bAllowOfflineClientEnroll, lblReferral, oClient.IsRequiredField("Referral"))

            SetupField(oClient.CourtName, txtCourtName, "CourtName", oClient.IsShowField("CourtName"), m_bAllowOfflineClientEnroll, lblCourtName, oClient.IsRequiredField("CourtName"))

            'LOI-4972, LOI-5397, LOI-5460
            SetupField(oClient.Indigent, ckIndigent, "Indigent", oClient.IsShowField("Indigent"), m_bAllowOfflineClientEnroll, Nothing, oClient.IsRequiredField("Indigent"))

            SetupField(oClient.MonitorDiscount, cbMonitorDiscount, "MonitorDiscount", oClient.IsShowField("MonitorDiscount"), m_bAllowOfflineClientEnroll, lblMonitorDiscount, oClient.IsRequiredField("MonitorDiscount"))

            SetupField(oClient.Period, txtPeriod, "Period", oClient.IsShowField("Period"), m_bAllowOfflineClientEnroll, lblPeriod, oClient.IsRequiredField("Period"))

            SetupField(oClient.InstallFee, txtInstallFee, "InstallFee", oClient.IsShowField("InstallFee"), m_bAllowOfflineClientEnroll, lblInstallFee, oClient.IsRequiredField("InstallFee"))
            SetupField(oClient.MonitorFee, txtMonitorFee, "MonitorFee", oClient.IsShowField("MonitorFee"), m_bAllowOfflineClientEnroll, lblMonitorFee, oClient.IsRequiredField("MonitorFee"))
            SetupField(oClient.RemovalFee, txtRemovalFee, "RemovalFee", oClient.IsShowField("RemovalFee"), m_bAllowOfflineClientEnroll, lblRemovalFee, oClient.IsRequiredField("RemovalFee"))

            ' This checkbox, like the indigent checkbox above, has no separate label, so Nothing
            ' is passed for the label argument.
            SetupField(oClient.ProtPlan, ckLossProtection, "ProtPlan", oClient.IsShowField("ProtPlan"), m_bAllowOfflineClientEnroll, Nothing, oClient.IsRequiredField("ProtPlan"))

            ' MonIntvl is bound to the combo box and MonIntvlUnit to the text box, and both share
            ' lblMonInterval. The location defaults later write MonitorInterval into txtMonInt and
            ' MonitorUnit into cbMonitoringInterval.
            SetupField(oClient.MonIntvl, cbMonitoringInterval, "MonIntvl", oClient.IsShowField("MonIntvl"), m_bAllowOfflineClientEnroll, lblMonInterval, oClient.IsRequiredField("MonIntvl"))

            SetupField(oClient.MonIntvlUnit, txtMonInt, "MonIntvlUnit", oClient.IsShowField("MonIntvlUnit"), m_bAllowOfflineClientEnroll, lblMonInterval, oClient.IsRequiredField("MonIntvlUnit"))

            SetupField(oClient.DOB, dtDOB, "DOB", oClient.IsShowField("DOB"), m_bAllowOfflineClientEnroll, lblDOB, oClient.IsRequiredField("DOB"))
            SetupField(oClient.ProgApprovalDate, dtProgApprovalDate, "ProgApprovalDate", oClient.IsShowField("ProgApprovalDate"), m_bAllowOfflineClientEnroll, lblProgApprovalDate, oClient.IsRequiredField("ProgApprovalDate"))

            SetupField(oClient.ProgEOPEligibleDate, dtProgEOPEligibleDate, "ProgEOPEligibleDate", oClient.IsShowField("ProgEOPEligibleDate"), m_bAllowOfflineClientEnroll, lblProgEOPEligibleDate, oClient.IsRequiredField("ProgEOPEligibleDate"))

            ' The status is set to Enrolled only when the client object was created. Otherwise the
            ' existing value of m_iClientStatusID stays.
            m_iClientStatusID = PlusDomain.ClientStatusID.Enrolled
        End If

        '--------------------------------------
        ' Create vehicle
        '--------------------------------------
        Dim oVehicle As cVehicle = cPlusBusiBase.Create(Of cVehicle)(m_oClientData.GetJurInfo, Nothing)
        ' A failed vehicle Create skips all vehicle control setup. The engine-run default further
        ' down is still applied to cbEngineRun regardless.
        If Not oVehicle Is Nothing Then
            ' The vehicle loads its get-field list before its required lists, the reverse of the
            ' client's order. All three lists are loaded before the first IsShowField query.
            oVehicle.LoadGetVehicleFields()
            oVehicle.LoadRequiredVehicleFields()
            oVehicle.LoadRequiredVehicleServiceFields()
            ' MinTachFreq is set to a fixed constant on every new vehicle, not taken from the
            ' jurisdiction or the location.
            oVehicle.MinTachFreq = 308
            SetupField(oVehicle.Model, txtModel, "Model", oVehicle.IsShowField("Model"), m_bAllowOfflineClientEnroll, lblModel, oVehicle.IsRequiredField("Model"))
            SetupField(oVehicle.VehYear, txtYear, "VehYear", oVehicle.IsShowField("VehYear"), m_bAllowOfflineClientEnroll, lblYear, oVehicle.IsRequiredField("VehYear"))
            SetupField(oVehicle.Color, txtColor, "Color", oVehicle.IsShowField("Color"), m_bAllowOfflineClientEnroll, lblColor, oVehicle.IsRequiredField("Color"))
            SetupField(oVehicle.LicensePlate, txtLicPlate, "LicensePlate", oVehicle.IsShowField("LicensePlate"), m_bAllowOfflineClientEnroll, lblLicPlate, oVehicle.IsRequiredField("LicensePlate"))
            SetupField(oVehicle.VIN, txtVIN, "VIN", oVehicle.IsShowField("VIN"), m_bAllowOfflineClientEnroll, lblVIN, oVehicle.IsRequiredField("VIN"))
            SetupField(oVehicle.Owner, txtRegisteredTo, "Owner", oVehicle.IsShowField("Owner"), m_bAllowOfflineClientEnroll, lblRegisteredTo, oVehicle.IsRequiredField("Owner"))
            SetupField(oVehicle.VehicleMakeID, cbMakeID, "VehicleMakeID", oVehicle.IsShowField("VehicleMakeID"), m_bAllowOfflineClientEnroll, lblMake, oVehicle.IsRequiredField("VehicleMakeID"))
            SetupField(oVehicle.IssuingState, cbPlateState, "IssuingState", oVehicle.IsShowField("IssuingState"), m_bAllowOfflineClientEnroll, lblPlateState, oVehicle.IsRequiredField("IssuingState"))
            'Engine Run
            SetupField(oVehicle.Engine_Run, cbEngineRun, "Engine_Run", oVehicle.IsShowField("Engine_Run"), m_bAllowOfflineClientEnroll, lblEngineRun, oVehicle.IsRequiredField("Engine_Run"))
        End If

        '-------------------------
        ' Create offline enroll
        '-------------------------
        Dim oOfflineEnroll As cClientEnrollOffline = cPlusBusiBase.Create(Of cClientEnrollOffline)(m_oClientData.GetJurInfo, Nothing)
        ' The offline-enrollment object is used here only to configure the comments, how-heard and
        ' promotion controls.
        If Not oOfflineEnroll Is Nothing Then
            oOfflineEnroll.LoadGetClientEnrollOfflineFields()
            oOfflineEnroll.LoadRequiredClientEnrollOfflineFields()
            SetupField(oOfflineEnroll.Comments, txtComments, "Comments", oOfflineEnroll.IsShowField("Comments"), m_bAllowOfflineClientEnroll, lblComments, oOfflineEnroll.IsRequiredField("Comments"))
            SetupField(oOfflineEnroll.HearAboutID, cbHearAbout, "HearAboutID", oOfflineEnroll.IsShowField("HearAboutID"), m_bAllowOfflineClientEnroll, lblHowHear, oOfflineEnroll.IsRequiredField("HearAboutID"))
            SetupField(oOfflineEnroll.PromoID, cbPromo, "PromoID", oOfflineEnroll.IsShowField("PromoID"), m_bAllowOfflineClientEnroll, lblPromotion, oOfflineEnroll.IsRequiredField("PromoID"))
        End If

        ' The location defaults come from the record for m_iLocationID. When no record is
        ' returned, the whole block is skipped and those controls keep what SetupField gave them.
        Dim oLoc As cLocationDR = m_oClientData.GetLocationDR(m_iLocationID)

        ' Whenever a location exists, its defaults replace the monitor interval, the interval
        ' unit, the fee group and the loss-protection check state.
        If Not oLoc Is Nothing Then
            'Monitor Interval
            txtMonInt.Text = CStr(oLoc.MonitorInterval)
            'Monitor Interval Unit
            cbMonitoringInterval.SelectedValue = oLoc.MonitorUnit
            ' The fee group combo starts at the location's default fee group. m_feeGroups, loaded
            ' at the end, is also filtered by the same location.
            cbFeeGroup.SelectedValue = oLoc.DefaultFeeGroupID
            ' ReportingAgencyID has no control and is copied straight onto the client object. This
            ' happens before m_oClient is assigned below, so the stored client carries the value.
            If Not oClient Is Nothing Then oClient.ReportingAgencyID = oLoc.ReportingAgencyID
            ' Loss protection starts checked whenever a location record is found, regardless of
            ' the ProtPlan value bound above.
            ckLossProtection.Checked = True
        End If
        ' The engine-run default comes from the jurisdiction and is applied unconditionally, after
        ' the location block. It is converted with ToString before being matched as the combo's
        ' selected value.
        cbEngineRun.SelectedValue = m_oClientData.GetJurDO.Engine_Run.ToString

        ' The option settings available to this location are scanned in list order to choose the
        ' combo's default.
        Dim colOptionSetting As List(Of OptionSetting) = m_oClientData.GetDataStatic.GetOptionSettingsForLocation(m_iLocationID)
        For Each oOS As OptionSetting In colOptionSetting
            ' Only the first setting flagged DefaultSetting is used. For example, with settings A
            ' (not default), B (default) and C (default), B is selected and the loop exits before
            ' C. If no setting is flagged, cbOptionSetting keeps its earlier value.
            If oOS.DefaultSetting Then
                cbOptionSetting.SelectedValue = oOS.OptionSettingID
                Exit For
            End If
        Next

        ' m_oClient holds the new client for the rest of the form, including the reporting agency
        ' copied from the location. It is Nothing if Create failed.
        m_oClient = oClient

        ' The program-type defaults and the lists below are read once here and kept in form fields
        ' for the rest of the form to use.
        m_colProgramDefaults = m_oClientData.GetDataStatic.GetProgramTypeDefaultDOs()
        ' State Option List used for Default Service Options
        m_colStateOption = m_oClientData.GetDataStatic.GetStateOptionList()
        ' State Program List used for Default Service and Monitoring Fees
        m_colStateProgram = m_oClientData.GetDataStatic.GetStateProgramList()
        ' Unlike the state lists above, the fee groups are filtered by the current location.
        m_feeGroups = m_oClientData.GetDataStatic.GetFeeGroupListByLocation(m_iLocationID)

    End Sub


End Class

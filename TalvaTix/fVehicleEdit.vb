' Provides a dialog that loads one vehicle into its edit controls, lets the user edit it, and
' records it as a vehicle manifest item. On Load, labels and default test values are set first,
' then the combos are bound and the client list is filled, so that the loader can select stored
' values in them. A vehicle comes from local data, or from the web service when OnlineForced is
' set. Saving builds a fresh vehicle from the controls, validates it and saves it through the
' manifest work. The caller reads Updated, and the dialog result when Save succeeds, to learn
' whether anything was stored.
Imports PlusClientData
Imports PlusDataTransfer
Imports Newtonsoft.Json


Public Class fVehicleEdit
    ''' <summary>
    ''' Stored by the constructor and not read anywhere in this form.
    ''' </summary>
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    Private ReadOnly m_fServiceForm As fServiceR
    ''' <summary>
    ''' Client given to the constructor. It preselects cbClient, is passed to GetNewVehicleID, and
    ''' is the ClientID saved when cbClient has no selection.
    ''' </summary>
    Private m_iDefaultClientID As Long = 0
    ''' <summary>
    ''' Starts from the constructor's location and selects which location's snapshots fill the
    ''' client list. A loaded vehicle replaces it with its own LocationID, and SaveForm falls back
    ''' to the general settings' LocationID when it is zero or less.
    ''' </summary>
    Private m_iClientLocationID As Integer = 0
    Private m_bFromService As Boolean = False
    ''' <summary>
    ''' Zero means a new vehicle. SaveForm fills it in before validating, so a save that fails
    ''' validation keeps that ID for the next attempt instead of requesting another.
    ''' </summary>
    Private m_iVehicleID As Long = 0
    Private m_bUpdated As Boolean = False
    Private m_bOnlineForced As Boolean = False

    ''' <summary>
    ''' Set only by the constructor; when true, SaveForm adds a VIN format check to the normal
    ''' validation.
    ''' </summary>
    Private m_bValidateVin As Boolean = False
    ''' <summary>
    ''' True only after a successful save; Cancel resets it to False.
    ''' </summary>
    Public Property Updated() As Boolean
        Get
            Return m_bUpdated
        End Get
        Set(ByVal value As Boolean)
            m_bUpdated = value
        End Set
    End Property

    ''' <summary>
    ''' When set, Cancel asks for confirmation before hiding the form.
    ''' </summary>
    Public Property FromService() As Boolean
        Get
            Return m_bFromService
        End Get
        Set(ByVal value As Boolean)
            m_bFromService = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form loads, because Load reads it to decide whether to fetch a
    ''' vehicle at all.
    ''' </summary>
    Public Property VehicleID() As Long
        Get
            Return m_iVehicleID
        End Get
        Set(ByVal value As Long)
            m_iVehicleID = value
        End Set
    End Property

    ''' <summary>
    ''' Set to true when want to force online data to be loaded
    ''' Set to false by default
    ''' </summary>
    Public Property OnlineForced() As Boolean
        Get
            Return m_bOnlineForced
        End Get
        Set(ByVal value As Boolean)
            m_bOnlineForced = value
        End Set
    End Property

    ''' <summary>
    ''' The order matters: combos must be bound before LoadVehicle or LoadVehicleOnline hands stored
    ''' values to them, and SetupDisplay's default tach and voltage texts are overwritten when a
    ''' vehicle is loaded. Any exception is logged rather than shown, leaving the form open in
    ''' whatever state it reached.
    ''' </summary>
    Private Sub fVehicle_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            SetupDisplay()
            BindDropDowns()

            PopulateClientList()
            ' The client combo is filled and preselected but always locked, so the client stays
            ' the one from the constructor or the loaded vehicle.
            cbClient.Enabled = False

            'Default hide fields that are not visible for offline mode
            HideAddress()

            ' With no vehicle ID both loaders are skipped, so the controls keep the blank combo
            ' entries and SetupDisplay's defaults.
            If m_iVehicleID <> 0 Then
                If m_bOnlineForced Then
                    'customer online forced...called from service when vehicle does not cache, but have the vehicle ID...
                    LoadVehicleOnline(m_iVehicleID)
                Else
                    LoadVehicle(m_iVehicleID)
                End If
            End If

            ' Index 0 of cbPlateState is the blank entry inserted by BindDropDowns, so index 1
            ' selects the first real state when nothing was set.
            If cbPlateState.SelectedValue = Nothing Then
                cbPlateState.SelectedIndex = 1
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Shrinks the form and lifts both buttons by the address group's height. Each call moves them
    ''' again, so it relies on running once per Load.
    ''' </summary>
    Private Sub HideAddress()
        grpAddress.Visible = False
        Me.Height = Me.Height - grpAddress.Height
        butSave.Top = butSave.Top - grpAddress.Height
        butCancel.Top = butCancel.Top - grpAddress.Height
    End Sub

    ''' <summary>
    ''' Moves the vehicle group up to where the client combo sat and shifts everything below by the
    ''' same distance. For example, a group at top 60 and a combo at top 20 give a distance of 40,
    ''' so the group lands at 20 and the address group, buttons and form height all drop by 40.
    ''' </summary>
    Private Sub HideClientInfo()
        Dim intDist As Integer = 0
        cbClient.Visible = False
        lblClient.Visible = False

        'Adjust vehicle located to top of window
        intDist = grpVehicle.Top - cbClient.Top
        grpVehicle.Top = cbClient.Top
        grpAddress.Top -= intDist
        butSave.Top -= intDist
        butCancel.Top -= intDist
        Me.Height -= intDist
    End Sub

    ''' <summary>
    ''' Country IDs 0 and 1 show the state combo and place the zip box 8 pixels right of it. Any
    ''' other country hides the state combo and its label and places zip 10 pixels right of the city
    ''' box. The zip label always follows the zip box.
    ''' </summary>
    Private Sub ShowStateList(ByVal intCountryID As Integer)
        If (intCountryID = 0) OrElse (intCountryID = 1) Then
            cbState.Visible = True
            txtZip.Left = cbState.Right + 8
        Else
            cbState.Visible = False
            txtZip.Left = txtCity.Right + 10
        End If

        lblState.Visible = cbState.Visible
        lblZip.Left = txtZip.Left
    End Sub

    ''' <summary>
    ''' Reads the vehicle from local data for the current location. When nothing is found, no
    ''' control is touched.
    ''' </summary>
    Private Sub LoadVehicle(ByVal iVehicleID As Long)
        Dim oVehicle As PlusBusi.cVehicle = m_oClientData.GetVehicleLocal(iVehicleID, m_iClientLocationID)
        If oVehicle IsNot Nothing Then
            ' These loads must run before the IsShowField and IsRequiredField calls below, which
            ' supply the show and required rules for each field.
            oVehicle.LoadGetVehicleFields()
            oVehicle.LoadRequiredVehicleFields()
            oVehicle.LoadRequiredVehicleServiceFields()
        End If
        If oVehicle IsNot Nothing Then
            With oVehicle
                SetupField(.Odometer, txtOdometer, "Odometer", oVehicle.IsShowField("Odometer"), True, lblOdometer, oVehicle.IsRequiredField("Odometer"))
                SetupField(.Model, txtModel, "Model", oVehicle.IsShowField("Model"), True, lblModel, oVehicle.IsRequiredField("Model"))
                SetupField(.VehYear, txtYear, "VehYear", oVehicle.IsShowField("VehYear"), True, lblYear, oVehicle.IsRequiredField("VehYear"))
                SetupField(.Color, txtColor, "Color", oVehicle.IsShowField("Color"), True, lblColor, oVehicle.IsRequiredField("Color"))
                SetupField(.LicensePlate, txtLicPlate, "LicensePlate", oVehicle.IsShowField("LicensePlate"), True, lblLicPlate, oVehicle.IsRequiredField("LicensePlate"))
                SetupField(.VIN, txtVIN, "VIN", oVehicle.IsShowField("VIN"), True, lblVIN, oVehicle.IsRequiredField("VIN"))
                SetupField(.Owner, txtRegisteredTo, "Owner", oVehicle.IsShowField("Owner"), True, lblRegisteredTo, oVehicle.IsRequiredField("Owner"))
                SetupField(.TitleNum, txtTitle, "TitleNum", oVehicle.IsShowField("TitleNum"), True, lblTitle, oVehicle.IsRequiredField("TitleNum"))
                SetupField(.Identifier, txtIdentifier, "Identifier", oVehicle.IsShowField("Identifier"), True, lblIdentifier, oVehicle.IsRequiredField("Identifier"))
                SetupField(.Address1, txtAddress1, "Address1", oVehicle.IsShowField("Address1"), True, lblAddress1, oVehicle.IsRequiredField("Address1"))
                SetupField(.Address2, txtAddress2, "Address2", oVehicle.IsShowField("Address2"), True, Nothing, oVehicle.IsRequiredField("Address2"))
                SetupField(.City, txtCity, "City", oVehicle.IsShowField("City"), True, lblCity, oVehicle.IsRequiredField("City"))
                SetupField(.Zip, txtZip, "Zip", oVehicle.IsShowField("Zip"), True, lblZip, oVehicle.IsRequiredField("Zip"))
                SetupField(.Phone, txtPhone, "Phone", oVehicle.IsShowField("Phone"), True, lblPhone, oVehicle.IsRequiredField("Phone"))

                ' Adopts the vehicle's own location so that a later save keeps it.
                m_iClientLocationID = .LocationID
                ' The client combo is passed with a fixed True and False in place of the vehicle's
                ' show and required rules, unlike every other field here.
                SetupField(.ClientID, cbClient, "ClientID", True, False, lblClient, False)


                SetupField(.VehicleMakeID, cbMakeID, "VehicleMakeID", oVehicle.IsShowField("VehicleMakeID"), True, lblMake, oVehicle.IsRequiredField("VehicleMakeID"))
                SetupField(.IssuingState, cbPlateState, "IssuingState", oVehicle.IsShowField("IssuingState"), True, lblPlateState, oVehicle.IsRequiredField("IssuingState"))
                SetupField(.Engine_Run, cbEngineRun, "Engine_Run", oVehicle.IsShowField("Engine_Run"), True, lblEngineRun, oVehicle.IsRequiredField("Engine_Run"))
                SetupField(.State, cbState, "State", oVehicle.IsShowField("State"), True, lblState, oVehicle.IsRequiredField("State"))
                ' A CountryID of -1 leaves the country combo untouched instead of passing -1 to
                ' it.
                If .CountryID <> -1 Then
                    SetupField(.CountryID, cbCountryID, "CountryID", oVehicle.IsShowField("CountryID"), True, lblCountry, oVehicle.IsRequiredField("CountryID"))
                End If
                ' The value -1 in these three service fields is replaced before display: 308 for
                ' MinTachFreq, 13.5 for VoltRunLevel and 0.5 for VoltRunRise. Those numbers then
                ' stand in the vehicle and in the text boxes.
                If .MinTachFreq = -1 Then
                    .MinTachFreq = 308
                End If
                SetupField(.MinTachFreq, txtMinTachFreq, "MinTachFreq", oVehicle.IsShowField("MinTachFreq"), True, lblMinTachFreq, oVehicle.IsRequiredField("MinTachFreq"))


                If .VoltRunLevel = -1 Then
                    .VoltRunLevel = 13.5
                End If
                SetupField(.VoltRunLevel, txtVoltRunLevel, "VoltRunLevel", oVehicle.IsShowField("VoltRunLevel"), True, lblVoltRunLevel, oVehicle.IsRequiredField("VoltRunLevel"))

                If .VoltRunRise = -1 Then
                    .VoltRunRise = 0.5
                End If
                SetupField(.VoltRunRise, txtVoltRunRise, "VoltRunRise", oVehicle.IsShowField("VoltRunRise"), True, lblVoltRunRise, oVehicle.IsRequiredField("VoltRunRise"))
            End With
        End If
    End Sub


    ''' <summary>
    ''' Fills the form from the web service instead of local data. The client controls are hidden
    ''' outright, while the address group stays hidden from Load. Connectivity is not checked here,
    ''' so the caller must have confirmed the service is reachable.
    ''' </summary>
    Private Sub LoadVehicleOnline(ByVal iVehicleID As Long)
        cbClient.Visible = False
        lblClient.Visible = False

        ' This fresh vehicle is used only to load the show and required rules for each field;
        ' every displayed value comes from oResult.
        Dim oVehicle As PlusBusi.cVehicle = New PlusBusi.cVehicle

        'Note: do not test online, service calls this and already tests and gets info prior to calling event
        Dim sJSONData As String = m_oClientData.LSWebService.QS_GetVehicleForVehicleEdit(m_oClientData.DataWebSession, iVehicleID, CInt(m_oClientData.GetJurisdictionID()))
        ' If the service returns JSON that deserializes to Nothing, the block below is skipped and
        ' the controls keep their defaults.
        Dim oResult As cVehicleForVehicleEdit = JsonConvert.DeserializeObject(Of cVehicleForVehicleEdit)(sJSONData)

        If oVehicle IsNot Nothing Then
            oVehicle.LoadGetVehicleFields()
            oVehicle.LoadRequiredVehicleFields()
            oVehicle.LoadRequiredVehicleServiceFields()
        End If
        If oVehicle IsNot Nothing AndAlso oResult IsNot Nothing Then
            With oResult
                SetupField(.Odometer, txtOdometer, "Odometer", oVehicle.IsShowField("Odometer"), True, lblOdometer, oVehicle.IsRequiredField("Odometer"))
                SetupField(.Model, txtModel, "Model", oVehicle.IsShowField("Model"), True, lblModel, oVehicle.IsRequiredField("Model"))
                SetupField(.VehYear, txtYear, "VehYear", oVehicle.IsShowField("VehYear"), True, lblYear, oVehicle.IsRequiredField("VehYear"))
                SetupField(.Color, txtColor, "Color", oVehicle.IsShowField("Color"), True, lblColor, oVehicle.IsRequiredField("Color"))
                SetupField(.LicensePlate, txtLicPlate, "LicensePlate", oVehicle.IsShowField("LicensePlate"), True, lblLicPlate, oVehicle.IsRequiredField("LicensePlate"))
                SetupField(.VIN, txtVIN, "VIN", oVehicle.IsShowField("VIN"), True, lblVIN, oVehicle.IsRequiredField("VIN"))
                SetupField(.Owner, txtRegisteredTo, "Owner", oVehicle.IsShowField("Owner"), True, lblRegisteredTo, oVehicle.IsRequiredField("Owner"))
                SetupField(.TitleNum, txtTitle, "TitleNum", oVehicle.IsShowField("TitleNum"), True, lblTitle, oVehicle.IsRequiredField("TitleNum"))
                SetupField(.Identifier, txtIdentifier, "Identifier", oVehicle.IsShowField("Identifier"), True, lblIdentifier, oVehicle.IsRequiredField("Identifier"))
                SetupField(.Address1, txtAddress1, "Address1", oVehicle.IsShowField("Address1"), True, lblAddress1, oVehicle.IsRequiredField("Address1"))
                SetupField(.Address2, txtAddress2, "Address2", oVehicle.IsShowField("Address2"), True, Nothing, oVehicle.IsRequiredField("Address2"))
                SetupField(.City, txtCity, "City", oVehicle.IsShowField("City"), True, lblCity, oVehicle.IsRequiredField("City"))
                SetupField(.Zip, txtZip, "Zip", oVehicle.IsShowField("Zip"), True, lblZip, oVehicle.IsRequiredField("Zip"))
                SetupField(.Phone, txtPhone, "Phone", oVehicle.IsShowField("Phone"), True, lblPhone, oVehicle.IsRequiredField("Phone"))

                m_iClientLocationID = .LocationID
                SetupField(.ClientID, cbClient, "ClientID", True, False, lblClient, False)

                SetupField(.VehicleMakeID, cbMakeID, "VehicleMakeID", oVehicle.IsShowField("VehicleMakeID"), True, lblMake, oVehicle.IsRequiredField("VehicleMakeID"))
                SetupField(.IssuingState, cbPlateState, "IssuingState", oVehicle.IsShowField("IssuingState"), True, lblPlateState, oVehicle.IsRequiredField("IssuingState"))
                ' The response names this property EngineRun, while the rule lookups still use the
                ' field name Engine_Run.
                SetupField(.EngineRun, cbEngineRun, "Engine_Run", oVehicle.IsShowField("Engine_Run"), True, lblEngineRun, oVehicle.IsRequiredField("Engine_Run"))
                SetupField(.State, cbState, "State", oVehicle.IsShowField("State"), True, lblState, oVehicle.IsRequiredField("State"))
                ' The same -1 handling as LoadVehicle: country -1 is skipped, and the service
                ' fields fall back to 308, 13.5 and 0.5, here as Decimal literals.
                If .CountryID <> -1 Then
                    SetupField(.CountryID, cbCountryID, "CountryID", oVehicle.IsShowField("CountryID"), True, lblCountry, oVehicle.IsRequiredField("CountryID"))
                End If

                If .MinTachFreq = -1 Then
                    .MinTachFreq = 308
                End If
                SetupField(.MinTachFreq, txtMinTachFreq, "MinTachFreq", oVehicle.IsShowField("MinTachFreq"), True, lblMinTachFreq, oVehicle.IsRequiredField("MinTachFreq"))


                If .VoltRunLevel = -1 Then
                    .VoltRunLevel = 13.5D
                End If
                SetupField(.VoltRunLevel, txtVoltRunLevel, "VoltRunLevel", oVehicle.IsShowField("VoltRunLevel"), True, lblVoltRunLevel, oVehicle.IsRequiredField("VoltRunLevel"))

                If .VoltRunRise = -1 Then
                    .VoltRunRise = 0.5D
                End If
                SetupField(.VoltRunRise, txtVoltRunRise, "VoltRunRise", oVehicle.IsShowField("VoltRunRise"), True, lblVoltRunRise, oVehicle.IsRequiredField("VoltRunRise"))
            End With
        End If
    End Sub


    ''' <summary>
    ''' Any exception in SaveForm is only logged, so the dialog stays open with no message shown.
    ''' </summary>
    Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click
        Try
            SaveForm()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new vehicle from the controls rather than editing a loaded one, so every saved
    ''' value reflects what is on screen. Validation errors keep the dialog open; success saves the
    ''' manifest item, sets Updated and closes with OK.
    ''' </summary>
    Private Sub SaveForm()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Obtain new Vehicle ID if necessary
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim oSettings As cSettingsGeneral = m_oClientData.SettingsGeneral

        ' A location from the constructor or the loaded vehicle wins; the settings' location is
        ' used only when it is zero or less.
        If m_iClientLocationID <= 0 Then
            m_iClientLocationID = oSettings.LocationID
        End If

        If m_iVehicleID = 0 Then
            m_iVehicleID = m_oClientData.GetNewVehicleID(m_iDefaultClientID, m_iClientLocationID)
        End If

        ' An ID of 1, whether it came back from GetNewVehicleID or was already set, is turned back
        ' into 0 before the vehicle is built.
        If m_iVehicleID = 1 Then
            m_iVehicleID = 0
        End If

        Dim oVehicle As PlusBusi.cVehicle = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cVehicle)(m_oClientData.GetJurInfo(), Nothing)

        With oVehicle
            .VehicleID = m_iVehicleID
            .Odometer = txtOdometer.Text.Trim().ToString()
            .Model = txtModel.Text.Trim().ToString()
            .VehYear = txtYear.Text.Trim().ToString()
            .Color = txtColor.Text.Trim().ToString()
            .LicensePlate = txtLicPlate.Text.Trim().ToString()
            .VIN = txtVIN.Text.Trim().ToString()
            .Owner = txtRegisteredTo.Text.Trim().ToString()
            .TitleNum = txtTitle.Text.Trim().ToString()
            ' Falls back to the constructor's client unless the combo has a selected value.
            .ClientID = m_iDefaultClientID
            If cbClient.SelectedValue IsNot Nothing Then
                .ClientID = cbClient.SelectedValue.ToString
            End If
            .Identifier = txtIdentifier.Text.Trim().ToString()
            .LocationID = m_iClientLocationID
            .Address1 = txtAddress1.Text.Trim().ToString()
            .Address2 = txtAddress2.Text.Trim().ToString()
            .City = txtCity.Text.Trim().ToString()
            .Zip = txtZip.Text.Trim().ToString()
            .Phone = txtPhone.Text.Trim().ToString()

            ' A make or country whose selected value is "0" is left unset on the vehicle. Plate
            ' state and engine run are left unset when their selected value is empty.
            If cbMakeID.SelectedValue.ToString <> "0" Then
                .VehicleMakeID = cbMakeID.SelectedValue.ToString
            End If
            If Not String.IsNullOrEmpty(cbPlateState.SelectedValue) Then
                .IssuingState = cbPlateState.SelectedValue.ToString()
            End If
            If Not String.IsNullOrEmpty(cbEngineRun.SelectedValue) Then
                .Engine_Run = cbEngineRun.SelectedValue.ToString()
            End If
            If cbCountryID.SelectedValue.ToString <> "0" Then
                .CountryID = cbCountryID.SelectedValue.ToString
            End If
            .MinTachFreq = txtMinTachFreq.Text.Trim().ToString()
            .VoltRunLevel = txtVoltRunLevel.Text.Trim.ToString
            .VoltRunRise = txtVoltRunRise.Text.Trim.ToString
        End With

        ' Loads the service-field rules onto the new vehicle before ValidateVehicle runs against
        ' it.
        oVehicle.LoadRequiredVehicleServiceFields()

        Dim oValidationErrors = oVehicle.ValidateVehicle(New List(Of String))
        ' The VIN format check reports through its ByRef error string; any non-empty text becomes
        ' one more validation error.
        If m_bValidateVin Then
            Dim sError As String = String.Empty
            PlusBusi.cVehicle.Validate_VIN_Format(oVehicle.VIN, oVehicle.VehYear, sError)
            If Not sError = String.Empty Then
                oValidationErrors.Add(New PlusCommon.cValidationError("Invalid VIN", sError))
            End If
        End If
        ' Asks the web service whether another vehicle of the same client already has this VIN.
        ' The current VehicleID is passed along, and the check runs on every save whether or not
        ' VIN validation is enabled.
        If m_oClientData.LSWebService.CheckDuplicateVINforClient(m_oClientData.DataWebSession, oVehicle.VIN, oVehicle.ClientID, CInt(oVehicle.GetJurisdictionID()), oVehicle.VehicleID()) Then
            oValidationErrors.Add(New PlusCommon.cValidationError("VIN", "VIN already exists on client"))
        End If
        ' All errors are shown in one message joined by line breaks. Resetting DialogResult to
        ' None keeps a modal dialog open so the user can correct the entries.
        If oValidationErrors.Count > 0 Then
            MsgBox(PlusCommon.cValidationError.ToStringCollection(oValidationErrors, vbCrLf), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText261))
            DialogResult = DialogResult.None
            Return
        End If

        ' The vehicle is stored as a manifest item of type Vehicle rather than written directly.
        m_oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.Vehicle, oVehicle, 0)

        m_bUpdated = True
        DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Each list gets a blank entry at index 0 so a combo can show no choice. Engine run's blank is
    ''' built with ID -1 and an empty description, while the others use default constructors.
    ''' </summary>
    Private Sub BindDropDowns()
        ' Bind cbPlateState
        Dim lstStates As List(Of PlusDomain.StateDO) = m_oClientData.GetDataStatic.GetStateWithCountryList(-1)

        ' One state list feeds both the plate state and the address state combo; each BindCombo
        ' call receives its own ToListDupe result of it.
        lstStates.Insert(0, New PlusDomain.StateDO())
        BindCombo(cbPlateState, lstStates.ToListDupe(), "Name", "ShortName", False)
        BindCombo(cbState, lstStates.ToListDupe(), "Name", "ShortName", False)
        AdjustWidthComboBox_DropDown(cbPlateState, Nothing)
        AdjustWidthComboBox_DropDown(cbState, Nothing)

        ' Bind cbMakeID
        Dim lstVehMakes As List(Of PlusCommon.cTupleID) = m_oClientData.GetDataStatic.GetVehicleMakeList()
        lstVehMakes.Insert(0, New PlusCommon.cTupleID())
        BindCombo(cbMakeID, lstVehMakes.ToListDupe(), "Description", "ID", False)

        ' Bind cbEngineRun
        Dim lstEngineRunType As List(Of PlusCommon.cTupleID) = m_oClientData.GetDataStatic.GetEngineRunTypeList()
        lstEngineRunType.Insert(0, New PlusCommon.cTupleID(-1, ""))
        BindCombo(cbEngineRun, lstEngineRunType.ToListDupe(), "Description", "ID", False)

        'Country'
        Dim lstCountries As List(Of PlusDomain.CountryDO) = m_oClientData.GetDataStatic.GetCountryList()
        lstCountries.Insert(0, New PlusDomain.CountryDO())
        BindCombo(cbCountryID, lstCountries.ToListDupe(), "Description", "CountryID", False)
    End Sub

    ''' <summary>
    ''' Builds the client choices from two sources: offline snapshots for the current location and
    ''' client objects in the manifest index. The iLocationID argument is not read;
    ''' m_iClientLocationID selects the snapshots.
    ''' </summary>
    Private Sub PopulateClientList(Optional ByVal iLocationID As PlusDomain.LocationID = PlusDomain.LocationID.NULL)
        Dim lstClients As New List(Of PlusCommon.cTupleLong)

        Dim lstSnapshots As List(Of cOfflineSnapshotDR) = m_oClientData.GetDataLocation(Me.m_iClientLocationID, 0).LoadSnapshotsList()

        ' Sorting by ClientID groups repeated snapshots, so comparing each one with the previous
        ' ID keeps one entry per client. For IDs 5, 5 and 7, entries are added for 5 and 7. A
        ' snapshot with ClientID 0 matches the starting value and is skipped.
        Dim lstOrderedSnaphots As List(Of cOfflineSnapshotDR) = lstSnapshots.OrderBy(Function(x) x.ClientID).ToList
        Dim lngClientID As Long = 0
        For Each oSnapshot As cOfflineSnapshotDR In lstOrderedSnaphots
            If oSnapshot.ClientID <> lngClientID Then
                ' Each entry reads as last name with suffix, a comma, first and middle name, then
                ' the ID in parentheses, such as "Last, First Mid (42) ".
                Dim strClient As String = oSnapshot.LastName & m_oClientData.GetDataStatic.GetNameSuffixWithSpace(oSnapshot.NameSuffixID, Nothing)
                strClient &= ", " & oSnapshot.FirstName & " " & oSnapshot.MidName
                strClient &= " (" & oSnapshot.ClientID & ") "
                lstClients.Add(New PlusCommon.cTupleLong(oSnapshot.ClientID, strClient))
                lngClientID = oSnapshot.ClientID
            End If
        Next

        Dim lstIndex As List(Of cManifestItemDR) = m_oClientData.GetManifestWork.LoadManifestIndex(False)
        ' Only manifest items of type Client are read, in transaction-time order, and any item
        ' whose object fails to load as a client is skipped.
        Dim lstClientManifests As List(Of cManifestItemDR) = lstIndex.OrderBy(Function(x) x.TransactionDT).Where(Function(x) x.TransactionType = PlusBusi.ManifestItemType.Client).ToList
        For Each oManifestClientItem As cManifestItemDR In lstClientManifests
            Dim oClientItem As PlusBusi.cClient = m_oClientData.GetManifestWork.LoadTransactionObject(Of PlusBusi.cClient)(oManifestClientItem)
            If oClientItem IsNot Nothing Then
                Dim strClient As String = oClientItem.LastName & m_oClientData.GetDataStatic.GetNameSuffixWithSpace(oClientItem.NameSuffixID, Nothing)
                strClient &= ", " & oClientItem.FirstName & " " & oClientItem.MidName
                strClient &= " (" & oClientItem.ClientID & ") "
                lstClients.Add(New PlusCommon.cTupleLong(oClientItem.ClientID, strClient))
            End If
        Next

        ' The final list is sorted by its display text, so the order of the two sources does not
        ' show in the combo.
        lstClients = lstClients.OrderBy(Function(x) x.Description).ToList()

        BindCombo(cbClient, lstClients.ToListDupe(), "Description", "ID", False)

        ' A default client of 0 leaves the combo without a preselected value.
        If m_iDefaultClientID <> 0 Then
            cbClient.SelectedValue = m_iDefaultClientID
        End If
    End Sub

    ''' <summary>
    ''' Sets the form's localized texts, then marks each label whose field is required, using rules
    ''' from a fresh vehicle built for the current jurisdiction.
    ''' </summary>
    Private Sub SetupDisplay()

        'Text for form
        Me.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText383)

        'Vehicle Group
        lblColor.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText361)
        lblYear.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText386)
        lblEngineRun.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText363)
        lblLicPlate.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText365)
        lblMake.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText366)
        lblModel.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText368)
        lblOdometer.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText369)
        lblPlateState.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText371)
        lblRegisteredTo.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText384)
        lblTitle.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText381)
        lblVIN.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText385)
        lblClient.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText379)
        lblIdentifier.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText364)

        'Vehicle Address Group
        lblAddress1.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText357)
        lblAddress2.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText358)
        lblCity.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText360)
        lblState.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText380)
        lblZip.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText387)
        lblCountry.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText362)
        lblPhone.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText370)

        'Vehicle Service Group
        lblMinTachFreq.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText367)
        lblVoltRunLevel.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText2806)
        lblVoltRunRise.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText2807)

        ' Defaults shown for a new vehicle: 308, "13.0" and "0.5". When a vehicle is loaded, these
        ' texts are replaced by its stored values.
        txtMinTachFreq.Text = (308).ToString()
        txtVoltRunLevel.Text = "13.0"
        txtVoltRunRise.Text = "0.5"

        ' labels
        grpVehicle.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText382)
        grpAddress.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText3004)

        ' buttons
        butCancel.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText359)
        butSave.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText372)

        ' This vehicle exists only to hold the required-field rules; no data is loaded into it,
        ' and it is dropped at the end of the method.
        Dim oVehicle As PlusBusi.cVehicle = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cVehicle)(m_oClientData.GetJurInfo(), Nothing)
        oVehicle.LoadRequiredVehicleFields()
        oVehicle.LoadRequiredVehicleServiceFields()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Display Required labels
        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        lblColor.Text = RequiredString(oVehicle.IsRequiredField("Color"), lblColor.Text)
        lblYear.Text = RequiredString(oVehicle.IsRequiredField("VehYear"), lblYear.Text)
        lblEngineRun.Text = RequiredString(oVehicle.IsRequiredField("Engine_Run"), lblEngineRun.Text)
        lblLicPlate.Text = RequiredString(oVehicle.IsRequiredField("LicensePlate"), lblLicPlate.Text)
        lblMake.Text = RequiredString(oVehicle.IsRequiredField("VehicleMakeID"), lblMake.Text)
        lblModel.Text = RequiredString(oVehicle.IsRequiredField("Model"), lblModel.Text)
        lblOdometer.Text = RequiredString(oVehicle.IsRequiredField("Odometer"), lblOdometer.Text)
        lblPlateState.Text = RequiredString(oVehicle.IsRequiredField("IssuingState"), lblPlateState.Text)
        lblRegisteredTo.Text = RequiredString(oVehicle.IsRequiredField("Owner"), lblRegisteredTo.Text)
        lblTitle.Text = RequiredString(oVehicle.IsRequiredField("TitleNum"), lblTitle.Text)
        lblVIN.Text = RequiredString(oVehicle.IsRequiredField("VIN"), lblVIN.Text)
        lblIdentifier.Text = RequiredString(oVehicle.IsRequiredField("Identifier"), lblIdentifier.Text)

        lblMinTachFreq.Text = RequiredString(oVehicle.IsRequiredField("MinTachFreq"), lblMinTachFreq.Text)
        lblVoltRunLevel.Text = RequiredString(oVehicle.IsRequiredField("VoltRunLevel"), lblVoltRunLevel.Text)
        lblVoltRunRise.Text = RequiredString(oVehicle.IsRequiredField("VoltRunRise"), lblVoltRunRise.Text)
        oVehicle = Nothing
    End Sub

    ''' <summary>
    ''' When opened from service, choosing No keeps the form open. Otherwise Updated is cleared and
    ''' the form is only hidden, not closed.
    ''' </summary>
    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCancel.Click
        If m_bFromService Then
            Dim intSelection As MsgBoxResult = MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LeftText257), MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
            If intSelection = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        m_bUpdated = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The selected item is read late-bound through its CountryID member, which the CountryDO items
    ''' bound to this combo provide.
    ''' </summary>
    Private Sub cbCountryID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCountryID.SelectedIndexChanged
        ShowStateList(sender.selecteditem.CountryID)
    End Sub

    ''' <summary>
    ''' Only stores the arguments; all loading waits for the Load event. The location enum is stored
    ''' as an Integer, and m_fServiceForm is set to Nothing whatever fServiceForm is passed.
    ''' </summary>
    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As IClientData, ByVal iClientID As Long, _
                   ByVal iLocationID As PlusDomain.LocationID, ByVal bValidateVin As Boolean, Optional ByVal fServiceForm As fServiceR = Nothing)
        InitializeComponent()
        m_fMainForm = fMainForm
        m_oClientData = oClientData
        m_iDefaultClientID = iClientID
        m_iClientLocationID = CInt(iLocationID)
        m_fServiceForm = Nothing

        m_bValidateVin = bValidateVin

    End Sub
End Class

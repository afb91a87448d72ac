' Builds and lays out the service form's action and toolbar buttons for the current service item.
' SetupServiceButtons is the entry point: it disables and hides every action button, fills the
' date fields, then picks which buttons to show from the event-log service cross-reference or,
' failing that, the raw ServiceID. EnableShowButton shows each chosen button and calls
' SetButtonPosition, which restacks the visible buttons through MoveButton's running counter.
' SetMonitorCalibrationLocked decides whether the calibration checkbox is forced. The comment and
' entry helpers enable the input groups. ToggleToolbarButtons follows m_bConnected.
Imports MelmeVan

Imports System.Configuration
Imports BRIDEVEL_DeviceCommon
Imports PlusDeviceHandler
Imports System.Math
Imports System.Globalization
Imports PlusBusi
Imports PlusDataTransfer
Imports PlusDomain
Imports PlusClientData
Imports System.Threading


Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form




#Region "Setup Routines"

    ''' <summary>
    ''' Builds a device option file from the default option setting for the location and the
    ''' vehicle's engine and voltage values, returning the file path or an empty string. It reads
    ''' the member fields m_iClientLocationID and m_iVehicleID rather than its parameters.
    ''' </summary>
    Private Function GetOptionFilePathLocationDefault_NOTUSED(iLocationID As LocationID, iVehicleID As Long) As String
        Dim lstOptionSettings As List(Of OptionSetting) = m_oClientData.GetDataStatic.GetOptionSettingsForLocation(m_iClientLocationID)
        Dim oDefaultSetting As OptionSetting = lstOptionSettings.FirstOrDefault(Function(x) x.DefaultSetting)
        Dim oDeviceOption As cDeviceOptionDR = Nothing
        Dim sOptionFilePath As String

        ' An option object is created only when the location has a setting flagged DefaultSetting
        ' and the vehicle is found locally; otherwise no file is written.
        If oDefaultSetting IsNot Nothing Then
            Dim oVehicle As cVehicle = m_oClientData.GetVehicleLocal(m_iVehicleID, m_iClientLocationID)
            If oVehicle IsNot Nothing Then
                oDeviceOption = New cDeviceOptionDR
                oDeviceOption.EngineRun = CInt(oVehicle.Engine_Run)
                oDeviceOption.RunLevel = CDec(oVehicle.VoltRunLevel)
                oDeviceOption.RunRise = CDec(oVehicle.VoltRunRise)
            End If
        End If

        sOptionFilePath = ""
        If oDeviceOption IsNot Nothing Then
            sOptionFilePath = m_oClientData.GetPath(k_sOptionFileName)
            ' The written option object is also stored in m_oDeviceSettings, so later device work
            ' sees the same engine-run and voltage values that went into the file.
            Device.BuildOptionsFile(sOptionFilePath, oDeviceOption, New cClientOptionDR)
            m_oDeviceSettings = oDeviceOption
        Else
            sOptionFilePath = ""
        End If

        Return sOptionFilePath

    End Function

#Region "Button Enable/Disable"
    ''' <summary>
    ''' Hides the thirteen action buttons, leaving toolbar items alone. SetupServiceButtons calls it
    ''' so that only the buttons it chooses become visible.
    ''' </summary>
    Private Sub HideAllButtons()
        butConnect.Visible = False
        butInstallRelay.Visible = False
        butMonitor.Visible = False
        butContinue.Visible = False
        butDeinstall.Visible = False
        butEarlyRecall.Visible = False
        butInstall.Visible = False
        butReceiveMail.Visible = False
        butSendMail.Visible = False
        butSwapin.Visible = False
        butSwapout.Visible = False
        butVehicleSwap.Visible = False
        butReinstate.Visible = False
    End Sub

    Private Sub EnableAllButtons()
        butConnect.Enabled = True
        butInstallRelay.Enabled = True
        butMonitor.Enabled = True
        butContinue.Enabled = True
        butDeinstall.Enabled = True
        butEarlyRecall.Enabled = True
        butInstall.Enabled = True
        butReceiveMail.Enabled = True
        butSendMail.Enabled = True
        butSwapin.Enabled = True
        butSwapout.Enabled = True
        butVehicleSwap.Enabled = True
        butReinstate.Enabled = True

        tButUpdateData.Enabled = True
        tbutDownloadEventlog.Enabled = True
        tbutDebug.Enabled = True
        tbutTraining.Enabled = True
        ' The option toolbar button depends on the login holding the OptionUpdates security token,
        ' not only on this call.
        tbutOption.Enabled = m_oClientData.HasToken(PlusDomain.SecTokID.OptionUpdates)
        txtRelay.Enabled = True
    End Sub

    ''' <summary>
    ''' Disables the action buttons and four toolbar items. Visibility is handled separately by
    ''' HideAllButtons.
    ''' </summary>
    Private Sub DisableAllButtons()
        butConnect.Enabled = False
        butInstallRelay.Enabled = False
        butMonitor.Enabled = False
        butContinue.Enabled = False
        butDeinstall.Enabled = False
        butEarlyRecall.Enabled = False
        butInstall.Enabled = False
        butReceiveMail.Enabled = False
        butSendMail.Enabled = False
        butSwapin.Enabled = False
        butSwapout.Enabled = False
        butVehicleSwap.Enabled = False
        butReinstate.Enabled = False
        tbutDownloadEventlog.Enabled = False
        tbutDebug.Enabled = False
        tbutTraining.Enabled = False
        tbutOption.Enabled = False
    End Sub

    Private Sub SetButtonPosition()
        'Connect should always be visible and in the right position - if other buttons are hidden their positions need to change
        'All buttons need to be visible - this will move them up
        Call MoveButton(butConnect, True)
        ' The calls run in display order, so changing their order changes the top-to-bottom order
        ' of the visible buttons.
        Call MoveButton(butInstall)
        Call MoveButton(butInstallRelay)
        Call MoveButton(butMonitor)
        Call MoveButton(butReceiveMail)
        Call MoveButton(butSendMail)
        Call MoveButton(butDeinstall)
        Call MoveButton(butEarlyRecall)
        Call MoveButton(butSwapin)
        Call MoveButton(butSwapout)
        Call MoveButton(butVehicleSwap)
        Call MoveButton(butReinstate)
        Call MoveButton(butContinue)
    End Sub

    ''' <summary>
    ''' Enables and shows a button, or disables and hides it, then restacks the column. Before
    ''' Continue is enabled, the user may be offered a browser session to e-sign pending documents.
    ''' </summary>
    Private Sub EnableShowButton(oButton As Button, bEnableShow As Boolean)
        ' The prompt runs only when Continue is the target and is currently disabled, so calling
        ' this again on an already enabled Continue skips it.
        If oButton.Equals(butContinue) And Not butContinue.Enabled Then
            'Prompt & redirect to e-sign docs
            Dim iDocs As Integer = 0
            Dim userResponse As MsgBoxResult = MsgBoxResult.No

            ' If the pending-document count cannot be read, the exception is logged and
            ' userResponse is set to Yes, so the prompt loop below is skipped.
            Try
                iDocs = m_oClientData.GetDocCountToBeSignedVA(m_oClientSnapshot.LocationID, m_oClientSnapshot.ClientID, m_oClientData.LoginDR.WebUserID, m_oInvServiceItem.AppointmentID)
            Catch ex_ As Exception
                iDocs = 0
                m_oClientData.LogException(ex_, True)
                userResponse = MsgBoxResult.Yes
            End Try
            ' Every branch in the loop sets userResponse to Yes, so the body runs once. With a
            ' count of 0 it ends at once. With a count of 3 the user is asked, then asked again if
            ' they decline.
            Do While userResponse = MsgBoxResult.No
                If iDocs > 0 And userResponse = MsgBoxResult.No Then
                    userResponse = MsgBox("You have " & iDocs & " documents to e-sign. Sign them?", vbYesNo)
                    If userResponse = MsgBoxResult.No Then
                        userResponse = MsgBox("E-sign docs at this time?", vbYesNo)
                        If userResponse = MsgBoxResult.Yes Then
                            userResponse = MsgBoxResult.Yes
                            Try
                                Dim oToken As VERAService.Token = m_oClientData.GetVASSOToken(m_oClientData.LoginDR.UserName, m_oClientData.LoginDR.Password, m_oClientData.LoginDR.WebUserID)
                                Dim sToken As String = oToken.ResetCode
                                ' The sign-on URL is the configured website plus the SSO suffix,
                                ' then WebUserID, token reset code, ClientID, LocationID and
                                ' AppointmentID joined by hyphens. A failure to get the token or
                                ' start the process is swallowed, and the button state still
                                ' changes.
                                Process.Start(ConfigurationManager.AppSettings(k_Connections_Website) & k_Connections_SSO & m_oClientData.LoginDR.WebUserID & "-" & sToken & "-" & m_oClientSnapshot.ClientID & "-" & m_oClientSnapshot.LocationID & "-" & m_oInvServiceItem.AppointmentID)
                                userResponse = MsgBoxResult.Yes
                            Catch ex_ As Exception
                                userResponse = MsgBoxResult.Yes
                            End Try
                        Else
                            userResponse = MsgBoxResult.Yes
                        End If
                    Else
                        Try
                            Dim oToken As VERAService.Token = m_oClientData.GetVASSOToken(m_oClientData.LoginDR.UserName, m_oClientData.LoginDR.Password, m_oClientData.LoginDR.WebUserID)
                            Dim sToken As String = oToken.ResetCode
                            Process.Start(ConfigurationManager.AppSettings(k_Connections_Website) & k_Connections_SSO & m_oClientData.LoginDR.WebUserID & "-" & sToken & "-" & m_oClientSnapshot.ClientID & "-" & m_oClientSnapshot.LocationID & "-" & m_oInvServiceItem.AppointmentID)
                            userResponse = MsgBoxResult.Yes
                        Catch ex_ As Exception
                            userResponse = MsgBoxResult.Yes
                        End Try
                    End If
                ElseIf iDocs > 0 And userResponse = MsgBoxResult.Yes Then
                    Try
                        Dim oToken As VERAService.Token = m_oClientData.GetVASSOToken(m_oClientData.LoginDR.UserName, m_oClientData.LoginDR.Password, m_oClientData.LoginDR.WebUserID)
                        Dim sToken As String = oToken.ResetCode
                        Process.Start(ConfigurationManager.AppSettings(k_Connections_Website) & k_Connections_SSO & m_oClientData.LoginDR.WebUserID & "-" & sToken & "-" & m_oClientSnapshot.ClientID & "-" & m_oClientSnapshot.LocationID & "-" & m_oInvServiceItem.AppointmentID)
                        userResponse = MsgBoxResult.Yes
                    Catch ex_ As Exception
                        userResponse = MsgBoxResult.Yes
                    End Try
                Else
                    userResponse = MsgBoxResult.Yes
                End If
            Loop
        End If

        ' Visible and Enabled move together, so a button passed False is also removed from the
        ' stacked layout.
        oButton.Enabled = bEnableShow
        oButton.Visible = bEnableShow
        Call SetButtonPosition()
        ' Showing a button while connected re-enables the debug, training and option toolbar items
        ' that DisableAllButtons turned off.
        If bEnableShow And m_bConnected Then
            tbutEventlog.Enabled = False
            tbutDebug.Enabled = True
            tbutTraining.Enabled = True
            tbutOption.Enabled = m_oClientData.HasToken(PlusDomain.SecTokID.OptionUpdates)
        End If

    End Sub

    ''' <summary>
    ''' Places a button at the next slot if it is visible. The Static counter lasts across calls, so
    ''' a sequence must begin with bReset True, as SetButtonPosition does for Connect.
    ''' </summary>
    Private Sub MoveButton(oButton As Button, Optional bReset As Boolean = False)
        Static iNextButtonCount As Integer = 1
        If bReset Then iNextButtonCount = 1
        If oButton.Visible Then
            ' Slots are 25 pixels apart. Take Connect, Install and Monitor visible and
            ' InstallRelay hidden: their tops become 25, 50 and 75.
            oButton.Top = iNextButtonCount * 25
            iNextButtonCount += 1
        End If

    End Sub

    ''' <summary>
    ''' Connection-only tools are enabled when m_bConnected is True, and cable test, connect and
    ''' no-comm swap/deinstall are enabled when it is False.
    ''' </summary>
    Private Sub ToggleToolbarButtons()
        tbutCableTest.Enabled = Not m_bConnected
        tbutConnect.Enabled = Not m_bConnected
        tbutDebug.Enabled = m_bConnected
        tbutDisconnect.Enabled = m_bConnected
        tbutDownloadEventlog.Enabled = m_bConnected
        tbutNoCommSwapDeinstall.Enabled = Not m_bConnected
        tbutOption.Enabled = m_bConnected AndAlso m_oClientData.HasToken(PlusDomain.SecTokID.OptionUpdates)
        tbutTraining.Enabled = m_bConnected

        ' Two brand IDs replace the label of the fix tool and its menu item. Other brands keep the
        ' designer text.
        If m_oClientData.LoginDR.BrandId = BrandID.AMS Then
            tbutL250.Text = "Fix AMS2500"
            FC250ToolStripMenuItem.Text = "AMS2500"
        End If
        If m_oClientData.LoginDR.BrandId = BrandID.QT2000 Then
            tbutL250.Text = "Fix QT2"
            FC250ToolStripMenuItem.Text = "QT2"
        End If

    End Sub
#End Region


    ''' <summary>
    ''' Enables the entry group and shows it if hidden. Passing False disables it but never hides
    ''' it.
    ''' </summary>
    Private Sub AllowEntryInputs(bAllow As Boolean)
        grpEntry.Enabled = bAllow
        If (Not grpEntry.Visible) And bAllow Then
            grpEntry.Visible = True
        End If

        ' DoEvents lets the form repaint the group change before the caller continues with longer
        ' work.
        System.Windows.Forms.Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Enables or disables the comment group and its text boxes together, showing the group when
    ''' enabling.
    ''' </summary>
    Private Sub AllowCommentInputs(bAllow As Boolean)
        grpComments.Enabled = bAllow
        If (Not grpComments.Visible) And bAllow Then
            grpComments.Visible = True
        End If


        txtTechComment.Enabled = bAllow

        txtClientComment.Enabled = bAllow

        If bAllow Then
            'only set it enabled at this point if the chkbox has been checked
            txtTamperingComment.Enabled = chkTampering.Checked
        Else
            txtTamperingComment.Enabled = bAllow
        End If

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Sets whether the monitor calibration checkbox is checked and locked. The rules are no-comm,
    ''' then France, then how old the last calibration is.
    ''' </summary>
    Private Sub SetMonitorCalibrationLocked()
        Dim sDateFormat As String = "MM/dd/yyyy"
        ' The regional config modes read dates day-first; the rest use month-first. The same
        ' choice is made in SetupServiceButtons, so the text written there parses here.
        If m_oClientData.m_oAppConfig.isConfigModeAUSProd OrElse m_oClientData.m_oAppConfig.isConfigModeAUSTest OrElse m_oClientData.m_oAppConfig.isConfigModeEUProd OrElse m_oClientData.m_oAppConfig.isConfigModeEUTest Then
            sDateFormat = "dd/MM/yyyy"
        End If
        ' In no-comm mode calibration cannot be done, so it is cleared and locked.
        If m_bNoComm Then
            chkMonitorCalibration.Checked = False
            chkMonitorCalibration.Enabled = False
        ElseIf m_oClientData.GetJurisdictionID = JurisdictionID.France Then
            chkMonitorCalibration.Checked = True
            chkMonitorCalibration.Enabled = False
        Else
            Dim strConfigDate As String = txtLastCalibrationDT.Text
            ' Hyphens are swapped for slashes so a hyphen-separated date still matches the slash
            ' format. ParseExact throws if the text fits neither form.
            If (txtLastCalibrationDT.Text.Contains("-")) Then
                strConfigDate = txtLastCalibrationDT.Text.Replace("-", "/")
            End If


            ' The day count runs from the last calibration to the next monitor date. If they are
            ' 73 days apart and CalibrationDays is 60, calibration is forced checked and locked.
            ' At exactly 60 it is not forced.
            If (DateDiff(DateInterval.Day, Date.ParseExact(strConfigDate, sDateFormat, CultureInfo.InvariantCulture), m_oInvServiceItem.NextMonitorDate) > m_oLocationMe.CalibrationDays) Then
                chkMonitorCalibration.Checked = True
                chkMonitorCalibration.Enabled = False
                ' Only the login whose WebUserID equals 1 is offered the prompt to unlock and
                ' clear the forced calibration.
                If m_oClientData.LoginDR.WebUserID = 1 Then
                    If MessageBox.Show("Admin Only: Skip calibration?", "Skip calibration", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        chkMonitorCalibration.Enabled = True
                        chkMonitorCalibration.Checked = False
                    End If
                End If

            Else
                ' Within the allowed window, CheckCalibrationDate supplies the default and the
                ' user may change it.
                chkMonitorCalibration.Checked = CheckCalibrationDate()
                chkMonitorCalibration.Enabled = True
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Sets the form up for the current service item: the starting state, the date fields, then
    ''' which action buttons and input groups are offered.
    ''' </summary>
    Private Sub SetupServiceButtons()
        Dim sDateFormat As String = "MM/dd/yyyy"

        ' All action buttons start disabled and hidden, so each case below only has to reveal what
        ' it needs.
        DisableAllButtons()
        HideAllButtons()

        If m_oClientData.m_oAppConfig.isConfigModeAUSProd OrElse m_oClientData.m_oAppConfig.isConfigModeAUSTest OrElse m_oClientData.m_oAppConfig.isConfigModeEUProd OrElse m_oClientData.m_oAppConfig.isConfigModeEUTest Then
            sDateFormat = "dd/MM/yyyy"
        End If

        grpAction.Enabled = True
        grpDeviceMsg.Enabled = True
        grpGeneral.Enabled = True
        grpAction.Visible = True
        grpDeviceMsg.Visible = True
        grpGeneral.Visible = True


        'adjust labels for preferences  
        txtNextServiceDt.Text = GetNextServiceDate().ToString(sDateFormat)
        ' These dates use the same regional format that SetMonitorCalibrationLocked later parses
        ' from txtLastCalibrationDT.
        txtPaidToDate.Text = m_oInvServiceItem.PaidToDate.ToString(sDateFormat)
        ' The cross-reference value chooses the case below. Values it does not map fall to the
        ' ServiceID checks under Case Else.
        Dim iEvLogServiceID As EventLogServiceID = m_oClientData.GetDataStatic.GetEventLogServiceXREF(m_oInvServiceItem.ServiceID)

        'monitor cal
        If m_bNoComm Then
            ' With no device link the calibration date is shown as today, since the interlock
            ' cannot be read.
            txtLastCalibrationDT.Text = Date.Now.ToString(sDateFormat)
        Else
            If iEvLogServiceID <> EventLogServiceID.SwapdeviceOut Then
                txtLastCalibrationDT.Text = m_oInterlock.LastCalibrationDate.ToString(sDateFormat)
                ' If the interlock's date formats the same as 1 January 1970, the form waits two
                ' seconds and reads it once more. The second value is used whatever it is.
                If txtLastCalibrationDT.Text = New Date(1970, 1, 1).ToString(sDateFormat) Then
                    Thread.Sleep(2000)
                    txtLastCalibrationDT.Text = m_oInterlock.LastCalibrationDate.ToString(sDateFormat)
                End If

            End If
        End If

        ' France forces calibration here as well, covering the cases below that never call
        ' SetMonitorCalibrationLocked.
        If m_oClientData.GetJurisdictionID = JurisdictionID.France Then
            chkMonitorCalibration.Checked = True
            chkMonitorCalibration.Enabled = False
        End If
        Select Case iEvLogServiceID
            Case 1
                Call SetMonitorCalibrationLocked()

                ' When the form was opened after a swap-out, the swap-in button and relay entry
                ' are offered instead of the monitor button.
                If m_bFromSwapOut Then
                    txtRelay.Enabled = True
                    EnableShowButton(butSwapin, True)
                Else
                    EnableShowButton(butMonitor, True)
                End If

                EnableCommentsAndEntry(True)
            Case 6
                EnableShowButton(butReceiveMail, True)
                EnableShowButton(butSwapout, True)
                EnableCommentsAndEntry(True)
            Case 7
                Call SetMonitorCalibrationLocked()
                EnableShowButton(butSendMail, True)
                txtRelay.Enabled = True
                EnableShowButton(butSwapin, True)
                EnableCommentsAndEntry(True)
            Case 0
                Call SetMonitorCalibrationLocked()
                EnableShowButton(butInstall, True)
                EnableCommentsAndEntry(True)
            Case 11
                Call SetMonitorCalibrationLocked()
                EnableShowButton(butReinstate, True)
                EnableCommentsAndEntry(True)
            Case 2
                If m_oLocationMe.CalibrateDuringViolationReset Then 'setting on location that calibration should always be reset when de-installing
                    chkMonitorCalibration.Checked = True
                    chkMonitorCalibration.Enabled = False
                End If
                EnableShowButton(butDeinstall, True)
                EnableCommentsAndEntry(True)
            Case 4
                If m_oLocationMe.CalibrateDuringViolationReset Then 'setting on location that calibration should always be reset when recalling
                    chkMonitorCalibration.Checked = True
                    chkMonitorCalibration.Enabled = False
                Else
                    Call SetMonitorCalibrationLocked()
                    chkMonitorCalibration.Enabled = True
                End If
                EnableShowButton(butEarlyRecall, True)
                EnableCommentsAndEntry(True)
            Case 3
                If m_bFromSwapOut Then
                    txtRelay.Enabled = True
                    EnableShowButton(butSwapin, True)
                Else
                    EnableShowButton(butSwapout, True)
                End If
                EnableCommentsAndEntry(True)

            Case 5
                Call SetMonitorCalibrationLocked()
                If m_bFromSwapOut Then
                    txtRelay.Enabled = True
                    EnableShowButton(butSwapin, True)
                Else
                    EnableShowButton(butSwapout, True)
                End If
                EnableCommentsAndEntry(True)
            Case Else 'UNKNOWN
                ' Unmapped services are matched on ServiceID. An ID not listed leaves every action
                ' button hidden and the input groups untouched.
                Select Case m_oInvServiceItem.ServiceID
                    Case 8  'Swap relay
                        If m_bFromSwapOut Then
                            txtRelay.Enabled = True
                            EnableShowButton(butSwapin, True)
                        Else
                            EnableShowButton(butSwapout, True)
                        End If
                        EnableCommentsAndEntry(True)
                    Case 28 'Vehicle Surrender
                        Call SetMonitorCalibrationLocked()
                        EnableShowButton(butVehicleSwap, True)

                        cboRelay.Visible = False
                        lblRelay.Visible = False

                        lstSwapVehicle.Visible = False
                        lblSwapVehicle.Visible = False

                        EnableCommentsAndEntry(True)
                    Case 43   'Re-Installation
                        Call SetMonitorCalibrationLocked()
                        EnableShowButton(butInstall, True)
                        EnableCommentsAndEntry(True)
                    Case 1000 'Unknown from Lisa
                        EnableShowButton(butMonitor, True)
                        EnableShowButton(butDeinstall, True)
                        EnableShowButton(butEarlyRecall, True)
                        EnableShowButton(butSwapout, True)
                        EnableShowButton(butSwapin, True)

                        ' These groups were already enabled above; this case sets them again
                        ' alongside its five buttons.
                        grpAction.Enabled = True
                        grpDeviceMsg.Enabled = True
                        grpGeneral.Enabled = True

                        EnableCommentsAndEntry(True)
                    Case 1001 'Unknown from LE
                        Call SetMonitorCalibrationLocked()
                        EnableShowButton(butInstall, True)
                        EnableCommentsAndEntry(True)
                End Select
        End Select
        ' Restacks once more after all cases, so the final layout reflects every button shown.
        Call SetButtonPosition()
        ' When deinstall is not offered, the client's program end date is checked through
        ' CheckProgEndDate.
        If Not butDeinstall.Enabled Then
            CheckProgEndDate(m_iClientID)
        End If

    End Sub

    ''' <summary>
    ''' Enables both the comment and entry groups together, showing either one if hidden. Passing
    ''' False disables them without hiding.
    ''' </summary>
    Private Sub EnableCommentsAndEntry(bEnable As Boolean)
        grpComments.Enabled = bEnable
        grpEntry.Enabled = bEnable
        If (Not grpComments.Visible) And bEnable Then
            grpComments.Visible = True
        End If
        If (Not grpEntry.Visible) And bEnable Then
            grpEntry.Visible = True
        End If
    End Sub

End Class

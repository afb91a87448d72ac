' Connects the service form to an interlock device and checks the device before service begins,
' and it tears that connection down again. Connect retries the link until it succeeds or the user
' cancels, then runs FC250-specific handset checks. After that it sets toolbar access from
' security tokens and checks server registration and recall status. It validates the handset,
' relay and camera serials and finally hands off to OnConnect. Most failed checks show a message
' and call Disconnect, which by default also closes the form. DisconnectWithMsgBox reports how the
' print-documents step ended before disconnecting.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports TalvaTix.basGeneral
Imports TalvaTix.sharedHelper
Imports LSA_DeviceCommon
Imports PlusClientData
Imports PlusDataTransfer
Imports PlusDomain
Imports PlusBusi
Imports PlusBusiCommon
Imports PlusCommon
Imports PlusDeviceHandler
Imports PlusResource
Imports SerDeviceComm.cAllCameraModules
Imports UnifiedBusiness.FirmwareRevision
Imports UnifiedLocalRepository
Imports PlusClientHelper

Imports System.Runtime.InteropServices
Partial Public Class fServiceR
    Inherits Form

    ''' <summary>
    ''' Declared WithEvents so the form can handle the device's events. Connect expects
    ''' InitializeInterlock to have assigned it before any member is used.
    ''' </summary>
    Private WithEvents m_oInterlock As Device

    Private WithEvents m_tUserSessionTimer As Timer
    Private WithEvents m_frmWeb As fWebBrowser

    Public ReadOnly Property IsMailInstall() As Boolean
        Get
            Return (m_oLocationMe.Mail)
        End Get
    End Property

    Public ReadOnly Property InstallStatus() As InstallStatusID
        Get
            Return (m_iInstallStatus)
        End Get
    End Property


    Public Property ClientID() As Long
        Get
            Return (m_iClientID)
        End Get
        Set(ByVal Value As Long)
            m_iClientID = Value
        End Set
    End Property

    Public Property DLNum() As String
        Get
            Return (m_sDLNUm)
        End Get
        Set(ByVal Value As String)
            m_sDLNUm = Value
        End Set
    End Property

    Public Property ClientLocationID() As LocationID
        Get
            Return (m_iClientLocationID)
        End Get
        Set(ByVal Value As LocationID)
            m_iClientLocationID = Value
        End Set
    End Property

    Private Sub Connect()

        ' Disabled so the user cannot switch screens while connecting. Disconnect re-enables it.
        tButUpdateData.Enabled = False
        ' Stamped once, before any retries, so it records the first attempt.
        m_dStartServiceDT = Now
        ' The loop repeats only when the connection fails and the user does not pick Cancel. Exit
        ' Do means success. Exit Sub covers a failed initialization, a cancelled retry and the
        ' FC250 checks that disconnect.
        Do
            grpDeviceMsg.Visible = True
            tbutConnect.Enabled = False
            If (InitializeInterlock()) Then

                Dim oFirmwareRevisionList As FirmwareRevisionRepository = Nothing
                ' The firmware revision list is loaded from the local repository but handed only
                ' to FC250 devices.
                UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(oFirmwareRevisionList)
                Dim oFC250 As FC250 = TryCast(m_oInterlock, FC250)
                If oFC250 IsNot Nothing Then
                    oFC250.SetFirmwareRepository(oFirmwareRevisionList)
                End If

                ' Simulation mode follows the client's device debug configuration.
                m_oInterlock.Simulate = m_oClientData.IsConfigDeviceDebugMode
                Showhourglass(Me.m_fMainForm, True)
                ' The serial fields are cleared before each attempt so values from an earlier
                ' session cannot remain. The handset serial is read again from the device after
                ' the loop.
                m_sSerialNumber = ""
                m_sSerialRelay = ""
                m_sSerialCamera = ""

                m_bConnected = m_oInterlock.Connect(m_oClientData.SettingsGeneral.HandsetComm, m_sSerialNumber, False, True, True, False)

                Showhourglass(Me.m_fMainForm, False)
                ' FC250 checks run in a fixed order: link up, handset attached, cell app not
                ' attached, then the handset-only decision. A failed FC250 link disconnects and
                ' closes the form here, so only other device types reach the retry prompt below.
                If TypeOf m_oInterlock Is FC250 Then
                    If Not m_bConnected Then
                        System.Windows.Forms.MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.NoConnectHandset))
                        Disconnect()
                        Exit Sub
                    End If
                    If Not m_oInterlock.HandsetConnected Then
                        System.Windows.Forms.MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.N_CellAppConnected))
                        Disconnect()
                        Exit Sub
                    End If
                    If m_oInterlock.CellAppConnected Then
                        System.Windows.Forms.MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.N_ConnectedToWorkstation))
                        Disconnect()
                        Exit Sub
                    End If
                    'bhsonly service flow
                    If TryCast(m_oInterlock, FC250).OnlyHandsetConnected Then
                        ' When only the handset is present, the user must confirm handset-only
                        ' service. Yes sets both the device state and the form's bHSOnlyService
                        ' flag. No disconnects.
                        If (MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.OnlyHSDeviceConnected), MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then
                            TryCast(m_oInterlock, FC250).HandsetOnlyState = True
                            bHSOnlyService = True
                        Else
                            Call Disconnect()
                            Exit Sub
                        End If
                    Else
                        ' Both flags are reset to False for full service so a previous
                        ' handset-only session does not carry over.
                        TryCast(m_oInterlock, FC250).HandsetOnlyState = False
                        bHSOnlyService = False
                        If m_bEnableDLLDebugging Then
                            TryCast(m_oInterlock, FC250).enableDLLDebugging()

                        End If

                    End If
                End If

                ' The Connect button stays available only while no connection exists.
                EnableShowButton(butConnect, Not m_bConnected)

                Call ToggleToolbarButtons()

                If Not m_bConnected Then

                    Dim txtMessage As String = m_oClientData.LangResource.GetTextC(ResTextClient.ConnectFailedPlease) &
                                               m_oClientData.SettingsGeneral.HandsetComm & m_oClientData.LangResource.GetTextC(ResTextClient.EnsureHTConnected)

                    ' Any answer other than Cancel jumps back to the top of the loop and tries
                    ' again.
                    If MsgBox(txtMessage, MsgBoxStyle.RetryCancel, m_oClientData.LangResource.GetTextC(ResTextClient.ConnectionFailure)) <> MsgBoxResult.Cancel Then
                        Continue Do
                    End If
                    Exit Sub
                End If


                Exit Do
            Else
                Exit Sub
            End If
        Loop

        ' Each toolbar button is gated by a security token. Warm-up times and restricted drive
        ' times share the DriveTimeRestriction token.
        tbutCleanDevice.Enabled = m_oClientData.HasToken(SecTokID.AllowCleanDevice)
        tbutOption.Enabled = m_oClientData.HasToken(SecTokID.AllowOptionDownload)
        tbutUpdateFirmware.Enabled = m_oClientData.HasToken(SecTokID.AllowFirmwareUpdate)
        tbutWarmupTimes.Enabled = m_oClientData.HasToken(SecTokID.DriveTimeRestriction)
        tbutRestrictedDriveTimes.Enabled = m_oClientData.HasToken(SecTokID.DriveTimeRestriction)

        ' The location's elevation is passed to the device once the link is up.
        m_oInterlock.Elevation = m_oLocationMe.Elevation

        m_sSerialNumber = m_oInterlock.HandsetSerialNumber()
        ' A photo-relay serial reported as the handset serial means the wrong unit is attached, so
        ' service stops.
        If cLSAX.IsSerialPhotoRelay(m_sSerialNumber) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.WrongHTConnectedToST))
            Call Disconnect()
            Exit Sub
        End If

        ' This only enables the item. Nothing here disables it for devices without dry-gas
        ' support.
        If m_oInterlock.SupportsDryGas Then
            DryGasToolStripMenuItem.Enabled = True
        End If

        ' A failing web call switches the client offline instead of aborting the connect. The
        ' matching exists-flag keeps whatever value it already had.
        If m_oClientData.IsOnline Then
            Dim s = m_oClientData.LSWebService
            Try
                m_bHandsetSerialExistsOnServer = m_oClientData.LSWebService.IID_VerifyUnit_Exists(m_oClientData.DataWebSession, m_sSerialNumber, m_oClientData.GetJurisdictionID())

            Catch ex As Exception
                m_oClientData.SetOnlineStateOff()
            End Try

            ' Relay and camera lookups happen only for FC250 devices and only when that unit is
            ' attached. Otherwise their flags are not refreshed here, yet they are still tested
            ' below.
            If (TypeOf m_oInterlock Is FC250) Then
                If m_oInterlock.RelayConnected Then
                    Try
                        m_bRelaySerialExistsOnServer = m_oClientData.LSWebService.IID_VerifyUnit_Exists(m_oClientData.DataWebSession, m_oInterlock.RelaySerialNumber, m_oClientData.GetJurisdictionID())

                    Catch ex As Exception
                        m_oClientData.SetOnlineStateOff()
                    End Try
                End If

                If m_oInterlock.CameraConnected Then
                    Try
                        m_bCameraSerialExistsOnServer = m_oClientData.LSWebService.IID_VerifyUnit_Exists(m_oClientData.DataWebSession, m_oInterlock.CameraSerialNumber, m_oClientData.GetJurisdictionID())

                    Catch ex As Exception
                        m_oClientData.SetOnlineStateOff()
                    End Try
                End If
            End If

            ' Builds a comma-separated list of unregistered serials. For example, a missing
            ' handset H1 and camera C1 give "H1, C1".
            Dim devicesNotRegistered As String = ""
            If Not m_bHandsetSerialExistsOnServer Then
                devicesNotRegistered = devicesNotRegistered & m_oInterlock.HandsetSerialNumber
            End If
            If Not m_bRelaySerialExistsOnServer Then
                If devicesNotRegistered.Length > 0 Then
                    devicesNotRegistered = devicesNotRegistered + ", " + m_oInterlock.RelaySerialNumber
                Else
                    devicesNotRegistered = devicesNotRegistered & m_oInterlock.RelaySerialNumber
                End If
            End If
            If Not m_bCameraSerialExistsOnServer Then
                If devicesNotRegistered.Length > 0 Then
                    devicesNotRegistered = devicesNotRegistered + ", " + m_oInterlock.CameraSerialNumber
                Else
                    devicesNotRegistered = devicesNotRegistered & m_oInterlock.CameraSerialNumber
                End If
            End If
            ' Any single unregistered unit blocks service, and the form is closed.
            If (Not m_bHandsetSerialExistsOnServer) OrElse (Not m_bRelaySerialExistsOnServer) OrElse (Not m_bCameraSerialExistsOnServer) Then
                MsgBox(
                    m_oClientData.LangResource.GetTextC(ResTextClient.DevicesNotRegistered) +
                    devicesNotRegistered +
                    m_oClientData.LangResource.GetTextC(ResTextClient.AdminNeedToRegisterDevices), Microsoft.VisualBasic.MsgBoxStyle.Information, m_oClientData.LangResource.GetTextC(ResTextClient.DeviceRegistrationProblem))
                Call Disconnect()
                Exit Sub
            End If
        End If

        ' Device-specific serial validation runs whether the client is online or offline.
        If Not m_oInterlock.ValidateHandsetSerial(m_sSerialNumber) Then
            ' The message is a double-quote character, then the serial, then the localized text.
            MsgBox("""" & m_sSerialNumber & m_oClientData.LangResource.GetTextC(ResTextClient.InvalidHT))
            Call Disconnect()
            Exit Sub
        End If

        ' --------------------------
        ' Check if handset is marked for recall
        ' --------------------------
        If m_oClientData.IsOnline Then
            ' The recall flag is only ever set to True here and is never cleared in this method. A
            ' recall does not stop the connection.
            If (m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID(), m_oInterlock.HandsetSerialNumber)) Then
                m_bMarkedForRecall = True
            End If
        Else 'offline service
            ' Offline, the first stored snapshot for the device's client ID is taken. The unit
            ' with that snapshot's UnitId is then looked up at the configured location. If there
            ' is no snapshot or no matching unit, the recall flag is left unchanged.
            Dim oDataLoc As cDataLocation = m_oClientData.GetDataLocation(m_oClientData.SettingsGeneral.LocationID, JurisdictionID.NONE)
            Dim recall As cOfflineSnapshotDR = (From o As cOfflineSnapshotDR In oDataLoc.GetSnapshotsForClient(m_oInterlock.ClientID) Select o).FirstOrDefault
            Dim oUnit As cUnit_ListDR = Nothing
            If recall IsNot Nothing Then
                oUnit = (From i As cUnit_ListDR In m_oClientData.GetDataStatic().GetUnitsByLocation(m_oClientData.SettingsGeneral.LocationID) Where i.UnitId = recall.UnitId Select i).FirstOrDefault
            End If
            If oUnit IsNot Nothing Then
                If oUnit.Recall Then
                    m_bMarkedForRecall = True
                End If
            End If
        End If

        ' --------------------------
        ' Validate Relay Serial Number
        ' --------------------------
        If (m_oInterlock.RelayConnected) Then
            Dim sRelaySerial As String = m_oInterlock.RelaySerialNumber
            ' The relay serial is validated only when a relay is attached.
            If (Not m_oInterlock.ValidateRelaySerial(sRelaySerial)) Then

                MsgBox("""" & sRelaySerial & m_oClientData.LangResource.GetTextC(ResTextClient.InvalidPR))
                Call Disconnect()
                Exit Sub
            End If
        End If

        ' --------------------------
        ' Validate Camera Serial Number
        ' --------------------------
        If (m_oInterlock.CameraConnected) Then
            Dim sCameraSerial As String = m_oInterlock.CameraSerialNumber
            If (Not m_oInterlock.ValidateCameraSerial(sCameraSerial)) Then
                MsgBox("""" & sCameraSerial & m_oClientData.LangResource.GetTextC(ResTextClient.InvalidSC))
                Call Disconnect()
                Exit Sub
            End If
            ' The camera diagnostics menu is enabled only after the camera serial passes
            ' validation.
            CameraDiagnosticsToolStripMenuItem.Enabled = True
        End If

        ' Reached only after every check has passed.
        OnConnect(False)

    End Sub


    ''' <summary>
    ''' Exceptions from the device disconnect are swallowed, and the remaining steps in the Try
    ''' block are then skipped. The form still closes when closeForm is True, which is the default
    ''' used by every call in this file.
    ''' </summary>
    Private Sub Disconnect(Optional ByVal closeForm As Boolean = True)
        Try
            Showhourglass(Me, True)
            m_oInterlock.Disconnect()
            m_bConnected = False
            ToggleToolbarButtons()
            tButUpdateData.Enabled = True ' able to switch between Settings and Service screens
            Showhourglass(Me, False)
        Catch ex As Exception

        End Try
        If closeForm Then
            Me.Close()
        End If

    End Sub

    Private Sub DisconnectWithMsgBox()
        ' No message is shown when m_bNoComm is set, but the device is still disconnected and the
        ' form closed.
        If Not m_bNoComm Then
            ' An elapsed print-documents timer produces the timeout message. Otherwise the timer
            ' is stopped and disposed before the completion message is shown.
            If m_bPrintDocsTimerElapsed Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.TimeOutOnPrintDocs), MsgBoxStyle.Information)
            Else
                printdocs_timer.Stop()
                printdocs_timer.Dispose()
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ProcessCompleted), MsgBoxStyle.Information, m_oClientData.LangResource.GetTextC(ResTextClient.ServiceProcess))
            End If
        End If
        Call Disconnect()

    End Sub

End Class

' Handles firmware updates, recall checks, install verification and the event-log steps of a
' service visit on this form. Firmware updates come from a local repository through the interlock
' object, and each firmware-version-read event is saved back to the manifest as a unit record.
' CheckForInstall works out install status from the web service when online, or else from the
' locally cached vehicle snapshot and data location. UpdateVehicleSnapshot fills and reuses that
' cache, m_oVehicleSnapshot, which OnEventlogViewComplete reads later. DownloadLogAndCleanDevice
' pulls the event log before clearing client info from the device.
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusBusi
Imports PlusBusiCommon
Imports PlusResource
Imports PlusCommon
Imports PlusDomain
Imports PlusClientData
Imports PlusWebCommon
Imports UnifiedLocalRepository.UnifiedLocalRepositoryManager
Imports UnifiedBusiness.FirmwareRevision

Partial Public Class fServiceR
    Inherits Form

#Region "interlock"
    ''' <summary>
    ''' The repository check runs once per form session because m_fwUpdateCheck is set on first
    ''' entry. Later calls return NoUpdatesFound unless this is a handset-only service that also
    ''' comes from a swap-out; both flags must be set to repeat the check.
    ''' </summary>
    Private Function UpdateFirmwareFromRepository() As Device.eFirmwareUpdateResult
        If m_fwUpdateCheck AndAlso (Not bHSOnlyService OrElse Not m_bFromSwapOut) Then
            Return Device.eFirmwareUpdateResult.NoUpdatesFound
        End If
        m_fwUpdateCheck = True
        Dim oFirmwareRevisions As FirmwareRevisionRepository = Nothing
        If GetFirmwareRevisionsFromRepository(oFirmwareRevisions) Then
            Return m_oInterlock.CheckForFirmwareUpdateFromRepository(oFirmwareRevisions)
        Else
            ' A failed repository load is shown on the device status line but reported as
            ' NoUpdatesFound, so the caller carries on as if the firmware were current.
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.restextErrorUpdatingFromRepo), False)
            Return Device.eFirmwareUpdateResult.NoUpdatesFound
        End If
    End Function
    ''' <summary>
    ''' Runs on the interlock's FirmwareVersionRead event and stores the unit's new firmware
    ''' revision ID in the manifest. Any exception is caught with no action, so a failed save never
    ''' interrupts the service flow.
    ''' </summary>
    Private Sub UpdateFirmwareRevisions(sender As Object, e As Device.FirmwareVersionReadArgs) Handles m_oInterlock.FirmwareVersionRead
        Try
            Dim oUnit = cPlusBusiBase.Create(Of cUnit)(m_oClientData.GetJurInfo, Nothing)
            oUnit.UnitID = e.UnitID
            oUnit.Serial = e.Serial
            oUnit.FirmwareRevisionID = e.FirmwareRevisionID
            DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.restextRevIDRead) & oUnit.UnitID & " FWRID " & oUnit.FirmwareRevisionID)
            m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.itmUnit, oUnit)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Matches the serial against units at this location and returns the first match's Recall flag.
    ''' A serial not found there counts as not recalled.
    ''' </summary>
    Private Function CheckForDeviceRecall(sSerial As String) As Boolean
        Dim oUnits = m_oClientData.GetDataStatic.GetUnitsByLocation(m_oClientData.SettingsGeneral.LocationID)
        oUnits = oUnits.Where(Function(oU) oU.Serial = sSerial).ToList
        If oUnits.Count > 0 Then
            Return oUnits(0).Recall
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns True if any connected handset, relay or camera runs a revision whose first
    ''' cross-reference entry has ForceRecall. Revision IDs are read even for parts that are not
    ''' connected but are only checked when that part is connected. For example, handset revision 12
    ''' without ForceRecall and relay revision 7 with ForceRecall gives True. With no communication
    ''' it returns False before asking the device anything.
    ''' </summary>
    Private Function CheckForVersionRecall() As Boolean
        Dim oVersionRecallList = m_oClientData.GetDataStatic.GetFirmwareRevisionXrefList(m_oClientData.SettingsGeneral.LocationID)

        Dim bRecallVersion As Boolean = False

        If m_bNoComm Then Return False
        Dim iFirmwareRevisionID As Integer
        iFirmwareRevisionID = m_oInterlock.GetHandsetFirmwareRevisionID
        If m_oInterlock.HandsetConnected Then
            Dim oList = oVersionRecallList.Where(Function(oVR) oVR.FirmwareRevisionID = iFirmwareRevisionID).ToList
            If oList.Count > 0 AndAlso oList(0).ForceRecall Then bRecallVersion = True
        End If
        iFirmwareRevisionID = m_oInterlock.GetRelayFirmwareRevisionID
        If m_oInterlock.RelayConnected Then
            Dim oList = oVersionRecallList.Where(Function(oVR) oVR.FirmwareRevisionID = iFirmwareRevisionID).ToList
            If oList.Count > 0 AndAlso oList(0).ForceRecall Then bRecallVersion = True
        End If
        iFirmwareRevisionID = m_oInterlock.GetCameraFirmwareRevisionID
        If m_oInterlock.CameraConnected Then
            Dim oList = oVersionRecallList.Where(Function(oVR) oVR.FirmwareRevisionID = iFirmwareRevisionID).ToList
            If oList.Count > 0 AndAlso oList(0).ForceRecall Then bRecallVersion = True
        End If
        Return bRecallVersion
    End Function

    ''' <summary>
    ''' Reuses the cached snapshot when its serial matches, so repeat calls skip the lookup.
    ''' Otherwise it reloads by serial for the client location and succeeds only when the result has
    ''' a ClientID above 0. A blank serial returns False and leaves the cache as it was.
    ''' </summary>
    Private Function UpdateVehicleSnapshot(sSerialNumber As String) As Boolean
        If m_oVehicleSnapshot IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(sSerialNumber) AndAlso sSerialNumber = m_oVehicleSnapshot.Serial Then
            Return True
        End If
        If Not String.IsNullOrWhiteSpace(sSerialNumber) Then
            m_oVehicleSnapshot = m_oClientData.GetVehicleSnapshotBySerial(sSerialNumber, m_iClientLocationID)
            If m_oVehicleSnapshot IsNot Nothing AndAlso m_oVehicleSnapshot.ClientID > 0 Then
                Return True
            End If
        End If
        Return False
    End Function
#End Region
#Region "Service"

    ''' <summary>
    ''' Online, the web service decides; relay and camera serials are sent only for an FC250 and
    ''' only when those parts are connected. A non-null reply also stores the relay and camera
    ''' install info. A null reply or an exception falls through to the offline logic, and an
    ''' exception also switches the client offline.
    ''' </summary>
    Private Function CheckForInstall(sHandsetSerial As String, sRelaySerial As String, sCameraSerial As String) As cServiceUnitInstallsDR
        'Also creates a cVehicleSnapshot and sets a reference on m_oVehicleSnapshot
        Dim oVerifyInstall As New cServiceUnitInstallsDR
        UpdateVehicleSnapshot(sHandsetSerial)
        If m_oClientData.IsOnline Then
            Try
                Dim sRelaySerials As New List(Of String)
                If TypeOf m_oInterlock Is FC250 Then
                    If m_oInterlock.RelayConnected Then sRelaySerials.Add(sRelaySerial)
                    If m_oInterlock.CameraConnected Then sRelaySerials.Add(sCameraSerial)
                End If
                With m_oClientData
                    oVerifyInstall = cObject.FromSerial(Of cServiceUnitInstallsDR)(.LSWebService.IID_GetServiceVerifyInstall(.DataWebSession, m_iClientID, sHandsetSerial, sRelaySerials, .GetJurisdictionID))
                End With
                If oVerifyInstall IsNot Nothing Then
                    m_oRelayAndCameraInstallInfo = oVerifyInstall.RelayAndCameraInstalls
                    Return oVerifyInstall
                End If
                oVerifyInstall = New cServiceUnitInstallsDR
            Catch ex As Exception
                m_oClientData.SetOnlineStateOff()
            End Try
        End If
        ' InstalledVehicleID starts at -1 until a snapshot or an available vehicle supplies a real
        ' one.
        oVerifyInstall.ServiceVerifyInstallDR = New cServiceVerifyInstallDR() With {.ClientID = m_iClientID, .Serial = sHandsetSerial, .InstalledVehicleID = -1}
        Dim oDL As cDataLocation = m_oClientData.GetDataLocation(m_iClientLocationID)
        If m_oVehicleSnapshot IsNot Nothing AndAlso m_oVehicleSnapshot.ClientID > 0 Then
            oVerifyInstall.ServiceVerifyInstallDR.ClientID = m_oVehicleSnapshot.ClientID
            oVerifyInstall.ServiceVerifyInstallDR.InstalledVehicleID = m_oVehicleSnapshot.VehicleID
            oVerifyInstall.ServiceVerifyInstallDR.Serial = m_oVehicleSnapshot.Serial
            If m_iClientID = m_oVehicleSnapshot.ClientID Then
                ' When the snapshot's client is this client, more than one installed snapshot for
                ' the same vehicle makes the match ambiguous. For example, two installed snapshots
                ' for vehicle 55 give MultipleClientMatch.
                If oDL.GetSnapshotsForClient(m_iClientID).Where(Function(x) x.VehicleID = m_oVehicleSnapshot.VehicleID AndAlso x.ClientStatusID = ClientStatusID.Installed).ToList.Count <= 1 Then
                    oVerifyInstall.ServiceVerifyInstallDR.Status = InstallStatusID.Installed
                Else
                    oVerifyInstall.ServiceVerifyInstallDR.Status = InstallStatusID.MultipleClientMatch
                End If
            Else
                ' The serial is installed under a different client's vehicle.
                oVerifyInstall.ServiceVerifyInstallDR.Status = InstallStatusID.UsedOnAnotherClient
            End If
            Return oVerifyInstall
        Else
            ' With no usable snapshot, a positive vehicle ID from the data location makes the
            ' install available, with that ID as the only choice. Otherwise the list stays empty.
            oVerifyInstall.ServiceVerifyInstallDR.InstalledVehicleID = m_oClientData.GetVehicleIDForInstall(m_iClientID, oDL)
            If oVerifyInstall.ServiceVerifyInstallDR.InstalledVehicleID > 0 Then
                oVerifyInstall.ServiceVerifyInstallDR.Status = InstallStatusID.AvailableForInstall
                oVerifyInstall.ServiceVerifyInstallDR.AvailableVehicleIDs = New List(Of Long) From {oVerifyInstall.ServiceVerifyInstallDR.InstalledVehicleID}
            Else
                oVerifyInstall.ServiceVerifyInstallDR.Status = InstallStatusID.NotAvailableForInstall
                oVerifyInstall.ServiceVerifyInstallDR.AvailableVehicleIDs = New List(Of Long)
            End If
            Return oVerifyInstall
        End If
    End Function
    ''' <summary>
    ''' Camera clips are requested when the jurisdiction requires a camera or the fee group is
    ''' FC250, CM40 or Impact. If the download fails, it returns False without clearing unless
    ''' bForceClean is set. Resetting the log path first keeps a path from an earlier download from
    ''' being processed.
    ''' </summary>
    Private Function DownloadLogAndCleanDevice(ByVal bForceClean As Boolean) As Boolean
        Dim sStatus As String
        m_sEventLogPath = ""
        basGeneral.Showhourglass(Me, True)
        Dim bClipsRequested As Boolean = (m_oClientData.GetJurDO.CameraRequired OrElse m_iClientFeeGroupTypeID = FeeGroupTypeID.FC250 OrElse m_iClientFeeGroupTypeID = FeeGroupTypeID.CM40 OrElse m_iClientFeeGroupTypeID = FeeGroupTypeID.Impact)
        If m_oInterlock.DownloadEventLog(EventLogServiceID.Service, True, sStatus, False, True, True, False, Nothing, False, bClipsRequested, False).result <> Device.eEventLogDownloadResult.Success Then
            If Not bForceClean Then
                basGeneral.Showhourglass(Me, False)
                Return False
            End If
        Else
            If Not String.IsNullOrWhiteSpace(m_sEventLogPath) Then
                ProcessEventLog(m_sEventLogPath, True)
            End If
        End If
        ' Reached after a successful download or a forced clean; the hourglass is turned off on
        ' both exit paths.
        m_oInterlock.ClearClientInfo()
        Dim oArgs = New Device.StatusMessageEventArgs
        oArgs.sMessage = m_oClientData.LangResource.GetTextC(ResTextClient.restextEventLogCleared)
        InterlockStatus(Me, oArgs)
        basGeneral.Showhourglass(Me, False)
        Return True
    End Function
    ''' <summary>
    ''' If the handset serial changed while the log was viewed, it warns and disconnects. Any status
    ''' except MultipleClientMatch goes straight to invoicing. Otherwise it starts an install item
    ''' and leaves the choice to the service buttons.
    ''' </summary>
    Private Sub OnEventlogViewComplete()
        SetupRelayDisplay()

        If Not m_bNoComm AndAlso m_oInterlock.HandsetSerialNumber <> m_sSerialNumber Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.restextSerialNumberChanged))
            Disconnect(True)
            Exit Sub
        End If
        ' Create the invoice based on install
        If m_iInstallStatus <> InstallStatusID.MultipleClientMatch Then
            CreateInvoice()
            Exit Sub
        End If
        m_oInvServiceItem = New cInvoiceServiceInfoDR()
        m_oInvServiceItem.ServiceID = ServiceReason.Install

        ' The next monitor date is set to the paid-to date. Without a snapshot, the item carries
        ' only the Install service reason.
        If UpdateVehicleSnapshot(m_sSerialNumber) Then
            With m_oInvServiceItem
                .ClientID = m_oVehicleSnapshot.ClientID
                .VehicleID = m_oVehicleSnapshot.VehicleID
                .PaidToDate = m_oVehicleSnapshot.PaidToDT
                .NextMonitorDate = m_oVehicleSnapshot.PaidToDT
                .NextServiceDate = m_oVehicleSnapshot.NextServiceDate
            End With
        End If
        SetupServiceButtons()
    End Sub
#End Region

End Class

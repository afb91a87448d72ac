' Builds the step list for exchanging an MMU unit. A first run of steps winds down the unit in
' service, a connect step brings in a replacement, and a second run sets that unit up and reports
' the exchange as completed. Steps is rebuilt on every read, with CalibrationRequired and
' SamplerBoardConnected checked at that moment. The connect step puts an empty list in place of
' ProgramTestTimes in the shared service items while it runs. Afterward it restores that list and
' the device's ParentForm, using values captured when the list was built.
Imports PlusDeviceHandler.Device
Imports PlusResource
Imports PlusDataTransfer
Imports PlusClientData
Imports System.IO
Imports PlusClientData.GalvoNia
Imports PlusClientData.Commissioning.Interfaces

Public Class MMUInterlockExchange
    Inherits MMUService

    Public Overrides ReadOnly Property Name As String
        Get
            ' A fixed English title, unlike the resource-based titles of the steps.
            Return "Interlock Exchange"
        End Get
    End Property

    ''' <summary>
    ''' Example: with CalibrationRequired True and a sampler board connected, the list has 26 steps,
    ''' including both event-log downloads, stability and calibration, but not the alarm-module
    ''' check. With both False it has 23: those four are gone and the alarm-module check is added.
    ''' </summary>
    Public Overrides ReadOnly Property Steps As List(Of ServiceStep)
        Get
            Dim slist As New List(Of ServiceStep)
            ' A fresh empty list on each Get; it stands in for the unit's program test times while
            ' the connect step runs.
            Dim programTestTimes As New List(Of cProgramTestTime)
            'Hack to prevent this event log from being uploaded when the connection is updated.
            Dim savedProgramTestTimes = m_oServiceItems.ProgramTestTimes
            ' Holds ParentForm as it is when Steps is read. The connect step writes this value
            ' back when it finishes, so a ParentForm set between reading Steps and running that
            ' step is replaced by this earlier value.
            Dim form = m_oDevice.ParentForm
            Dim evlogPath As String = Path.Combine(Path.GetTempPath(), "EventLog.ev2")
            ' ProgramTestTimes is replaced with an empty list while the connect step runs. The
            ' saved list is put back, and ParentForm reassigned, once that step has finished.
            ' Both changes happen when the steps run, not when the list is built.

            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.MMU_SYNC_TIME), m_oClientData.LangResource.GetTextC(ResTextClient.MMU_SYNC_TIME), AddressOf SyncClock))
            ' Unlike the early recall reset's Stability, this lambda writes no field; it only
            ' builds a step result.
            If m_oServiceItems.CalibrationRequired Then
                slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.STABILITY_TEST), Function()
                                                                                                                 Dim success As Boolean
                                                                                                                 success = m_oDevice.StabilityTest(m_oServiceItems.CalibrationInfo) = eCalibrationResult.Success
                                                                                                                 success = success Or 1
                                                                                                                 Return New ServiceStepResult(success, Nothing)
                                                                                                             End Function))
            End If
            ' Uses DownloadEventLogDeInstall here, while the matching step near the end uses
            ' DownloadEventLogMonitor; both are added only when a sampler board is connected.
            If (m_oDevice.SamplerBoardConnected) Then
                slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.STR_DNLD_EV_MON), m_oClientData.LangResource.GetTextC(ResTextClient.STR_DNLD_EV_MON), AddressOf DownloadEventLogDeInstall))
            End If

            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.CLEAR_EVENT_LOG), Function()
                                                                                                              Return New ServiceStepResult(m_oDevice.ClearEventLog(), Nothing)
                                                                                                          End Function))

            ' Clears the client information on the unit being wound down; the
            ' write-service-information step after the connect step writes it again.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.CLEAR_SERVICE_INFORMATION), m_oClientData.LangResource.GetTextC(ResTextClient.CLEAR_SERVICE_INFORMATION_NOTE), Function()
                                                                                                                                                                                          Return New ServiceStepResult(m_oDevice.ClearClientInfo(), Nothing)
                                                                                                                                                                                      End Function))

            ' True passes the clear flag to MMU_SetOptions; the write-options step after the
            ' connect step calls it with False.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.CLEAR_OPTIONS), m_oClientData.LangResource.GetTextC(ResTextClient.CLEAR_OPTIONS), Function()
                                                                                                            Return New ServiceStepResult(m_oDevice.MMU_SetOptions(m_oServiceItems, True), Nothing)
                                                                                                        End Function))

            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.RESET_VIOLATIONS), Function()
                                                                                                                Return New ServiceStepResult(m_oDevice.ResetGrace(), Nothing)
                                                                                                            End Function))

            ' Uses the deinstall variant of setting the service date; the step after the connect
            ' step uses SetServiceDateMonitor instead.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.SET_SERVICE_DATE), AddressOf SetServiceDateDeinstall))
            ' Reports the install change as DeInstall before the connect step. A second in-process
            ' report near the end uses ReadyMMUCompleted, so the exchange is reported once on each
            ' side of the connect step.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.STR_MARK_APPOINTMENT_IN_PROCESS), m_oClientData.LangResource.GetTextC(ResTextClient.STR_MARK_APPOINTMENT_IN_PROCESS_NOTE), False, Function()
                                                                                                                                                                                                              Return New ServiceStepResult(SendInstallChange(m_oServiceItems, eInstallChangeType.DeInstall), Nothing)
                                                                                                                                                                                                          End Function))
            ' The Finally block restores the values whether ConnectNewDevice returns or throws, so
            ' a failed connection does not leave the empty list in the service items.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.STR_CONNECT_NEW_DEVICE), m_oClientData.LangResource.GetTextC(ResTextClient.STR_CONNECT_NEW_DEVICE_NOTE), True, Function()
                                                                                                                                                                                                     m_oServiceItems.ProgramTestTimes = programTestTimes
                                                                                                                                                                                                     Try
                                                                                                                                                                                                         Return ConnectNewDevice()
                                                                                                                                                                                                     Finally
                                                                                                                                                                                                         'Now that we are away from the old device, set the program test times back
                                                                                                                                                                                                         m_oServiceItems.ProgramTestTimes = savedProgramTestTimes
                                                                                                                                                                                                         'and the form's parent is this original unit
                                                                                                                                                                                                         m_oDevice.ParentForm = form
                                                                                                                                                                                                     End Try
                                                                                                                                                                                                 End Function))


            ' From here on the steps run after the connect step. Several of them repeat earlier
            ' calls such as ClearEventLog, ResetGrace and SyncClock, and some use GMT-suffixed
            ' titles so the two occurrences can be told apart.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.WDMS), AddressOf StartWdmsConnection))
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.REFERENCE_PHOTO), AddressOf ReferencePhoto))
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.MMU_SYNC_TIME_GMT), m_oClientData.LangResource.GetTextC(ResTextClient.MMU_SYNC_TIME), AddressOf SyncClock))
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.FIRMWARE_UPDATE), m_oClientData.LangResource.GetTextC(ResTextClient.FIRMWARE_UPDATE_MMU), AddressOf FirmwareUpdateCheck))
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.SELF_TEST), m_oClientData.LangResource.GetTextC(ResTextClient.SELF_TEST), AddressOf SelfTest))
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.CLEAR_EVENT_LOG_GMT), Function()
                                                                                                                  Return New ServiceStepResult(m_oDevice.ClearEventLog(), Nothing)
                                                                                                              End Function))
            ' Writes service information from the shared service items, which were cleared from
            ' the unit earlier in the sequence.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.WRITE_SERVICE_INFORMATION), m_oClientData.LangResource.GetTextC(ResTextClient.WRITE_SERVICE_INFORMATION), Function()
                                                                                                                                                                                      Return New ServiceStepResult(m_oDevice.MMU_WriteClientInfo(m_oServiceItems), Nothing)
                                                                                                                                                                                  End Function))
            ' Calibration depends on CalibrationRequired, the same condition as the stability step
            ' before the connect step.
            If m_oServiceItems.CalibrationRequired Then
                slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.CALIBRATION), AddressOf Calibration))
            End If
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.WRITE_OPTIONS), Function()
                                                                                                            Return New ServiceStepResult(m_oDevice.MMU_SetOptions(m_oServiceItems, False), Nothing)
                                                                                                        End Function))
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.SET_SERVICE_PROVIDER), m_oClientData.LangResource.GetTextC(ResTextClient.SET_SERVICE_PROVIDER_NOTE), True, AddressOf SetServiceProvider))
            ' The same ResetGrace call as the earlier reset-violations step, under a GMT-suffixed
            ' title.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.RESET_VIOLATIONS_GMT), Function()
                                                                                                                Return New ServiceStepResult(m_oDevice.ResetGrace(), Nothing)
                                                                                                            End Function))
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.SET_NEXT_SERVICE_DATE), AddressOf SetServiceDateMonitor))

            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.WIRELESS_DATA_CHECK), m_oClientData.LangResource.GetTextC(ResTextClient.WIRELESS_DATA_CHECK_MMU_NOTE), AddressOf WirelessDataCheck))
            ' The alarm-module check and the monitor download exclude each other on
            ' SamplerBoardConnected, which is read when Steps is built.
            If (m_oDevice.SamplerBoardConnected = False) Then
                slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.VERIFY_PROGRAMMABLE_ALARM_MODULE), m_oClientData.LangResource.GetTextC(ResTextClient.VERIFY_PROGRAMMABLE_ALARM_MODULE_NOTE), True, Function()
                                                                                                                                                                                                                                Return CType(PAMVerifyOptions(), ServiceStepResult)
                                                                                                                                                                                                                            End Function))
            End If
            If (m_oDevice.SamplerBoardConnected) Then
                slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.STR_DNLD_EV_CAP), m_oClientData.LangResource.GetTextC(ResTextClient.STR_DNLD_EV_CAP), AddressOf DownloadEventLogMonitor))
            End If
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.STR_MARK_APPOINTMENT_IN_PROCESS), m_oClientData.LangResource.GetTextC(ResTextClient.STR_MARK_APPOINTMENT_IN_PROCESS_NOTE), False, Function()
                                                                                                                                                                                                              Return New ServiceStepResult(SendInstallChange(m_oServiceItems, eInstallChangeType.ReadyMMUCompleted), Nothing)
                                                                                                                                                                                                          End Function))

            ' Marking appointments kept is the last step, after the completed status has been
            ' reported.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.STR_MARK_MMU), m_oClientData.LangResource.GetTextC(ResTextClient.STR_MARK_MMU_NOTE), False, AddressOf MarkAppointmentsKept))
            Return slist
        End Get
    End Property

    ''' <summary>
    ''' Same hashing as the early recall reset class: an MD5 of the file, read through an 8192-byte
    ''' buffer and returned as 32 uppercase hex characters, two per byte.
    ''' </summary>
    Public Function GetFileHash(ByVal filename As String) As String
        Using md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Using file As System.IO.FileStream = New System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read, 8192)

        md5.ComputeHash(file)

        Dim hash As Byte() = md5.Hash
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()

        For Each b As Byte In hash
            sb.Append(String.Format("{0:X2}", b))
        Next

        file.Close()
        Return sb.ToString()
        End Using
        End Using
    End Function

    ''' <summary>
    ''' Passes every dependency straight to MMUService, which holds the state the steps read and
    ''' change.
    ''' </summary>
    Public Sub New(device As PlusDeviceHandler.FC250, view As IMMUServiceView, clientData As PlusClientData.IClientData, serviceItems As PlusDeviceHandler.Device.MMUServiceArgs, webService As ILSWebService)
        MyBase.New(device, view, clientData, serviceItems, webService)
    End Sub

End Class

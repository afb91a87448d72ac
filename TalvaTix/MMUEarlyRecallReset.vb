' Builds the ordered list of service steps for an early recall reset of an MMU unit, and supplies
' the stability and calibration actions that two of those steps call. Steps is rebuilt on every
' read, so CalibrationRequired and SamplerBoardConnected are checked at that moment and decide
' which optional steps appear. Stability records a failure that was not an abort in
' m_stabilityFailed. The later Calibration step reads that flag to decide whether to run or skip,
' so the two must stay in that order. The remaining steps pass their work to the device handler or
' to helpers inherited from MMUService.
Imports PlusDeviceHandler.Device
Imports PlusResource
Imports PlusDataTransfer
Imports PlusClientData
Imports PlusClientData.GalvoNia
Imports PlusClientData.Commissioning.Interfaces

Public Class MMUEarlyRecallReset
    Inherits MMUService
    ''' <summary>
    ''' Stability sets this to True when the test ends in neither success nor abort, and Calibration
    ''' runs only while it is True. It starts False, so when CalibrationRequired is off or the
    ''' stability test passes, calibration is skipped.
    ''' </summary>
    Protected m_stabilityFailed As Boolean = False

    ''' <summary>
    ''' The title comes from the client language resource, so it follows the selected language.
    ''' </summary>
    Public Overrides ReadOnly Property Name As String
        Get
            Return m_oClientData.LangResource.GetTextC(ResTextClient.STR_EARLYRECALL_RESET)
        End Get
    End Property

    ''' <summary>
    ''' A new list is built on every Get, in the order the steps will run. Example: with
    ''' CalibrationRequired True and a sampler board connected, the list has 16 steps, with
    ''' stability, event-log download and calibration added and the alarm-module check left out.
    ''' With both False it has 14: those three are gone and the alarm-module check is added.
    ''' </summary>
    Public Overrides ReadOnly Property Steps As List(Of ServiceStep)
        Get
            Dim slist As New List(Of ServiceStep)
            ' Starts the WDMS connection and reports success whenever the call returns without
            ' throwing; nothing from the call feeds the result.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.WDMS), Function()
                                                                                                   m_oDevice.MMU_StartWdmsConnection()
                                                                                                   Return New ServiceStepResult(True, Nothing)
                                                                                               End Function))
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.MMU_SYNC_TIME), m_oClientData.LangResource.GetTextC(ResTextClient.MMU_SYNC_TIME), AddressOf SyncClock))
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.SELF_TEST), m_oClientData.LangResource.GetTextC(ResTextClient.SELF_TEST), AddressOf SelfTest))
            ' Writes the service items to the unit, and the handler's return value becomes the
            ' step result.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.WRITE_SERVICE_INFORMATION), m_oClientData.LangResource.GetTextC(ResTextClient.WRITE_SERVICE_INFORMATION), Function()
                                                                                                                                                                                      Return New ServiceStepResult(m_oDevice.MMU_WriteClientInfo(m_oServiceItems), Nothing)
                                                                                                                                                                                  End Function))
            ' Stability is placed before the event log is cleared and before Calibration, because
            ' Calibration depends on the flag this step sets.
            If m_oServiceItems.CalibrationRequired Then
                slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.STABILITY_TEST), AddressOf Stability))
            End If
            ' The download here and the alarm-module check near the end exclude each other: one is
            ' added when a sampler board is connected, the other when it is not.
            If (m_oDevice.SamplerBoardConnected) Then
                slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.STR_DNLD_EV_MON), m_oClientData.LangResource.GetTextC(ResTextClient.STR_DNLD_EV_MON), AddressOf DownloadEventLogEarlyRecallReset))
            End If
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.CLEAR_EVENT_LOG), Function()
                                                                                                              Return New ServiceStepResult(m_oDevice.ClearEventLog(), Nothing)
                                                                                                          End Function))
            ' Uses the same condition as the stability step, so in this list Calibration never
            ' appears without Stability earlier.
            If m_oServiceItems.CalibrationRequired Then
                slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.CALIBRATION), AddressOf Calibration))
            End If
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.FIRMWARE_UPDATE), m_oClientData.LangResource.GetTextC(ResTextClient.FIRMWARE_UPDATE_MMU), AddressOf FirmwareUpdateCheck))
            ' False is passed as the options flag; the interlock exchange's clear-options step
            ' passes True to the same call.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.WRITE_OPTIONS), Function()
                                                                                                            Return New ServiceStepResult(m_oDevice.MMU_SetOptions(m_oServiceItems, False), Nothing)
                                                                                                        End Function))
            ' The second argument is a fixed text rather than a resource lookup.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.RESET_VIOLATIONS), "Reset Violations", True, Function()
                                                                                                                                       Return New ServiceStepResult(m_oDevice.ResetGrace(), Nothing)
                                                                                                                                   End Function))

            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.SET_SERVICE_PROVIDER), m_oClientData.LangResource.GetTextC(ResTextClient.SET_SERVICE_PROVIDER_NOTE), True, AddressOf SetServiceProvider))

            ' Writes the next service date held in the service items.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.SET_SERVICE_DATE), m_oClientData.LangResource.GetTextC(ResTextClient.SET_SERVICE_DATE), Function()
                                                                                                                                                                             Return New ServiceStepResult(m_oDevice.SetServiceDate(m_oServiceItems.MMU_NextServiceDate), Nothing)
                                                                                                                                                                         End Function))

            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.WIRELESS_DATA_CHECK), m_oClientData.LangResource.GetTextC(ResTextClient.WIRELESS_DATA_CHECK_MMU_NOTE), AddressOf WirelessDataCheck))

            If (m_oDevice.SamplerBoardConnected = False) Then
                slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.VERIFY_PROGRAMMABLE_ALARM_MODULE), m_oClientData.LangResource.GetTextC(ResTextClient.VERIFY_PROGRAMMABLE_ALARM_MODULE_NOTE), True, Function()
                                                                                                                                                                                                                                Return CType(PAMVerifyOptions(), ServiceStepResult)
                                                                                                                                                                                                                            End Function))
            End If

            ' Reports the install change as ReadyMMUEarly, and the return value of
            ' SendInstallChange becomes the step result.
            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.STR_MARK_APPOINTMENT_IN_PROCESS), m_oClientData.LangResource.GetTextC(ResTextClient.STR_MARK_APPOINTMENT_IN_PROCESS_NOTE), False, Function()
                                                                                                                                                                                                              Return New ServiceStepResult(SendInstallChange(m_oServiceItems, eInstallChangeType.ReadyMMUEarly), Nothing)
                                                                                                                                                                                                          End Function))

            slist.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(ResTextClient.STR_MARK_MMU), m_oClientData.LangResource.GetTextC(ResTextClient.STR_MARK_MMU_NOTE), False, AddressOf MarkAppointmentsKept))
            Return slist
        End Get
    End Property

    ''' <summary>
    ''' Reads the file through an 8192-byte buffer, hashes it with MD5 and returns the 16 hash bytes
    ''' as 32 uppercase hex characters, two per byte (a byte of 10 becomes "0A"). The file is opened
    ''' read-only with read sharing, so other readers can keep it open, and a missing file makes the
    ''' FileStream constructor throw.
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
    ''' Maps the device's stability result to a step result. Success passes and Aborted fails the
    ''' step. Any other outcome is recorded in m_stabilityFailed and returned as FailWithContinue,
    ''' so the sequence can go on to the Calibration step that acts on it.
    ''' </summary>
    Protected Function Stability() As ServiceStepResult
        Dim stabilityResult As eCalibrationResult
        stabilityResult = m_oDevice.StabilityTest(m_oServiceItems.CalibrationInfo)
        If stabilityResult = eCalibrationResult.Success Then
            Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
        ElseIf stabilityResult = eCalibrationResult.Aborted Then
            Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
        Else
            m_stabilityFailed = True
            Return New ServiceStepResult(eServiceStepResult.FailWithContinue, Nothing)
        End If
    End Function

    Protected Function Calibration() As ServiceStepResult
        ' Skips unless Stability recorded a failure, so a unit that passed is not recalibrated.
        If m_stabilityFailed = False Then Return New ServiceStepResult(eServiceStepResult.Skip, Nothing)
        ' Captured by the retry lambda. Once an attempt is aborted, every later call of the lambda
        ' returns False at once instead of calibrating again.
        Dim aborted As Boolean = False
        Dim result As Boolean = PlusDeviceHandler.Utils.Retry(Function(attemptsLeft As Integer) As Boolean
                                                If aborted Then Return False
                                                Dim calResult As eCalibrationResult = m_oDevice.Calibrate(m_oServiceItems.CalibrationInfo)
                                                If calResult = eCalibrationResult.Success Then
                                                    Return True
                                                ElseIf calResult = eCalibrationResult.Aborted Then
                                                    aborted = True
                                                    Return False
                                                Else
                                                    ' The no-signal and interlock hint is shown only
                                                    ' while attemptsLeft is above zero.
                                                    If attemptsLeft > 0 Then m_view.SetDeviceStateText(m_oClientData.LangResource.GetTextC(ResTextClient.NO_SIGNAL) & ", " & m_oClientData.LangResource.GetTextC(ResTextClient.MMU_INTERLOCK_NOTE))
                                                    Return False
                                                End If
                                            End Function, 3, 0.0)

        ' The Boolean returned by Retry becomes the step result.
        Return New ServiceStepResult(result, Nothing)
    End Function

    ''' <summary>
    ''' Passes every dependency straight to MMUService, which holds the device, view, client data,
    ''' service items and web service the steps use.
    ''' </summary>
    Public Sub New(device As PlusDeviceHandler.FC250, view As IMMUServiceView, clientData As PlusClientData.IClientData, serviceItems As PlusDeviceHandler.Device.MMUServiceArgs, webService As ILSWebService)
        MyBase.New(device, view, clientData, serviceItems, webService)
    End Sub

End Class

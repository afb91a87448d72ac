' Builds the ordered steps for migrating an existing monitor to the MMU, and holds the stability
' and calibration steps that share m_stabilityFailed. When CalibrationRequired is set, Stability
' is listed before the event log is cleared and Calibration after it. A stability result other
' than success or a communication error sets the flag and returns FailWithContinue, and
' Calibration runs only when the flag is set. Later steps check firmware, then set options, grace,
' service provider and service date. The last steps check wireless data, pick PAM verification or
' event log download, and report the conversion.
Imports PlusDeviceHandler
Imports PlusDataTransfer
Imports PlusClientData

''' <summary>
''' This class takes care of the steps that are necessary to migrate a MAR monitor to the new MMU
''' </summary>
''' <remarks></remarks>
Public Class MMUMonitor
    Inherits MMUService

    ''' <summary>
    ''' Set only by Stability and read only by Calibration; nothing shown resets it, so once True it
    ''' stays True for this object's lifetime.
    ''' </summary>
    Protected m_stabilityFailed As Boolean = False

    Public Sub New(ByVal device As FC250, ByVal view As IMMUServiceView, ByVal clientData As IClientData, ByVal serviceItems As Device.MMUServiceArgs, ByVal webService As PlusClientData.GalvoNia.ILSWebService)
        MyBase.New(device, view, clientData, serviceItems, webService)
    End Sub
    ''' <summary>
    ''' Rebuilt on each read; Stability and Calibration are both listed only when
    ''' CalibrationRequired is set, so the flag is always in place before Calibration reads it.
    ''' </summary>
    Public Overrides ReadOnly Property Steps() As List(Of ServiceStep)
        Get
            Dim serviceSteps As New List(Of ServiceStep)
            ' The outcome of MMU_StartWdmsConnection is not checked; the step reports success
            ' whenever the call returns without throwing.
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2950), Function()
                                                                                            m_oDevice.MMU_StartWdmsConnection()
                                                                                            Return New ServiceStepResult(True)
                                                                                        End Function))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3420), m_oClientData.LangResource.GetTextC(3420), AddressOf SyncClock))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2940), m_oClientData.LangResource.GetTextC(2940), AddressOf SelfTest))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2944), m_oClientData.LangResource.GetTextC(2944), _
                                             Function() New ServiceStepResult(m_oDevice.MMU_WriteClientInfo(m_oServiceItems))))
            If m_oServiceItems.CalibrationRequired Then
                serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2920), AddressOf Stability))
            End If
            If m_oDevice.SamplerBoardConnected Then
                serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3953), m_oClientData.LangResource.GetTextC(3953), AddressOf DownloadEventLogMonitor))
            End If
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2922), Function() New ServiceStepResult(m_oDevice.ClearEventLog)))

            If m_oServiceItems.CalibrationRequired Then
                serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2948), AddressOf Calibration))
            End If

            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2941), m_oClientData.LangResource.GetTextC(2943), AddressOf FirmwareUpdateCheck))

            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2949), Function() New ServiceStepResult(m_oDevice.MMU_SetOptions(m_oServiceItems, False))))

            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3422), "Reset Violations", True, Function() New ServiceStepResult(m_oDevice.ResetGrace)))

            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3755), m_oClientData.LangResource.GetTextC(3756), True, AddressOf SetServiceProvider))

            ' The service date comes straight from MMU_NextServiceDate, not from a helper method
            ' as in the install and deinstall flows.
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2926), m_oClientData.LangResource.GetTextC(2926), Function() New ServiceStepResult(m_oDevice.SetServiceDate(m_oServiceItems.MMU_NextServiceDate))))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2945), m_oClientData.LangResource.GetTextC(2946), AddressOf WirelessDataCheck))
            If m_oDevice.SamplerBoardConnected = False Then
                ' PAMVerifyOptions is returned directly here, without the CType used in the
                ' install flow.
                serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3757), m_oClientData.LangResource.GetTextC(3758), True, Function() PAMVerifyOptions()))
            End If
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2927), m_oClientData.LangResource.GetTextC(2928), False, Function() New ServiceStepResult(SendInstallChange(m_oServiceItems, eInstallChangeType.MMUMonitorConversion))))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3753), m_oClientData.LangResource.GetTextC(3754), False, AddressOf MarkAppointmentsKept))
            Return serviceSteps
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return m_oClientData.LangResource.GetTextC(2951)
        End Get
    End Property

    ''' <summary>
    ''' Gives the same uppercase hex MD5 digest as the deinstall class: 32 characters, each byte in
    ''' X2 form, so 255 becomes "FF".
    ''' </summary>
    Function GetFileHash(filename As String) As String
        Using md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Using fs As New IO.FileStream(filename, IO.FileMode.Open,
                                    IO.FileAccess.Read,
                                    IO.FileShare.Read, 8192)
        md5.ComputeHash(fs)
        Dim hash() As Byte = md5.Hash
        Dim sb As New System.Text.StringBuilder
        For Each hashbyte As Byte In hash
            sb.Append(String.Format("{0:X2}", hashbyte))
        Next
        fs.Close()
        Return sb.ToString
        End Using
        End Using
    End Function

    ''' <summary>
    ''' Take an initial stability sample for later use
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Stability() As ServiceStepResult
        ' A communication error fails the step outright. Any result other than Success or a
        ' communication error records the failure and continues, so the later Calibration step can
        ' act on it.
        Dim result As Device.eCalibrationResult = m_oDevice.StabilityTest(m_oServiceItems.CalibrationInfo)
        If result = Device.eCalibrationResult.Success Then
            Return New ServiceStepResult(eServiceStepResult.Success)
        ElseIf result = Device.eCalibrationResult.CalibrationFail_CommunicationError Then
            Return New ServiceStepResult(eServiceStepResult.Fail)
        Else
            m_stabilityFailed = True
            Return New ServiceStepResult(eServiceStepResult.FailWithContinue)
        End If

    End Function
    ''' <summary>
    ''' The flag defaults to False, so calibration is skipped unless Stability ran and did not
    ''' succeed.
    ''' </summary>
    Protected Function Calibration() As ServiceStepResult
        'skip calibration if the initial stability sample passed
        If Not m_stabilityFailed Then
            Return New ServiceStepResult(eServiceStepResult.Skip)
        End If
        ' The lambda returns True only for Success. Utils.Retry is passed 3 and 0, and its Boolean
        ' result becomes this step's result.
        Dim result As Boolean = Utils.Retry(Function(attemptsLeft As Integer)
                                                Dim calibrationResult As Device.eCalibrationResult = m_oDevice.Calibrate(m_oServiceItems.CalibrationInfo)
                                                If calibrationResult = Device.eCalibrationResult.Success Then
                                                    Return True
                                                ElseIf calibrationResult = Device.eCalibrationResult.CalibrationFail_CommunicationError Then
                                                    ' On a communication error the lambda returns False
                                                    ' without setting the retry status text.
                                                    attemptsLeft = 0
                                                    Return False
                                                Else
                                                    ' For other failures the status text is set only
                                                    ' while the attemptsLeft value supplied by
                                                    ' Utils.Retry is above zero.
                                                    If attemptsLeft > 0 Then
                                                        m_view.SetDeviceStateText(m_oClientData.LangResource.GetTextC(2399) & ", " & m_oClientData.LangResource.GetTextC(2449))
                                                    End If
                                                    Return False
                                                End If
                                            End Function, 3, 0)
        ' Uses the Boolean constructor, whereas Stability builds its results from explicit
        ' eServiceStepResult values.
        Return New ServiceStepResult(result)
    End Function


End Class

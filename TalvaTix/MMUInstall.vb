' Builds the ordered steps for installing a new monitor. It connects WDMS, syncs the clock, checks
' firmware and runs a self test, then writes client info, calibrates if required, and sets
' options, reference photo, service provider, grace and service date. After the wireless data
' check, the SamplerBoardConnected value decides between PAM option verification and an event log
' download, and the install change and kept appointments come last. On failure, the overridden
' handler clears the client info written earlier.
Imports PlusDeviceHandler
Imports PlusDataTransfer
Imports PlusClientData

''' <summary>
''' This class takes care of the steps necessary for the installation of a
''' new Monitor
''' </summary>
''' <remarks></remarks>
Public Class MMUInstall
    Inherits MMUService
    Public Sub New(ByVal device As FC250, ByVal view As IMMUServiceView, ByVal clientData As IClientData, ByVal serviceItems As Device.MMUServiceArgs, ByVal webService As PlusClientData.GalvoNia.ILSWebService)
        MyBase.New(device, view, clientData, serviceItems, webService)
    End Sub
    Public Overrides ReadOnly Property Name As String
        Get
            Return m_oClientData.LangResource.GetTextC(2938)
        End Get
    End Property

    ''' <summary>
    ''' Clear the client info on failure
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub ServiceFailureActions()

        ' Any exception from ClearClientInfo is swallowed, so serviceSuccess is still set to False
        ' even when clearing throws.
        Try
            m_oDevice.ClearClientInfo()
        Catch ex As Exception

        End Try

        serviceSuccess = False
    End Sub

    ''' <summary>
    ''' Built anew on each read, so CalibrationRequired and SamplerBoardConnected are checked when
    ''' Steps is read.
    ''' </summary>
    Public Overrides ReadOnly Property Steps() As List(Of ServiceStep)
        Get
            Dim serviceSteps As New List(Of ServiceStep)
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2950), AddressOf StartWdmsConnection))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3420), m_oClientData.LangResource.GetTextC(3420), AddressOf SyncClock))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2941), m_oClientData.LangResource.GetTextC(2943), AddressOf FirmwareUpdateCheck))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2940), m_oClientData.LangResource.GetTextC(2940), AddressOf SelfTest))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2942), Function() New ServiceStepResult(m_oDevice.ClearEventLog())))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2944), m_oClientData.LangResource.GetTextC(2944), Function() New ServiceStepResult(m_oDevice.MMU_WriteClientInfo(m_oServiceItems))))
            If m_oServiceItems.CalibrationRequired Then
                serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2948), AddressOf Calibration))
            End If
            ' MMU_SetOptions gets False here, whereas the deinstall flow passes True.
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2949), Function() New ServiceStepResult(m_oDevice.MMU_SetOptions(m_oServiceItems, False))))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2939), AddressOf ReferencePhoto))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3755), m_oClientData.LangResource.GetTextC(3756), True, AddressOf SetServiceProvider))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3422), Function() New ServiceStepResult(m_oDevice.ResetGrace())))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2947), AddressOf SetServiceDateMonitor))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2945), m_oClientData.LangResource.GetTextC(2946), AddressOf WirelessDataCheck))
            ' With the next check, one of PAM verification or event log download is added, as long
            ' as SamplerBoardConnected gives the same value on both reads.
            If m_oDevice.SamplerBoardConnected = False Then
                ' The result of PAMVerifyOptions is converted with CType to the ServiceStepResult
                ' the step delegate must return.
                serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3757), m_oClientData.LangResource.GetTextC(3758), True, Function() CType(PAMVerifyOptions(), ServiceStepResult)))

            End If
            If m_oDevice.SamplerBoardConnected = True Then

                serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3953), m_oClientData.LangResource.GetTextC(3953), AddressOf DownloadEventLogInstall))
            End If

            ' Unlike the deinstall flow, the value SendInstallChange returns becomes the step's
            ' result.
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2927), m_oClientData.LangResource.GetTextC(2928), False, Function() New ServiceStepResult(SendInstallChange(m_oServiceItems, eInstallChangeType.MMUInstall))))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3753), m_oClientData.LangResource.GetTextC(3754), False, AddressOf MarkAppointmentsKept))
            Return serviceSteps
        End Get
    End Property
End Class

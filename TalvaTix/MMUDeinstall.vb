' Builds the ordered steps for taking a monitor out of use. Each step pairs localized text with a
' delegate that calls the device, a base class helper or SendInstallChange. The clock sync and
' client info write come first, then the event log, client info, options and grace are cleared or
' reset, and the install change and kept appointments come last. Two steps are listed only if
' CalibrationRequired or SamplerBoardConnected is set, and a separate helper hashes a file.
Imports PlusDeviceHandler
Imports PlusDataTransfer
Imports PlusClientData

''' <summary>
''' This class takes care of the steps necessary for an MMU deinstallation
''' </summary>
''' <remarks></remarks>
Public Class MMUDeinstall
    Inherits MMUService

    ''' <summary>
    ''' Each read builds a new list, so both conditions are checked when Steps is read, not at
    ''' construction.
    ''' </summary>
    Public Overrides ReadOnly Property Steps() As List(Of ServiceStep)
        Get
            Dim serviceSteps As New List(Of ServiceStep)
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3420), m_oClientData.LangResource.GetTextC(3420), AddressOf SyncClock))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2944), m_oClientData.LangResource.GetTextC(2944), Function() New ServiceStepResult(m_oDevice.MMU_WriteClientInfo(m_oServiceItems))))
            If m_oServiceItems.CalibrationRequired Then
                serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2920), Function() New ServiceStepResult(m_oDevice.StabilityTest(m_oServiceItems.CalibrationInfo) = Device.eCalibrationResult.Success Or True)))
            End If
            If m_oDevice.SamplerBoardConnected Then
                ' This step is listed ahead of the ClearEventLog step, so in list order the log is
                ' downloaded before it is cleared.
                serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3953), m_oClientData.LangResource.GetTextC(3953), AddressOf DownloadEventLogDeInstall))
            End If
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2922), Function() New ServiceStepResult(m_oDevice.ClearEventLog())))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2923), m_oClientData.LangResource.GetTextC(2924), Function() New ServiceStepResult(m_oDevice.ClearClientInfo())))
            ' MMU_SetOptions gets True here, while the install and monitor flows pass False.
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2925), m_oClientData.LangResource.GetTextC(2925), Function() New ServiceStepResult(m_oDevice.MMU_SetOptions(m_oServiceItems, True))))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3422), Function() New ServiceStepResult(m_oDevice.ResetGrace())))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2926), AddressOf SetServiceDateDeinstall))
            ' SendInstallChange is called and its return value is dropped, so this step always
            ' reports True once the call returns.
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(2927), m_oClientData.LangResource.GetTextC(2928), False, Function()
                                                                                                                                              SendInstallChange(m_oServiceItems, eInstallChangeType.MMUDeinstall)
                                                                                                                                              Return New ServiceStepResult(True)
                                                                                                                                          End Function))
            serviceSteps.Add(New ServiceStep(m_oClientData.LangResource.GetTextC(3753), m_oClientData.LangResource.GetTextC(3754), False, AddressOf MarkAppointmentsKept))
            Return serviceSteps
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return m_oClientData.LangResource.GetTextC(2919)
        End Get
    End Property

    ''' <summary>
    ''' Returns the file's MD5 digest as uppercase hex with two characters per byte, so 16 bytes
    ''' always give 32 characters; a byte of 10 becomes "0A". FileMode.Open throws if the file is
    ''' missing, and FileShare.Read lets other readers keep it open.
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
    ''' Adds no state; every argument goes unchanged to the MMUService constructor.
    ''' </summary>
    Public Sub New(ByVal device As FC250, ByVal view As IMMUServiceView, ByVal clientData As IClientData, ByVal serviceItems As Device.MMUServiceArgs, ByVal webService As PlusClientData.GalvoNia.ILSWebService)
        MyBase.New(device, view, clientData, serviceItems, webService)
    End Sub
End Class

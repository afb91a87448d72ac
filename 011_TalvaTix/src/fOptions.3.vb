Imports BRIDEVEL_DeviceCommon.ClsGlobalConst
Imports BRIDEVEL_UNIFIED_AppsCommon
Imports PlusBusi.PersistentDataStore
Imports PlusCommon
Imports PlusDeviceHandler
Imports PlusDomain.Devices
Imports System
Imports System.Windows.Forms
Imports ComponentGo

Partial Public Class fOptions
    Inherits System.Windows.Forms.Form

    Private WithEvents m_oDevice As PlusDeviceHandler.Device

#Region " Properties "

    Public Sub SetDeviceObject(ByRef oDevice As PlusDeviceHandler.Device)
        m_oDevice = oDevice
        ' Clear the serial number first so that a value read from an earlier device never carries
        ' over to this one.
        m_sSerialNumber = Nothing

        Try
            ' Only these device types report a handset serial number. For all others it stays
            ' Nothing.
            If m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.ILC Or
                m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.MN_A200C Or
                m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.A200_MN Or
                m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.A200C_MN Or
                m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.A200_BAC Then
                ' Retrieve Serial number from handset
                m_sSerialNumber = m_oDevice.HandsetSerialNumber
            End If
        Catch ex As Exception
            ' Do nothing

            ' Serial Number does not exist
        End Try
    End Sub

    Public Property DeviceOptions() As BRIDEVEL_DeviceCommon.cDeviceOptionDR
        Get
            Return Me.m_oDeviceSettings
        End Get
        Set(value As BRIDEVEL_DeviceCommon.cDeviceOptionDR)
            Me.m_oDeviceSettings = value
        End Set
    End Property
    Public Property ClientOptions() As BRIDEVEL_DeviceCommon.cClientOptionDR
        Get
            Return Me.m_oClientSettings
        End Get
        Set(value As BRIDEVEL_DeviceCommon.cClientOptionDR)
            Me.m_oClientSettings = value
        End Set
    End Property
    Public Property FileName() As String
        Get
            Return m_sFileName
        End Get
        Set(ByVal sValue As String)
            m_sFileName = sValue
            ' Setting the file name also loads the options file into the device and client
            ' settings. SetDeviceObject must be called first, because with no device set this line
            ' throws NullReferenceException.
            m_oDevice.LoadOptionsFile(m_sFileName, m_oDeviceSettings, m_oClientSettings)
        End Set
    End Property
    Public Property AllowEdit() As Boolean
        Get
            Return m_bAllowEdit
        End Get
        Set(ByVal value As Boolean)
            m_bAllowEdit = value
        End Set
    End Property
    Public Property Progress() As Integer
        Get
            Return m_iProgress
        End Get
        Set(ByVal value As Integer)
            m_iProgress = value
            ' -1 resets the bar to empty. Any other value goes straight to the bar, and one
            ' outside its Minimum..Maximum range makes ProgressBar throw
            ' ArgumentOutOfRangeException.
            If m_iProgress = -1 Then
                pbUpload.Value = 0
            Else
                pbUpload.Value = m_iProgress
            End If
        End Set
    End Property

#End Region


#Region " Form Events "

    Private Sub fDeviceOptions_Load(sender As Object, e As EventArgs)
        ' Values are loaded first, then edit rights and dependent check fields are applied to
        ' them. A failure in any of the three steps is handled below.
        Try
            LoadValues()
            ProcessSecurity()
            UpdateCheckFields()
            ' The file name is appended directly to the resource text, with no separator added
            ' here.
            Me.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.RES_STRNG_LSAPP_MAIN_DEVICE_OPTIONS) + m_sFileName
        Catch ex As Exception
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.PRMS_STRNG_LSAPP_OPT_FILE_LOAD_ERROR),
                MsgBoxStyle.OkOnly,
                m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.RES_STRNG_LSAPP_MAIN_INFORMATION_TITLE))
            ' Close the dialog after the warning so the user cannot edit settings that did not
            ' load.
            Me.Close()
        End Try
    End Sub

#End Region

End Class

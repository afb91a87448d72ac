''' <summary>
''' Asks the technician to confirm a client and the vehicle being serviced: the client's details
''' from the offline snapshot, the client's vehicles, with the given vehicle (or the unit's)
''' preselected. Correct tells whether the technician confirmed; VehicleID is the vehicle chosen.
''' Confirming hides the dialog; declining closes it.
''' </summary>
Public Class fClientVehicleVerify

    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private ReadOnly m_sSerialNumber As String
    Private ReadOnly m_eSelectionType As PlusDomain.ClientSelectionType
    Private m_lClientID As Long
    Private m_lVehicleID As Long
    Private m_bCorrect As Boolean = False
    Private m_sVehicleName As String = ""
    Private m_iOdometer As Integer = 0
    Private m_rSnapshots As New List(Of PlusDataTransfer.cOfflineSnapshotDR)
    ''' <summary>
    ''' The snapshot of the confirmed vehicle, else the client's first one; Nothing while the client
    ''' is not on file.
    ''' </summary>
    Private m_oSnapshot As PlusDataTransfer.cOfflineSnapshotDR

    ''' <param name="sSerialNumber">The unit being serviced, shown to the technician; empty when none.</param>
    ''' <param name="lVehicleID">The vehicle to preselect; -1 for none.</param>
    ''' <param name="eSelectionType">The flow the check is made for; every flow asks the same.</param>
    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As PlusClientData.IClientData, ByVal sSerialNumber As String, ByVal lClientID As Long, ByVal lVehicleID As Long, ByVal eSelectionType As PlusDomain.ClientSelectionType)
        InitializeComponent()
        m_fMainForm = fMainForm
        m_oClientData = oClientData
        m_sSerialNumber = sSerialNumber
        m_lClientID = lClientID
        m_lVehicleID = lVehicleID
        m_eSelectionType = eSelectionType
    End Sub

#Region "Properties"
    Public ReadOnly Property Correct() As Boolean
        Get
            Return m_bCorrect
        End Get
    End Property

    Public ReadOnly Property ClientID() As Long
        Get
            Return m_lClientID
        End Get
    End Property

    Public ReadOnly Property VehicleID() As Long
        Get
            Return m_lVehicleID
        End Get
    End Property

    Public ReadOnly Property VehicleName() As String
        Get
            Return m_sVehicleName
        End Get
    End Property

    Public ReadOnly Property Odometer() As Integer
        Get
            Return m_iOdometer
        End Get
    End Property

    ''' <summary>
    ''' "Last Suffix, First Middle"; empty while no client is on file.
    ''' </summary>
    Public ReadOnly Property ClientName() As String
        Get
            If m_oSnapshot Is Nothing Then Return ""
            Return m_oSnapshot.LastName & m_oClientData.GetDataStatic().GetNameSuffixWithSpace(m_oSnapshot.NameSuffixID) & ", " & m_oSnapshot.FirstName & " " & m_oSnapshot.MidName
        End Get
    End Property

    Public ReadOnly Property FirstName() As String
        Get
            Return If(m_oSnapshot Is Nothing, "", m_oSnapshot.FirstName)
        End Get
    End Property

    Public ReadOnly Property MiddleName() As String
        Get
            Return If(m_oSnapshot Is Nothing, "", m_oSnapshot.MidName)
        End Get
    End Property

    Public ReadOnly Property LastName() As String
        Get
            Return If(m_oSnapshot Is Nothing, "", m_oSnapshot.LastName)
        End Get
    End Property

    Public ReadOnly Property SuffixName() As String
        Get
            Return If(m_oSnapshot Is Nothing, "", m_oClientData.GetDataStatic().GetNameSuffixWithSpace(m_oSnapshot.NameSuffixID).Trim())
        End Get
    End Property

    Public ReadOnly Property HomePhone() As String
        Get
            Return If(m_oSnapshot Is Nothing, "", m_oSnapshot.HomePhone)
        End Get
    End Property

    Public ReadOnly Property DLNum() As String
        Get
            Return If(m_oSnapshot Is Nothing, "", m_oSnapshot.DLNum)
        End Get
    End Property

    Public ReadOnly Property ClientLocationID() As Integer
        Get
            Return If(m_oSnapshot Is Nothing, CInt(m_oClientData.GetLocationIDCur()), m_oSnapshot.LocationID)
        End Get
    End Property

    Public ReadOnly Property ClientTypeID() As Integer
        Get
            Return If(m_oSnapshot Is Nothing, 0, m_oSnapshot.ClientTypeID)
        End Get
    End Property

    Public ReadOnly Property EOPEligibleDate() As Date
        Get
            Return If(m_oSnapshot Is Nothing, Date.MinValue, m_oSnapshot.ProgEOPEligibleDate)
        End Get
    End Property
#End Region

    Private Sub fClientVehicleVerify_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        LoadClient()
    End Sub

    Private Sub fClientVehicleVerify_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' A unit with no client (e.g. one in stock) gets its client from the technician.
        If m_oSnapshot Is Nothing Then SelectClient()
    End Sub

    ''' <summary>
    ''' The technician picks the client with the program's client selection (the flow's own list for
    ''' MMU and Install, else the location's clients); that client's vehicles are then shown.
    ''' False when none was picked.
    ''' </summary>
    Private Function SelectClient() As Boolean
        Dim eType As PlusDomain.ClientSelectionType = If(m_eSelectionType = PlusDomain.ClientSelectionType.MMU OrElse m_eSelectionType = PlusDomain.ClientSelectionType.Install, m_eSelectionType, PlusDomain.ClientSelectionType.Normal)
        Dim oSelect As New fClientSelection(m_fMainForm, m_oClientData, 0, eType, m_oClientData.LSWebService)
        oSelect.ShowDialog(Me)
        If oSelect.DialogResult <> DialogResult.OK OrElse oSelect.ClientID <= 0 Then Return False
        m_lClientID = oSelect.ClientID
        m_lVehicleID = -1
        LoadClient()
        Return True
    End Function

    Private Sub LoadClient()
        Try
            Dim oDataLocation As PlusClientData.cDataLocation = m_oClientData.GetDataLocation(m_oClientData.GetLocationIDCur())
            m_rSnapshots = oDataLocation.GetSnapshotsForClient(m_lClientID)
            ' Online, the client's snapshot is read again from the back end (as fServiceR's connect refreshes it): a service
            ' earlier in the session may have moved the paid-to date or odometer, and a client of another location is fetched.
            If m_oClientData.IsOnline() Then
                oDataLocation.UpdateSnapshotsForeign(m_lClientID)
                m_rSnapshots = oDataLocation.GetSnapshotsForClient(m_lClientID)
            End If
            m_oSnapshot = m_rSnapshots.FirstOrDefault(Function(x) x.VehicleID = m_lVehicleID)
            If m_oSnapshot Is Nothing Then m_oSnapshot = m_rSnapshots.FirstOrDefault()

            If m_oSnapshot Is Nothing Then
                lblClient.Text = "Client " & m_lClientID & " is not on file."
                lblDetails.Text = ""
            Else
                lblClient.Text = ClientName & " (" & m_lClientID & ")"
                lblDetails.Text = "DL " & m_oSnapshot.DLNum & "    Phone " & m_oSnapshot.HomePhone
            End If
            lblSerial.Text = If(String.IsNullOrEmpty(m_sSerialNumber), "", "Unit " & m_sSerialNumber)

            lstVehicles.DisplayMember = "Description"
            lstVehicles.ValueMember = "ID"
            lstVehicles.DataSource = m_oClientData.LoadClientVehicles(m_lClientID, m_oClientData.GetLocationIDCur(), True)
            lstVehicles.SelectedValue = m_lVehicleID
            butCorrect.Enabled = m_oSnapshot IsNot Nothing AndAlso lstVehicles.Items.Count > 0
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub butCorrect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCorrect.Click
        If lstVehicles.SelectedValue Is Nothing Then
            MsgBox("Select the vehicle.", MsgBoxStyle.Exclamation, Me.Text)
            Return
        End If
        m_lVehicleID = CLng(lstVehicles.SelectedValue)
        m_sVehicleName = lstVehicles.Text
        Dim oVehicleSnapshot As PlusDataTransfer.cOfflineSnapshotDR = m_rSnapshots.FirstOrDefault(Function(x) x.VehicleID = m_lVehicleID)
        If oVehicleSnapshot IsNot Nothing Then m_oSnapshot = oVehicleSnapshot
        Dim oVehicle As PlusBusi.cVehicle = m_oClientData.GetVehicleLocal(m_lVehicleID, CType(ClientLocationID, PlusDomain.LocationID))
        If oVehicle IsNot Nothing AndAlso IsNumeric(oVehicle.Odometer) Then m_iOdometer = CInt(oVehicle.Odometer)
        m_bCorrect = True
        Me.DialogResult = DialogResult.OK
        ' Hidden, not closed, so the caller reads the answer from a live dialog.
        Me.Hide()
    End Sub

    Private Sub butNotCorrect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butNotCorrect.Click
        m_bCorrect = False
        ' In the Service console the technician picks the right client here.
        If m_eSelectionType = PlusDomain.ClientSelectionType.ClientName AndAlso SelectClient() Then Return
        Me.Close()
    End Sub

End Class

' A picker form for one of a client's vehicles. The caller sets the client, location and vehicle
' properties before showing it. On load it fills the list with that client's vehicles, or shows a
' message and closes if no client is selected. OK, double-click and Cancel all hide the form
' instead of closing it, so the caller can read VehicleID and VehicleInformation afterwards.
' Adding a vehicle opens an edit dialog and then reloads the list.
Imports PlusDataTransfer.WebBrowserEvent
Imports PlusResource.ResTextClient
Imports PlusDomain
Imports PlusClientData
Imports PlusCommon
Public Class fVehicleSelection

#Region "Member Variables"
   Private ReadOnly m_fMainForm As fMain
   Private ReadOnly m_oClientData As IClientData
	Private m_iClientID As Long = -1
	Private m_iLocationID As Integer = -1
   Private m_sClientName As String = ""
   Private m_sVehicleInformation As String = ""
   ''' <summary>
   ''' On load this preselects a list item; it holds the chosen ID once the form is hidden, or 0
   ''' after Cancel.
   ''' </summary>
   Private m_iVehicleID As Long = 0
   Private m_bClientSelected As Boolean = False
#End Region

#Region "Properties"
	Public Property ClientID() As Long
		Get
			Return m_iClientID
		End Get
		Set(ByVal value As Long)
			m_iClientID = value
		End Set
	End Property

	Public Property ClientSelected() As Boolean
		Get
			Return m_bClientSelected
		End Get
		Set(ByVal value As Boolean)
			m_bClientSelected = value
		End Set
	End Property

	Public Property LocationID() As Integer
		Get
			Return m_iLocationID
		End Get
		Set(ByVal value As Integer)
			m_iLocationID = value
		End Set
	End Property

	Public Property ClientName() As String
		Get
			Return m_sClientName
		End Get
		Set(ByVal value As String)
			m_sClientName = value
		End Set
	End Property

	Public Property VehicleInformation() As String
		Get
			Return m_sVehicleInformation
		End Get
		Set(ByVal value As String)
			m_sVehicleInformation = value
		End Set
	End Property

	Public Property VehicleID() As Long
		Get
			Return m_iVehicleID
		End Get
		Set(ByVal value As Long)
			m_iVehicleID = value
		End Set
	End Property
#End Region

#Region "Standard Event Handlers"
   Private Sub fVehicleSelection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		Try
			SetupDisplay()

			butOK.Enabled = False
			' Adding a vehicle needs a client ID, so the Add button follows the same flag that
			' decides whether the list is loaded at all.
			butAdd.Enabled = m_bClientSelected
			If (m_bClientSelected) Then
				txtName.Text = m_sClientName
				LoadClientVehicles(m_iLocationID)
			Else
				MsgBox(m_oClientData.LangResource.GetTextC(zSelectClient))
				Close()
			End If

		Catch ex As Exception
			m_oClientData.LogException(ex, False)
		End Try
	End Sub
#End Region

#Region "Load/Store Methods"
	''' <summary>
	''' Reloads after an add or a save pass no argument, so they use the default -1 instead of the
	''' LocationID property.
	''' </summary>
	Private Sub LoadClientVehicles(Optional iLocationID As PlusDomain.LocationID = -1)
		lstVehicles.DisplayMember = "Description"
		lstVehicles.ValueMember = "ID"
		lstVehicles.DataSource = m_oClientData.LoadClientVehicles(m_iClientID, iLocationID, True).ToListDupe
		' If the stored ID is not in the list, no item is selected and OK is kept disabled below.
		lstVehicles.SelectedValue = m_iVehicleID

		If (lstVehicles.SelectedItems.Count = 0) Then
			butOK.Enabled = False
		End If
	End Sub
#End Region

#Region "User Selection Methods"
	Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
		GetSelectedVehicle()
	End Sub

	Private Sub lstVehicles_DoubleClick(sender As Object, e As EventArgs) Handles lstVehicles.DoubleClick
		GetSelectedVehicle()
	End Sub

	Private Sub GetSelectedVehicle()
		Try
			' The chosen ID and the displayed text are copied into the fields before hiding, so
			' the caller reads them through the properties.
			If lstVehicles.SelectedValue <> -1 Then
				m_iVehicleID = lstVehicles.SelectedValue
				m_sVehicleInformation = lstVehicles.Text
				' Hide rather than Close keeps the instance alive, so the caller can still read
				' its properties.
				Hide()
			End If

		Catch ex As Exception
			m_oClientData.LogException(ex, False)
		End Try
	End Sub

	Private Sub lstVehicles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstVehicles.SelectedIndexChanged
		butOK.Enabled = True
	End Sub

	Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
		' A VehicleID of 0 tells the caller that nothing was chosen.
		m_iVehicleID = 0
		Hide()
	End Sub
#End Region

#Region "Add New Vehicle Methods"
	Private Sub butAdd_Click(sender As Object, e As EventArgs) Handles butAdd.Click
		Try
			' The dialog gets the current location from the client data, not m_iLocationID, and is
			' disposed when it closes.
			Using oForm As New fVehicleEdit(m_fMainForm, m_oClientData, m_iClientID, m_oClientData.GetLocationIDCur, False, Nothing)
				oForm.ShowDialog(Me)
			End Using

			LoadClientVehicles()
		Catch ex As Exception
			m_oClientData.LogException(ex, False)
		End Try
	End Sub

	Private Sub HandleServerEvent(sEvent As String, oSendingBrowser As fWebBrowser)
		Select Case sEvent
			Case SuccessfulSave.ToString
				' Closes the browser window that reported the save, then refreshes the list so the
				' new vehicle appears.
				oSendingBrowser.Close()
				LoadClientVehicles()
		End Select
	End Sub
#End Region

#Region "Setup Methods"
	Private Sub SetupDisplay()
		Text = m_oClientData.LangResource.GetTextC(zSelectVehicleOneOrMore)
		lblVehicleForClient.Text = m_oClientData.LangResource.GetTextC(zVehicleForClient)
		lblClient.Text = m_oClientData.LangResource.GetTextC(zClient)
		butCancel.Text = m_oClientData.LangResource.GetTextC(zCancel)
		butOK.Text = m_oClientData.LangResource.GetTextC(zOK)
		butAdd.Text = m_oClientData.LangResource.GetTextC(zAddNew)
	End Sub

	Private Sub HideClientInfo()
		lblVehicleForClient.Visible = False
		lblClient.Visible = False
		txtName.Visible = False

		' Moves the list up to where the hidden labels were and makes it 70 taller to fill the
		' freed space.
		lstVehicles.Top = lblClient.Top
		lstVehicles.Height += 70
	End Sub

	Public Sub New(fMainForm As fMain, oClientData As IClientData)
		InitializeComponent()
		m_fMainForm = fMainForm
		m_oClientData = oClientData
	End Sub
#End Region
   End Class

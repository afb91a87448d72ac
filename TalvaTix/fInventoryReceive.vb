' Runs the inventory-receive screen. It connects a handset through cLSAXR and shows its serial
' number, then records that unit as Available at the current location through the web service.
' Connect and Disconnect keep m_bConnected and the two toolbar buttons in step. OnConnect puts the
' serial into txtSerialNumData, and that text box's TextChanged handler turns the Receive and
' Cancel buttons on or off. A successful ReceiveInventory is followed by Disconnect, and closing
' the form also drops the handset link.
Imports PlusCommon
Imports PlusResource
Imports PlusClientData
Imports PlusDataTransfer
Imports PlusBusiCommon.cObject

Public Class fInventoryReceive

	'private member to max connect attempts/retries
	Private m_iConnectRetries As Int16 = 0
	'Holds reference to mdi parent form
	Private ReadOnly m_fMainForm As TalvaTix.fMain
	Private ReadOnly m_oClientData As IClientData
	''' <summary>
	''' WithEvents lets the form handle events raised by the interlock object, which is built once
	''' in the constructor and reused for every connect attempt.
	''' </summary>
	Private WithEvents m_oInterlock As cLSAXR
	''' <summary>
	''' Mirrors the last result of m_oInterlock.Connect and is forced to False by Disconnect. The
	''' toolbar buttons are derived from it.
	''' </summary>
	Private m_bConnected As Boolean
	Private m_sSerialNum As String
	Private m_oUnitLocDR As cUnitLocDR

	'------------ End of Local/Private Variables Section ------------

	'Constructor to create form and establish link to mdi
	Public Sub New(ByVal fMainForm As TalvaTix.fMain, ByVal oClientData As PlusClientData.IClientData)
		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Me.MdiParent = fMainForm 'Link to main form

		'Instantiate local shared variables
		m_fMainForm = fMainForm
		m_oClientData = oClientData
		m_oInterlock = New TalvaTix.cLSAXR(oClientData)

	End Sub

#Region "Connect"
	''' <summary>
	''' Asks for a handset serial number and tries to connect with it. After one failure it retries
	''' automatically, and only then reports that the connection was unsuccessful.
	''' </summary>
	Private Sub Connect()
		Dim oCDM As cSettingsGeneral
		Dim sSerialNum As String
		Dim oInputBox As TalvaTix.fInputBox

		Showhourglass(Me, True)
		oCDM = m_oClientData.SettingsGeneral

		'prompt for handset serial number
		oInputBox = New fInputBox
		oInputBox.Title = m_oClientData.LangResource.GetTextC(ResTextClient.Clientconnect)
		oInputBox.Prompt = m_oClientData.LangResource.GetTextC(ResTextClient.Pleaseconnect) & vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient.Beginscan) _
		  & m_oClientData.LangResource.GetTextC(ResTextClient.Afterconnect)
		oInputBox.InputType = TalvaTix.fInputBox.eInputType.SERIAL_NUMBER
		oInputBox.Response = ""
		oInputBox.FeatureText = ""
		oInputBox.FeatureEnable = False
		oInputBox.ShowDialog()
		sSerialNum = oInputBox.Response
		' Leaving here skips the hourglass reset below. When called from tbutConnect_Click, that
		' handler's Finally clears the hourglass instead.
		If sSerialNum = String.Empty Then
			'no serial number has been provided
			'don't connect
			Exit Sub
		End If

		' Uses the handset comm setting and the LLF directory from general settings. Connect
		' allows only one of the two toolbar buttons to be active.
		m_bConnected = m_oInterlock.Connect(oCDM.HandsetComm, sSerialNum, oCDM.LLFDirectory)
		tbutConnect.Enabled = Not m_bConnected
		tbutDisconnect.Enabled = m_bConnected

		Showhourglass(Me, False)
		If m_bConnected Then
			OnConnect()
			butReceive.Enabled = True
			butCancel.Enabled = True
		Else
			' The counter starts at 0 and is only ever incremented here. The first failure
			' therefore re-prompts and retries once, and a second failure shows the message.
			If m_iConnectRetries < 1 Then
				m_iConnectRetries += 1
				Connect()
			Else
				MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.Unsuccessfulconnect))
			End If
		End If
	End Sub

#End Region
#Region "OnConnect"
	Private Sub OnConnect()
		m_sSerialNum = m_oInterlock.HandsetSerialNumber
		txtSerialNumData.Text = m_sSerialNum
	End Sub

#End Region
#Region "Disconnect"

	''' <summary>
	''' The Finally block resets the local state and the UI even when the interlock's Disconnect
	''' throws.
	''' </summary>
	Private Sub Disconnect()
		Try
			'Disconnect from handset
			m_oInterlock.Disconnect()
		Catch ex As Exception
			'Probably just trying to disconnect when already disconnected,
			'so the local connection state is still reset below.
			m_oClientData.LogException(ex, False)
		Finally
			m_bConnected = False
			tbutConnect.Enabled = Not m_bConnected
			tbutDisconnect.Enabled = m_bConnected

			If Not m_bConnected Then
				' Clearing the text fires txtSerialNumData_TextChanged, which disables Receive and
				' Cancel.
				txtSerialNumData.Text = ""
			End If
		End Try
	End Sub

#End Region
#Region "ToolStrip Events"
	Private Sub tbutConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutConnect.Click
		Try
			Showhourglass(Me, True)

			Connect()
		Catch ex As Exception
			m_oClientData.LogException(ex, False)
		Finally
			Showhourglass(Me, False)
		End Try
	End Sub

	Private Sub tbutDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDisconnect.Click

		Try
			Showhourglass(Me, True)

			Disconnect()
		Catch ex As Exception
			m_oClientData.LogException(ex, False)
		Finally
			Showhourglass(Me, False)
		End Try
	End Sub

#End Region
#Region "Form Buttons Events"
	Private Sub butReceive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butReceive.Click
		Try
			Showhourglass(Me, True)

			If ReceiveInventory() Then
				MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.Inventoryisreceived))
				Disconnect()
			End If

		Catch ex As Exception
			m_oClientData.LogException(ex, False)
		Finally
			Showhourglass(Me, False)
		End Try
	End Sub

	''' <summary>
	''' Returns True only when no error text was gathered. Every failure path shows the gathered
	''' text in one message box before returning False.
	''' </summary>
	Private Function ReceiveInventory() As Boolean
		m_oUnitLocDR = New cUnitLocDR
		Dim sErr As String = ""

		' When offline, the server calls are skipped entirely, and the check below adds the
		' UnableToReceive text.
		If m_oClientData.IsOnline Then

			' The trimmed serial from the text box identifies the unit, the current location
			' becomes its location, and its status is set to Available.
			m_oUnitLocDR.Serial = txtSerialNumData.Text.Trim().ToString()
			m_oUnitLocDR.LocationID = m_oClientData.GetLocationIDCur()
			m_oUnitLocDR.UnitStatusID = PlusDomain.UnitStatusID.Available

			Try
				'Verify that unit exists
				If m_oClientData.LSWebService.IID_VerifyUnit_Exists(m_oClientData.DataWebSession, txtSerialNumData.Text.Trim(), m_oClientData.GetJurisdictionID()) = True Then
					'Inventory Receive
					sErr = cValidationError.ToStringCollection(FromSerialList(Of cValidationError)(m_oClientData.LSWebService.IID_SaveUnitLocation(m_oClientData.DataWebSession, ToJSON(m_oUnitLocDR), m_oClientData.GetJurisdictionID())), vbCrLf)
				Else
					' Example: for a serial the service does not know, sErr holds only this text,
					' so the function shows it and returns False.
					sErr = m_oClientData.LangResource.GetTextC(ResTextClient.UnitDoesNotExist) & vbCrLf
				End If

			Catch ex As Exception
				'Set unit to offline
				m_oClientData.SetOnlineStateOff()
			End Try

		End If

		' This is re-read after the Try block, so SetOnlineStateOff in the Catch can route an
		' exception into the UnableToReceive message.
		If Not m_oClientData.IsOnline Then
			sErr &= m_oClientData.LangResource.GetTextC(ResTextClient.UnableToReceive) & vbCrLf
		End If

		If Not String.IsNullOrWhiteSpace(sErr) Then
			MsgBox(sErr)
			Return False
		Else
			Return True
		End If
	End Function

	Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
		Disconnect()
		Me.Close()
	End Sub

#End Region

#Region "Helper Functions"

	''' <summary>
	''' Calls the interlock directly rather than Disconnect, so no toolbar or text-box state is
	''' touched while the form closes.
	''' </summary>
	Private Sub fInventoryReceive_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
		'Disconnect from BRIDEVEL-X-R
		m_oInterlock.Disconnect()
	End Sub

	Private Sub fInventoryReceive_Load(sender As Object, e As EventArgs) Handles Me.Load
		SetupDisplay()
	End Sub

	Private Sub SetupDisplay()
		Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.InvReceive)
		lblSerialNum.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SerialNumColon)
		butReceive.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Receive)
		butCancel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.BtnCancel)
		tbutConnect.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Connect)
		tbutDisconnect.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Disconnect)
	End Sub

	''' <summary>
	''' Both buttons depend on there being a non-blank serial. This runs when OnConnect fills the
	''' box and when Disconnect clears it.
	''' </summary>
	Private Sub txtSerialNumData_TextChanged(sender As Object, e As EventArgs) Handles txtSerialNumData.TextChanged
		butReceive.Enabled = Not String.IsNullOrWhiteSpace(txtSerialNumData.Text)
		butCancel.Enabled = Not String.IsNullOrWhiteSpace(txtSerialNumData.Text)
	End Sub

#End Region

End Class

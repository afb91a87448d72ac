' Shows a small dialog that asks for a serial number. OK or the Enter key stores the trimmed text
' in Serial, and Cancel stores an empty string. Each path hides the form instead of closing it, so
' a caller can still read Serial after the dialog returns.
Imports PlusResource
Imports PlusClientData
Public Class fSerial

#Region "Constructor"

	' Initialize variables on load
	Public Sub New(ByVal oClientData As IClientData)
		' This call is required by the Windows Form Designer.
		InitializeComponent()

		m_oClientData = oClientData
	End Sub

#End Region

	' User interface for TalvaTix
#Region "Class Level Variables & Constants"
	Private ReadOnly m_oClientData As IClientData
#End Region
#Region "Properties"
	Private m_sSerial As String = ""
	''' <summary>
	''' Read by the caller after the dialog is hidden. An empty value means the user cancelled.
	''' </summary>
	Public Property Serial() As String
		Get
			Return m_sSerial
		End Get
		Set(ByVal value As String)
			m_sSerial = value
		End Set
	End Property
	Private m_bCorrect As Boolean = False
#End Region
#Region "Button Click Events"
	Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
		SelectSerialNumber()
	End Sub

	Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
		' Clearing the value before hiding lets the caller tell a cancel apart from an entered
		' serial.
		m_sSerial = ""
		Me.Hide()
	End Sub

	''' <summary>
	''' Pressing Enter in the text box does the same as clicking OK.
	''' </summary>
	Private Sub txtSerialNumber_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSerialNumber.KeyDown
		If e.KeyCode = Keys.Enter Then
			SelectSerialNumber()
		End If
	End Sub

	Private Sub SelectSerialNumber()
		' Leading and trailing spaces are trimmed off. A blank entry still yields an empty Serial.
		m_sSerial = txtSerialNumber.Text.Trim().ToString()
		Me.Hide()
	End Sub
#End Region
#Region "Helper Functions"

	Private Sub fSerial_Load(sender As Object, e As EventArgs) Handles Me.Load
		SetupDisplay()
	End Sub

	Private Sub SetupDisplay()
		Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.NoCommSwapout)
		lblSerialNumber.Text = m_oClientData.LangResource.GetTextC(ResTextClient.PleaseEnterTheSerialNumber)
		butCancel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Cancel)
		butOK.Text = m_oClientData.LangResource.GetTextC(ResTextClient.OK)
	End Sub

#End Region

End Class

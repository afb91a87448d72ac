#Region "Imports statements"

Imports PlusDeviceHandler
Imports PlusResource
Imports PlusClientData
#End Region

''' <summary>
''' Displays options from L250 devices. 
''' </summary>
Public Class fOptionsSimulator

#Region "Member variables"

    ''' <summary>
    ''' The L250 to pull options from.
    ''' </summary>
    Private m_device As FC250

    ''' <summary>
    ''' Reference to the client data so that proper text can be pulled.
    ''' </summary>
    Private ReadOnly m_oClientData As IClientData

#End Region ' Member variables

#Region "Form functionality"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="fOptionsSimulator"/> class.
    ''' </summary>
    Public Sub New(ByVal device As FC250, ByVal oClientData As IClientData)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_device = device
        m_oClientData = oClientData
    End Sub

    ''' <summary>
    ''' Displays help on this form.
    ''' </summary>
    ''' <param name="sender">Object.</param>
    ''' <param name="e">EventArgs.</param>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.L250_Options_Message))
    End Sub

    ''' <summary>
    ''' Loads the options from the L250 device.
    ''' </summary>
    ''' <param name="sender">Object.</param>
    ''' <param name="e">EventArgs.</param>
    Private Sub btnLoadOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadOptions.Click
        ' The options are fetched from the device on every click, not cached, so each load shows
        ' what the device reports at that moment.
        Dim options = m_device.GetOptionsDictionary
        Dim sb As New Text.StringBuilder
        For Each kvp As KeyValuePair(Of String, Object) In options
            ' Each setting becomes one line, with key and value joined by " - ". For example, key
            ' Mode with value 2 gives "Mode - 2". A Nothing value leaves the text after the dash
            ' empty.
            sb.AppendLine(String.Format("{0} - {1}", kvp.Key, kvp.Value))
        Next
        ' The text is replaced in one assignment, so a repeated load shows only the latest read,
        ' and an empty dictionary leaves the box blank.
        txtOutput.Text = sb.ToString
    End Sub

    ''' <summary>
    ''' Clears out the display box.
    ''' </summary>
    ''' <param name="sender">Object.</param>
    ''' <param name="e">EventArgs.</param>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        txtOutput.Clear()
    End Sub

    ''' <summary>
    ''' Sets up the appropriate display text for this form.
    ''' </summary>
    ''' <param name="sender">Object.</param>
    ''' <param name="e">EventArgs.</param>
    Private Sub fOptionsSimulator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetupDisplay()
    End Sub

    ''' <summary>
    ''' Sets up the appropriate display text for this form.
    ''' </summary>
    Private Sub SetupDisplay()
        ' These localized captions replace the designer's fixed English texts "L250 Options" and
        ' "Load Options".
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.L250_Options)
        Me.btnLoadOptions.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Load_Options)
    End Sub

#End Region ' Form Functionality

End Class

''' <summary>
''' Edits the client's details a service found missing: the client as kept offline, each field
''' marked when it is required. Save checks the client again and queues it in the manifest for
''' the back end; Updated tells the caller whether it was saved.
''' </summary>
Public Class fClientEdit

    ''' <summary>
    ''' The client fields the form edits and the text of each label.
    ''' </summary>
    Private Shared ReadOnly k_aFields As KeyValuePair(Of String, PlusResource.ResTextClient)() = {
        New KeyValuePair(Of String, PlusResource.ResTextClient)("FirstName", PlusResource.ResTextClient.ClientFirstName),
        New KeyValuePair(Of String, PlusResource.ResTextClient)("MidName", PlusResource.ResTextClient.ClientMidName),
        New KeyValuePair(Of String, PlusResource.ResTextClient)("LastName", PlusResource.ResTextClient.ClientLastName),
        New KeyValuePair(Of String, PlusResource.ResTextClient)("DOB", PlusResource.ResTextClient.ClientDOB),
        New KeyValuePair(Of String, PlusResource.ResTextClient)("HomeAddr1", PlusResource.ResTextClient.ClientHomeAddress),
        New KeyValuePair(Of String, PlusResource.ResTextClient)("City", PlusResource.ResTextClient.ClientCity),
        New KeyValuePair(Of String, PlusResource.ResTextClient)("State", PlusResource.ResTextClient.ClientHomeState),
        New KeyValuePair(Of String, PlusResource.ResTextClient)("Zip", PlusResource.ResTextClient.ClientHomeZip),
        New KeyValuePair(Of String, PlusResource.ResTextClient)("HomePhone", PlusResource.ResTextClient.ClientHomePhone),
        New KeyValuePair(Of String, PlusResource.ResTextClient)("CellPhone", PlusResource.ResTextClient.ClientCellPhone),
        New KeyValuePair(Of String, PlusResource.ResTextClient)("Email", PlusResource.ResTextClient.ClientEmail),
        New KeyValuePair(Of String, PlusResource.ResTextClient)("DLNum", PlusResource.ResTextClient.ClientDL),
        New KeyValuePair(Of String, PlusResource.ResTextClient)("DLState", PlusResource.ResTextClient.ClientDLState)}

    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private ReadOnly m_iLocationID As PlusDomain.LocationID
    Private ReadOnly m_lClientID As Long
    Private m_oClient As PlusBusi.cClient
    Private m_bUpdated As Boolean = False
    ''' <summary>
    ''' Maps each field key to the TextBox that Load created for it. Save looks up every key in
    ''' k_aFields here, so it depends on Load having finished its loop.
    ''' </summary>
    Private ReadOnly m_oTextBoxes As New Dictionary(Of String, TextBox)

    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As PlusClientData.IClientData, ByVal iLocationID As PlusDomain.LocationID, ByVal lClientID As Long)
        InitializeComponent()
        m_fMainForm = fMainForm
        m_oClientData = oClientData
        m_iLocationID = iLocationID
        m_lClientID = lClientID
    End Sub

    Public ReadOnly Property Updated() As Boolean
        Get
            Return m_bUpdated
        End Get
    End Property

    Private Sub fClientEdit_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            ' The client is read from the copy kept offline for this location. Every later step
            ' assumes it was found.
            m_oClient = m_oClientData.GetClientLocal(m_lClientID, m_iLocationID)
            ' When no offline copy exists, the form warns and closes before any field is built,
            ' and m_oClient stays Nothing.
            If m_oClient Is Nothing Then
                MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientDataMissing), MsgBoxStyle.Exclamation)
                Me.Close()
                Return
            End If
            ' The required-field list is loaded before the loop, because IsRequiredField below
            ' reads from it.
            m_oClient.LoadRequiredServiceClientFields()
            ' For example, the caption for client 42 reads "Smith, Ann (42)".
            Me.Text = m_oClient.LastName & ", " & m_oClient.FirstName & " (" & m_lClientID & ")"
            For Each oField In k_aFields
                Dim sLabel As String = m_oClientData.LangResource.GetTextC(oField.Value)
                ' Each label is added just before its text box, so the table fills in
                ' label-then-box pairs. A required field's label gets a "* " prefix.
                tlpFields.Controls.Add(New Label With {.Text = If(m_oClient.IsRequiredField(oField.Key), "* " & sLabel, sLabel), .AutoSize = True, .Anchor = AnchorStyles.Left})
                ' Each value is read late-bound by its key, so every key in k_aFields must name a
                ' cClient property. A Nothing value is shown as empty text.
                Dim oValue As Object = CallByName(m_oClient, oField.Key, CallType.Get)
                Dim oText As New TextBox With {.Text = If(oValue Is Nothing, "", oValue.ToString()), .Width = 220}
                tlpFields.Controls.Add(oText)
                m_oTextBoxes(oField.Key) = oText
            Next
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the form stays open with whatever rows were
            ' added before the failure.
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub butSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butSave.Click
        Try
            For Each oField In k_aFields
                Dim sText As String = m_oTextBoxes(oField.Key).Text.Trim()
                ' A blank or all-space box is written back as Nothing, which clears that field.
                ' Other text is assigned late-bound, so text that cannot convert to the property's
                ' type throws and lands in the Catch.
                CallByName(m_oClient, oField.Key, CallType.Let, If(sText = "", Nothing, sText))
            Next
            ' Required fields are reloaded so that validation checks the edited values against the
            ' current rules.
            m_oClient.LoadRequiredServiceClientFields()
            Dim oErrors As List(Of PlusCommon.cValidationError) = m_oClient.ValidateClient(New List(Of String))
            ' If any check fails, the errors are listed one per line and the dialog stays open,
            ' and nothing is queued.
            If oErrors.Count > 0 Then
                MsgBox(PlusCommon.cValidationError.ToStringCollection(oErrors, vbCrLf), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientDataMissing))
                Return
            End If
            ' The client is queued in the manifest under the logged-in web user's ID. m_bUpdated
            ' is set only after this call returns without an error.
            m_oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.Client, m_oClient, m_oClientData.LoginDR.WebUserID)
            m_bUpdated = True
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCancel.Click
        ' Cancel always reports the edit as not saved, even after an earlier Save attempt that
        ' failed.
        m_bUpdated = False
        Me.Close()
    End Sub

End Class

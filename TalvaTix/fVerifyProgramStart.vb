' Lets the user confirm or set a client's program start date. The caller must set ClientID and
' ClientLocationID before showing the form, because Load fetches the local client with them and
' then localizes the captions. The picker's check box shows whether a date is present. OK writes a
' changed date back to the client and saves it through the manifest work, while Cancel closes
' without saving.
Imports PlusResource

Public Class fVerifyProgramStart
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData

    Private m_iClientID As Long
    Private m_iClientLocationID As PlusDomain.LocationID
    Private m_oClient As PlusBusi.cClient

    Public Property ClientID() As Long
        Get
            Return m_iClientID
        End Get
        Set(ByVal value As Long)
            m_iClientID = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Integer but stored as the LocationID enum that GetClientLocal takes. The setter
    ''' casts with CType.
    ''' </summary>
    Public Property ClientLocationID() As Integer
        Get
            Return m_iClientLocationID
        End Get
        Set(ByVal value As Integer)
            m_iClientLocationID = CType(value, PlusDomain.LocationID)
        End Set
    End Property

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Try
            SaveClient()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub fVerifyProgramStart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            LoadClient()
            SetupDisplay()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub LoadClient()
        m_oClient = m_oClientData.GetClientLocal(m_iClientID, m_iClientLocationID)

        ' A null start date leaves the picker showing the current time but unchecked, so pressing
        ' OK without checking it saves nothing.
        If Not PlusCommon.cNull.IsNullVal(m_oClient.ProgStartDate) Then
            dtProgramStartDate.Checked = True
            dtProgramStartDate.Value = CDate(m_oClient.ProgStartDate)
        Else
            dtProgramStartDate.Value = Now
            dtProgramStartDate.Checked = False
        End If

    End Sub

    Private Sub SaveClient()
        If dtProgramStartDate.Checked Then
            ' A save happens only when the box is checked and the date differs, so an unchanged
            ' date adds no manifest entry. Unchecking never clears a date that already exists.
            If dtProgramStartDate.Value <> m_oClient.ProgStartDate Then
                m_oClient.ProgStartDate = dtProgramStartDate.Value
                ' The client is queued as a BusiClient manifest item with WebUserID.NotSet as the
                ' user.
                m_oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.BusiClient, m_oClient, PlusDomain.WebUserID.NotSet)
            End If
        End If
        Me.Close()
    End Sub

    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LSACL_fVerifyProgramStartTitle)
        lblProgramStart.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LSACL_fVerifyProgramStartPleaseEnter)
        butCancel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Cancel)
        butOK.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LSACL_fLoadingDemographicsOK)
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As PlusClientData.IClientData)
        InitializeComponent()
        m_fMainForm = fMainForm
        m_oClientData = oClientData

    End Sub
End Class

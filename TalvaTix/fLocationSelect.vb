' Shows a list of job sites in a combo box and reports the user's pick through LocationID. The
' constructor stores the location list and a starting location. On load, the form sets its
' localized captions, binds the list by Name and LocationID, and preselects the starting location
' when it is nonzero. OK stores the selected value and hides the form rather than closing it, so
' the caller can still read LocationID afterward.
Imports PlusCommon
Imports PlusResource

'****************************************************************************************************************
' Form to allow selection of the JobSite if device is not within a Jobsite
'****************************************************************************************************************

Public Class fLocationSelect

#Region " Declarations "

    Private ReadOnly m_fMainForm As fMain

    Private ReadOnly m_oClientData As PlusClientData.IClientData

#End Region

#Region " Private Properties "

    Private m_colLocationList As List(Of Global.PlusDataTransfer.cLocation_ListWebUserDR)

    ''' <summary>
    ''' Zero means no starting location, and LoadLocations then keeps the combo's default selection.
    ''' </summary>
    Private m_iLocationID As Global.PlusDomain.LocationID = 0

#End Region

#Region " Public Methods "

    Public Sub New(ByVal fMainForm As fMain, _
            ByVal oClientData As Global.PlusClientData.IClientData, _
            ByVal colLocationList As List(Of Global.PlusDataTransfer.cLocation_ListWebUserDR), _
            ByVal iLocationID As Global.PlusDomain.LocationID)

        InitializeComponent()

        m_fMainForm = fMainForm

        m_oClientData = oClientData

        m_colLocationList = colLocationList

        m_iLocationID = iLocationID
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Until OK succeeds, this returns the location passed to the constructor.
    ''' </summary>
    Public ReadOnly Property LocationID() As Integer
        Get
            Return Me.m_iLocationID
        End Get
    End Property

#End Region

#Region " Private Methods "

    Private Sub fLocationSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Me.SetupDisplay()

            Me.LoadLocations()

        Catch oEx As Exception
            ' Load errors are only logged, so the form still shows, possibly with an unfilled
            ' list.
            m_oClientData.LogException(oEx, False)
        End Try
    End Sub

    Private Sub LoadLocations()

        BindCombo(Me.cboLocations, Me.m_colLocationList.ToListDupe, "Name", "LocationID", False)

        If Me.m_iLocationID <> 0 Then
            Me.cboLocations.SelectedValue = CInt(Me.m_iLocationID)
        End If

    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Try
            Dim UlrMan As New UnifiedLocalRepository.UnifiedLocalRepositoryManager
            ' If this conversion throws, the error is logged and Hide is skipped, so the form
            ' stays open.
            Me.m_iLocationID = CType(Me.cboLocations.SelectedValue, Global.PlusDomain.LocationID)

            Me.Hide()

        Catch oEx As Exception
            m_oClientData.LogException(oEx, False)
        End Try

    End Sub

#Region " Helper Methods "

    Private Sub SetupDisplay()

        Text = m_oClientData.LangResource.GetTextC(ResTextClient.SelectJobSite)
        lblSelect.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SelectJobSiteReceiving)
        butOK.Text = m_oClientData.LangResource.GetTextC(ResTextClient.OK)

    End Sub

#End Region

#End Region

End Class

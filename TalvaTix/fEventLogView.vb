' Shows one event log as a PDF report inside an embedded web browser, with a combo box to switch
' between summary, full and photo layouts. The caller sets EventLogFile, Mileage and optionally
' DefaultView before the form loads, because the load handler renders a report straight away. Load
' fills the combo, selects the starting layout, only then attaches the selection handler, and
' calls ShowReport. Each later change in the combo calls ShowReport again, which builds the PDF
' through cReportClient and navigates the browser to it.
Imports DryGas_DLL_V2
Imports PlusBusi
Imports PlusClientData
Imports PlusClientHelper
Imports PlusCommon
Imports PlusDomain
Imports PlusResource

Public Class fEventLogView
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    ''' <summary>
    ''' Passed with m_iMileage to whichever report generator ShowReport picks, so both must be set
    ''' before the form is shown.
    ''' </summary>
    Private m_sEventLogFile As String
    Private m_iMileage As Integer

    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As IClientData)
        Me.m_fMainForm = fMainForm
        Me.m_oClientData = oClientData
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' The implicit values SUMMARY=0, FULL=1, PHOTO=2 and NONE=3 are used as the combo item IDs,
    ''' and ShowReport matches them against the combo's selected value. NONE is never offered in the
    ''' combo; it only marks that no default was chosen.
    ''' </summary>
    Public Enum EVENTLOG_REPORT_TYPE
        SUMMARY
        FULL
        PHOTO
        NONE
    End Enum

    Private m_sRelaySerial As String
    Private m_sSerialNumber As String
    Private m_sClientID As String
    Private m_dServiceDate As Date
    Private m_iTotalEvents As Integer
    Private m_sMiddleName As String
    Private m_sFirstName As String
    Private m_sLastName As String

    Public Property RelaySerial As String
        Get
            Return Me.m_sRelaySerial
        End Get
        Set(ByVal value As String)
            Me.m_sRelaySerial = value
        End Set
    End Property

    Public Property SerialNumber As String
        Get
            Return Me.m_sSerialNumber
        End Get
        Set(ByVal value As String)
            Me.m_sSerialNumber = value
        End Set
    End Property

    Public Property ServiceDate As Date
        Get
            Return Me.m_dServiceDate
        End Get
        Set(ByVal value As Date)
            Me.m_dServiceDate = value
        End Set
    End Property

    Public Property TotalEvents As Integer
        Get
            Return Me.m_iTotalEvents
        End Get
        Set(ByVal value As Integer)
            Me.m_iTotalEvents = value
        End Set
    End Property

    Public Property FirstName As String
        Get
            Return Me.m_sFirstName
        End Get
        Set(ByVal value As String)
            Me.m_sFirstName = value
        End Set
    End Property

    Public Property MiddleName As String
        Get
            Return Me.m_sMiddleName
        End Get
        Set(ByVal value As String)
            Me.m_sMiddleName = value
        End Set
    End Property

    Public Property LastName As String
        Get
            Return Me.m_sLastName
        End Get
        Set(ByVal value As String)
            Me.m_sLastName = value
        End Set
    End Property

    Public Property ClientID As String
        Get
            Return Me.m_sClientID
        End Get
        Set(ByVal value As String)
            Me.m_sClientID = value
        End Set
    End Property

    Public Property EventLogFile As String
        Get
            Return Me.m_sEventLogFile
        End Get
        Set(ByVal value As String)
            Me.m_sEventLogFile = value
        End Set
    End Property

    Public Property Mileage As Integer
        Get
            Return Me.m_iMileage
        End Get
        Set(ByVal value As Integer)
            Me.m_iMileage = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as NONE so the load handler can tell that the caller never set DefaultView and fall
    ''' back to SUMMARY.
    ''' </summary>
    Private m_iReportType As EVENTLOG_REPORT_TYPE = EVENTLOG_REPORT_TYPE.NONE
    Public Property DefaultView As EVENTLOG_REPORT_TYPE
        Get
            Return Me.m_iReportType
        End Get
        Set(ByVal value As EVENTLOG_REPORT_TYPE)
            Me.m_iReportType = value
        End Set
    End Property

    ''' <summary>
    ''' Connected with AddHandler in the load handler rather than with Handles, so binding and
    ''' preselecting the combo does not trigger a render.
    ''' </summary>
    Private Sub cboSelReport_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        ShowReport()
    End Sub

    ''' <summary>
    ''' Builds a new cReportClient on every call and asks it for the layout picked in the combo. For
    ''' example, a selected value of 2 matches PHOTO and calls GetEventlogPhotoPDF. A value that
    ''' matches no case leaves sPDF empty.
    ''' </summary>
    Private Sub ShowReport()
        Dim oReportClient As cReportClient = New cReportClient(Me.m_oClientData)
        Dim sPDF As String = ""
        ' CInt turns the bound value back into the integer the enum cases compare against; CInt of
        ' Nothing yields 0, which would match SUMMARY.
        Select Case CInt(cboSelReport.SelectedValue)
            Case EVENTLOG_REPORT_TYPE.SUMMARY
                sPDF = oReportClient.GetEventlogSummaryPDF(m_sEventLogFile, m_iMileage)
            Case EVENTLOG_REPORT_TYPE.FULL
                sPDF = oReportClient.GetEventlogPDF(m_sEventLogFile, m_iMileage)
            Case EVENTLOG_REPORT_TYPE.PHOTO
                sPDF = oReportClient.GetEventlogPhotoPDF(m_sEventLogFile, m_iMileage)
        End Select
        ' An empty or whitespace result skips navigation, so the browser keeps showing whatever it
        ' showed before.
        If Not String.IsNullOrWhiteSpace(sPDF) Then
            WebBrowser1.Navigate(sPDF)
        End If
    End Sub

    Private Sub fEventLogView_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        SetupDisplay()

        'Create the source for the dropdown combo box
        Dim lstEventReports As New List(Of cTupleID)

        'add the items to the list
        lstEventReports.Add(New cTupleID(EVENTLOG_REPORT_TYPE.SUMMARY, m_oClientData.LangResource.GetTextC(ResTextClient.REPORT_TITLE_SUMMARY)))
        lstEventReports.Add(New cTupleID(EVENTLOG_REPORT_TYPE.FULL, m_oClientData.LangResource.GetTextC(ResTextClient.REPORT_TITLE_FULL)))
        lstEventReports.Add(New cTupleID(EVENTLOG_REPORT_TYPE.PHOTO, m_oClientData.LangResource.GetTextC(ResTextClient.REPORT_TITLE_PHOTO)))

        ' Items show their Description and carry their ID as the selected value, which ties each
        ' entry to its enum member.
        Call basGeneral.BindCombo(cboSelReport, lstEventReports.ToListDupe, "Description", "ID", False)

        If Me.m_iReportType = EVENTLOG_REPORT_TYPE.NONE Then
            Me.m_iReportType = EVENTLOG_REPORT_TYPE.SUMMARY
        End If
        ' Selecting by value relies on the IDs bound above being the enum's integer values.
        cboSelReport.SelectedValue = CInt(Me.m_iReportType)
        'Attach the handler after setting the value to prevent an exception when binding the combo box
        AddHandler Me.cboSelReport.SelectedIndexChanged, AddressOf Me.cboSelReport_SelectedIndexChanged

        ' Needed because setting SelectedValue above ran before the handler was attached, so no
        ' report has been shown yet.
        ShowReport()
    End Sub

    ''' <summary>
    ''' Fills the caption and label from the client's language resources.
    ''' </summary>
    Private Sub SetupDisplay()
        Me.Text = Me.m_oClientData.LangResource.GetTextC(ResTextClient.AUTO_LOG_EVENTLOG_HEADER)
        lblSelect.Text = Me.m_oClientData.LangResource.GetTextC(ResTextClient.REPORT_SELECT_REPORT)
    End Sub
End Class

' Holds the values a caller hands the invoice form before showing it and runs the form's load
' sequence. Most properties only read or write a backing field, so callers must set them before
' the form loads for the setup steps to use them. On load, the form applies security, lays out the
' display, builds the invoice, shows the next appointment and binds the drop-downs. When online,
' it then replaces monitoring prices in the detail grid with the client's daily rate from the web
' service. The service in effect at the end of loading is recorded as the original service.
Imports PlusBusi
Imports PlusResource
Imports PlusClientData
Imports PlusDomain
Imports PlusDataTransfer
Imports PlusCommon
Imports PlusBusiCommon

Partial Public Class fInvoice
    Inherits System.Windows.Forms.Form

#Region " DECLARATIONS "

    ' Controls

    ' Control Variables
    Private WithEvents m_oBusi As cInvoice

    ''' <summary>
    ''' WithEvents lets this class handle events from these card payment forms once an instance is
    ''' assigned.
    ''' </summary>
    Private WithEvents m_oCreditCardSwipe As fCreditCardSwipe
    Private WithEvents m_oChargeCardOnFile As fChargeCardOnFile

#End Region

#Region " PROPERTIES "
    Public Property VehicleID() As Long
        Get
            Return m_lVehicleID
        End Get
        Set(ByVal value As Long)
            m_lVehicleID = value
        End Set
    End Property

    Public Property NewVehicleID() As Long
        Get
            Return m_lNewVehicleID
        End Get
        Set(ByVal value As Long)
            m_lNewVehicleID = value
        End Set
    End Property

    Public Property ClientID() As Long
        Get
            Return m_iClientID
        End Get
        Set(ByVal value As Long)
            m_iClientID = value
        End Set
    End Property

    Public Property ClientTypeID() As Integer
        Get
            Return m_iClientTypeID
        End Get
        Set(ByVal value As Integer)
            m_iClientTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this, even to zero, also shows the service drop-down and its label, so they stay
    ''' hidden only when callers never assign an appointment.
    ''' </summary>
    Public Property AppointmentID() As Integer
        Get
            Return m_iAppointmentID
        End Get
        Set(ByVal value As Integer)
            m_iAppointmentID = value
            cbService.Visible = True
            lblService.Visible = True
        End Set
    End Property

    Public Property ServiceID() As ServiceID
        Get
            Return m_iServiceID
        End Get
        Set(ByVal value As ServiceID)
            m_iServiceID = value
        End Set
    End Property

    Public Property SerialNumber() As String
        Get
            Return m_sSerialNumber
        End Get
        Set(ByVal value As String)
            m_sSerialNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only inputs like this one can be set by the caller but not read back from outside the
    ''' form.
    ''' </summary>
    Public WriteOnly Property NextInvoiceNumber() As Integer
        Set(ByVal value As Integer)
            m_iNextInvoiceNumber = value
        End Set
    End Property

    Public WriteOnly Property MissedAppointmentDT() As Date
        Set(ByVal Value As Date)
            m_dtMissedAppointment = Value
        End Set
    End Property

    Public Property Odometer() As Integer
        Get
            Return m_iOdometer
        End Get
        Set(ByVal Value As Integer)
            m_iOdometer = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the form's own business object, not a copy, so changes made through it show up in
    ''' the form.
    ''' </summary>
    Public ReadOnly Property Invoice() As cInvoice
        Get
            Return m_oBusi
        End Get
    End Property

    Public ReadOnly Property SnapshotDR() As cOfflineSnapshotDR
        Get
            Return m_oVehicleSnapshot
        End Get
    End Property

    Public WriteOnly Property ClientLocationID() As Integer
        Set(ByVal value As Integer)
            ' Stored as a LocationID; the caller passes the plain integer value.
            m_iClientLocationID = CType(value, LocationID)
        End Set
    End Property

    Public WriteOnly Property MinServiceDays() As Integer
        Set(ByVal value As Integer)
            m_iMinServiceDays = value
        End Set
    End Property

    Public WriteOnly Property EventLogServiceID() As Integer
        Set(ByVal value As Integer)
            m_iEventLogServiceID = value
        End Set
    End Property

    Public WriteOnly Property Indigent As Boolean
        Set(value As Boolean)
            m_bIndigent = value
        End Set
    End Property

    Public WriteOnly Property ProgEOPEligibleDate As Date
        Set(value As Date)
            m_dtProgEOPEligibleDate = value
        End Set
    End Property

    Public Property DefaultDate As DateTime
        Get
            Return m_dDefaultDate
        End Get
        Set(value As DateTime)
            m_dDefaultDate = value
        End Set
    End Property
    ''' <summary>
    ''' Auto-implemented, so they stay Nothing and False unless the caller sets them.
    ''' </summary>
    Public Property AdditionalPayments As List(Of cPayment)
    Public Property LockServiceType As Boolean

#End Region

#Region " EVENTS "

    Private Sub fInvoice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Raised for the whole load so handlers fired by the setup steps can tell automatic
            ' changes from user edits. It is cleared once the steps below have run or failed.
            m_bAutoLoading = True
            ProcessSecurity()
            SetupDisplay()
            ' The three resource strings are joined with line breaks into one multi-line note.
            lblAdjustmentInfo.Text = m_oClientData.LangResource.GetTextC(ResTextClient.MERLIN_INVOICE_ADJUSTMENT_NOTES_1) & vbNewLine & _
                                     m_oClientData.LangResource.GetTextC(ResTextClient.MERLIN_INVOICE_ADJUSTMENT_NOTES_2) & vbNewLine & _
                                     m_oClientData.LangResource.GetTextC(ResTextClient.MERLIN_INVOICE_ADJUSTMENT_NOTES_3)
            SetupInvoice()
            DisplayNextAppointmentDT()
            BindDropDowns()

            ' Offline, or when no positive rate comes back, the grid keeps the prices it had after
            ' SetupInvoice and the earlier steps.
            If m_oClientData.IsOnline Then
                m_dMonitoringRate = m_oClientData.LSWebService.GetClientDailyRate(m_oClientData.DataWebSession, ClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID)

                If m_dMonitoringRate.HasValue Then
                    If m_dMonitoringRate > 0 Then
                        For Each row As DataGridViewRow In dgvDetail.Rows
                            ' Matches use exact text, so "Daily Monitoring " matches only with its
                            ' trailing space, and rows with other text are left unchanged.
                            If row.Cells(0).Value = "Daily Monitoring FC100" Then row.Cells(2).Value = m_dMonitoringRate
                            If row.Cells(0).Value = "Daily Monitoring " Then row.Cells(2).Value = m_dMonitoringRate
                            If row.Cells(0).Value = "Daily Monitoring L250" Then row.Cells(2).Value = m_dMonitoringRate
                            ' The monthly row is priced as 30 days, so a daily rate of 4.50 gives
                            ' 135.00.
                            If row.Cells(0).Value = "Monthly Monitoring FC100" Then row.Cells(2).Value = m_dMonitoringRate * 30
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            ' The error is logged and not rethrown, so the form still opens with whatever the
            ' completed steps set up.
            m_oClientData.LogException(ex, False)
        Finally
            ' Runs even after a failure. It keeps the service as it stood when loading ended, so
            ' later code can tell whether it was changed.
            m_iOriginalServiceID = m_iServiceID

            m_bAutoLoading = False
        End Try
    End Sub

#End Region

End Class

Imports System.ComponentModel

Imports PlusDomain
Imports PlusDataTransfer
Imports PlusBusi
Imports PlusResource


Partial Public Class fQSInvoice
    Inherits System.Windows.Forms.Form

    Private WithEvents m_oBusi As cInvoice

    Private WithEvents m_oCreditCardSwipe As fCreditCardSwipe
    Private WithEvents m_oChargeCardOnFile As fChargeCardOnFile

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

    Public Property AppointmentID() As Integer
        Get
            Return m_iAppointmentID
        End Get
        Set(ByVal value As Integer)
            ' Setting an appointment always shows the service selector, and nothing here hides it
            ' again.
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

    Public WriteOnly Property NextInvoiceNumber() As Integer
        Set(ByVal value As Integer)
            m_iNextInvoiceNumber = value
        End Set
    End Property

    Public WriteOnly Property MissedAppointmentDT() As Date
        Set(ByVal value As Date)
            m_dtMissedAppointment = value
        End Set
    End Property

    Public Property Odometer() As Integer
        Get
            Return m_iOdometer
        End Get
        Set(ByVal value As Integer)
            m_iOdometer = value
        End Set
    End Property

    Public Property SwapToOdometer() As Integer
        Get
            Return m_iSwapToOdometer
        End Get
        Set(ByVal value As Integer)
            m_iSwapToOdometer = value
        End Set
    End Property

    Public ReadOnly Property Invoice() As cInvoice
        Get
            Return m_oBusi
        End Get
    End Property

    Public WriteOnly Property ClientLocationID() As Integer
        Set(ByVal value As Integer)
            ' The integer is cast straight to LocationID without a range check.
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

    Public WriteOnly Property Indigent() As Boolean
        Set(ByVal value As Boolean)
            m_bIndigent = value
        End Set
    End Property

    Public WriteOnly Property ProgEOPEligibleDate() As Date
        Set(ByVal value As Date)
            m_dtProgEOPEligibleDate = value
        End Set
    End Property

    Public Property DefaultDate() As Date
        Get
            Return m_dDefaultDate
        End Get
        Set(ByVal value As Date)
            m_dDefaultDate = value
        End Set
    End Property

    Public Property AdditionalPayments() As List(Of cPayment)
        Get
            Return _AdditionalPayments
        End Get
        Set(ByVal value As List(Of cPayment))
            _AdditionalPayments = value
        End Set
    End Property

    Public Property LockServiceType() As Boolean
        Get
            Return _LockServiceType
        End Get
        Set(ByVal value As Boolean)
            _LockServiceType = value
        End Set
    End Property

    Private Sub fInvoice_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The flag stays True for the whole load sequence and is cleared only after the last
            ' step below.
            m_bAutoLoading = True
            ProcessSecurity()
            SetupDisplay()
            ' The three adjustment text lines are joined with line breaks into one label.
            lblAdjustmentInfo.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AdjustmentInfoLine1) & vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient.AdjustmentInfoLine2) & vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient.AdjustmentInfoLine3)
            SetupInvoice()
            DisplayNextAppointmentDT()
            BindDropDowns()
            ' When offline, the web rate lookup is skipped entirely and the invoice keeps its
            ' existing prices.
            If m_oClientData.IsOnline() Then
                m_dMonitoringRate = m_oClientData.LSWebService.GetClientDailyRate(m_oClientData.DataWebSession, ClientID, CInt(m_oClientData.GetJurisdictionID()), CInt(m_oClientData.LoginDR.WebUserID))
                If m_dMonitoringRate.HasValue Then
                    ' A missing rate or one of zero or less leaves all line prices as they were.
                    If m_dMonitoringRate > 0 Then
                        ' This runs after the grid is set up, so it acts on rows already in
                        ' dgvDetail; an empty grid is left unchanged.
                        For Each row As System.Windows.Forms.DataGridViewRow In dgvDetail.Rows
                            ' Rows are matched on the exact text in their first cell, and the
                            ' price is written to the third cell. Only these three labels are
                            ' updated; every other row keeps the price it already had.
                            If row.Cells(0).Value = "Daily Monitoring FC100" Then
                                row.Cells(2).Value = m_dMonitoringRate
                            End If
                            If row.Cells(0).Value = "Daily Monitoring L250" Then
                                row.Cells(2).Value = m_dMonitoringRate
                            End If
                            If row.Cells(0).Value = "Monthly Monitoring FC100" Then
                                ' The monthly price is 30 days at the daily rate, so a daily rate
                                ' of 2.50 gives 75.00.
                                row.Cells(2).Value = m_dMonitoringRate * 30
                            End If
                        Next
                    End If
                End If
            End If
            ' This records the service as it stands after loading, so later changes can be
            ' compared against it.
            m_iOriginalServiceID = m_iServiceID
            m_bAutoLoading = False
        Catch ex As Exception
            ' Load errors are logged and not rethrown, so the form still opens with whatever steps
            ' finished.
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

End Class

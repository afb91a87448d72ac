''' <summary>
''' The service invoice (fInvoice) against the back-end stand-in (ServiceFixture). Runs under Xvfb.
''' </summary>
Public Class InvoiceFormTests
    Implements IClassFixture(Of ServiceFixture), IDisposable

    Private ReadOnly m_f As ServiceFixture

    Public Sub New(ByVal f As ServiceFixture)
        m_f = f
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub InvoiceAfterAMissedAppointmentLoadsAtALocationWithNoMissedAppointmentFee()
        Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
        Dim oMain As New TalvaTix.fMain()
        oMain.m_oClientData = oClientData
        Dim rErrors As New List(Of String)
        AddHandler oClientData.ClientDataMessage, Sub(iLevel, sMessage, sDetails) rErrors.Add(sMessage)
        ' As the service console opens it (fServiceR.CreateInvoice) for a vehicle whose appointment three days ago was missed;
        ' the location's fee list has no "Missed Appt Charge".
        Using f As New TalvaTix.fInvoice(oMain, Nothing, oClientData, Nothing)
            f.ClientID = 5002
            f.VehicleID = 500201
            f.ClientLocationID = ServiceFixture.k_Location
            f.SerialNumber = "0250779"
            f.NextInvoiceNumber = 1
            f.AppointmentID = 0
            f.MissedAppointmentDT = Date.Today.AddDays(-3)
            f.Odometer = 48210
            f.ServiceID = PlusDomain.ServiceID.SCHEDULED_CAL
            f.DefaultDate = Date.Now
            f.Show()
            Application.DoEvents()
            Assert.Empty(rErrors)
            ' The service's line is on the invoice, with no missed-appointment fee.
            Assert.Equal({"Scheduled calibration"}, CType(ServiceTests.Find(f, "dgvDetail"), DataGridView).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CType(r.DataBoundItem, PlusDataTransfer.cInvoiceDetail).Description))
        End Using
        oMain.Dispose()
    End Sub

End Class

''' <summary>
''' The appointment dialogs' first free bay and time, and setting the client ID on the handset, against the back-end
''' stand-in, on the forms thread of ServiceTests. Runs under Xvfb.
''' </summary>
Public Class AppointmentTests
    Implements IClassFixture(Of ServiceFixture), IDisposable

    Private ReadOnly m_f As ServiceFixture
    ''' <summary>The forms thread and the closed dialogs' texts.</summary>
    Private ReadOnly m_oService As ServiceTests

    Public Sub New(ByVal f As ServiceFixture)
        m_f = f
        m_oService = New ServiceTests(f)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oService.Dispose()
    End Sub

    ''' <summary>The current time rounded down to the quarter hour, where the dialogs start looking for a free bay.</summary>
    Private Shared Function QuarterHourNow() As Date
        Return New Date((Date.Now.Ticks \ TimeSpan.FromMinutes(15).Ticks) * TimeSpan.FromMinutes(15).Ticks)
    End Function

    ''' <summary>A booking of client 5002 in a bay of the location (bays 1 and 2), stored in the back end.</summary>
    Private Shared Sub Book(ByVal oClientData As PlusClientData.cClientData, ByVal iBayID As Integer, ByVal dtBegin As Date, ByVal dtEnd As Date)
        oClientData.LSWebService.CreateAppointment(oClientData.DataWebSession, 1, New PlusDataTransfer.cAppointmentDR With {
            .ClientID = 5002, .VehicleID = 500201, .BayID = iBayID, .ServiceID = PlusDomain.ServiceID.Monitoring, .BeginDT = dtBegin, .EndDT = dtEnd,
            .AppointmentStatusID = PlusDomain.AppointmentStatusID.Scheduled, .Note = ""}, 101)
    End Sub

    ''' <summary>The appointment the dialog made on Load.</summary>
    Private Shared Function NewAppointment(ByVal f As Form) As PlusBusi.cAppointment
        Return CType(f.GetType().GetField("m_oAppointment", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), PlusBusi.cAppointment)
    End Function

    <Fact>
    Public Sub NewAppointmentIsNotPlacedOverBookingsStillRunning()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As New TalvaTix.fMain()
                oMain.m_oClientData = m_f.LoggedInClient()
                ' Both bays are taken from before the current quarter hour until an hour after it.
                Dim dtEnd As Date = QuarterHourNow().AddHours(1)
                For Each iBayID As Integer In {1, 2}
                    Book(oMain.m_oClientData, iBayID, {QuarterHourNow().AddMinutes(-15), Date.Today}.Max(), dtEnd)
                Next
                oMain.m_oClientData.GetDataLocation(ServiceFixture.k_Location).UpdateSnapshot()
                Using f As New TalvaTix.fAppointment(oMain, oMain.m_oClientData, Nothing, 5002, ServiceFixture.k_Location, PlusDomain.InstallStatusID.Installed)
                    f.Show()
                    Application.DoEvents()
                    Dim oAppt As PlusBusi.cAppointment = NewAppointment(f)
                    Assert.True(CDate(oAppt.BeginDT) >= dtEnd, "Placed in bay " & oAppt.BayID & " at " & CDate(oAppt.BeginDT).ToString("HH:mm"))
                End Using
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub HmuAppointmentIsNotPlacedInABayBookedAtTheCurrentQuarterHour()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As New TalvaTix.fMain()
                oMain.m_oClientData = m_f.LoggedInClient()
                Dim dtBegin As Date = QuarterHourNow()
                Book(oMain.m_oClientData, 1, dtBegin, dtBegin.AddHours(1))
                Using f As New TalvaTix.fHmuAppointment(oMain, oMain.m_oClientData, 5002, ServiceFixture.k_Location, 1)
                    f.Show()
                    Application.DoEvents()
                    Dim oAppt As PlusBusi.cAppointment = NewAppointment(f)
                    Assert.False(oAppt.BayID = 1 AndAlso CDate(oAppt.BeginDT) < dtBegin.AddHours(1), "Placed in bay 1 at " & CDate(oAppt.BeginDT).ToString("HH:mm"))
                End Using
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub ClientIDWithADecimalPointIsNotSetOnTheHandset()
        m_oService.OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                Dim oDevice = CType(PlusDeviceHandler.cDeviceFactory.GetFC250(oClientData, False), PlusDeviceHandler.FC250)
                oDevice.ClientID = 5002
                Using f As New TalvaTix.fSetClientID(oDevice, oClientData, TalvaTix.fSetClientID.eSetType.CLIENT)
                    ' Eleven characters, but not eleven digits.
                    ServiceTests.Find(f, "txtClientID").Text = "1234567890."
                    f.onSaveClick()
                End Using
                Assert.Equal(5002L, oDevice.ClientID)
            End Sub)
    End Sub

End Class

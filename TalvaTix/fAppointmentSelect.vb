' A modal picker lists offline appointment snapshots and reports the chosen appointment, service
' and new-vehicle IDs back to its caller. The caller builds it with the client data, sets
' AppointmentList, and then shows it. Load localises the captions, builds each snapshot's Note as
' its display text, and binds the list. Continue (or a double-click) copies the IDs from the
' selected snapshot and hides the form with OK. Cancel resets them to -1 and hides with Cancel, so
' the caller reads the Selected properties after the dialog returns.
Imports PlusCommon.ExtensionMethods
Imports PlusResource

Public Class fAppointmentSelect

    ''' <summary>
    ''' Set only through AppointmentList. If it is still Nothing at Load, the form hides without
    ''' binding anything. LoadAppointments overwrites Note on these same objects.
    ''' </summary>
    Private m_colAppointment As List(Of PlusDataTransfer.cOfflineAppointmentSnapshotDR) = Nothing

    Public WriteOnly Property AppointmentList() As List(Of PlusDataTransfer.cOfflineAppointmentSnapshotDR)
        Set(ByVal value As List(Of PlusDataTransfer.cOfflineAppointmentSnapshotDR))
            m_colAppointment = value
        End Set
    End Property

    ''' <summary>
    ''' A value of -1 means no appointment was chosen. It changes only when Continue finds a
    ''' selection, and Cancel puts it back to -1.
    ''' </summary>
    Private m_iAppointmentID As Integer = -1

    Public ReadOnly Property SelectedAppointment() As Integer
        Get
            Return m_iAppointmentID
        End Get
    End Property

    Private m_iServiceID As Integer = -1

    Public ReadOnly Property SelectedService() As Integer
        Get
            Return m_iServiceID
        End Get
    End Property

    Private m_lNewVehicleID As Long = -1

    Public ReadOnly Property NewVehicleID() As Long
        Get
            Return m_lNewVehicleID
        End Get
    End Property

    Private ReadOnly m_oClientData As PlusClientData.IClientData


    Public Sub New(ByVal clientData As PlusClientData.IClientData)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.m_oClientData = clientData


    End Sub

    Private Sub butContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butContinue.Click
        If (lstAppointment.SelectedItems.Count > 0) Then
            ' The selected item is one of the snapshots bound as DataSource in LoadAppointments.
            Dim oAppointment As PlusDataTransfer.cOfflineAppointmentSnapshotDR = lstAppointment.SelectedItem
            m_iAppointmentID = oAppointment.AppointmentID
            m_iServiceID = oAppointment.ServiceID
            m_lNewVehicleID = oAppointment.NewVehicleID
            ' Setting DialogResult ends ShowDialog with OK for the caller.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        Else
            ' With nothing selected, the form stays open and the previous IDs are kept.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NoAppointmentSelectedPleaseSelectAn), MsgBoxStyle.OkOnly)
        End If
    End Sub

    Private Sub lstAppointment_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAppointment.DoubleClick
        ' A double-click runs the same selection check and ID copy as the Continue button.
        Me.butContinue_Click(sender, e)
    End Sub

    Private Sub fAppointmentSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.SetupDisplay()

        ' An empty list is still bound and shows an empty box. Only a missing list hides the form.
        If (m_colAppointment IsNot Nothing) Then
            Me.LoadAppointments()
        Else
            Me.Hide()
        End If


    End Sub

    Private Sub LoadAppointments()
        Dim oAppointment As PlusDataTransfer.cOfflineAppointmentSnapshotDR

        ' Any existing Note is replaced. For an appointment on 4 March at 2:30 PM, Australian and
        ' EU modes give "04/03/2024" and the others give "03/04/2024". Then come the localised
        ' "at" text, the culture's short time, " - " and the service description.
        For Each oAppointment In m_colAppointment
            'US1268  *** Note Date Format if dd/MM/yyyy for Australia
            If (m_oClientData.m_oAppConfig.isConfigModeAUSTest() = True OrElse m_oClientData.m_oAppConfig.isConfigModeAUSProd = True OrElse m_oClientData.m_oAppConfig.isConfigModeEUTest = True OrElse m_oClientData.m_oAppConfig.isConfigModeEUProd = True) Then
                oAppointment.Note = oAppointment.BeginDT.ToString("dd/MM/yyyy") & m_oClientData.LangResource.GetTextC(ResTextClient.TimeAt) & oAppointment.BeginDT.ToShortTimeString & " - " & oAppointment.ServiceDesc
            Else
                oAppointment.Note = oAppointment.BeginDT.ToString("MM/dd/yyyy") & m_oClientData.LangResource.GetTextC(ResTextClient.TimeAt) & oAppointment.BeginDT.ToShortTimeString & " - " & oAppointment.ServiceDesc
            End If
        Next

        ' The members are set before DataSource, so the new binding picks up the Note text built
        ' above.
        lstAppointment.DisplayMember = "Note"
        lstAppointment.ValueMember = "Appointment"
        lstAppointment.DataSource = m_colAppointment.ToListDupe
    End Sub

    Private Sub SetupDisplay()

        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SelectAppointment)
        lblHeader.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentDateService)
        lblHelp.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SelectAppointmentToService)
        butContinue.Text = m_oClientData.LangResource.GetTextC(ResTextClient.butContinueText)
        butCancel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CancelButtonText)

    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        ' All three IDs are reset so a cancelled dialog never reports a selection left over from
        ' an earlier Continue.
        m_iAppointmentID = -1
        m_iServiceID = -1
        m_lNewVehicleID = -1
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
End Class

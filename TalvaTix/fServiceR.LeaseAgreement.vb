' Handles several fServiceR menu and toolbar actions for the connected interlock, and makes
' service-related checks. Device actions run only when m_oInterlock is an FC250 with a connected
' handset; the vehicle-ID action also needs a security token, and each action opens a modal
' dialog. The other members read m_oClientData for online state, jurisdiction and web-service
' access. They map service ids to payment ids, refresh static and location data, and check camera
' requirements and serviceable unit types. Device message-box events show an fRetry dialog, either
' on the raising thread or on a new one.
Imports TalvaTix.UserControls.LSAgreementTypeControl
Imports ComponentGo.Calendars.NetCal
Imports ComponentGo.Style
Imports SELTEZA
Imports Newtonsoft.Json
Imports System.Web
Imports System.Data.SqlClient
Imports System.Threading
Imports TalvaTix.UserControls
Imports PlusBusiCommon
Imports PlusClientData
Imports PlusClientHelper
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDeviceHandler.Device
Imports PlusDomain
Imports PlusResource
Imports PlusWebCommon
Imports MelmeVan.ReportManager
Imports TalvaTix.frmServiceLocation
Imports TalvaTix.InputControlTextBoxWithNumberHandler
Imports SharedBusi
Imports SharedBusi.COServicingCompliance

Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form

    Public Delegate Sub SafeCallDelegate(ByVal retry As fRetry)

    Private Sub SetVehicleIDInDeviceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles SetVehicleIDInDeviceToolStripMenuItem.Click
        ' The token check comes before the device checks, so a user without the token sees the
        ' message whatever the interlock state is.
        If Not m_oClientData.HasToken(SecTokID.tok_630_SetDeviceVehicleID) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.cst3479))
        Else
            ' Any interlock type other than FC250 falls through silently, with no dialog and no
            ' message.
            If TypeOf m_oInterlock Is FC250 Then

				If m_oInterlock.HandsetConnected Then
                    ' The dialog gets the interlock and client data and is told to set the vehicle
                    ' id. ShowDialog blocks until the user closes it.
                    Dim frm As New fSetClientID(m_oInterlock, m_oClientData, fSetClientID.eSetType.VEHICLE)
                    frm.ShowDialog()
                Else
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.cst2695))
                End If

            End If
        End If
    End Sub

    Private Sub ViewFlexFieldToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ViewFlexFieldToolStripMenuItem.Click
        If TypeOf m_oInterlock Is FC250 Then

			If m_oInterlock.HandsetConnected Then

                ' Each flex-field name/value pair is copied as a KeyValuePair into a
                ' BindingSource. The grid in fFlexFieldView then shows one row per pair.
                Dim DictionaryFlexFields = m_oInterlock.ViewFlexField()

                Dim dgv_source As New BindingSource()
                For Each kvp As KeyValuePair(Of String, Object) In DictionaryFlexFields

                    dgv_source.Add(kvp)
                Next

                Dim frm As New fFlexFieldView(m_fMainForm) With {.dgvFlexFieldSource = dgv_source, .MinimizeBox = False, .MaximizeBox = False}

                frm.ShowDialog()
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.cst2695))
            End If

        End If


    End Sub

    ''' <summary>
    ''' Returns True only when the client is offline and the current jurisdiction is in the list
    ''' below. When online, it returns False for every jurisdiction.
    ''' </summary>
    Private Function CheckForLeaseAgreementDisplay()
        Dim bDisplayLeaseAgreement As Boolean = False
        Dim Jurs As New List(Of JurisdictionID)
        Jurs.Add(JurisdictionID.AL)
        Jurs.Add(JurisdictionID.AK)
        Jurs.Add(JurisdictionID.AZ)
        Jurs.Add(JurisdictionID.AR)
        Jurs.Add(JurisdictionID.CA)
        Jurs.Add(JurisdictionID.CO)
        Jurs.Add(JurisdictionID.DE)
        Jurs.Add(JurisdictionID.DC)
        Jurs.Add(JurisdictionID.FL)
        Jurs.Add(JurisdictionID.GA)
        Jurs.Add(JurisdictionID.HI)
        Jurs.Add(JurisdictionID.ID)
        Jurs.Add(JurisdictionID.IL)
        Jurs.Add(JurisdictionID.IN)
        Jurs.Add(JurisdictionID.IA)
        Jurs.Add(JurisdictionID.KY)
        Jurs.Add(JurisdictionID.ME)
        Jurs.Add(JurisdictionID.MD)
        Jurs.Add(JurisdictionID.MI)
        Jurs.Add(JurisdictionID.MN)
        Jurs.Add(JurisdictionID.MS)
        Jurs.Add(JurisdictionID.MO)
        Jurs.Add(JurisdictionID.MT)
        Jurs.Add(JurisdictionID.NV)
        Jurs.Add(JurisdictionID.NJ)
        Jurs.Add(JurisdictionID.NY)
        Jurs.Add(JurisdictionID.NC)
        Jurs.Add(JurisdictionID.ND)
        Jurs.Add(JurisdictionID.OH)
        Jurs.Add(JurisdictionID.OK)
        Jurs.Add(JurisdictionID.PA)
        Jurs.Add(JurisdictionID.RI)
        Jurs.Add(JurisdictionID.SC)
        Jurs.Add(JurisdictionID.SD)
        Jurs.Add(JurisdictionID.TN)
        Jurs.Add(JurisdictionID.TX)
        Jurs.Add(JurisdictionID.UT)
        Jurs.Add(JurisdictionID.WY)
        ' Some jurisdictions, such as IA, AK and UT, are added twice. Contains only tests
        ' membership, so the repeated entries do not change the result.
        Jurs.Add(JurisdictionID.IA)
        Jurs.Add(JurisdictionID.NE)
        Jurs.Add(JurisdictionID.AK)
        Jurs.Add(JurisdictionID.UT)
        Jurs.Add(JurisdictionID.CT)
        Jurs.Add(JurisdictionID.LITN)
        Jurs.Add(JurisdictionID.IICA)
        Jurs.Add(JurisdictionID.TMMI)
        Jurs.Add(JurisdictionID.ACPA)
        Jurs.Add(JurisdictionID.AMAK)
        Jurs.Add(JurisdictionID.OHMA)
        Jurs.Add(JurisdictionID.TEST2)
        If (Not m_oClientData.IsOnline AndAlso Jurs.Contains(m_oClientData.GetJurisdictionID)) Then
            bDisplayLeaseAgreement = True
        End If
        Return bDisplayLeaseAgreement
    End Function

    ''' <summary>
    ''' Transform service id to service payment id
    ''' </summary>
    ''' <param name="iServiceID">service id to transform from</param>
    ''' <returns>service payment id</returns>
    Private Function ServiceIDToServicePaymentID(ByVal iServiceID As Integer) As Integer

        ' Installation, module testing, tamper, allowance and lease each map to their own payment
        ' id. CalService, Monitoring, VehicleLogServices and ValidationData all share
        ' BillingPayment. Any other id matches no Case, so the function returns 0, the Integer
        ' default.
        Select Case iServiceID
            Case ServiceID.Installation
                Return ServicePaymentID.InstallationBillingCash

            Case ServiceID.CalService
                Return ServicePaymentID.BillingPayment

            Case ServiceID.Monitoring
                Return ServicePaymentID.BillingPayment

            Case ServiceID.VehicleLogServices
                Return ServicePaymentID.BillingPayment

            Case ServiceID.ValidationData
                Return ServicePaymentID.BillingPayment

            Case ServiceID.ModuleTesting
                Return ServicePaymentID.ModuleTestBilling

            Case ServiceID.TamperService
                Return ServicePaymentID.TamperServiceCash

            Case ServiceID.Allowance
                Return ServicePaymentID.AllowanceBilling

            Case ServiceID.LeaseServices
                Return ServicePaymentID.LeaseBillingPayment
        End Select

    End Function


    Private Sub tButUpdateData_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles tButUpdateData.Click

        ' If the client is not online, nothing is refreshed and only the wait cursor is toggled.
        Me.UseWaitCursor = True
        If m_oClientData.IsOnline Then
            If m_oClientData.OnlineCheck Then
                ' Static data is refreshed first, then the location snapshot for the configured
                ' location.
                m_oClientData.GetDataStatic.UpdateStaticDataRowCheck(m_oClientData.SettingsGeneral.LocationID)
                m_oClientData.GetDataLocation(m_oClientData.SettingsGeneral.LocationID, JurisdictionID.NONE).UpdateSnapshot()
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.cst3732)) 'Data updated from server."
            Else
                ' A failed online check switches the client to offline state, so later IsOnline
                ' checks see it as offline.
                m_oClientData.SetOnlineStateOff()
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.cst3733)) 'Offline: No server connection.
            End If
        End If
        Me.UseWaitCursor = False
    End Sub

    Public Sub PopupForEvents(ByVal sender As Object, ByVal e As Device.MessageBoxArgs) Handles m_oInterlock.ShowMessageBox
        ' With ForceOnTop, the dialog runs on the thread that raised the event and blocks that
        ' thread until it closes. Otherwise a new thread shows the dialog modally, and the raising
        ' code keeps running.
        If e.ForceOnTop Then
            ShowFRetry()
        Else
            Dim t As New System.Threading.Thread(AddressOf ShowFRetry)
            t.Start()
        End If

    End Sub


    Private Sub ShowFRetry()
        Dim theForm As New fRetry()
        theForm.ShowDialog()

    End Sub


    Private Function IsCameraAttached() As Boolean
        ' A camera counts as required if the jurisdiction requires one or the client fee group is
        ' TAS, VIR or BUS. For example, a TAS client in a jurisdiction that requires no camera
        ' gets True here, unless the serial matches one of the two fixed values below.
        Dim bCameraRequired As Boolean = (m_oClientData.GetJurDO.CameraRequired OrElse m_iClientFeeGroupTypeID = FeeGroupTypeID.TAS OrElse m_iClientFeeGroupTypeID = FeeGroupTypeID.VIR OrElse m_iClientFeeGroupTypeID = FeeGroupTypeID.BUS)
        ' Either of these two serial numbers forces False, whatever the requirement is.
        If m_oInterlock.CameraSerialNumber = "00000-1" OrElse m_oInterlock.CameraSerialNumber = "0000000" Then
            Return False
        Else
            Return bCameraRequired
        End If
    End Function

    ''' <summary>
    ''' Always returns False.
    ''' </summary>
    Public Function BadCameraDetected() As Boolean
        Return False
    End Function

    Public Function CameraTypeCheck(ByVal sSerialNumber As String) As Boolean
        ' Makes two web-service calls on each invocation. The jurisdiction's unit-type list is
        ' deserialized from JSON into m_oServiceableDeviceTypes, which replaces any earlier list.
        m_oServiceableDeviceTypes = JsonConvert.DeserializeObject(Of List(Of cUnit_RegionUnitTypeBrandServiceXrefDR))(m_oClientData.LSWebService.GetUnitTypesForJurisdiction(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID))
        Dim deviceTypeID As Integer = m_oClientData.LSWebService.IID_GetUnitType(sSerialNumber, m_oClientData.GetJurisdictionID)

        ' Returns True at the first entry whose UnitTypeID equals the serial's device type. It
        ' returns False when no entry matches or the list is empty.
        For Each oDeviceTupleItem As cUnit_RegionUnitTypeBrandServiceXrefDR In m_oServiceableDeviceTypes
            If oDeviceTupleItem.UnitTypeID = deviceTypeID Then
                Return True
            End If
        Next

        Return False
    End Function

End Class

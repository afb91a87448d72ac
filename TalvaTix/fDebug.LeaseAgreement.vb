' Debug-form logic that decides whether a lease agreement applies to an offline client in certain
' jurisdictions, maps service IDs to payment IDs, and handles the debug toolbar and buttons. The
' disconnect and exit handlers both call Disconnect(True) and then blank the device fields, and a
' Finally block turns the hourglass off even if a step throws. The cell-app handlers disable every
' button, cast the shared m_oInterlock to FC250 to read status or start a PAM options transfer,
' report through DeviceStatusMessage, and then enable the buttons again. All handlers share
' m_oClientData and m_oInterlock.
Partial Public Class fDebug
    Inherits System.Windows.Forms.Form

#Region " Declarations "

#End Region

#Region " Private "

#Region " Lease Agreement "

    ''' <summary>
    ''' Returns True only when the client is offline and its jurisdiction is in the list below;
    ''' every other case returns False.
    ''' </summary>
    Private Function CheckForLeaseAgreementDisplay()

        Dim bResult As Boolean = False

        ' The jurisdiction list is rebuilt on every call and is used only for a Contains check, so
        ' adding or removing an entry changes which offline jurisdictions get the lease agreement.
        Dim oOfflineJuris As List(Of PlusDomain.JurisdictionID) = New List(Of PlusDomain.JurisdictionID)
        With oOfflineJuris
            .Add(PlusDomain.JurisdictionID.iWCPP)
            .Add(PlusDomain.JurisdictionID.iMNPP)
            .Add(PlusDomain.JurisdictionID.iKYPP)
            .Add(PlusDomain.JurisdictionID.iKSPP)
            .Add(PlusDomain.JurisdictionID.iORPP)
            .Add(PlusDomain.JurisdictionID.iNCPP)
            .Add(PlusDomain.JurisdictionID.iCTPP)
            .Add(PlusDomain.JurisdictionID.iNDPP)
            .Add(PlusDomain.JurisdictionID.iPLUSPP)
            .Add(PlusDomain.JurisdictionID.iILPP)
            .Add(PlusDomain.JurisdictionID.iTNPP)
            .Add(PlusDomain.JurisdictionID.iCAPP)
            .Add(PlusDomain.JurisdictionID.iMOPP)
            .Add(PlusDomain.JurisdictionID.iVAPP)
            .Add(PlusDomain.JurisdictionID.iPNCPP)
            .Add(PlusDomain.JurisdictionID.iMICHPP)
            .Add(PlusDomain.JurisdictionID.iNYPP)
            .Add(PlusDomain.JurisdictionID.iNSPP)
            .Add(PlusDomain.JurisdictionID.iFLPP)
            .Add(PlusDomain.JurisdictionID.iRI)
            .Add(PlusDomain.JurisdictionID.iNJPP)
            .Add(PlusDomain.JurisdictionID.iMNMP)
            .Add(PlusDomain.JurisdictionID.iLnD)
            .Add(PlusDomain.JurisdictionID.iUsSoc)
            .Add(PlusDomain.JurisdictionID.iSFWM)
            .Add(PlusDomain.JurisdictionID.iCTMA)
            .Add(PlusDomain.JurisdictionID.iMDPP)
            .Add(PlusDomain.JurisdictionID.ioMNMP)
            .Add(PlusDomain.JurisdictionID.ioILPP)
            .Add(PlusDomain.JurisdictionID.iWYPP)
            .Add(PlusDomain.JurisdictionID.iTXPP)
            .Add(PlusDomain.JurisdictionID.iDCPP)
            .Add(PlusDomain.JurisdictionID.iGHS)
            .Add(PlusDomain.JurisdictionID.ioNCPP)
            .Add(PlusDomain.JurisdictionID.iOKPP)
            .Add(PlusDomain.JurisdictionID.iMEPP)
            .Add(PlusDomain.JurisdictionID.iIAPP)
            .Add(PlusDomain.JurisdictionID.ioSCPP)
            .Add(PlusDomain.JurisdictionID.ioFLPP)
            .Add(PlusDomain.JurisdictionID.ioVAPP)
            .Add(PlusDomain.JurisdictionID.ioSDPP)
            .Add(PlusDomain.JurisdictionID.ioGHS)
            .Add(PlusDomain.JurisdictionID.ioILS)
            .Add(PlusDomain.JurisdictionID.ioINPP)
            .Add(PlusDomain.JurisdictionID.iOH)
            .Add(PlusDomain.JurisdictionID.iGANPP)
            .Add(PlusDomain.JurisdictionID.ioGANPP)
            .Add(PlusDomain.JurisdictionID.iVAZEN)
            .Add(PlusDomain.JurisdictionID.iAZPP)
            .Add(PlusDomain.JurisdictionID.iNVPP)
        End With

        ' The Then branch is left empty on purpose, so bResult stays False when the client is
        ' online or its jurisdiction is not listed. For example, offline with iTXPP gives True,
        ' online with iTXPP gives False, and offline with a jurisdiction that is not in the list
        ' gives False.
        If m_oClientData.IsOnline _
        OrElse Not oOfflineJuris.Contains(m_oClientData.GetJurisdictionID) Then
        Else
            'otherwise they are offline and are an offline sate
            bResult = True
        End If

        Return bResult

    End Function

#End Region

    ''' <summary>
    ''' Translates a service ID into a payment ID. Several services share one payment ID, so 3, 4,
    ''' 18 and 105 all give 1. An ID with no Case, such as 7, falls through with no Return, so the
    ''' function gives the Integer default of 0.
    ''' </summary>
    Private Function ServiceIDToServicePaymentID(ByVal iServiceID As Integer) As Integer

        Select Case iServiceID
            Case 1 : Return 3 'max 250
            Case 3 : Return 1 'max 200
            Case 4 : Return 1 'max 200
            Case 18 : Return 1 'max 200
            Case 105 : Return 1 'max 200
            Case 28 : Return 9 ' 4-5 digit code
            Case 8 : Return 4 ' FULL RECALL
            Case 20 : Return 8 ' mask pc cable
            Case 52 : Return 2 ' flush
        End Select

    End Function

#End Region

#Region " Events "

    Private Sub butDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDisconnect.Click

        Try
            ' Runs the shared begin-of-click step before disconnecting, so it pairs with the
            ' hourglass being turned off in Finally.
            ButtonClickBegin()

            ' Passes True to Disconnect, and the device fields are blanked only after the
            ' disconnect returns without an exception.
            Disconnect(True)

            ClearAllDeviceFields()

        Catch oEx As Exception
            ' Logs with False as the second argument and does not rethrow, so a failed disconnect
            ' leaves the fields as they were and the form stays open.
            m_oClientData.LogException(oEx, False)
        Finally
            ' Runs whether or not an exception occurred, so the hourglass cannot stay on after a
            ' failure.
            Showhourglass(Me, False)
        End Try

    End Sub

    ''' <summary>
    ''' Resets every device text box to empty and clears both check boxes, so the form shows no
    ''' stale device state after a disconnect.
    ''' </summary>
    Private Sub ClearAllDeviceFields()
        txtCameraFW.Text = ""
        txtCellAppVersion.Text = ""
        txtClientID.Text = ""
        txtHSFW.Text = ""
        txtLastCalibration.Text = ""
        txtNSD.Text = ""
        txtRelayFW.Text = ""
        txtSerials.Text = ""
        txtDeviceMessage.Text = ""
        chkConnected.Checked = False
        chkForcedRecall.Checked = False
    End Sub

    ''' <summary>
    ''' Does the same steps as the disconnect handler, and any change to one should likely be made
    ''' to the other as well.
    ''' </summary>
    Private Sub butExitDebug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butExitDebug.Click

        Try

            ButtonClickBegin()

            Disconnect(True)

            ClearAllDeviceFields()

        Catch oEx As Exception
            m_oClientData.LogException(oEx, False)
        Finally
            Showhourglass(Me, False)
        End Try

    End Sub

    Private Sub tbutDisplayInformation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDisplayInformation.Click

        ' Buttons are disabled while the status lines are written and are enabled again at the
        ' end.
        DisableAllButtons()

        ' CellAppConnected is read through the shared interface, but each value below is read
        ' through a cast to FC250.
        If m_oInterlock.CellAppConnected Then

            ' Each line puts a localized label in front of the value and passes False to
            ' DeviceStatusMessage, so the five status lines come out in this order.
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.OBJ809CONNECTED) & CType(m_oInterlock, PlusDeviceHandler.FC250).CellAppConnected.ToString, False)
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.OBJ810VERSION) & CType(m_oInterlock, PlusDeviceHandler.FC250).CellAppVersion.ToString, False)
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.OBJ811DATETIME) & CType(m_oInterlock, PlusDeviceHandler.FC250).CellAppDateTime.ToString, False)
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.OBJ812ISCELLCHARGING) & CType(m_oInterlock, PlusDeviceHandler.FC250).CellCharging.ToString, False)
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.OBJ813BATTERYPOWER) & CType(m_oInterlock, PlusDeviceHandler.FC250).CellBatteryLevel.ToString, False)

        Else

            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.OBJ814CONNECTCELLAPPFIRST), False)

        End If

        EnableAllButtons()

    End Sub

    Private Sub tbutPAMOptionsTransfer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutPAMOptionsTransfer.Click

        DisableAllButtons()

        If m_oInterlock.CellAppConnected Then

            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.OBJ815CHECKINGOPTIONS), False)
            ' Starts the PAM V2 options transfer only while the cell app is connected, and the
            ' buttons are enabled again right after this call returns.
            CType(m_oInterlock, PlusDeviceHandler.FC250).StartPamV2OptionsTransfer()
        Else

            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.OBJ817CANTCHECKFORPAMS), False)

        End If

        EnableAllButtons()

    End Sub

#End Region

End Class

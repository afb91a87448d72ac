' Adds up a client's positive payments from the last three days for the invoice form, using
' payment history fetched through the client data web service. Both an empty result and a failure
' come back as zero.
Imports System.ServiceModel
Imports System.Windows.Forms
Imports PlusBusi
Imports PlusBusiCommon
Imports PlusClientData
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDomain
Imports PlusResource
Imports SerDeviceComm
Imports SharedBusi
Imports TaldeTo

Partial Public Class fHmuInvoice
    Inherits System.Windows.Forms.Form

#Region " Members "

#End Region

#Region " Events "

    Public Delegate Sub CreditCardPaymentApproved_Handler_Callback(ByVal sender As Object, ByVal sReferenceNumber As String, ByVal oReturn As cTaldeToReturn)
    Public Delegate Sub DebugPrintEventHandler(ByVal msg As String)
    Public Delegate Sub InvoiceCompleteEventHandler(ByVal frmInvoice As fHmuInvoice)

#End Region
    ''' <summary>
    ''' trans rec &lt; 3 days 
    ''' </summary>
    Private Function GetHistoricalPaymentTotalLast3Days() As Decimal
        Try

            ' With no business object the method returns zero without calling the web service.
            If Me.m_oBusi Is Nothing Then Return New Decimal()
            ' The cutoff is taken from the local clock, and the returned records are filtered
            ' against it again below.
            Dim dCutOff As Date = Date.Now.AddDays(-3)

            Dim liCurPmtTrans As List(Of cInvoiceHistDR) = _
                cObject.FromSerialList(Of cInvoiceHistDR) _
                (m_oClientData.LSWebService.GetClientPaymentHistoryLast3Days(
                    (m_oClientData.DataWebSession),
                    m_iClientID,
                    CInt(m_oClientData.GetJurisdictionID)))
            ' A null or empty history gives zero.
            If liCurPmtTrans Is Nothing OrElse liCurPmtTrans.Count = 0 Then Return New Decimal()
            Dim dPmtTot As Decimal = New Decimal()
            For Each ih As cInvoiceHistDR In liCurPmtTrans
                ' Only records at or after the cutoff with a positive amount count, so zero or
                ' negative amounts are skipped.
                If ih.TransDT >= dCutOff AndAlso ih.PmtAmt > 0 Then
                    dPmtTot += ih.PmtAmt
                End If
            Next
            ' Rounding is away from zero, so 10.005 plus 5.00 gives 15.005, which rounds to 15.01
            ' rather than 15.00.
            Return Math.Round(dPmtTot, 2, MidpointRounding.AwayFromZero)
        Catch ex As Exception
            ' The exception is logged and zero is returned, so callers cannot tell a failed lookup
            ' from no payments.
            m_oClientData.LogException(ex, False)
            Return New Decimal()
        End Try
    End Function

End Class

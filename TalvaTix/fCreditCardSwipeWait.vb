Option Strict On
Option Explicit On

Imports TaldeTo
Imports System.ComponentModel


Public Class fCreditCardSwipeWait

    Private m_iCounter As Integer = 0

'---------------------------------------------
'CONSTRUCTOR
    Public Sub New(ByRef reply As Transact.ProcessTransactionReply, ByVal transact As Transact, _
                    ByVal request As Transact.ProcessTransactionRequest)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_oReply = reply
        m_oTransact = transact
        m_oRequest = request
    End Sub

'----------------------------------------------
'DECLARATIONS
#Region "Event Declarations for TaldeToProcess BackgroundWorker"
  'Delegate that calls the Handler function (Handle_TaldeToResponseReceived) and return void (for ASYNC)
  Private Delegate Sub TaldeToResponseReceivedEventHandler(ByVal sender As Object)

  'Delegate that calls Handle_TaldeToResponseReceived(ByVal sender As Object) and returns void (for UI) 
  Public Delegate Sub TaldeToResponseReceived_Handler_Callback(ByVal sender As Object)

  'Event handler to send to the child form
  Public Event TaldeToResponse(ByVal sender As Object, ByVal oResponse As Transact.ProcessTransactionReply)

  'Event Received by the form
  Private Event TaldeToResponseReceived As TaldeToResponseReceivedEventHandler

#End Region

#Region "INIT DLL"
  Private m_oReply As Transact.ProcessTransactionReply 'Response on TaldeToProcessCompleted

  'Responses
  Public Property Reply() As Transact.ProcessTransactionReply
    Get
      Return Me.m_oReply
    End Get
    Set(ByVal Value As Transact.ProcessTransactionReply)
      Me.m_oReply = Value
    End Set
  End Property

#End Region

#Region "START"
  Private m_oTransact As Transact
  Private m_oRequest As Transact.ProcessTransactionRequest
#End Region

#Region "TaldeToProcess"
#Region "DOWORK"

  ''' <summary>
  ''' Sends the transaction request to TaldeTo and stores the reply.
  ''' This is the long running event on backgroundW
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub TaldeToProcess_DoWork(ByVal sender As Object, ByVal _
        e As System.ComponentModel.DoWorkEventArgs) Handles TaldeToProcess.DoWork

    ' Runs on the worker thread, so this call must not touch controls. The reply replaces the one
    ' passed to the constructor and is read back through Reply.
    Me.m_oReply = Me.m_oTransact.ProcessTransaction(Me.m_oRequest, 110)
    ' Raised before TaldeToResponse. Its handler uses Invoke, which waits, so the form is closed
    ' before the caller is told.
    RaiseEvent TaldeToResponseReceived(Me)
    ' Subscribers run on the worker thread and must marshal to the UI themselves before touching
    ' controls.
    RaiseEvent TaldeToResponse(Me, Me.m_oReply)
  End Sub

#End Region

#Region "LOAD"
  Private Sub fCreditCardSwipeWait_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    'Start the TaldeTo transaction in the background
    Me.TaldeToProcess.RunWorkerAsync()

  End Sub
#End Region

#Region "TaldeToResponse"
    Private Sub Handle_TaldeToResponseReceived(ByVal sender As Object) Handles Me.TaldeToResponseReceived
        If Me.InvokeRequired Then
            Dim d As New TaldeToResponseReceived_Handler_Callback(AddressOf Handle_TaldeToResponseReceived)
            ' Re-enters this method on the UI thread, where InvokeRequired is False, so it reaches
            ' Close.
            Me.Invoke(d, New Object() {sender})
        Else
            ' Close, not Hide: under Mono a dialog ended by Hide leaves its owner disabled.
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' A transaction that threw raised neither event: the form closes with no reply, which the
    ''' caller reports as no answer from the gateway.
    ''' </summary>
    Private Sub TaldeToProcess_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles TaldeToProcess.RunWorkerCompleted
        If e.Error IsNot Nothing Then Me.Close()
    End Sub
#End Region
 
#End Region
End Class

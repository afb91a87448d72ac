' Displays in the form's grid whatever BindingSource the caller places in dgvOptions, binding it
' once when the form loads.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports Microsoft.VisualBasic

Public Class fDataGridView
  ''' <summary>
  ''' Set this before the form is shown, because Load reads it only once and a later reassignment
  ''' does not reach the grid.
  ''' </summary>
  Public dgvOptions As BindingSource


  Public Sub New(ByVal fMainForm As fMain)

    ' This call is required by the designer.
    InitializeComponent()

  End Sub

  Private Sub fDataGridView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    dgvDisplay.DataSource = dgvOptions
  End Sub
End Class

''' <summary>
''' Shows a PDF file (the compliance letters of a service) in a browser control.
''' </summary>
Public Class fPDFViewer

    Private ReadOnly m_sPath As String
    Private ReadOnly m_bDeleteOnClose As Boolean

    ''' <param name="bDeleteOnClose">True deletes the file when the viewer closes.</param>
    Public Sub New(ByVal sPath As String, ByVal bDeleteOnClose As Boolean)
        InitializeComponent()
        m_sPath = sPath
        m_bDeleteOnClose = bDeleteOnClose
    End Sub

    Private Sub fPDFViewer_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        wbPDF.Navigate(New Uri(IO.Path.GetFullPath(m_sPath)))
    End Sub

    Private Sub fPDFViewer_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If m_bDeleteOnClose AndAlso IO.File.Exists(m_sPath) Then IO.File.Delete(m_sPath)
    End Sub

End Class

''' <summary>
''' Shows how far cUpdater is with fetching an update; fMain shows it when the fetch starts and
''' hides it when the last file is in.
''' </summary>
Public Class fUpdaterProgress

    Private ReadOnly m_oClientData As PlusClientData.IClientData

    Public Sub New(ByVal oClientData As PlusClientData.IClientData)
        InitializeComponent()
        m_oClientData = oClientData
    End Sub

    Public Sub SetProgressEvent(ByVal nSizeCurrent As Long, ByVal nSizeTotal As Long)
        pbUpdate.Maximum = CInt(Math.Max(nSizeTotal, 1))
        pbUpdate.Value = CInt(Math.Min(Math.Max(nSizeCurrent, 0), pbUpdate.Maximum))
        lblProgress.Text = nSizeCurrent.ToString() & " / " & nSizeTotal.ToString()
        Application.DoEvents()
    End Sub

End Class

''' <summary>
''' Keeps the program up to date from the update server. The server's description file (at
''' UpdateURL[/config mode folder]/LSA_Shell.xml) names the version on offer and its files:
''' &lt;LSA_Shell&gt;&lt;Version&gt;1.2.0.0&lt;/Version&gt;&lt;Files&gt;&lt;File&gt;TalvaTix.exe&lt;/File&gt;&lt;/Files&gt;&lt;/LSA_Shell&gt;.
''' When that version is newer than the running one, each file is fetched from the same folder
''' and put in the program's folder; the file it replaces is renamed to *.e2e, which fMain
''' deletes at the next start. The new version runs from the next start.
''' </summary>
Public Class cUpdater

    Public Event FailedEvent(ByVal ex As Exception)
    ''' <summary>
    ''' Raised on the thread that called updateApp: (0, total) before the first file is fetched,
    ''' then once per file fetched, counted in files.
    ''' </summary>
    Public Event ProgressEvent(ByVal nSizeCurrent As Long, ByVal nSizeTotal As Long)

    Public m_oVersionRunning As Version = Reflection.Assembly.GetExecutingAssembly().GetName().Version

    Private ReadOnly m_sFolderURL As String
    ''' <summary>
    ''' The files of the update being fetched; 0 while none is.
    ''' </summary>
    Private m_lTotal As Long
    Private ReadOnly m_sXmlName As String
    Private WithEvents m_oWorker As New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}

    Public Sub New(ByVal sUpdateURL As String, ByVal sConfigModeFolder As String, ByVal sXmlName As String)
        m_sFolderURL = If(sUpdateURL, "").TrimEnd("/"c)
        If m_sFolderURL <> "" AndAlso Not String.IsNullOrEmpty(sConfigModeFolder) Then m_sFolderURL &= "/" & sConfigModeFolder
        m_sXmlName = sXmlName
    End Sub

    ''' <summary>
    ''' Starts a check (and update) in the background. False when no update server is set, so
    ''' the caller drops the updater; offline, nothing is checked until a later call.
    ''' </summary>
    Public Function updateApp(ByVal bOnline As Boolean) As Boolean
        If m_sFolderURL = "" Then Return False
        If bOnline AndAlso Not m_oWorker.IsBusy Then m_oWorker.RunWorkerAsync()
        Return True
    End Function

    Private Sub m_oWorker_DoWork(ByVal sender As Object, ByVal e As ComponentModel.DoWorkEventArgs) Handles m_oWorker.DoWork
        Using oWeb As New Net.WebClient()
            Dim oXml As Xml.Linq.XElement = Xml.Linq.XElement.Parse(oWeb.DownloadString(m_sFolderURL & "/" & m_sXmlName))
            If New Version(oXml.Element("Version").Value.Trim()) <= m_oVersionRunning Then Return

            Dim rFiles As List(Of String) = oXml.Element("Files").Elements("File").Select(Function(x) IO.Path.GetFileName(x.Value.Trim())).ToList()
            Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
            m_lTotal = rFiles.Count
            m_oWorker.ReportProgress(0, New Long() {0, m_lTotal})
            ' All files are fetched before any is replaced, so a failed fetch leaves the program as it was.
            Dim rData As New List(Of Byte())
            For Each sFile As String In rFiles
                rData.Add(oWeb.DownloadData(m_sFolderURL & "/" & Uri.EscapeDataString(sFile)))
                m_oWorker.ReportProgress(0, New Long() {rData.Count, m_lTotal})
            Next
            For i As Integer = 0 To rFiles.Count - 1
                Dim sPath As String = IO.Path.Combine(sDir, rFiles(i))
                If IO.File.Exists(sPath) Then IO.File.Move(sPath, IO.Path.Combine(sDir, rFiles(i) & "." & Guid.NewGuid().ToString("N") & ".e2e"))
                IO.File.WriteAllBytes(sPath, rData(i))
            Next
        End Using
    End Sub

    Private Sub m_oWorker_ProgressChanged(ByVal sender As Object, ByVal e As ComponentModel.ProgressChangedEventArgs) Handles m_oWorker.ProgressChanged
        Dim aSizes As Long() = DirectCast(e.UserState, Long())
        RaiseEvent ProgressEvent(aSizes(0), aSizes(1))
    End Sub

    Private Sub m_oWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As ComponentModel.RunWorkerCompletedEventArgs) Handles m_oWorker.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            ' A fetch that failed midway ends its progress too, so the caller's progress window closes.
            If m_lTotal > 0 Then RaiseEvent ProgressEvent(m_lTotal, m_lTotal)
            RaiseEvent FailedEvent(e.Error)
        End If
        m_lTotal = 0
    End Sub

End Class

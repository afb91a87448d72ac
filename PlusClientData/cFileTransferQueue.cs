using System.Linq;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using PlusDomain;

namespace PlusClientData {
    /// <summary>
    /// The file transfers of the main form, one at a time in the background: UploadFile/DownloadFile
    /// only queue; ProcessNextFile starts the next while online. A failed transfer is tried again, up to five times.
    /// </summary>
    public class cFileTransferQueue : cFileTransferThread {
        public delegate void TransferStatusEventHandler(bool bTransfering, string sMessage);
        public event TransferStatusEventHandler TransferStatus;

        private const int k_MaxRetries = 5;
        private readonly Queue<cFileTransferQueueDR> m_colQueue = new Queue<cFileTransferQueueDR>();
        private bool m_bOffline;

        public cFileTransferQueue(IClientData oClientData) : base(oClientData) {
        }

        public override bool UploadFile(string sLocalFile, FileArea eArea, string sRemoteDir, bool bRemoveLocal, string sArchiveDir = "") {
            return Enqueue(NewUpload(sLocalFile, eArea, sRemoteDir, bRemoveLocal, sArchiveDir));
        }

        public override bool DownloadFile(string sLocalDir, FileArea eArea, string sRemotePath, bool bReplace) {
            return Enqueue(NewDownload(sLocalDir, eArea, sRemotePath, bReplace));
        }

        private bool Enqueue(cFileTransferQueueDR oDR) {
            lock (m_colQueue) {
                if (oDR.Upload && !File.Exists(oDR.LocalFile)) return false;
                m_colQueue.Enqueue(oDR);
            }
            ProcessNextFile();
            return true;
        }

        /// <summary>Queues the client diagnostics archives still waiting in the ClientDiagnostics folder.</summary>
        public void ProcessUploadClientDiagnostics(LocationID iLocationID) {
            string sDir = m_oClientData.GetPath("ClientDiagnostics\\");
            foreach (string sFile in Directory.GetFiles(sDir, "cd_*.zip"))
                lock (m_colQueue)
                    if (!m_colQueue.ToArray().Any(x => x.LocalFile == sFile))
                        m_colQueue.Enqueue(NewUpload(sFile, FileArea.ClientDiagnostics, cClientData.GetLocationIDStr(iLocationID), true, Path.Combine(sDir, "archive")));
        }

        /// <summary>After the web address changed: the connection is checked again before the next transfer.</summary>
        public void SetConnectionOffline() {
            m_bOffline = true;
        }

        /// <summary>Starts the next queued transfer unless one is running or the back end is away.</summary>
        public void ProcessNextFile() {
            if (IsBusy || !m_oClientData.IsOnline()) return;
            if (m_bOffline && !m_oClientData.OnlineCheck()) return;
            m_bOffline = false;
            cFileTransferQueueDR oDR;
            lock (m_colQueue) {
                if (m_colQueue.Count == 0) return;
                oDR = m_colQueue.Dequeue();
            }
            TransferStatus?.Invoke(true, Path.GetFileName(oDR.LocalFile));
            RunWorkerAsync(oDR);
        }

        protected override void OnDoWork(DoWorkEventArgs e) {
            var oDR = (cFileTransferQueueDR)e.Argument;
            Transfer(oDR);
            e.Result = oDR;
        }

        protected override void OnRunWorkerCompleted(RunWorkerCompletedEventArgs e) {
            var oDR = (cFileTransferQueueDR)e.Result;
            if (!oDR.Success && oDR.Retries < k_MaxRetries) {
                oDR.Retries += 1;
                lock (m_colQueue) m_colQueue.Enqueue(oDR);
            }
            TransferStatus?.Invoke(false, "");
            base.OnRunWorkerCompleted(e);
            ProcessNextFile();
        }
    }
}

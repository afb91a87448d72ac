// Stand-in for the update server (the program's update description LSA_Shell.xml) and for the back
// end's file areas the client uploads to and downloads from.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Xml.Linq;
using Newtonsoft.Json.Linq;

namespace BackEnd {
    /// <summary>
    /// HTTP under {base}/files/: GET update/[mode/]LSA_Shell.xml and the files it lists (the data folder's files/update/), PUT upload/area/folder/name (stored under
    /// the data folder's files/ and listed in the Uploads table), GET download/area/path (from the data folder's files/, else the program's).
    /// </summary>
    public class FileServer {
        private readonly Store m_oStore;
        private readonly HttpListener m_oListener = new HttpListener();

        public FileServer(Store oStore, string sPrefix) {
            m_oStore = oStore;
            m_oListener.Prefixes.Add(sPrefix);
        }

        public void Start() {
            m_oListener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        private void Serve() {
            while (m_oListener.IsListening) {
                HttpListenerContext oContext = m_oListener.GetContext();
                ThreadPool.QueueUserWorkItem(o => Answer(oContext));
            }
        }

        private void Answer(HttpListenerContext oContext) {
            try {
                string[] aPath = oContext.Request.Url.AbsolutePath.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries).Select(Uri.UnescapeDataString).ToArray();
                string sVerb = aPath.Length > 1 ? aPath[1] : "";
                string sRel = Path.Combine(aPath.Skip(2).Where(x => x != ".." && x != ".").ToArray());
                string sFile = Path.Combine(m_oStore.DataDir, "files", sRel);
                // A download the data folder lacks comes from the files shipped beside the program (firmware images, report templates).
                if (sVerb == "download" && !File.Exists(sFile)) sFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "files", sRel);
                if (sVerb == "update" && aPath.Last().Equals("LSA_Shell.xml", StringComparison.OrdinalIgnoreCase)) {
                    Reply(oContext, 200, Encoding.UTF8.GetBytes(UpdateXml().ToString()));
                } else if (sVerb == "update" && File.Exists(Path.Combine(m_oStore.DataDir, "files", "update", sRel))) {
                    Reply(oContext, 200, File.ReadAllBytes(Path.Combine(m_oStore.DataDir, "files", "update", sRel)));
                } else if (sVerb == "upload" && oContext.Request.HttpMethod == "PUT") {
                    Directory.CreateDirectory(Path.GetDirectoryName(sFile));
                    using (var oOut = File.Create(sFile))
                        oContext.Request.InputStream.CopyTo(oOut);
                    lock (m_oStore.Lock) {
                        m_oStore.Add("Uploads", new JObject { ["FileArea"] = aPath[2], ["Path"] = sRel, ["FileName"] = Path.GetFileName(sFile), ["Size"] = new FileInfo(sFile).Length, ["UploadDT"] = DateTime.Now });
                        m_oStore.Save();
                    }
                    Reply(oContext, 200, new byte[0]);
                } else if (sVerb == "download" && File.Exists(sFile)) {
                    Reply(oContext, 200, File.ReadAllBytes(sFile));
                } else {
                    Reply(oContext, 404, new byte[0]);
                }
            } catch (Exception ex) {
                Console.Error.WriteLine(ex);
                Reply(oContext, 500, new byte[0]);
            }
        }

        /// <summary>The update description: the version on offer and its files.</summary>
        private XElement UpdateXml() {
            lock (m_oStore.Lock) {
                JToken oUpdate = m_oStore.Item("Update");
                return new XElement("LSA_Shell", new XElement("Version", (string)oUpdate["Version"]),
                    new XElement("Files", oUpdate["Files"].Select(x => new XElement("File", (string)x))));
            }
        }

        private static void Reply(HttpListenerContext oContext, int iStatus, byte[] aBody) {
            oContext.Response.StatusCode = iStatus;
            oContext.Response.ContentLength64 = aBody.Length;
            oContext.Response.OutputStream.Write(aBody, 0, aBody.Length);
            oContext.Response.Close();
        }
    }
}

// Stands in for the SFTP server Quick Service and MMU service upload the downloaded event log to for processing
// (QSService/MMUService UploadEventLogToServer with SSH.NET's SftpClient; the client's settings QS_SFTPAddress, QS_SFTPPort,
// QS_SFTPUser, QS_SFTPPassword). An SSH server (Microsoft.DevTunnels.Ssh) on 127.0.0.1 that takes only the user and password
// of its settings and answers the SFTP v3 requests an upload sends (INIT, REALPATH, OPEN, WRITE, CLOSE); "/" is the data
// folder's files/eventlogs/, where the files are written.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Security.Claims;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.DevTunnels.Ssh;
using Microsoft.DevTunnels.Ssh.Algorithms;
using Microsoft.DevTunnels.Ssh.Events;
using Microsoft.DevTunnels.Ssh.IO;
using Microsoft.DevTunnels.Ssh.Messages;
using SshBuffer = Microsoft.DevTunnels.Ssh.Buffer;

namespace BackEnd {
    public class SftpServer {
        private readonly string m_sDir, m_sUser, m_sPassword;
        private readonly SshSessionConfiguration m_oConfig = new SshSessionConfiguration();
        private IKeyPair m_oHostKey;

        public SftpServer(string sDir, string sUser, string sPassword) {
            m_sDir = sDir;
            m_sUser = sUser;
            m_sPassword = sPassword ?? "";
            // What both ends have under Mono: SSH.NET 2020 checks host keys only as ssh-rsa (SHA-1), and Mono has no EC keys.
            m_oConfig.KeyExchangeAlgorithms.Clear();
            m_oConfig.KeyExchangeAlgorithms.Add(SshAlgorithms.KeyExchange.DHGroup14Sha256);
            m_oConfig.PublicKeyAlgorithms.Clear();
            m_oConfig.PublicKeyAlgorithms.Add(new SshRsa());
        }

        /// <summary>Listens on 127.0.0.1:iPort (throws when the port is taken) and serves each connection on its own.</summary>
        public void Start(int iPort) {
            var oListener = new TcpListener(IPAddress.Loopback, iPort);
            oListener.Start();
            Directory.CreateDirectory(m_sDir);
            m_oHostKey = new Rsa.KeyPair(2048);
            new Thread(() => {
                while (true) {
                    TcpClient oClient = oListener.AcceptTcpClient();
                    Task.Run(() => Open(oClient));
                }
            }) { IsBackground = true }.Start();
        }

        private async Task Open(TcpClient oClient) {
            var oSession = new SshServerSession(m_oConfig, new TraceSource("SftpServer")) { Credentials = new SshServerCredentials(m_oHostKey) };
            oSession.Authenticating += (s, e) => {
                if (e.AuthenticationType == SshAuthenticationType.ClientPassword && e.Username == m_sUser && (e.Password ?? "") == m_sPassword)
                    e.AuthenticationTask = Task.FromResult(new ClaimsPrincipal(new ClaimsIdentity(new[] { new Claim(ClaimTypes.Name, e.Username) }, "password")));
            };
            oSession.ChannelOpening += (s, e) => e.Channel.Request += (c, r) => {
                if (r.RequestType == "subsystem" && r.Request.ConvertTo<CommandRequestMessage>().Command == "sftp") {
                    r.IsAuthorized = true;
                    SshChannel oChannel = e.Channel;
                    Task.Run(() => Serve(oChannel));
                }
            };
            oSession.Closed += (s, e) => oClient.Close();
            try {
                await oSession.ConnectAsync(oClient.GetStream());
            } catch (Exception ex) {
                Console.WriteLine("SFTP connection failed: " + ex.Message);
                oClient.Close();
            }
        }

        /// <summary>Answers the channel's SFTP requests in order until the client closes it.</summary>
        private void Serve(SshChannel oChannel) {
            var colFiles = new Dictionary<string, FileStream>();
            int iNextHandle = 0;
            try {
                using (var oStream = new SshStream(oChannel)) {
                    byte[] aLength;
                    while ((aLength = Read(oStream, 4)) != null) {
                        var oIn = new SshDataReader(SshBuffer.From(Read(oStream, (int)new SshDataReader(SshBuffer.From(aLength)).ReadUInt32())));
                        byte bType = oIn.ReadByte();
                        uint iId = oIn.ReadUInt32();  // INIT's version where bType is 1
                        var oOut = new SshDataWriter(new SshBuffer(64));
                        try {
                            // Every INIT is answered with version 3, whatever version the client
                            // offers. SFTP v3 has the server answer with the lower of its own
                            // version and the client's.
                            if (bType == 1) {                                       // INIT -> VERSION 3
                                oOut.Write((byte)2); oOut.Write(3u);
                            } else if (bType == 16) {                               // REALPATH -> NAME
                                string sPath = FullPath(oIn.ReadString(Encoding.UTF8));
                                oOut.Write((byte)104); oOut.Write(iId); oOut.Write(1u);
                                oOut.Write(sPath, Encoding.UTF8); oOut.Write(sPath, Encoding.UTF8); oOut.Write(0u);
                            } else if (bType == 3) {                                // OPEN -> HANDLE
                                string sFile = Path.Combine(m_sDir, FullPath(oIn.ReadString(Encoding.UTF8)).TrimStart('/'));
                                uint iFlags = oIn.ReadUInt32();
                                // The SSH_FXF_APPEND bit (0x04) is never tested, so writes land at
                                // the offset each WRITE gives even when the client asked to
                                // append. The attributes that follow the flags in OPEN are never
                                // read, so no permissions or times are applied to the file.
                                FileMode eMode = (iFlags & 0x20) != 0 ? FileMode.CreateNew : (iFlags & 0x18) == 0x18 ? FileMode.Create
                                    : (iFlags & 0x08) != 0 ? FileMode.OpenOrCreate : (iFlags & 0x10) != 0 ? FileMode.Truncate : FileMode.Open;
                                var oFile = new FileStream(sFile, eMode, (iFlags & 3) == 3 ? FileAccess.ReadWrite : (iFlags & 2) != 0 ? FileAccess.Write : FileAccess.Read);
                                string sHandle = (iNextHandle++).ToString();
                                colFiles[sHandle] = oFile;
                                oOut.Write((byte)102); oOut.Write(iId); oOut.Write(sHandle, Encoding.UTF8);
                            } else if (bType == 6) {                                // WRITE -> STATUS
                                FileStream oFile = colFiles[oIn.ReadString(Encoding.UTF8)];
                                oFile.Position = (long)oIn.ReadUInt64();
                                SshBuffer oData = oIn.ReadBinary();
                                oFile.Write(oData.Array, oData.Offset, oData.Count);
                                Status(ref oOut, iId, 0, "OK");
                            } else if (bType == 4) {                                // CLOSE -> STATUS
                                string sHandle = oIn.ReadString(Encoding.UTF8);
                                colFiles[sHandle].Dispose();
                                colFiles.Remove(sHandle);
                                Status(ref oOut, iId, 0, "OK");
                            } else {
                                // READ, STAT, LSTAT, FSTAT, OPENDIR, READDIR, REMOVE, RENAME,
                                // MKDIR and the other v3 requests all get SSH_FX_OP_UNSUPPORTED
                                // here. A full SFTP server serves them, so a client that reads,
                                // lists or stats before or after uploading gets this error.
                                Status(ref oOut, iId, 8, "Operation unsupported");
                            }
                        } catch (Exception ex) {
                            oOut = new SshDataWriter(new SshBuffer(64));
                            Status(ref oOut, iId, ex is FileNotFoundException || ex is DirectoryNotFoundException ? 2u : ex is UnauthorizedAccessException ? 3u : 4u, ex.Message);
                        }
                        SshBuffer oReply = oOut.ToBuffer();
                        var oPacket = new SshDataWriter(new SshBuffer(oReply.Count + 4));
                        oPacket.WriteBinary(oReply);
                        SshBuffer oBytes = oPacket.ToBuffer();
                        oStream.Write(oBytes.Array, oBytes.Offset, oBytes.Count);
                    }
                }
            } catch (Exception ex) {
                Console.WriteLine("SFTP channel ended: " + ex.Message);
            } finally {
                foreach (FileStream oFile in colFiles.Values) oFile.Dispose();
            }
        }

        private static void Status(ref SshDataWriter oOut, uint iId, uint iCode, string sMessage) {
            oOut.Write((byte)101); oOut.Write(iId); oOut.Write(iCode); oOut.Write(sMessage, Encoding.UTF8); oOut.Write("", Encoding.ASCII);
        }

        /// <summary>The path from "/" with "." and ".." resolved (relative paths start at "/"; nothing goes above it).</summary>
        private static string FullPath(string sPath) {
            var colParts = new List<string>();
            foreach (string sPart in sPath.Split('/').Where(x => x != "" && x != "."))
                if (sPart != "..") colParts.Add(sPart);
                else if (colParts.Count > 0) colParts.RemoveAt(colParts.Count - 1);
            return "/" + string.Join("/", colParts);
        }

        /// <summary>Exactly iCount bytes, or null when the stream ends first.</summary>
        private static byte[] Read(Stream oStream, int iCount) {
            var aData = new byte[iCount];
            for (int i = 0, n; i < iCount; i += n)
                if ((n = oStream.Read(aData, i, iCount - i)) == 0) return null;
            return aData;
        }

        /// <summary>The host key algorithm "ssh-rsa" (RSA signatures over SHA-1), the only RSA one SSH.NET 2020 accepts.</summary>
        private class SshRsa : PublicKeyAlgorithm {
            public SshRsa() : base("ssh-rsa", "ssh-rsa", "SHA1") { }
            public override IKeyPair CreateKeyPair() { return new Rsa.KeyPair(); }
            public override IKeyPair GenerateKeyPair(int? iBits = null) { return new Rsa.KeyPair(iBits); }
            public override ISigner CreateSigner(IKeyPair oKey) { return new SignerVerifier((Rsa.KeyPair)oKey, true); }
            public override IVerifier CreateVerifier(IKeyPair oKey) { return new SignerVerifier((Rsa.KeyPair)oKey, false); }

            private class SignerVerifier : ISigner, IVerifier {
                private readonly RSACryptoServiceProvider m_oRsa = new RSACryptoServiceProvider();
                public SignerVerifier(Rsa.KeyPair oKey, bool bPrivate) { m_oRsa.ImportParameters(oKey.ExportParameters(bPrivate)); }
                public int DigestLength { get { return m_oRsa.KeySize / 8; } }
                public void Sign(SshBuffer oData, SshBuffer oSignature) {
                    byte[] aSignature = m_oRsa.SignData(oData.Array, oData.Offset, oData.Count, "SHA1");
                    SshBuffer.From(aSignature).CopyTo(oSignature, 0);
                }
                public bool Verify(SshBuffer oData, SshBuffer oSignature) {
                    return m_oRsa.VerifyData(oData.ToArray(), "SHA1", oSignature.ToArray());
                }
                public void Dispose() { m_oRsa.Dispose(); }
            }
        }
    }
}

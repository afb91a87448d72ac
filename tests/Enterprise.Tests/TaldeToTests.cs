/*
 * Tests a signature round trip. A local payment gateway on a free port takes a charge, and the
 * gate id it returns keys the upload and the download of a signature image through Images.
 */
using System.Net;
using System.Net.Sockets;
using BackEnd.Payment;
using TaldeTo;
using Xunit;

namespace Enterprise.Tests
{
    public class TaldeToTests
    {
        private static string FreePrefix()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int iPort = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return "http://127.0.0.1:" + iPort + "/";
        }

        [Fact]
        public void UploadedSignature_IsDownloadedBack()
        {
            string sUrl = FreePrefix();
            using (var oGateway = new PaymentGateway(sUrl, "merchant", "secret", null))
            {
                int iGateId = oGateway.Charge("C100", 25m);
                // Images gets the prefix without its trailing slash for both of its base
                // addresses.
                var oImages = new Images(sUrl.TrimEnd('/'), sUrl.TrimEnd('/'));

                var oUp = oImages.UploadSignature(new Images.UploadSignatureRequest("merchant", "secret", 1, iGateId, "PNG", "iVBORw0KGgo="));
                var oDown = oImages.DownloadSignature(new Images.DownloadSignatureRequest("merchant", "secret", iGateId));

                Assert.Equal("SUCCESS", oUp.response);
                Assert.Equal("iVBORw0KGgo=", oDown.imagedata);
            }
        }
    }
}

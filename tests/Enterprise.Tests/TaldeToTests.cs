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
        public void GetReceipt_StandInAnswersTheChargeUnpaid()
        {
            string sUrl = FreePrefix();
            using (var oGateway = new PaymentGateway(sUrl, "merchant", "secret", null))
            {
                int iGateId = oGateway.Charge("C100", 25m);
                var oImages = new Images(sUrl.TrimEnd('/'), sUrl.TrimEnd('/'));

                Images.GetReceiptReply oReply = oImages.GetReceipt(new Images.GetReceiptRequest("merchant", "C100", "secret", iGateId));

                Assert.Equal("SUCCESS", oReply.response);
                Assert.Contains("Transaction " + iGateId, oReply.receipttext);
                Assert.Contains("NOT PAID", oReply.receipttext);
            }
        }

        [Fact]
        public void UploadThenDownloadSignature_WrongPasswordRefused()
        {
            string sUrl = FreePrefix();
            using (var oGateway = new PaymentGateway(sUrl, "merchant", "secret", null))
            {
                int iGateId = oGateway.Charge("C100", 25m);
                var oImages = new Images(sUrl.TrimEnd('/'), sUrl.TrimEnd('/'));

                var oUp = oImages.UploadSignature(new Images.UploadSignatureRequest("merchant", "secret", 1, iGateId, "PNG", "iVBORw0KGgo="));
                var oDown = oImages.DownloadSignature(new Images.DownloadSignatureRequest("merchant", "secret", iGateId));
                var oRefused = oImages.DownloadSignature(new Images.DownloadSignatureRequest("merchant", "wrong", iGateId));

                Assert.Equal("SUCCESS", oUp.response);
                Assert.Equal("iVBORw0KGgo=", oDown.imagedata);
                Assert.Equal("ERROR", oRefused.response);
                Assert.Equal("", oRefused.imagedata);
            }
        }
    }
}

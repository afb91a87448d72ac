/*
 * Builds a mail message and sends it over SMTP. A caller fills a cEmailMessage through its
 * constructor and AddMailTo/AddBCC, gets a cEmailGateway from cEmailConfig.GetEmailGateway and
 * calls SendX. cEmailConfig reads server and port when it is constructed and decides in
 * GetEmailGateway whether this is production. SendX copies the message into a MailMessage, marks
 * the subject outside production, sets credentials only when a user is given, and reports an SMTP
 * failure as false.
 */
using System;
using System.Configuration;
using System.Net;
using System.Net.Mail;

namespace PlusCommon
{
    /// <summary>A mail to send: sender, recipients, subject and body.</summary>
    public class cEmailMessage
    {
        public string FromAddress { get; set; }
        public string FromName { get; set; }
        public bool IsBodyHtml { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }
        /// <summary>
        /// Get-only and created with the object, so recipients are added to this collection and
        /// never replaced; SendX copies them from here.
        /// </summary>
        public MailAddressCollection MailTo { get; } = new MailAddressCollection();
        public MailAddressCollection BCC { get; } = new MailAddressCollection();

        public cEmailMessage(string sFromAddress, string sFromName, bool bIsBodyHtml)
        {
            FromAddress = sFromAddress;
            FromName = sFromName;
            IsBodyHtml = bIsBodyHtml;
        }

        public void AddMailTo(string sAddress, string sName)
        {
            // The MailAddress constructor throws on an empty or malformed address, so a bad
            // recipient fails here rather than at sending.
            MailTo.Add(new MailAddress(sAddress, sName));
        }

        /// <summary>Adds a blind copy; a blank address adds none.</summary>
        public void AddBCC(string sAddress)
        {
            if (!string.IsNullOrWhiteSpace(sAddress))
                BCC.Add(new MailAddress(sAddress));
        }
    }

    /// <summary>Sends mail over SMTP. Outside production the subject is marked as a test.</summary>
    public class cEmailGateway
    {
        /// <summary>
        /// Decides whether SendX marks the subject as a test.
        /// </summary>
        private readonly bool m_bProduction;
        private readonly string m_sServer;
        private readonly int m_nPort;
        private readonly string m_sUser;
        private readonly string m_sPassword;

        public cEmailGateway(bool bProduction, string sServer, int nPort, string sUser, string sPassword)
        {
            m_bProduction = bProduction;
            m_sServer = sServer;
            m_nPort = nPort;
            m_sUser = sUser;
            m_sPassword = sPassword;
        }

        /// <summary>Sends the message; false when the server could not take it.</summary>
        public bool SendX(cEmailMessage oMessage)
        {
            using (var oMail = new MailMessage())
            using (var oSmtp = new SmtpClient(m_sServer, m_nPort))
            {
                oMail.From = new MailAddress(oMessage.FromAddress, oMessage.FromName);
                // The message's collections are only read, so the same cEmailMessage can be sent
                // again.
                foreach (MailAddress a in oMessage.MailTo) oMail.To.Add(a);
                foreach (MailAddress a in oMessage.BCC) oMail.Bcc.Add(a);
                // For example, "Invoice" goes out as "[TEST] Invoice" outside production and
                // unchanged in production.
                oMail.Subject = (m_bProduction ? "" : "[TEST] ") + oMessage.Subject;
                oMail.Body = oMessage.Body;
                oMail.IsBodyHtml = oMessage.IsBodyHtml;
                // With no user the client's credentials are left as they are, for a server that
                // needs no login.
                if (!string.IsNullOrEmpty(m_sUser))
                    oSmtp.Credentials = new NetworkCredential(m_sUser, m_sPassword);
                // The config's system.net/mailSettings pickup folder, set here since Mono's SmtpClient ignores the section.
                var oSection = ConfigurationManager.GetSection("system.net/mailSettings/smtp") as System.Net.Configuration.SmtpSection;
                // Only a pickup-folder delivery is taken from the section; otherwise mail goes to
                // the server and port given to the constructor.
                if (oSection != null && oSection.DeliveryMethod == SmtpDeliveryMethod.SpecifiedPickupDirectory)
                {
                    oSmtp.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory;
                    oSmtp.PickupDirectoryLocation = oSection.SpecifiedPickupDirectory.PickupDirectoryLocation;
                }
                // Only SmtpException becomes false; any other exception passes to the caller.
                try
                {
                    oSmtp.Send(oMail);
                    return true;
                }
                catch (SmtpException)
                {
                    return false;
                }
            }
        }
    }

    /// <summary>Mail settings: server and port from the app settings SmtpServer and SmtpPort (127.0.0.1:25 when unset), user and password as set.</summary>
    public class cEmailConfig
    {
        public string SmtpServer { get; set; } = ConfigurationManager.AppSettings["SmtpServer"] ?? "127.0.0.1";
        /// <summary>
        /// Read when the object is constructed: "587" gives 587, while a missing or non-numeric
        /// setting gives 25.
        /// </summary>
        public int SmtpPort { get; set; } = int.TryParse(ConfigurationManager.AppSettings["SmtpPort"], out int n) ? n : 25;
        public string SmtpUser { get; set; }
        public string SmtpPassword { get; set; }

        public cEmailGateway GetEmailGateway()
        {
            // A missing setting counts as not production; "PROD", "Production" or " prod " all
            // count as production, since the text is trimmed and compared without case.
            bool bProduction = (ConfigurationManager.AppSettings[cConfigInfo.k_Config_ConfigMode] ?? "").Trim().StartsWith("PROD", StringComparison.OrdinalIgnoreCase);
            return new cEmailGateway(bProduction, SmtpServer, SmtpPort, SmtpUser, SmtpPassword);
        }
    }
}

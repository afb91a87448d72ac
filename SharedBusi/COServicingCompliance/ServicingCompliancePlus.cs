/*
 * Wraps a Colorado servicing-compliance workflow for one vehicle and jurisdiction. It loads and
 * saves data through the LSA service and hands an authenticated GARNOREN client to the inherited
 * logic. Account and ClientData are read lazily from LSA by m_VehicleId and m_JurId, and reading
 * ClientData also caches the account through the Account setter. InsertXmitRecord fills m_DetailId
 * and m_LogId by ref, and UpdateXmitRecord runs only once both are positive, so an insert must
 * come before any update. Every service call opens a fresh LSA client in a using block and goes
 * through WebCall.
 */
using PlusClientData.GARNORENWebServices;
using SharedBusiCommon.COServicingCompliance;
using System;
using System.Linq;

namespace SharedBusi.COServicingCompliance
{
    public class ServicingCompliancePlus : ServicingCompliance
    {
        int m_JurId;
        string m_lsaAddress;
        string m_garnorenAddress;
        string m_Username;
        string m_Password;

        /// <summary>
        /// Transmission record ids returned by InsertColoradoXmitRecord; -1 means no record has
        /// been inserted yet, and that keeps UpdateXmitRecord from calling the service.
        /// </summary>
        int m_DetailId;
        int m_LogId;

        ServicingComplianceDO m_Account;
        ClientVehicleDetails m_ClientData;

        public ServicingCompliancePlus(string username, string password, string lsaAddress, string garnorenAddress, long vehicleId, int jurId)
        {
            m_VehicleId = vehicleId;
            m_JurId = jurId;
            m_lsaAddress = lsaAddress;
            m_garnorenAddress = garnorenAddress;
            m_Username = username;
            m_Password = password;
            m_DetailId = -1;
            m_LogId = -1;
        }

        protected override ServicingComplianceDO Account
        {
            get
            {
                // While no account has been assigned, each read fetches it again from LSA; a value
                // assigned through the setter, including by the ClientData getter, is returned
                // instead.
                if (m_Account == null)
                {
                    using (var client = new SharedBusi.Plus2.LSA_ServiceClient("LSA_ServiceEndpoint", m_lsaAddress))
                    {
                        return WebCall(() => client.GetColoradoServicingCompliance(m_VehicleId, m_JurId));
                    }
                }
                else return m_Account;
            }
            set
            {
                m_Account = value;
            }
        }

        public override ClientVehicleDetails ClientData
        {
            get
            {
                if (m_ClientData == null)
                {
                    using (var client = new SharedBusi.Plus2.LSA_ServiceClient("LSA_ServiceEndpoint", m_lsaAddress))
                    {
                        // Both records are fetched with one client, and the account goes through
                        // the setter so later Account reads reuse it instead of calling LSA.
                        Account = WebCall(() => client.GetColoradoServicingCompliance(m_VehicleId, m_JurId));
                        m_ClientData = WebCall(() => client.GetColoradoClientVehicleDetails(m_VehicleId, m_JurId));
                    }
                }

                return m_ClientData;
            }
            set
            {
                m_ClientData = value;
            }
        }

        protected override PlusClientData.GARNORENWebServices.LMGWSWCFClient Client
        {
            get
            {
                // Each read builds a new client with the stored username and password; nothing in
                // this getter disposes it.
                PlusClientData.GARNORENWebServices.LMGWSWCFClient client = new PlusClientData.GARNORENWebServices.LMGWSWCFClient("wsHttpBinding", m_garnorenAddress);
                client.ClientCredentials.UserName.UserName = m_Username;
                client.ClientCredentials.UserName.Password = m_Password;
                return client;
            }
        }

        protected override void InsertXmitRecord(ServicingCompliance.RecordType recordType, string data)
        {
            try
            {
                using (SharedBusi.Plus2.LSA_ServiceClient client = new SharedBusi.Plus2.LSA_ServiceClient("LSA_ServiceEndpoint", m_lsaAddress))
                {
                    // The ids are passed by ref so the values the service returns land in the
                    // fields that UpdateXmitRecord checks. Any exception is discarded rather than
                    // passed to the caller.
                    WebCall(() => client.InsertColoradoXmitRecord(m_VehicleId, (int)recordType, data, ref m_DetailId, ref m_LogId));
                }
            }
            catch (Exception) { }
        }

        protected override void UpdateXmitRecord(string message, Errors errors, string customError = null)
        {
            if (m_DetailId > 0 && m_LogId > 0)
            {
                try
                {
                    using (SharedBusi.Plus2.LSA_ServiceClient client = new SharedBusi.Plus2.LSA_ServiceClient("LSA_ServiceEndpoint", m_lsaAddress))
                    {
                        bool success;
                        string errorMessage;

                        // A custom error wins over service error codes. For example, codes "99"
                        // and "08" give the description of "08" alone, because WebServiceErrors
                        // drops codes missing from its table and the first known code supplies the
                        // message. Success is reported only with no custom error and no codes.
                        if (!String.IsNullOrEmpty(customError))
                        {
                            success = false;
                            errorMessage = customError;
                        }
                        else if (errors != null && errors.Any())
                        {
                            success = false;
                            WebServiceErrors webServiceErrors = new WebServiceErrors(errors.Select(e => e.ErrorCode));
                            errorMessage = webServiceErrors.ErrorCodes.First().Description;
                        }
                        else
                        {
                            success = true;
                            errorMessage = "";
                        }

                        WebCall(() => client.UpdateColoradoXmitRecord(m_DetailId, m_LogId, success, errorMessage, message));
                    }
                }
                catch (Exception) { }
            }
        }

        protected override void UpdateAccount()
        {
            using (SharedBusi.Plus2.LSA_ServiceClient client = new SharedBusi.Plus2.LSA_ServiceClient("LSA_ServiceEndpoint", m_lsaAddress))
            {
                // Saves whatever Account returns, which is a fresh LSA read if nothing has been
                // assigned to it.
                WebCall(() => client.SaveColoradoServicingCompliance(Account, m_JurId));
            }
        }
    }
}

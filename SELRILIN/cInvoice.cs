using PlusBusiCommon;
using PlusCommon;
using PlusDataMgr;
using PlusDomain;
using PlusResource;
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace SELRILIN
{
    /// <summary>
    /// SELRILIN.cInvoice - an invoice that also saves its jurisdiction report when the invoice is saved.
    /// </summary>
    /// <remarks>Derived from PlusBusi.cInvoice.</remarks>

    [Serializable]
    [XmlType("SELRILIN.cInvoice")]
    public class cInvoice : PlusBusi.cInvoice
    {
        // ------------------------------------------------------------------------
        #region Constructors

        /// <summary>Constructor, default</summary>
        public cInvoice()
        {
        }

        /// <summary>Constructor, parametized</summary>
        /// <param name="oJurInfo">for driving validation behavior</param>
        public cInvoice(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        {
        }
        #endregion

        // ------------------------------------------------------------------------
        #region Public Methods

        /// <summary>saves claim invoice to table</summary>
        /// <param name="AuditID">used as createdBy/updatedby field for save operation</param>
        /// <returns>list of errors/why save failed</returns>
        public override List<cValidationErrorMulti> SaveInvoice(WebUserID AuditID, bool bAutoCreateAppointment, DateTime? dtVehiclePTD = null)
        {
            List<cValidationErrorMulti> oErrList;
            oErrList = base.SaveInvoice(AuditID, bAutoCreateAppointment, dtVehiclePTD);
            // The report is saved only when the base save returned no errors, so a failed invoice
            // save does not write the jurisdiction report; the base list is checked first.
            if (this.JurReportGeneric != null && oErrList.Count == 0)
            {
                try
                {
                    this.DataMgr().SaveCTReport(this.JurReportGeneric, AuditID);
                }
                catch (Exception e)
                {
                    // A report failure does not throw to the caller; it is added to the same error
                    // list so it is returned with any invoice save errors, keyed to InvoiceID with
                    // the full exception text and "USA" resource text.
                    oErrList.Add(new cValidationErrorMulti("InvoiceID", e.ToString(), 0,
                        LangResource("USA").GetTextC(ResTextClient.OneStepCleanUp)));
                }
            }

            // An empty list means both saves succeeded, or no report was attached.
            return oErrList;
        }
        #endregion

    }
}

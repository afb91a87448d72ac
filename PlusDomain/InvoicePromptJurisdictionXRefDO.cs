/*
 * Links one invoice prompt to one jurisdiction and stores the text and report settings for that
 * pairing. The entity adds the linked InvoicePrompt and Jurisdiction objects.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain
{
    [Serializable]
    public class InvoicePromptJurisdictionXRefDO
    {
        #region Public Properties
        public int InvoicePromptJurisdictionXRefID { get; set; }
        public int JurisdictionID { get; set; }
        public int PromptID { get; set; }
        public string JurText { get; set; }
        /// <summary>
        /// The Yes and No fields come in pairs: report type, text and instant-report value each
        /// have one field per answer. The instant-report values are nullable ints.
        /// </summary>
        public string ReportTypeYes { get; set; }
        public string ReportTypeNo { get; set; }
        public string YesText { get; set; }
        public string NoText { get; set; }
        public int? InstantReportYes { get; set; }
        public int? InstantReportNo { get; set; }
        #endregion
    }
    public partial class InvoicePromptJurisdictionXRef : InvoicePromptJurisdictionXRefDO
    {
        public virtual InvoicePrompt InvoicePrompt { get; set; }
        public virtual Jurisdiction Jurisdiction { get; set; }
    }
}

/*
 * Reads and saves single contact records through the PlusJurDB context, mapping between the stored
 * PlusContact entity and the cContactDR transfer object field by field. Both methods create a
 * context from GetConnectionStringAs(false) and dispose it before returning. The two field lists
 * mirror each other, so a column added to one mapping must also be added to the other.
 */
using System;
using System.Data;
using Npgsql;
using System.Linq;
using PlusCommon;
using PlusDataTransfer;
using PlusDataMgr.PlusJurContext;

namespace PlusDataMgr
{
    public class cContactMgr : cDataMgrBase
    {
        #region "Constructors"
        public cContactMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur) { }
        #endregion

        #region "Public functions"
        /// <summary>
        /// Always returns an object, never null. For an ID of 0 or below no query runs, and for an
        /// ID with no row the result keeps default values, so callers should test ContactID rather
        /// than null. FirstOrDefault takes the first match if several rows share the ID.
        /// </summary>
        public cContactDR GetContact(int iContactID)
        {
            cContactDR oContact = new cContactDR();
            if (iContactID > 0)
            {
                using (PlusJurDB oContext = new PlusJurDB(GetConnectionStringAs(false)))
                {
                    PlusContact oContactQuery = new PlusContact();
                    oContactQuery = oContext.LSContacts.Where(c => c.ContactID.Equals(iContactID)).FirstOrDefault();
                    if (oContactQuery != null)
                    {
                        oContact.ContactID = oContactQuery.ContactID;
                        oContact.ClientID = oContactQuery.ClientID;
                        oContact.ContactTypeID = oContactQuery.ContactTypeID;
                        oContact.FirstName = oContactQuery.FirstName;
                        oContact.LastName = oContactQuery.LastName;
                        oContact.Address1 = oContactQuery.Address1;
                        oContact.Address2 = oContactQuery.Address2;
                        oContact.City = oContactQuery.City;
                        oContact.State = oContactQuery.State;
                        oContact.Zip = oContactQuery.Zip;
                        oContact.Phone1 = oContactQuery.Phone1;
                        oContact.Phone2 = oContactQuery.Phone2;
                        oContact.AddBy = oContactQuery.AddBy;
                        oContact.AddDT = oContactQuery.AddDT;
                        oContact.ModBy = oContactQuery.ModBy;
                        oContact.ModDT = oContactQuery.ModDT;
                        oContact.Country = oContactQuery.Country;
                        oContact.ZipExtra = oContactQuery.ZipExtra;
                    }
                }
            }
            return oContact;
        }

        /// <summary>
        /// Loading the row with the same ContactID into the context makes the property assignments
        /// tracked, so SubmitChanges writes an update. A ContactID of 0 marks a new contact, and
        /// the fresh entity is queued with InsertOnSubmit. A non-zero ID with no matching row gets
        /// a fresh entity that is never queued, so SubmitChanges writes nothing for it.
        /// </summary>
        public void Save(cContactDR oContact)
        {
            using (PlusJurDB oContext = new PlusJurDB(GetConnectionStringAs(false)))
            {
                PlusContact oContactQuery = new PlusContact();
                oContactQuery = oContext.LSContacts.Where(c => c.ContactID == oContact.ContactID).FirstOrDefault();
                if (oContactQuery == null)
                    oContactQuery = new PlusContact();
                oContactQuery.ContactID = oContact.ContactID;
                oContactQuery.ClientID = oContact.ClientID;
                oContactQuery.ContactTypeID = oContact.ContactTypeID;
                oContactQuery.FirstName = oContact.FirstName;
                oContactQuery.LastName = oContact.LastName;
                oContactQuery.Address1 = oContact.Address1;
                oContactQuery.Address2 = oContact.Address2;
                oContactQuery.City = oContact.City;
                oContactQuery.State = oContact.State;
                oContactQuery.Zip = oContact.Zip;
                oContactQuery.Phone1 = oContact.Phone1;
                oContactQuery.Phone2 = oContact.Phone2;
                // AddBy and AddDT are copied on every save, so an update overwrites them with
                // whatever the caller passes and the caller must carry the original values
                // through.
                oContactQuery.AddBy = oContact.AddBy;
                oContactQuery.AddDT = oContact.AddDT;
                oContactQuery.ModBy = oContact.ModBy;
                oContactQuery.ModDT = oContact.ModDT;
                oContactQuery.Country = oContact.Country;
                oContactQuery.ZipExtra = oContact.ZipExtra;
                if (oContact.ContactID == 0)
                    oContext.LSContacts.InsertOnSubmit(oContactQuery);
                oContext.SubmitChanges();
            }
        }
        #endregion
    }
}

/*
 * Maps web user records between cWebUserDR transfer objects and PlusWebUser rows in the PlusBaseDB
 * LINQ to SQL context. Save copies the whole transfer object onto either a loaded row or a new
 * entity, inserts only when the ID is zero, submits, and returns the row's ID. GetWebUser runs the
 * same field list in reverse. Both open their own data context per call with
 * GetConnectionStringAs(true), so no state is shared between calls and they can be called in any
 * order.
 */
using PlusCommon;
using System;
using System.Data.Linq;
using System.Linq;

using PlusDataTransfer;
using PlusDataMgr.PlusBaseContext;

namespace PlusDataMgr
{
    public class cWebUserMgr : cDataMgrBase
    {
        public cWebUserMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Use this function to write to the DB.
        /// Use cConnectionHelper.GetConnectionStrings(true) as a connection string.
        /// </summary>
        /// <param name="oWebUser"></param>
        /// <returns></returns>
        public Int32 Save(cWebUserDR oWebUser)
        {
            // Overwritten inside the using block on every normal path; an exception from the query
            // or SubmitChanges propagates instead of returning this value.
            Int32 iReturnVal = 0;

            // Create connection and command
            using (PlusBaseDB oPlusBaseDBDC = new PlusBaseDB(GetConnectionStringAs(true)))
            {
                // Starts as a detached entity; it only reaches the database if the zero-ID branch
                // below adds it to the table.
                PlusWebUser oPlusWebUser = new PlusWebUser();

                // A positive ID loads the tracked row, so the property copies below become updates
                // that SubmitChanges writes. A negative ID skips both this lookup and the insert
                // below: for example, WebUserID -5 leaves a detached entity, nothing is written,
                // and -5 is returned.
                if (oWebUser.WebUserID > 0)
                {
                    // Existing
                    oPlusWebUser = oPlusBaseDBDC.PlusWebUser.Where(w => w.WebUserID == oWebUser.WebUserID).FirstOrDefault();
                    // With a positive ID that matches no row, the replacement entity is never
                    // inserted either, because the insert only runs for ID 0. SubmitChanges then
                    // writes nothing and the caller gets its own ID back.
                    if (oPlusWebUser == null)
                        // Just in case someone passes a WebUserID that doesn't exist
                        oPlusWebUser = new PlusWebUser();
                }

                // Always update
                oPlusWebUser.WebUserID = oWebUser.WebUserID;
                // Every column is copied from the caller, including AddBy, AddDT, InvalidAttempts
                // and Locked. An update with a partly filled cWebUserDR therefore overwrites the
                // stored values with whatever defaults it holds, so read the user with GetWebUser
                // first when changing only some fields.
                oPlusWebUser.UserName = oWebUser.UserName;
                oPlusWebUser.Password = oWebUser.Password;
                oPlusWebUser.Active = oWebUser.Active;
                oPlusWebUser.FirstName = oWebUser.FirstName;
                oPlusWebUser.LastName = oWebUser.LastName;
                oPlusWebUser.Address1 = oWebUser.Address1;
                oPlusWebUser.Address2 = oWebUser.Address2;
                oPlusWebUser.City = oWebUser.City;
                oPlusWebUser.State = oWebUser.State;
                oPlusWebUser.Zip = oWebUser.Zip;
                oPlusWebUser.County = oWebUser.County;
                oPlusWebUser.EmailAddress = oWebUser.EmailAddress;
                oPlusWebUser.Phone = oWebUser.Phone;
                oPlusWebUser.Fax = oWebUser.Fax;
                oPlusWebUser.WebUserTypeID = oWebUser.WebUserTypeID;
                oPlusWebUser.InvalidAttempts = oWebUser.InvalidAttempts;
                oPlusWebUser.Locked = oWebUser.Locked;
                oPlusWebUser.PasswordChangeDT = oWebUser.PasswordChangeDT;
                oPlusWebUser.AddBy = oWebUser.AddBy;
                oPlusWebUser.AddDT = oWebUser.AddDT;
                oPlusWebUser.ModBy = oWebUser.ModBy;
                oPlusWebUser.ModDT = oWebUser.ModDT;
                oPlusWebUser.CreationLocationID = oWebUser.CreationLocationID;
                oPlusWebUser.Country = oWebUser.Country;
                oPlusWebUser.Comment = oWebUser.Comment;
                oPlusWebUser.LastLocationID = oWebUser.LastLocationID;
                oPlusWebUser.MustChangePW = oWebUser.MustChangePW;
                oPlusWebUser.AllowIndirectEmail = oWebUser.AllowIndirectEmail;
                oPlusWebUser.AllowEmail = oWebUser.AllowEmail;
                oPlusWebUser.TechNumber = oWebUser.TechNumber;
                oPlusWebUser.CellPhone = oWebUser.CellPhone;
                oPlusWebUser.MobileCarrierID = oWebUser.MobileCarrierID;
                oPlusWebUser.SendSystemMessages = oWebUser.SendSystemMessages;
                oPlusWebUser.SendEventLogReports = oWebUser.SendEventLogReports;
                oPlusWebUser.SendScheduledReports = oWebUser.SendScheduledReports;
                oPlusWebUser.SendAppointmentReports = oWebUser.SendAppointmentReports;
                oPlusWebUser.SendWirelessEventReports = oWebUser.SendWirelessEventReports;
                oPlusWebUser.SendMissedAppointmentReports = oWebUser.SendMissedAppointmentReports;
                oPlusWebUser.LastAccessDT = oWebUser.LastAccessDT;
                oPlusWebUser.LastPublicIP = oWebUser.LastPublicIP;
                oPlusWebUser.LastPublicIP = oWebUser.LastPublicIP;
                oPlusWebUser.BrandId = oWebUser.BrandId;
                oPlusWebUser.StateTechID = oWebUser.StateTechID;
                oPlusWebUser.DefaultPage = oWebUser.DefaultPage;
                oPlusWebUser.ZipExtra = oWebUser.ZipExtra;

                // Only the exact value 0 marks a new user; the row is queued for insert and
                // written by the SubmitChanges call that follows.
                if (oWebUser.WebUserID == 0)
                    // New
                    oPlusBaseDBDC.PlusWebUser.InsertOnSubmit(oPlusWebUser);

                // Runs one batch for the whole context: an UPDATE for a loaded row whose values
                // changed, an INSERT for a queued new row, and nothing otherwise. Database errors
                // surface here as exceptions, and the using block still disposes the context.
                oPlusBaseDBDC.SubmitChanges();

                // Read after SubmitChanges so that any value the context writes back to the entity
                // during the insert is what the caller receives; for updates it is simply the ID
                // passed in.
                iReturnVal = oPlusWebUser.WebUserID;

            }

            return iReturnVal;
        }

        /// <summary>
        /// Use this function to read from the DB.
        /// Use cConnectionHelper.GetConnectionStrings(true) as a connection string.
        /// </summary>
        /// <param name="iWebUserID"></param>
        public cWebUserDR GetWebUser(int iWebUserID)
        {
            // Returned even when no row matches, so callers get an object rather than null and
            // must check its fields to detect a miss.
            cWebUserDR oWebUser = new cWebUserDR();

            // Create connection and command
            using (PlusBaseDB oPlusBaseDBDC = new PlusBaseDB(GetConnectionStringAs(true)))
            {
                PlusWebUser oPlusWebUser = new PlusWebUser();

                // Queries with GetConnectionStringAs(true), the same string Save uses;
                // FirstOrDefault yields null when the ID has no row.
                oPlusWebUser = oPlusBaseDBDC.PlusWebUser.Where(w => w.WebUserID == iWebUserID).FirstOrDefault();
                // On a miss the values copied below come from a freshly constructed PlusWebUser,
                // not from the database.
                if (oPlusWebUser == null)
                    // protects against no one being found
                    oPlusWebUser = new PlusWebUser();

                // Always read
                oWebUser.WebUserID = oPlusWebUser.WebUserID;
                // This field list mirrors the one in Save; a column added to one method and not
                // the other is lost on a read-then-save round trip.
                oWebUser.UserName = oPlusWebUser.UserName;
                oWebUser.Password = oPlusWebUser.Password;
                oWebUser.Active = oPlusWebUser.Active;
                oWebUser.FirstName = oPlusWebUser.FirstName;
                oWebUser.LastName = oPlusWebUser.LastName;
                oWebUser.Address1 = oPlusWebUser.Address1;
                oWebUser.Address2 = oPlusWebUser.Address2;
                oWebUser.City = oPlusWebUser.City;
                oWebUser.State = oPlusWebUser.State;
                oWebUser.Zip = oPlusWebUser.Zip;
                oWebUser.County = oPlusWebUser.County;
                oWebUser.EmailAddress = oPlusWebUser.EmailAddress;
                oWebUser.Phone = oPlusWebUser.Phone;
                oWebUser.Fax = oPlusWebUser.Fax;
                oWebUser.WebUserTypeID = oPlusWebUser.WebUserTypeID;
                oWebUser.InvalidAttempts = oPlusWebUser.InvalidAttempts;
                oWebUser.Locked = oPlusWebUser.Locked;
                oWebUser.PasswordChangeDT = oPlusWebUser.PasswordChangeDT;
                oWebUser.AddBy = oPlusWebUser.AddBy;
                oWebUser.AddDT = oPlusWebUser.AddDT;
                oWebUser.ModBy = oPlusWebUser.ModBy;
                oWebUser.ModDT = oPlusWebUser.ModDT;
                oWebUser.CreationLocationID = oPlusWebUser.CreationLocationID;
                oWebUser.Country = oPlusWebUser.Country;
                oWebUser.Comment = oPlusWebUser.Comment;
                oWebUser.LastLocationID = oPlusWebUser.LastLocationID;
                oWebUser.MustChangePW = oPlusWebUser.MustChangePW;
                oWebUser.AllowIndirectEmail = oPlusWebUser.AllowIndirectEmail;
                oWebUser.AllowEmail = oPlusWebUser.AllowEmail;
                oWebUser.TechNumber = oPlusWebUser.TechNumber;
                oWebUser.CellPhone = oPlusWebUser.CellPhone;
                oWebUser.MobileCarrierID = oPlusWebUser.MobileCarrierID;
                oWebUser.SendSystemMessages = oPlusWebUser.SendSystemMessages;
                oWebUser.SendEventLogReports = oPlusWebUser.SendEventLogReports;
                oWebUser.SendScheduledReports = oPlusWebUser.SendScheduledReports;
                oWebUser.SendAppointmentReports = oPlusWebUser.SendAppointmentReports;
                oWebUser.SendWirelessEventReports = oPlusWebUser.SendWirelessEventReports;
                oWebUser.SendMissedAppointmentReports = oPlusWebUser.SendMissedAppointmentReports;
                oWebUser.LastAccessDT = oPlusWebUser.LastAccessDT;
                oWebUser.LastPublicIP = oPlusWebUser.LastPublicIP;
                oWebUser.LastPublicIP = oPlusWebUser.LastPublicIP;
                oWebUser.BrandId = oPlusWebUser.BrandId;
                oWebUser.StateTechID = oPlusWebUser.StateTechID;
                oWebUser.DefaultPage = oPlusWebUser.DefaultPage;
                oWebUser.ZipExtra = oPlusWebUser.ZipExtra;

            }

            return oWebUser;
        }
    }
}

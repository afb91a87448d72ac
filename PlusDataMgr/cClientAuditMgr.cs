/*
 * Reads a client's audit history from the jurisdiction database and turns each returned row into a
 * cClientAuditDR. The single public method gets a connection from the base class and runs
 * usp_ClientAudit_ByClientID with the client and location IDs. It then walks the reader one row at
 * a time, copying each non-null column into a new object with a type-specific conversion. Each
 * object is added to a list, and the list is returned after the command and connection blocks have
 * ended. The class declares no fields of its own, so separate calls do not depend on each other.
 */
using System;
using System.Data;
using Npgsql;
using System.Collections.Generic;
using PlusCommon;
using PlusDataTransfer;

namespace PlusDataMgr
{
    /// <summary>
    /// Data access for a client's audit history, reading through the jurisdiction connection that
    /// the base class supplies.
    /// </summary>
    public class cClientAuditMgr : cDataMgrBase
    {
        /// <summary>
        /// The configuration and jurisdiction connection string go straight to cDataMgrBase. The
        /// constructor does nothing beyond passing them on.
        /// </summary>
        public cClientAuditMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Returns one row per audit record that usp_ClientAudit_ByClientID yields for the client
        /// and location, in the order the procedure returns them. If nothing matches, the list is
        /// empty, never null.
        /// </summary>
        public List<cClientAuditDR> GetCClientAuditsByClientID(Int64 lClientID, int iLocationID)
        {
            // The list is created before the connection opens, so a query with no rows still
            // returns this empty list. If opening, executing or reading throws, no list is
            // returned and any rows already mapped are lost with it.
            List<cClientAuditDR> oCClientAuditDRs = new List<cClientAuditDR>();

            // This relies on GetConnectionJur handing back an open connection, because
            // ExecuteReader throws on a closed one.
            using (NpgsqlConnection oConnJur = GetConnectionJur())
            {
                // The command is created from the connection, so it is already bound to oConnJur
                // and needs no Connection assignment. Disposing the command at the end of this
                // block leaves the connection for the outer using to close.
                using (NpgsqlCommand oCommand = oConnJur.CreateCommand())
                {
                    // StoredProcedure makes CommandText a procedure name rather than SQL text.
                    // Switching to Text would need a full call statement in CommandText instead of
                    // the bare name.
                    oCommand.CommandType = System.Data.CommandType.StoredProcedure;
                    oCommand.CommandText = "usp_ClientAudit_ByClientID";
                    // AddWithValue infers each parameter type from the C# value, so lClientID is
                    // sent as a 64-bit integer and iLocationID as a 32-bit integer. A procedure
                    // declared with other parameter types would need explicit types set here.
                    oCommand.Parameters.AddWithValue("@ClientID", lClientID);
                    oCommand.Parameters.AddWithValue("@LocationID", iLocationID);

                    // Each column below is read by name. If the procedure stops returning any of
                    // these columns, the indexer throws IndexOutOfRangeException on the first row,
                    // even for a column that would always be null.
                    NpgsqlDataReader oDR = oCommand.ExecuteReader();

                    // A column holding DBNull is skipped, so its property keeps whatever value a
                    // new cClientAuditDR starts with. A null column and an unset one therefore
                    // look the same to callers.
                    while (oDR.Read())
                    {
                        // A new object per row keeps values from one audit row out of the next. If
                        // one instance were reused, a column that is null in row two would still
                        // show row one's value.
                        cClientAuditDR oCClientAuditDR = new cClientAuditDR();

                        // ClientAuditID is narrowed to Int32 while ClientID is read as Int64. A
                        // value outside the Int32 range throws OverflowException here and aborts
                        // the whole list.
                        if (oDR["ClientAuditID"] != DBNull.Value) oCClientAuditDR.ClientAuditID = Convert.ToInt32(oDR["ClientAuditID"]);
                        // ClientID is read as Int64 to match the lClientID argument, so a client
                        // ID above the Int32 range survives this line even though ClientAuditID is
                        // narrowed.
                        if (oDR["ClientID"] != DBNull.Value) oCClientAuditDR.ClientID = Convert.ToInt64(oDR["ClientID"]);
                        if (oDR["ClientStatusID"] != DBNull.Value) oCClientAuditDR.ClientStatusID = Convert.ToInt32(oDR["ClientStatusID"]);
                        // LocationID comes from the row itself, not from the iLocationID argument.
                        // It shows what the procedure returned rather than echoing the filter
                        // value.
                        if (oDR["LocationID"] != DBNull.Value) oCClientAuditDR.LocationID = Convert.ToInt32(oDR["LocationID"]);
                        // Text columns go through ToString on the raw value, so a column that
                        // arrives as a number is turned into its text form instead of being
                        // rejected.
                        if (oDR["FirstName"] != DBNull.Value) oCClientAuditDR.FirstName = oDR["FirstName"].ToString();
                        if (oDR["MidName"] != DBNull.Value) oCClientAuditDR.MidName = oDR["MidName"].ToString();
                        if (oDR["LastName"] != DBNull.Value) oCClientAuditDR.LastName = oDR["LastName"].ToString();
                        if (oDR["NameSuffixID"] != DBNull.Value) oCClientAuditDR.NameSuffixID = Convert.ToInt32(oDR["NameSuffixID"]);
                        // Date columns go through Convert.ToDateTime. A string column in an
                        // unexpected format would throw FormatException instead of being skipped.
                        if (oDR["DOB"] != DBNull.Value) oCClientAuditDR.DOB = Convert.ToDateTime(oDR["DOB"]);
                        // Sex is kept as the returned text with no check of length or allowed
                        // values. The address, state and phone fields below are handled the same
                        // way.
                        if (oDR["Sex"] != DBNull.Value) oCClientAuditDR.Sex = oDR["Sex"].ToString();
                        if (oDR["HomeAddr1"] != DBNull.Value) oCClientAuditDR.HomeAddr1 = oDR["HomeAddr1"].ToString();
                        if (oDR["HomeAddr2"] != DBNull.Value) oCClientAuditDR.HomeAddr2 = oDR["HomeAddr2"].ToString();
                        if (oDR["City"] != DBNull.Value) oCClientAuditDR.City = oDR["City"].ToString();
                        if (oDR["State"] != DBNull.Value) oCClientAuditDR.State = oDR["State"].ToString();
                        // Zip stays a string, so a value such as 02134 keeps its leading zero.
                        // Converting it to a number would turn it into 2134.
                        if (oDR["Zip"] != DBNull.Value) oCClientAuditDR.Zip = oDR["Zip"].ToString();
                        if (oDR["BillAddr1"] != DBNull.Value) oCClientAuditDR.BillAddr1 = oDR["BillAddr1"].ToString();
                        if (oDR["BillAddr2"] != DBNull.Value) oCClientAuditDR.BillAddr2 = oDR["BillAddr2"].ToString();
                        if (oDR["BillCity"] != DBNull.Value) oCClientAuditDR.BillCity = oDR["BillCity"].ToString();
                        if (oDR["BillState"] != DBNull.Value) oCClientAuditDR.BillState = oDR["BillState"].ToString();
                        if (oDR["BillZip"] != DBNull.Value) oCClientAuditDR.BillZip = oDR["BillZip"].ToString();
                        if (oDR["County"] != DBNull.Value) oCClientAuditDR.County = oDR["County"].ToString();
                        if (oDR["HomePhone"] != DBNull.Value) oCClientAuditDR.HomePhone = oDR["HomePhone"].ToString();
                        if (oDR["WorkPhone"] != DBNull.Value) oCClientAuditDR.WorkPhone = oDR["WorkPhone"].ToString();
                        if (oDR["WorkExtension"] != DBNull.Value) oCClientAuditDR.WorkExtension = oDR["WorkExtension"].ToString();
                        if (oDR["CellPhone"] != DBNull.Value) oCClientAuditDR.CellPhone = oDR["CellPhone"].ToString();
                        // DLNum is copied exactly as returned, with no trimming or formatting. SSN
                        // further down is handled the same way.
                        if (oDR["DLNum"] != DBNull.Value) oCClientAuditDR.DLNum = oDR["DLNum"].ToString();
                        if (oDR["DLState"] != DBNull.Value) oCClientAuditDR.DLState = oDR["DLState"].ToString();
                        // Flag columns are converted with Convert.ToBoolean. A SQL bit arrives as
                        // bool, and a numeric column would map 0 to false and anything else to
                        // true.
                        if (oDR["ProtPlan"] != DBNull.Value) oCClientAuditDR.ProtPlan = Convert.ToBoolean(oDR["ProtPlan"]);
                        // Program is text while ProgramTypeID below is a separate Int32. This
                        // method keeps both as returned and does not check that they agree.
                        if (oDR["Program"] != DBNull.Value) oCClientAuditDR.Program = oDR["Program"].ToString();
                        if (oDR["ProgStartDate"] != DBNull.Value) oCClientAuditDR.ProgStartDate = Convert.ToDateTime(oDR["ProgStartDate"]);
                        if (oDR["ProgEndDate"] != DBNull.Value) oCClientAuditDR.ProgEndDate = Convert.ToDateTime(oDR["ProgEndDate"]);
                        // ProgLen is a bare Int32 and ProgLenUnit is separate text. Nothing here
                        // combines or validates them, so callers must read the two together.
                        if (oDR["ProgLen"] != DBNull.Value) oCClientAuditDR.ProgLen = Convert.ToInt32(oDR["ProgLen"]);
                        if (oDR["ProgLenUnit"] != DBNull.Value) oCClientAuditDR.ProgLenUnit = oDR["ProgLenUnit"].ToString();
                        if (oDR["ProgramTypeID"] != DBNull.Value) oCClientAuditDR.ProgramTypeID = Convert.ToInt32(oDR["ProgramTypeID"]);
                        // MonIntvl is narrowed to a byte, so a stored value above 255 or below 0
                        // throws OverflowException and ends the read.
                        if (oDR["MonIntvl"] != DBNull.Value) oCClientAuditDR.MonIntvl = Convert.ToByte(oDR["MonIntvl"]);
                        // MonIntvlUnit pairs with the byte MonIntvl above in the same way, and
                        // both stay as separate raw fields.
                        if (oDR["MonIntvlUnit"] != DBNull.Value) oCClientAuditDR.MonIntvlUnit = oDR["MonIntvlUnit"].ToString();
                        if (oDR["SSN"] != DBNull.Value) oCClientAuditDR.SSN = oDR["SSN"].ToString();
                        if (oDR["CaseNum"] != DBNull.Value) oCClientAuditDR.CaseNum = oDR["CaseNum"].ToString();
                        if (oDR["FeeGroupID"] != DBNull.Value) oCClientAuditDR.FeeGroupID = Convert.ToInt32(oDR["FeeGroupID"]);
                        if (oDR["Cause"] != DBNull.Value) oCClientAuditDR.Cause = oDR["Cause"].ToString();
                        if (oDR["Bond"] != DBNull.Value) oCClientAuditDR.Bond = oDR["Bond"].ToString();
                        if (oDR["MSL"] != DBNull.Value) oCClientAuditDR.MSL = oDR["MSL"].ToString();
                        if (oDR["DISPCode"] != DBNull.Value) oCClientAuditDR.DISPCode = oDR["DISPCode"].ToString();
                        // Each date column converts on its own, so one row can have some dates set
                        // and others left at the default of a new cClientAuditDR.
                        if (oDR["ArrestDt"] != DBNull.Value) oCClientAuditDR.ArrestDt = Convert.ToDateTime(oDR["ArrestDt"]);
                        if (oDR["InstByDt"] != DBNull.Value) oCClientAuditDR.InstByDt = Convert.ToDateTime(oDR["InstByDt"]);
                        if (oDR["DelinqStatDT"] != DBNull.Value) oCClientAuditDR.DelinqStatDT = Convert.ToDateTime(oDR["DelinqStatDT"]);
                        if (oDR["ReportingAgencyID"] != DBNull.Value) oCClientAuditDR.ReportingAgencyID = Convert.ToInt32(oDR["ReportingAgencyID"]);
                        if (oDR["OptionSettingID"] != DBNull.Value) oCClientAuditDR.OptionSettingID = Convert.ToInt32(oDR["OptionSettingID"]);
                        if (oDR["LanguageID"] != DBNull.Value) oCClientAuditDR.LanguageID = Convert.ToInt32(oDR["LanguageID"]);
                        // Archived is only copied as a value. This method does not drop archived
                        // rows, so any such filtering has to happen in the procedure.
                        if (oDR["Archived"] != DBNull.Value) oCClientAuditDR.Archived = Convert.ToBoolean(oDR["Archived"]);
                        if (oDR["Referral"] != DBNull.Value) oCClientAuditDR.Referral = oDR["Referral"].ToString();
                        if (oDR["CourtName"] != DBNull.Value) oCClientAuditDR.CourtName = oDR["CourtName"].ToString();
                        if (oDR["Email"] != DBNull.Value) oCClientAuditDR.Email = oDR["Email"].ToString();
                        if (oDR["Employer"] != DBNull.Value) oCClientAuditDR.Employer = oDR["Employer"].ToString();
                        if (oDR["ProgApprovalDate"] != DBNull.Value) oCClientAuditDR.ProgApprovalDate = Convert.ToDateTime(oDR["ProgApprovalDate"]);
                        if (oDR["ProgEOPEligibleDate"] != DBNull.Value) oCClientAuditDR.ProgEOPEligibleDate = Convert.ToDateTime(oDR["ProgEOPEligibleDate"]);
                        // AddBy and ModBy are read as Int32 while AddDT and ModDT are read as
                        // dates. Who made a change and when are kept as separate fields for both
                        // creation and last modification.
                        if (oDR["AddBy"] != DBNull.Value) oCClientAuditDR.AddBy = Convert.ToInt32(oDR["AddBy"]);
                        if (oDR["AddDT"] != DBNull.Value) oCClientAuditDR.AddDT = Convert.ToDateTime(oDR["AddDT"]);
                        if (oDR["ModBy"] != DBNull.Value) oCClientAuditDR.ModBy = Convert.ToInt32(oDR["ModBy"]);
                        if (oDR["ModDT"] != DBNull.Value) oCClientAuditDR.ModDT = Convert.ToDateTime(oDR["ModDT"]);
                        if (oDR["Country"] != DBNull.Value) oCClientAuditDR.Country = oDR["Country"].ToString();
                        if (oDR["BillCountry"] != DBNull.Value) oCClientAuditDR.BillCountry = oDR["BillCountry"].ToString();
                        if (oDR["ConvictedDT"] != DBNull.Value) oCClientAuditDR.ConvictedDT = Convert.ToDateTime(oDR["ConvictedDT"]);
                        if (oDR["Delinquent"] != DBNull.Value) oCClientAuditDR.Delinquent = Convert.ToBoolean(oDR["Delinquent"]);
                        if (oDR["DelinquentDT"] != DBNull.Value) oCClientAuditDR.DelinquentDT = Convert.ToDateTime(oDR["DelinquentDT"]);
                        if (oDR["ReasonToNotify"] != DBNull.Value) oCClientAuditDR.ReasonToNotify = oDR["ReasonToNotify"].ToString();
                        if (oDR["Notify"] != DBNull.Value) oCClientAuditDR.Notify = Convert.ToBoolean(oDR["Notify"]);
                        if (oDR["NotifyDate"] != DBNull.Value) oCClientAuditDR.NotifyDate = Convert.ToDateTime(oDR["NotifyDate"]);
                        if (oDR["AlertMessage"] != DBNull.Value) oCClientAuditDR.AlertMessage = oDR["AlertMessage"].ToString();
                        if (oDR["ITClient"] != DBNull.Value) oCClientAuditDR.ITClient = oDR["ITClient"].ToString();
                        // MonitorDiscount is read with Convert.ToInt32, so a fractional source
                        // value is rounded to the nearest integer, with ties going to the even
                        // number. For example, 2.5 becomes 2 and 3.5 becomes 4.
                        if (oDR["MonitorDiscount"] != DBNull.Value) oCClientAuditDR.MonitorDiscount = Convert.ToInt32(oDR["MonitorDiscount"]);
                        if (oDR["LossProtection"] != DBNull.Value) oCClientAuditDR.LossProtection = Convert.ToBoolean(oDR["LossProtection"]);
                        if (oDR["ProgSuspendDT"] != DBNull.Value) oCClientAuditDR.ProgSuspendDT = Convert.ToDateTime(oDR["ProgSuspendDT"]);
                        if (oDR["Indigent"] != DBNull.Value) oCClientAuditDR.Indigent = Convert.ToBoolean(oDR["Indigent"]);
                        if (oDR["InCollection"] != DBNull.Value) oCClientAuditDR.InCollection = Convert.ToBoolean(oDR["InCollection"]);
                        if (oDR["NSFWarn"] != DBNull.Value) oCClientAuditDR.NSFWarn = Convert.ToBoolean(oDR["NSFWarn"]);
                        // AuditDT is converted like every other date. The list is not sorted here,
                        // so any ordering by AuditDT has to come from the procedure.
                        if (oDR["AuditDT"] != DBNull.Value) oCClientAuditDR.AuditDT = Convert.ToDateTime(oDR["AuditDT"]);
                        if (oDR["ClientTypeID"] != DBNull.Value) oCClientAuditDR.ClientTypeID = Convert.ToInt32(oDR["ClientTypeID"]);
                        if (oDR["ConvictionCountyID"] != DBNull.Value) oCClientAuditDR.ConvictionCountyID = Convert.ToInt32(oDR["ConvictionCountyID"]);
                        if (oDR["ConvictionStateID"] != DBNull.Value) oCClientAuditDR.ConvictionStateID = Convert.ToInt32(oDR["ConvictionStateID"]);
                        if (oDR["IndianNum"] != DBNull.Value) oCClientAuditDR.IndianNum = oDR["IndianNum"].ToString();
                        // SystemUser and PCName are copied as plain text, exactly as the procedure
                        // returns them.
                        if (oDR["SystemUser"] != DBNull.Value) oCClientAuditDR.SystemUser = oDR["SystemUser"].ToString();
                        if (oDR["PCName"] != DBNull.Value) oCClientAuditDR.PCName = oDR["PCName"].ToString();
                        if (oDR["NonCompliant"] != DBNull.Value) oCClientAuditDR.NonCompliant = Convert.ToBoolean(oDR["NonCompliant"]);
                        // BrandId is read by that exact name. The indexer is not case-sensitive
                        // only if the reader falls back to a case-insensitive match, so keep the
                        // spelling aligned with the procedure's column.
                        if (oDR["BrandId"] != DBNull.Value) oCClientAuditDR.BrandId = Convert.ToInt32(oDR["BrandId"]);
                        if (oDR["MMUProgStartDt"] != DBNull.Value) oCClientAuditDR.MMUProgStartDt = Convert.ToDateTime(oDR["MMUProgStartDt"]);
                        if (oDR["MMUProgEndDt"] != DBNull.Value) oCClientAuditDR.MMUProgEndDt = Convert.ToDateTime(oDR["MMUProgEndDt"]);
                        // EmailContact, PhoneContact and TextContact are three separate flags. All
                        // three can be true at once, and none is derived from PreferredContactID
                        // further down.
                        if (oDR["EmailContact"] != DBNull.Value) oCClientAuditDR.EmailContact = Convert.ToBoolean(oDR["EmailContact"]);
                        if (oDR["PhoneContact"] != DBNull.Value) oCClientAuditDR.PhoneContact = Convert.ToBoolean(oDR["PhoneContact"]);
                        if (oDR["TextContact"] != DBNull.Value) oCClientAuditDR.TextContact = Convert.ToBoolean(oDR["TextContact"]);
                        if (oDR["DeInstallAuthorized"] != DBNull.Value) oCClientAuditDR.DeInstallAuthorized = Convert.ToBoolean(oDR["DeInstallAuthorized"]);
                        if (oDR["MMUPaidToDate"] != DBNull.Value) oCClientAuditDR.MMUPaidToDate = Convert.ToDateTime(oDR["MMUPaidToDate"]);
                        if (oDR["IndigentExpDate"] != DBNull.Value) oCClientAuditDR.IndigentExpDate = Convert.ToDateTime(oDR["IndigentExpDate"]);
                        if (oDR["DLStatusTypeID"] != DBNull.Value) oCClientAuditDR.DLStatusTypeID = Convert.ToInt32(oDR["DLStatusTypeID"]);
                        if (oDR["ConvictionCourtID"] != DBNull.Value) oCClientAuditDR.ConvictionCourtID = Convert.ToInt32(oDR["ConvictionCourtID"]);
                        // Money and rate columns are read as decimal to keep their exact scale.
                        // Reading them as double could change the cents.
                        if (oDR["DailyMonitoringRate"] != DBNull.Value) oCClientAuditDR.DailyMonitoringRate = Convert.ToDecimal(oDR["DailyMonitoringRate"]);
                        if (oDR["DLExpirationDate"] != DBNull.Value) oCClientAuditDR.DLExpirationDate = Convert.ToDateTime(oDR["DLExpirationDate"]);
                        // MobileCarrierID and TextReminder are read independently, and nothing
                        // here checks that a carrier is set when reminders are on.
                        if (oDR["MobileCarrierID"] != DBNull.Value) oCClientAuditDR.MobileCarrierID = Convert.ToInt32(oDR["MobileCarrierID"]);
                        if (oDR["TextReminder"] != DBNull.Value) oCClientAuditDR.TextReminder = Convert.ToBoolean(oDR["TextReminder"]);
                        if (oDR["HearAboutID"] != DBNull.Value) oCClientAuditDR.HearAboutID = Convert.ToInt32(oDR["HearAboutID"]);
                        if (oDR["PromoID"] != DBNull.Value) oCClientAuditDR.PromoID = Convert.ToInt32(oDR["PromoID"]);
                        // Period is read as a plain Int32 with no unit attached in this row.
                        if (oDR["Period"] != DBNull.Value) oCClientAuditDR.Period = Convert.ToInt32(oDR["Period"]);
                        // InstallFee, MonitorFee and RemovalFee use Convert.ToDecimal like
                        // DailyMonitoringRate, so a stored 12.50 comes back as 12.50m rather than
                        // a nearby double.
                        if (oDR["InstallFee"] != DBNull.Value) oCClientAuditDR.InstallFee = Convert.ToDecimal(oDR["InstallFee"]);
                        if (oDR["MonitorFee"] != DBNull.Value) oCClientAuditDR.MonitorFee = Convert.ToDecimal(oDR["MonitorFee"]);
                        if (oDR["RemovalFee"] != DBNull.Value) oCClientAuditDR.RemovalFee = Convert.ToDecimal(oDR["RemovalFee"]);
                        if (oDR["ReferralID"] != DBNull.Value) oCClientAuditDR.ReferralID = Convert.ToInt32(oDR["ReferralID"]);
                        if (oDR["PreferredContactID"] != DBNull.Value) oCClientAuditDR.PreferredContactID = Convert.ToInt32(oDR["PreferredContactID"]);
                        if (oDR["FeeGroupTypeID"] != DBNull.Value) oCClientAuditDR.FeeGroupTypeID = Convert.ToInt32(oDR["FeeGroupTypeID"]);
                        // HearAboutName sits beside HearAboutID, so each row carries both the ID
                        // and its name as the procedure returned them. No lookup is done here.
                        if (oDR["HearAboutName"] != DBNull.Value) oCClientAuditDR.HearAboutName = oDR["HearAboutName"].ToString();
                        if (oDR["UnifiedOptionID"] != DBNull.Value) oCClientAuditDR.UnifiedOptionID = Convert.ToInt32(oDR["UnifiedOptionID"]);
                        if (oDR["ConvictionLevelTypeID"] != DBNull.Value) oCClientAuditDR.ConvictionLevelTypeID = Convert.ToInt32(oDR["ConvictionLevelTypeID"]);
                        // WebUserName is the last column read. Extra columns the procedure returns
                        // are ignored, so a new column appears in the object only after a matching
                        // line is added.
                        if (oDR["WebUserName"] != DBNull.Value) oCClientAuditDR.WebUserName = oDR["WebUserName"].ToString();

                        // Every row adds a new object, so duplicate rows from the procedure show
                        // up as duplicate entries.
                        oCClientAuditDRs.Add(oCClientAuditDR);
                    }
                }

                // The connection closes here, after the reader loop ends. The reader has to be
                // finished with the connection before it closes.
                oConnJur.Close();
            }
            // The list is returned after the command and connection blocks have ended. It contains
            // only plain objects and no live database handles.
            return oCClientAuditDRs;

        }

    }
}

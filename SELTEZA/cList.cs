/*
 * Jurisdiction-specific subclasses of the base business objects: a client list limited to two
 * report statuses, a vehicle that also requires a VIN, and a client and enrollment pair that track
 * grant money. Grant money lives in two repository sets: grant rows hold a pool and a per-client
 * amount, and client enroll rows hold the client's remaining amount. A successful enrollment save
 * calls cClient.SetGrantEnrollStatus, which moves one per-client amount from a grant pool into a
 * new enroll row; dismissal moves untouched amounts back. Loading a client, or building a
 * vehicle-verify row, sums the client's funded enroll rows into a base amount and a balance.
 */
#region

using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using PlusBusi;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;
using PlusResource;

#endregion

namespace SELTEZA
{
    /// <summary>
    /// Transaction Object for Client List Pagina
    /// </summary>
    public class cList : PlusBusi.cList
    {
        #region Constructors

        public cList()
        {
        }

        /// <summary>
        ///     Constructor
        /// </summary>
        public cList(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        {
        }

        #endregion

        public override List<cTupleID> GetReportStatusTypeList()
        {
            // Builds the list from scratch without calling the base, so exactly Closed and Deleted
            // are returned.
            return new List<cTupleID> {new cTupleID(ReportStatusID.Closed), new cTupleID(ReportStatusID.Deleted)};
        }
    }


    [Serializable]
    [XmlType("SELTEZA.cVehicle")]
    public class cVehicle : PlusBusi.cVehicle
    {
        #region Constructors

        public cVehicle()
        {
        }

        public cVehicle(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null)
            : base(oJurInfo, oConfigInfo)
        {
        }

        #endregion

        public override void LoadRequiredVehicleServiceFields()
        {
            base.LoadRequiredVehicleServiceFields();

            // Runs after the base has set its required fields, so VIN is added on top of whatever
            // the base requires.
            SetRequiredField("VIN", true);
        }
    }

    [Serializable]
    [XmlType("SELTEZA.cClient")]
    public class cClient : PlusBusi.cClient
    {
        #region Properties

        //Spec1
        private decimal m_nGrantBaseAmt;
        /// <summary>
        /// Read-only view of the base amount; JurSpecD1 below reads and writes the same field, so
        /// setting either one changes both.
        /// </summary>
        public decimal GrantBaseAmount { get { return m_nGrantBaseAmt; } }

        public decimal JurSpecD1 { get { return m_nGrantBaseAmt; } set { m_nGrantBaseAmt = value; } }

        //Spec2
        private decimal m_nGrantBalance;
        /// <summary>
        /// Read-only view of the balance, shared with JurSpecD2 in the same way.
        /// </summary>
        public decimal GrantBalance { get { return m_nGrantBalance; } }

        public decimal JurSpecD2 { get { return m_nGrantBalance; } set { m_nGrantBalance = value; } }

        #endregion

        #region Constructors

        public cClient()
        {
        }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        {
        }

        #endregion

        #region Business Methods - GrantAmountRemaining field is dependent on Grant Enroll and Grant Dismiss

        public override void LoadClient(long iClientID)
        {
            base.LoadClient(iClientID);
            // The grant fields are filled after the base load, which sets ClientID. An empty
            // return leaves AlertMessage as it was.
            AlertMessage += PopulateGrantFields();
        }

        public decimal GetMNGrantBaseAndBalance(long iClientID, out decimal nGrantAmountRemaining)
        {
            // Grouping by the constant 1 puts all matching rows into one group, so one query
            // yields both totals. Only rows with money left and a positive per-client amount
            // count. Example: rows with 300 and 0 remaining under 500-per-client grants give a
            // base of 500 and a balance of 300.
            var oDataSnapshot = (from x in RepoJur().MNClientGrantEnrolls
                                 where x.ClientID == iClientID && x.GrantAmountRemaining > 0 &&
                                       x.MNHennepinCountyGrant.GrantAmountPerClient > 0
                                 group x by 1
                                 into g
                                 select new
                                 {
                                     GrantAmountPerClient = g.Sum(y => y.MNHennepinCountyGrant.GrantAmountPerClient),
                                     GrantAmountRemaining = g.Sum(y => y.GrantAmountRemaining)
                                 }).FirstOrDefault();

            // With no qualifying rows there is no group, so both results are 0.
            if (oDataSnapshot == null)
            {
                nGrantAmountRemaining = 0;
                return 0;
            }
            else
            {
                nGrantAmountRemaining = oDataSnapshot.GrantAmountRemaining;
                return oDataSnapshot.GrantAmountPerClient;
            }
        }

        public string PopulateGrantFields()
        {
            // Without a repository or database, both fields and GrantEnroll keep their earlier
            // values, but the message below is still built from the old balance.
            if (RepoJur() != null && RepoJur().GetDatabase() != null)
            {
                // The balance field is filled through the out parameter in the same call.
                // GrantEnroll becomes true whenever any funded enrollment exists.
                m_nGrantBaseAmt = GetMNGrantBaseAndBalance(cNull.ToSysInt64(ClientID), out m_nGrantBalance);

                //Check if Enrolled in a Grant.
                GrantEnroll = (m_nGrantBaseAmt > 0);
            }
            var sMNInfo = "";
            // The balance figure is placed between two resource texts and is only shown when it is
            // above zero.
            if (m_nGrantBalance > 0)
            {
                sMNInfo = LangResource("USA").GetTextC(ResTextClient.GrantEnrollInProgramSummarySCKL6Widget) +
                          m_nGrantBalance + LangResource("USA").GetTextC(ResTextClient.GrantEnrollPlaceholder);
            }

            return sMNInfo;
        }

        public override void LoadGetClientFields()
        {
            base.LoadGetClientFields();
            // The base field setup runs first, then GrantEnroll is made visible.
            SetShowField("GrantEnroll", true);
        }

        public string SetGrantEnrollStatus(long iClientID, bool bEnrollType)
        {
            //Do at Save.
            if (bEnrollType) //Enrolled
            {
                // The same date is used both to pick a grant by its date range and as the new
                // row's EnrollDate.
                var oToday = DateTime.Today;

                // Takes the first grant that is active today and still has enough money left for a
                // full per-client amount. When more than one grant qualifies, the query sets no
                // order between them.
                var oGrant = RepoJur().MNHennepinCountyGrants.FirstOrDefault(
                    x => x.GrantAmountRemaining > 0 && x.GrantAmountRemaining >= x.GrantAmountPerClient &&
                         x.StartDate <= oToday && x.EndDate >= oToday);

                // If there is no open grant or the client already exists in it
                if (oGrant == null || oGrant.MNClientGrantEnrolls.Any(x => x.ClientID == iClientID))
                {
                    // This totals money still unspent across all of the client's enroll rows, not
                    // just those in this grant. Example: rows with 200 and 100 left give 300 in
                    // the message. A zero total returns the stopped text instead.
                    var nRemainingGrantSumNotDismissed = RepoJur().MNClientGrantEnrolls.Where(
                        x => x.ClientID == iClientID
                             && x.GrantAmountRemaining > 0).Select(x => x.GrantAmountRemaining)
                        .Sum();

                    if (nRemainingGrantSumNotDismissed > 0)
                    {
                        return
                            LangResource("USA").GetTextC(
                                ResTextClient.GrantEnrollSequentialGrantsPreventsEnrollmentAlertBusinessLogic) +
                            nRemainingGrantSumNotDismissed +
                            LangResource("USA").GetTextC(ResTextClient.GrantEnrollAmountSuffix);
                    }
                    else
                    {
                        return
                            LangResource("USA").GetTextC(ResTextClient.GrantEnrollSequentialGrantsStopped);
                    }
                }

                // The new row gets the full per-client amount and the pool drops by the same
                // amount. Both changes are saved in one SaveChanges. Example: pool 1000,
                // per-client 250 gives a row of 250 and a pool of 750. Because the query required
                // pool >= per-client, the pool cannot go below zero here.
                var oNew = new MNClientGrantEnroll();
                oNew.HennepinCountyGrantID = oGrant.HennepinCountyGrantID;
                oNew.ClientID = iClientID;
                oNew.GrantAmountRemaining = oGrant.GrantAmountPerClient;
                oNew.EnrollDate = oToday;
                RepoJur().MNClientGrantEnrolls.Add(oNew);
                oGrant.GrantAmountRemaining -= oGrant.GrantAmountPerClient;
                RepoJur().SaveChanges();

                return LangResource("USA").GetTextC(ResTextClient.GrantEnrollSummaryLabelCL6616Widget) +
                       oGrant.GrantAmountPerClient +
                       LangResource("USA").GetTextC(ResTextClient.GrantEnrollAmountSuffix);
            }
            //Do at Save.
            else //Dismissed
            {
                // This loads every row for the client, including rows with nothing left.
                var oClientEnrolledAndDismissed = RepoJur().MNClientGrantEnrolls
                    .Where(x => x.ClientID == iClientID)
                    .ToList();

                if (oClientEnrolledAndDismissed.Count > 0)
                {
                    foreach (var oGrantClient in oClientEnrolledAndDismissed)
                    {
                        // A row whose remaining amount differs from its grant's per-client amount
                        // counts as partly spent. The method then saves pending changes, including
                        // rows already restored earlier in this loop, and returns at once, leaving
                        // later rows untouched.
                        if (oGrantClient.GrantAmountRemaining !=
                            oGrantClient.MNHennepinCountyGrant.GrantAmountPerClient)
                        {
                            RepoJur().SaveChanges();
                            return
                                LangResource("USA").GetTextC(
                                    ResTextClient.GrantEnrollAlreadyEnrolledMoneyWillNotBeAddedBackAlertBusinessLogic);
                        }
                        else
                        {
                            // For an untouched row, the full per-client amount goes back to the
                            // pool before the row is removed. Example: pool 750 and per-client 250
                            // give a pool of 1000.
                            oGrantClient.MNHennepinCountyGrant.GrantAmountRemaining += oGrantClient.MNHennepinCountyGrant.GrantAmountPerClient;
                            oGrantClient.GrantAmountRemaining = 0;
                            RepoJur().MNClientGrantEnrolls.Remove(oGrantClient);
                        }
                    }
                    RepoJur().SaveChanges();
                    return LangResource("USA").GetTextC(ResTextClient.GrantEnrollUpdatedGrantRecordBusinessLogic);
                }
                // When the client has no rows, nothing is saved.
                return LangResource("USA").GetTextC(ResTextClient.GrantEnrollNotEnrolledLabelCL8473Widget);
            }
        }

        public override cClientVehicleVerifyDR GetClientVehicleVerify(long iClientID, string sSerial)
        {
            var oDR = base.GetClientVehicleVerify(iClientID, sSerial);
            if (oDR != null)
            {
                decimal nGrantAmountRemaining;
                // The verify row gets the same base and balance pair as PopulateGrantFields, but
                // only when the base returned a row.
                oDR.JurSpecD1 = GetMNGrantBaseAndBalance(iClientID, out nGrantAmountRemaining);
                oDR.JurSpecD2 = nGrantAmountRemaining;
            }
            return oDR;
        }

        public bool IsGrantEnrollChangable()
        {
            // ToSysBoolean decides enrollment, so any value it does not convert to true takes the
            // not-enrolled branch. For an enrolled client, the result is false once any money is
            // spent or when both amounts are zero. Example: base 500 and balance 300 give false;
            // base 500 and balance 500 give true.
            if (cNull.ToSysBoolean(GrantEnroll))
            {
                //If client is enrolled:
                if (GrantBalance < GrantBaseAmount)
                {
                    //If his current balance is less then his original balance:
                    //Grant Dismiss should be set to false
                    //so they don't remake the grant
                    return false;
                }
                //or if there is a 0 balance
                if ((GrantBalance == 0) & (GrantBaseAmount == 0))
                {
                    return false;
                }
                return true;
            }
            else //If client is not EXPLICITLY enrolled
            {
                //Add another grant to his tally
                return true;
            }
        }
        #endregion

        public override List<cValidationError> SaveClient(WebUserID AuditID, bool bFromService)
        {
            // Passes straight to the base save, with no grant handling of its own.
            return base.SaveClient(AuditID, bFromService);
        }
    }

    [Serializable]
    [XmlType("SELTEZA.cClientEnroll")]
    public class cClientEnroll : PlusBusi.cClientEnroll
    {
        #region Constructors

        public cClientEnroll()
        {
        }

        /// <summary>
        ///     Constructor
        /// </summary>
        public cClientEnroll(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        {
        }

        #endregion

        public override List<cValidationError> SaveClientEnroll(WebUserID AuditID, int iLeadID = 0, List<cValidationError> oWarnings = null,
            bool bIsMMUOnly = false)
        {
            // ClientID and the errors are checked only after the base save has run.
            var cErrs = base.SaveClientEnroll(AuditID, iLeadID, oWarnings, bIsMMUOnly);

            // Enroll client in approriate grant.
            var nClientID = cNull.ToSysInt64(ClientID);
            // Enrollment runs only after a base save that returned no errors, for a saved client who
            // asked for a grant. A caller that passes no warnings list never triggers enrollment.
            if (nClientID > 0 && cNull.ToSysBoolean(GrantEnroll) && oWarnings != null &&
                (cErrs == null || cErrs.Count == 0))
            {
                // A fresh cClient performs the enrollment. Its message becomes a warning with an
                // empty field name, whether it reports success or a refusal.
                var oClient = Create<cClient>();
                var sMessage = oClient.SetGrantEnrollStatus(nClientID, true);
                oWarnings.Add(new cValidationError("", sMessage));
            }
            return cErrs;
        }

        public override void LoadGetClientEnrollFields()
        {
            base.LoadGetClientEnrollFields();
            // The base field setup runs first, then GrantEnroll is made visible on the enrollment
            // form.
            SetShowField("GrantEnroll", true);
        }
    }

    class cMNReportClientIDVehicleIDDR
    {
        #region Properties

        public long ClientID { get; set; }
        /// <summary>
        /// The nullable type lets a client appear without a vehicle.
        /// </summary>
        public long? VehicleID { get; set; }

        #endregion
    }


    /// <summary>
    /// Flat row shape for report entries, holding client identity, event and return details.
    /// </summary>
    public class cMNReportDR
    {
        #region Properties

        public int MNReportID { get; set; }
        public int MNReportTypeID { get; set; }
        public int EventlogID { get; set; }
        public long ClientID { get; set; }
        public DateTime SentDT { get; set; }
        public string FirstName { get; set; }
        public string MidName { get; set; }
        public string LastName { get; set; }
        public DateTime DOB { get; set; }
        public string DLNum { get; set; }
        public string VIN { get; set; }
        public DateTime EventDT { get; set; }
        public string Message { get; set; }
        public int EventlogDetailID1 { get; set; }
        public int EventlogDetailID2 { get; set; }
        public int EventlogDetailID3 { get; set; }
        public DateTime ReturnDT { get; set; }
        public string ReturnMessage { get; set; }
        public int Replaces { get; set; }
        public bool Hide { get; set; }
        public bool Approved { get; set; }

        #endregion
    }

    [Serializable]
    public class cMNReportSearchCriteria
    {
        #region Properties

        /// <summary>
        /// ClientID is a string here, while the rows above keep it as a long.
        /// </summary>
        public string ClientID { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public DateTime EventDT { get; set; }
        public string DLNum { get; set; }

        #endregion
    }
}

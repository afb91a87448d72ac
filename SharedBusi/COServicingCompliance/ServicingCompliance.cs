/*
 * Drives an ignition-interlock servicing account through a remote web client: install and removal
 * eligibility, install, monthly check-in, license-plate update, removal, and linking to a vehicle
 * the service already knows. Subclasses supply the Account record, the ClientData, the Client and
 * persistence, and each public operation follows the same path. It returns false at once when
 * ClientData is null, builds a request from ClientData and Account, and runs the call through
 * WebCall. Any returned error codes are copied into msg; on success Account is changed and
 * UpdateAccount persists it. GetInterlockVehicles sets m_LicensePlateChanged, which a later
 * CheckInVehicle reads. ChangeVehicle clears Account and ClientData, so both must be set again
 * before further calls.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SharedBusiCommon.COServicingCompliance;
using PlusClientData.GARNORENWebServices;
using GARNORENWebServices = PlusClientData.GARNORENWebServices;
using Newtonsoft.Json.Linq;

namespace SharedBusi.COServicingCompliance
{
    public abstract class ServicingCompliance
    {
        /// <summary>
        /// Members number 1 through 7 in declaration order, from Install up to
        /// GetInterlockVehicles.
        /// </summary>
        protected enum RecordType
        {
            Install = 1, Removal, CheckIn, UpdateLicensePlate, InstallEligibility, RemovalEligibility, GetInterlockVehicles
        }

        /// <summary>
        /// Members number 1 through 10 in declaration order, and RemovalReasonString sends that
        /// number to the service, so inserting a member in the middle would shift the code of every
        /// later reason.
        /// </summary>
        public enum RemovalReason
        {
            InterlockRequirementOver = 1, UnderRestraint, CustomerChangingVendor, CustomerDoesNotWishToContinueProgram, CustomerMovingOutOfState,
            /// <summary>
            /// The three aliases share values with the members they name: END_OF_PROGRAM is 1,
            /// ManufactureChangeOut is 3 and VehicleChange is 9. They therefore send the same codes
            /// as those members.
            /// </summary>
            Deceased, CustomerNonCompliant, DivorceSeperation, VehicleChangeSold, VehicleInAccident,
            // the callers' names for three of the reasons
            END_OF_PROGRAM = InterlockRequirementOver, VehicleChange = VehicleChangeSold, ManufactureChangeOut = CustomerChangingVendor
        }

        /// <summary>
        /// Stays -1 until ChangeVehicle assigns it. It is passed to the install, check-in and
        /// removal calls and stored as VehicleId in every Account this class creates.
        /// </summary>
        protected long m_VehicleId = -1;
        /// <summary>
        /// Set to true only by GetInterlockVehicles; nothing in this class sets it back to false.
        /// </summary>
        protected bool m_LicensePlateChanged = false; //CheckIn function should check for changed license plate when comparing data

        protected ServicingCompliance()
        {

        }


        /// <summary>
        /// May be null, which IsInstalled allows for. RemovalEligibility, UpdateLicensePlate and
        /// CheckInVehicle read Account before their try blocks, so a null Account there throws to
        /// the caller instead of returning false.
        /// </summary>
        protected abstract ServicingComplianceDO Account { get; set; }
        public abstract ClientVehicleDetails ClientData { get; set; }
        protected abstract LMGWSWCFClient Client { get; }

        /// <summary>
        /// Called after each successful change to Account so the subclass can persist it.
        /// </summary>
        protected abstract void UpdateAccount();
        protected abstract void InsertXmitRecord(RecordType recordType, string data);
        /// <summary>
        /// UpdateLicensePlate calls this with the message the service wrote back and the error
        /// list, whether or not errors came back.
        /// </summary>
        protected abstract void UpdateXmitRecord(string message, Errors errors, string customError = null);

        /// <summary>
        /// Runs a web call with no SynchronizationContext: on a UI thread, blocked in the call, Mono's HTTP client may post a
        /// step of the request to that thread's context, and the call would hang until its SendTimeout.
        /// </summary>
        protected static T WebCall<T>(Func<T> fCall)
        {
            // The current context is saved so the finally block can put it back, even when the
            // call throws.
            System.Threading.SynchronizationContext oContext = System.Threading.SynchronizationContext.Current;
            System.Threading.SynchronizationContext.SetSynchronizationContext(null);
            try
            {
                return fCall();
            }
            finally
            {
                System.Threading.SynchronizationContext.SetSynchronizationContext(oContext);
            }
        }

        protected static void WebCall(Action aCall)
        {
            // Wraps the action in a Func that returns a dummy 0 so both overloads share one
            // context-handling path.
            WebCall(() => { aCall(); return 0; });
        }

        /// <summary>
        /// Eligible only when the service returns no errors and the current local time has reached
        /// EligibilityDate. On an exception it returns false and leaves msg unchanged, so a caller
        /// can tell a failed call from an ineligible driver.
        /// </summary>
        public virtual bool InstallEligibility(ref WebServiceErrors msg)
        {
            if (ClientData == null)
                return false;
            bool eligible;
            DriverEligibilityResult r = new DriverEligibilityResult();
            Errors e = new Errors();

            Driver d = new Driver
            {
                DriversDateOfBirth = ClientData.DriverDateOfBirth,
                DriversLicenseNumber = ClientData.DriversLicenseNumber,
                SubVendor = new SubVendor
                {
                    SubVendorId = ClientData.LocationId,
                    SubVendorName = ClientData.LocationName
                }
            };
            try {
                JObject.FromObject(d).ToString();
                // The lambda captures the locals r and e, so whatever the client writes into them
                // is visible here after WebCall returns.
                WebCall(() => Client.GetDriverEligibility(d, ref r, ref e));
                JObject.FromObject(r).ToString();
            }
            catch (Exception)
            {
                return false;
            }
            // Any error code counts as ineligible, whatever r holds.
            if (e.Any())
            {
                msg = new WebServiceErrors(e.Select(ec => ec.ErrorCode));
                eligible = false;
            }
            else
                eligible = DateTime.Now >= r.EligibilityDate;

            return eligible;
        }

        /// <summary>
        /// Works like InstallEligibility, but the request uses the stored account id and
        /// eligibility is reached at InterlockEndDate.
        /// </summary>
        public virtual bool RemovalEligibility(ref WebServiceErrors msg)
        {
            if (ClientData == null)
                return false;
            bool eligible;
            DriverRemovalEligibilityResult r = new DriverRemovalEligibilityResult();
            Errors e = new Errors();

            DriverRemovalEligibilityParameters d = new DriverRemovalEligibilityParameters
            {
                AccountId = Account.AccountId,
                SubVendor = new SubVendor
                {
                    SubVendorId = ClientData.LocationId,
                    SubVendorName = ClientData.LocationName
                }
            };
            try
            {
                JObject.FromObject(d).ToString();
                WebCall(() => Client.GetDriverRemovalEligibility(d, ref r, ref e));
                JObject.FromObject(r).ToString();
            }
            catch (Exception)
            {
                return false;
            }
            if (e.Any())
            {
                msg = new WebServiceErrors(e.Select(ec => ec.ErrorCode));
                eligible = false;
            }
            else
                eligible = DateTime.Now >= r.InterlockEndDate;

            return eligible;
        }

        public virtual bool IsInstalled()
        {
            return Account != null && Account.IsInstalled;
        }

        /// <summary>
        /// Allows at most one check-in per calendar month. When CompareMonth finds a check-in this
        /// month or later, it returns false without setting msg and without calling the service.
        /// </summary>
        public virtual bool CheckInVehicle(ref SharedBusiCommon.COServicingCompliance.CheckInResult checkInResult, ref WebServiceErrors msg)
        {
            if (ClientData == null)
                return false;
            if (CompareMonth(Account.LastCheckInDate, DateTime.Now))
                return false;

            bool success;
            try
            {
                GARNORENWebServices.CheckInResult r = new GARNORENWebServices.CheckInResult();
                Errors e = new Errors();

                CheckInDetails d = new CheckInDetails
                {
                    AccountId = Account.AccountId,
                    CheckInDate = DateTime.Now,
                    NewLicensePlateNumber = null,
                    NewLicensePlateState = null,
                    ReportingPeriod = ReportingPeriod(DateTime.Now),
                    SubVendor = new SubVendor
                    {
                        SubVendorId = ClientData.LocationId,
                        SubVendorName = ClientData.LocationName
                    }
                };

                // The new plate is sent only after GetInterlockVehicles found a mismatch between
                // the service's plate and ClientData. Otherwise both plate fields stay null.
                if (m_LicensePlateChanged)
                {
                    d.NewLicensePlateNumber = ClientData.LicensePlateNumber;
                    d.NewLicensePlateState = ClientData.LicensePlateState;
                }

                JObject.FromObject(d).ToString();
                WebCall(() => Client.CheckInVehicle(d, ref r, ref e, m_VehicleId));
                var r2 = new SharedBusiCommon.COServicingCompliance.CheckInResult { EstimatedRemovalDate = r.EstimatedRemovalDate, FinancialAssistanceAmount = r.FinancialAssistanceAmount, Message = r.Message };
                JObject.FromObject(r2).ToString();

                if (e.Any())
                {
                    msg = new WebServiceErrors(e.Select(ec => ec.ErrorCode));
                    return false;
                }

                // The check-in date is recorded only after an error-free reply, so a failed
                // check-in can be retried in the same month.
                Account.LastCheckInDate = DateTime.Now;
                UpdateAccount();

                checkInResult = new SharedBusiCommon.COServicingCompliance.CheckInResult
                {
                    EstimatedRemovalDate = r.EstimatedRemovalDate,
                    FinancialAssistanceAmount = r.FinancialAssistanceAmount,
                    FinancialLetterPDF = r.FinancialLetterPDF,
                    LetterPDF = r.LetterPDF,
                    Message = r.Message
                };
                success = true;
            }
            catch (Exception)
            {
                success = false;
            }
            return success;
        }

        /// <summary>
        /// Sends the vehicle, driver and plate from ClientData. On an error-free reply it creates
        /// an installed Account if none exists, then returns the service's result. Exceptions
        /// return false without touching msg or Account.
        /// </summary>
        public virtual bool InstallInterlock(ref SharedBusiCommon.COServicingCompliance.InstallResult installResult, ref WebServiceErrors msg)
        {
            if (ClientData == null)
                return false;

            bool success;
            try
            {
                GARNORENWebServices.InstallResult r = new GARNORENWebServices.InstallResult();
                Errors errors = new Errors();

                InstallDetails d = new InstallDetails
                {
                    DriversDateOfBirth = ClientData.DriverDateOfBirth,
                    DriversLicenseNumber = ClientData.DriversLicenseNumber,
                    EndOfLeaseDate = ClientData.EndOfLeaseDate,
                    FinancialAssistApply = ClientData.FinancialAssistApply,
                    InstallDate = DateTime.Now,
                    LicensePlateNumber = ClientData.LicensePlateNumber,
                    LicensePlateState = ClientData.LicensePlateState,
                    SubVendor = new SubVendor
                    {
                        SubVendorId = ClientData.LocationId,
                        SubVendorName = ClientData.LocationName
                    },
                    VehicleId = ClientData.VehicleId,
                    VehicleMake = ClientData.VehicleMake,
                    VehicleYear = ClientData.VehicleYear
                };
                // A lease end before the install time is replaced with the install time plus two
                // years and 30 days. For example, an install on the 1st of a month gets a lease
                // end on the 31st of that month two years later, or on the 1st of the next month
                // when that month is shorter.
                if (d.EndOfLeaseDate < d.InstallDate)
                    d.EndOfLeaseDate = d.InstallDate.AddYears(2).AddDays(30);

                JObject.FromObject(d).ToString();
                WebCall(() => Client.InstallInterlock(d, ref r, ref errors, m_VehicleId));
                var rdo = new SharedBusiCommon.COServicingCompliance.InstallResult { AccountId = r.AccountId, EstimatedRemovalDate = r.EstimatedRemovalDate, FinancialAssistanceAmount = r.FinancialAssistanceAmount, Message = r.Message };
                JObject.FromObject(rdo).ToString();
                if (errors.Any())
                {
                    msg = new WebServiceErrors(errors.Select(e => e.ErrorCode));
                    return false;
                }

                // An Account that is already installed is kept as it is, and the AccountId the
                // service returned is not stored.
                if (!IsInstalled())
                {
                    // The new Account replaces any uninstalled one and starts with no check-in, so
                    // the next CheckInVehicle is not blocked by the monthly rule.
                    Account = new ServicingComplianceDO
                    {
                        AccountId = r.AccountId,
                        AddDate = DateTime.Now,
                        VehicleId = m_VehicleId,
                        IsInstalled = true,
                        LastCheckInDate = null
                    };
                    UpdateAccount();
                }

                installResult = new SharedBusiCommon.COServicingCompliance.InstallResult
                {
                    AccountId = r.AccountId,
                    EstimatedRemovalDate = r.EstimatedRemovalDate,
                    FinancialAssistanceAmount = r.FinancialAssistanceAmount,
                    FinancialLetterPDF = r.FinancialLetterPDF,
                    LetterPDF = r.LetterPDF,
                    Message = r.Message
                };
                success = true;
            }
            catch (Exception)
            {
                success = false;
            }
            return success;
        }

        /// <summary>
        /// Account is read inside the try block here, so a null Account makes the method return
        /// false.
        /// </summary>
        public virtual bool RemoveInterlock(RemovalReason reason, ref SharedBusiCommon.COServicingCompliance.RemovalResult removalResult, ref WebServiceErrors msg)
        {
            if (ClientData == null) //Can't remove a vehicle without client data
                return false;

            bool success;
            try
            {
                GARNORENWebServices.RemovalResult r = new GARNORENWebServices.RemovalResult();
                Errors errors = new Errors();

                RemovalDetails d = new RemovalDetails
                {
                    AccountId = Account.AccountId,
                    RemovalDate = DateTime.Now,
                    RemovalReason = RemovalReasonString(reason),
                    SubVendor = new SubVendor
                    {
                        SubVendorId = ClientData.LocationId,
                        SubVendorName = ClientData.LocationName
                    }
                };

                JObject.FromObject(d).ToString();
                WebCall(() => Client.RemoveInterlock(d, ref r, ref errors, m_VehicleId));
                var r2 = new SharedBusiCommon.COServicingCompliance.RemovalResult { FinancialAssistanceAmount = r.FinancialAssistanceAmount, Message = r.Message };
                JObject.FromObject(r2).ToString();
                if (errors.Any())
                {
                    msg = new WebServiceErrors(errors.Select(e => e.ErrorCode));
                    return false;
                }

                // The Account object is kept but marked uninstalled, so IsInstalled turns false
                // and a later InstallInterlock creates a new Account.
                Account.IsInstalled = false;
                UpdateAccount();

                removalResult = new SharedBusiCommon.COServicingCompliance.RemovalResult
                {
                    FinancialAssistanceAmount = r.FinancialAssistanceAmount,
                    FinancialLetterPDF = r.FinancialLetterPDF,
                    LetterPDF = r.LetterPDF,
                    Message = r.Message
                };
                success = true;
            }
            catch (Exception)
            {
                success = false;
            }
            return success;
        }

        /// <summary>
        /// The request is passed by ref so the service can write a message back into d.Message.
        /// That message reaches UpdateXmitRecord before the errors are checked.
        /// </summary>
        public virtual bool UpdateLicensePlate(ref WebServiceErrors msg)
        {
            if (ClientData == null)
                return false;
            Errors e = new Errors();
            bool wasSuccessfulUpdate;

            UpdateLicensePlateDetails d = new UpdateLicensePlateDetails()
            {
                AccountId = Account.AccountId,
                Message = "",
                NewLicensePlateNumber = ClientData.LicensePlateNumber,
                NewLicensePlateState = ClientData.LicensePlateState,
                SubVendor = new SubVendor
                {
                    SubVendorId = ClientData.LocationId,
                    SubVendorName = ClientData.LocationName
                }
            };

            try
            {
                JObject.FromObject(d).ToString();
                WebCall(() => Client.UpdateLicensePlate(ref d, ref e));
                // If UpdateXmitRecord throws, the catch below returns false even when the service
                // call itself succeeded.
                UpdateXmitRecord(d.Message, e);
            }
            catch (Exception)
            {
                return false;
            }

            if (e.Any())
            {
                msg = new WebServiceErrors(e.Select(ec => ec.ErrorCode));
                wasSuccessfulUpdate = false;
            }
            else
            {
                wasSuccessfulUpdate = true;
            }

            return wasSuccessfulUpdate;
        }

        /// <summary>
        /// Asks the service for the driver's vehicles and links this instance to the first one
        /// matching ClientData.VehicleId. It then notes whether the service's plate differs from
        /// ClientData.
        /// </summary>
        public virtual bool GetInterlockVehicles(ref WebServiceErrors msg)
        {
            if (ClientData == null)
                return false;
            VehiclesResult vr = new VehiclesResult();
            Errors err = new Errors();

            Driver d = new Driver
            {
                DriversDateOfBirth = ClientData.DriverDateOfBirth,
                DriversLicenseNumber = ClientData.DriversLicenseNumber,
                SubVendor = new SubVendor
                {
                    SubVendorId = ClientData.LocationId,
                    SubVendorName = ClientData.LocationName
                }
            };
            try
            {
                JObject.FromObject(d).ToString();
                WebCall(() => Client.GetInterlockVehicles(d, ref vr, ref err));
            }
            catch (Exception)
            {
                return false;
            }
            if (err.Any())
            {
                msg = new WebServiceErrors(err.Select(ec => ec.ErrorCode));
                return false;
            }
            else
            {
                // A vehicle matches when its id has at least six characters and
                // ClientData.VehicleId ends with its last six. For example, a service id
                // "XYZ123456" matches a local id ending "123456". Shorter service ids are skipped,
                // and a null ClientData.VehicleId throws to the caller.
                InterlockVehicles iv = vr.FirstOrDefault(r => r.VehicleId.Length >= 6 && ClientData.VehicleId.EndsWith(r.VehicleId.Substring(r.VehicleId.Length - 6)));
                if (iv != null)
                {
                    JObject.FromObject(iv).ToString();

                    // The found account replaces Account as installed with no check-in, and it is
                    // persisted before the plate comparison.
                    Account = new ServicingComplianceDO
                    {
                        AccountId = iv.AccountId,
                        AddDate = DateTime.Now,
                        IsInstalled = true,
                        LastCheckInDate = null,
                        VehicleId = m_VehicleId
                    };
                    UpdateAccount();

                    string currLicenseState = "co", currLicensePlateNum = "";
                    //Change attribute if license plate is different
                    try
                    {
                        // The plate is read as two state characters, one separator character and
                        // the number. For example, "CO-ABC123" gives state "co" and number
                        // "abc123". Both comparisons ignore case.
                        currLicenseState = iv.LicensePlateNumber.Substring(0, 2).ToLower();
                        currLicensePlateNum = iv.LicensePlateNumber.Remove(0, 3).ToLower();

                        //Check state in license plate
                        if (currLicenseState != ClientData.LicensePlateState.ToLower())
                        {
                            m_LicensePlateChanged = true;
                        }

                        //Check the license # is the same
                        if (currLicensePlateNum != ClientData.LicensePlateNumber.ToLower())
                        {
                            m_LicensePlateChanged = true;
                        }
                    }
                    catch (Exception)
                    {

                    }
                    // Returns true once the account is linked, even when the plate text could not
                    // be parsed and the exception was swallowed above.
                    return true;
                }
                else
                {
                    //Can't find a vehicle that matches
                    return false;
                }
            }
        }

        /// <summary>
        /// After this call, every operation that needs ClientData returns false and IsInstalled
        /// returns false until the subclass assigns ClientData and Account again.
        /// </summary>
        public virtual void ChangeVehicle(long newVehicleId)
        {
            m_VehicleId = newVehicleId;
            Account = null;
            ClientData = null;
        }

        /// <summary>
        /// True when the last check-in falls in the current month or a later one. Null means the
        /// vehicle was never checked in, and gives false. Example: last check-in in May and now May
        /// of the same year gives true; last check-in in December and now January of the next year
        /// gives false.
        /// </summary>
        protected bool CompareMonth(DateTime? lastCheckInTime, DateTime currentTime)
        {
            if (lastCheckInTime == null)
                return false;
            else
                return lastCheckInTime.Value.Year > currentTime.Year || (lastCheckInTime.Value.Year == currentTime.Year && lastCheckInTime.Value.Month >= currentTime.Month);
        }

        protected DateTime ReportingPeriod(DateTime currentTime)
        {
            // Takes the first day of the current month and steps back one day. Example: any day in
            // March gives the last day of February, the 28th or 29th, at midnight.
            return new DateTime(currentTime.Year, currentTime.Month, 1).Subtract(TimeSpan.FromDays(1));
        }

        protected string RemovalReasonString(RemovalReason reason)
        {
            // The numeric value is padded to two digits. Example: CustomerChangingVendor (3) gives
            // "R03", and VehicleInAccident (10) gives "R10".
            return string.Format("R{0}", ((int)reason).ToString("00"));
        }

        protected string LimitString(string s, int length)
        {
            // Example: ("ABCDEFG", 4) gives "ABCD". A string no longer than length is returned
            // unchanged, and a null s throws NullReferenceException.
            return s.Length > length ? s.Substring(0, length) : s;
        }
    }
}

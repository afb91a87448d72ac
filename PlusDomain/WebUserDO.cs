namespace PlusDomain
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations;
    
    
    /// <summary>
    /// Represents a web user as a data object for serialization.
    /// This class is intended to mirror WebUser, but does not
    /// have references to actual objects.
    /// 
    /// Whenever you need to use a WebUser for server-->client
    /// communications and it does not mutate data, use this class
    /// instead of WebUser.
    /// </summary>
    [MetadataType(typeof(WebUserMetaData))]
    [Serializable]
    public class WebUserDO : IValidatableObject
    {
        /// <summary>
        /// WebUserId. Also, primary key in DB
        /// </summary>
        public int WebUserID
        {
            // Primary key. The metadata marks it Required, but an int always has a value, so a
            // default of 0 is not rejected by that attribute.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the UserName property.  
        /// </summary>  
        public string UserName
        {
            // Limited to 75 characters by the metadata class.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the Password property.  
        /// </summary>  
        public string Password
        {
            // Limited to 50 characters by the metadata class.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the Active property.  
        /// </summary>  
        public bool Active
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the FirstName property.  
        /// </summary>  
        public string FirstName
        {
            // Required and limited to 80 characters by the metadata class. It may still be blank
            // when GetFullName reads it.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the LastName property.  
        /// </summary>  
        public string LastName
        {
            // Required and limited to 50 characters. A blank value changes the output format of
            // both GetFullName and GetFullName2.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the Address1 property.  
        /// </summary>  
        public string Address1
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the Address2 property.  
        /// </summary>  
        public string Address2
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the City property.  
        /// </summary>  
        public string City
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the State property.  
        /// </summary>  
        public string State
        {
            // Limited to 3 characters by the metadata class, and required for technicians by
            // Validate.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the Zip property.  
        /// </summary>  
        public string Zip
        {
            // Limited to 15 characters, and required for technicians by Validate.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the County property.  
        /// </summary>  
        public string County
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the EmailAddress property.  
        /// </summary>  
        public string EmailAddress
        {
            // The only contact field the metadata marks Required, for every user type. Limited to
            // 75 characters.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the Phone property.  
        /// </summary>  
        public string Phone
        {
            // Limited to 25 characters, and required for technicians by Validate.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the Fax property.  
        /// </summary>  
        public string Fax
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the WebUserTypeID property.  
        /// </summary>  
        public int WebUserTypeID
        {
            // Compared against WebUserType.Technician in Validate to decide whether address and
            // phone are mandatory.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the InvalidAttempts property.  
        /// </summary>  
        public short? InvalidAttempts
        {
            // Failed-login counter advanced by LoginInvalidAttempt. At 3 or more the account
            // becomes Locked.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the Locked property.  
        /// </summary>  
        public bool Locked
        {
            // Set to true by LoginInvalidAttempt once InvalidAttempts reaches 3. Nothing in this
            // class sets it back to false.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the PasswordChangeDT property.  
        /// </summary>  
        public DateTime? PasswordChangeDT
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the AddBy property.  
        /// </summary>  
        public int AddBy
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the AddDT property.  
        /// </summary>  
        public DateTime AddDT
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the ModBy property.  
        /// </summary>  
        public int ModBy
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the ModDT property.  
        /// </summary>  
        public DateTime ModDT
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the CreationLocationID property.  
        /// </summary>  
        public int? CreationLocationID
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the Country property.  
        /// </summary>  
        public string Country
        {
            // Limited to 3 characters by the metadata class, so a short code fits but a full
            // country name does not.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the Comment property.  
        /// </summary>  
        public string Comment
        {
            // Limited to 50 characters by the metadata class.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the LastLocationID property.  
        /// </summary>  
        public int? LastLocationID
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the MustChangePW property.  
        /// </summary>  
        public bool? MustChangePW
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the AllowIndirectEmail property.  
        /// </summary>  
        public bool? AllowIndirectEmail
        {
            // This property has no entry in the metadata class, so it carries no display name or
            // validation attributes.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the AllowEmail property.  
        /// </summary>  
        public bool? AllowEmail
        {
            // Also absent from the metadata class, so no display name or validation attributes
            // apply.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the TechNumber property.  
        /// </summary>  
        public int? TechNumber
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the CellPhone property.  
        /// </summary>  
        public string CellPhone
        {
            // Limited to 15 characters, which is shorter than the 25 allowed for Phone and Fax.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the MobileCarrierID property.  
        /// </summary>  
        public int? MobileCarrierID
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the SendSystemMessages property.  
        /// </summary>  
        public bool? SendSystemMessages
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the SendEventLogReports property.  
        /// </summary>  
        public bool? SendEventLogReports
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the SendScheduledReports property.  
        /// </summary>  
        public bool? SendScheduledReports
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the SendAppointmentReports property.  
        /// </summary>  
        public bool? SendAppointmentReports
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the SendWirelessEventReports property.  
        /// </summary>  
        public bool? SendWirelessEventReports
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the SendMissedAppointmentReports property.  
        /// </summary>  
        public bool? SendMissedAppointmentReports
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the LastAccessDT property.  
        /// </summary>  
        public DateTime? LastAccessDT
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the LastPublicIP property.  
        /// </summary>  
        public string LastPublicIP
        {
            // Not listed in the metadata class, so no length limit is applied here.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the BrandId property.  
        /// </summary>  
        public int? BrandId
        {
            // Nullable for storage, but Validate rejects null, zero and negative values, so a
            // saved user is expected to hold a positive brand.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the StateTechID property.  
        /// </summary>  
        public string StateTechID
        {
            // Not listed in the metadata class, so no length or display rules apply here.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the DefaultPage property.  
        /// </summary>  
        public string DefaultPage
        {
            // Not listed in the metadata class, so no length or display rules apply here.
            get;
            set;
        }

        /// <summary>
        /// This class exists for metadata so data annotations can
        /// be used for valdiation.
        /// </summary>
        private class WebUserMetaData
        {
            /// <summary>
            /// WebUserId. Also, primary key in DB
            /// </summary>
            [Display(Name = "Web User")]
            [Required(ErrorMessage = "Please enter a value for WebUserID")]
            public int WebUserID { get; set; }
            /// <summary>  
            /// Gets or sets the UserName property.  
            /// </summary>  
            [Display(Name = "User Name")]
            [StringLength(75)]
            public string UserName { get; set; }
            /// <summary>  
            /// Gets or sets the Password property.  
            /// </summary>  
            [Display(Name = "Password")]
            [StringLength(50)]
            public string Password { get; set; }
            /// <summary>  
            /// Gets or sets the Active property.  
            /// </summary>  
            [Display(Name = "Active")]
            public bool Active { get; set; }
            /// <summary>  
            /// Gets or sets the FirstName property.  
            /// </summary>  
            [Display(Name = "First Name")]
            [StringLength(80)]
            [Required(ErrorMessage = "Please enter a value for First Name")]
            public string FirstName { get; set; }
            /// <summary>  
            /// Gets or sets the LastName property.  
            /// </summary>  
            [StringLength(50)]
            [Required(ErrorMessage = "Please enter a value for Last Name")]
            [Display(Name = "Last Name")]
            public string LastName { get; set; }
            /// <summary>  
            /// Gets or sets the Address1 property.  
            /// </summary>  
            [StringLength(50)]
            [Display(Name = "Address1")]
            public string Address1 { get; set; }
            /// <summary>  
            /// Gets or sets the Address2 property.  
            /// </summary>  
            [StringLength(50)]
            [Display(Name = "Address2")]
            public string Address2 { get; set; }
            /// <summary>  
            /// Gets or sets the City property.  
            /// </summary>  
            [Display(Name = "City")]
            [StringLength(30)]
            public string City { get; set; }
            /// <summary>  
            /// Gets or sets the State property.  
            /// </summary>  
            [Display(Name = "State")]
            [StringLength(3)]
            public string State { get; set; }
            /// <summary>  
            /// Gets or sets the Zip property.  
            /// </summary>  
            [Display(Name = "Zip")]
            [StringLength(15)]
            public string Zip { get; set; }
            /// <summary>  
            /// Gets or sets the County property.  
            /// </summary>  
            [StringLength(50)]
            [Display(Name = "County")]
            public string County { get; set; }
            /// <summary>  
            /// Gets or sets the EmailAddress property.  
            /// </summary>  
            [Display(Name = "Email Address")]
            [Required(ErrorMessage = "Please enter a value for Email Address")]
            [StringLength(75)]
            public string EmailAddress { get; set; }
            /// <summary>  
            /// Gets or sets the Phone property.  
            /// </summary>  
            [StringLength(25)]
            [Display(Name = "Phone")]
            public string Phone { get; set; }
            /// <summary>  
            /// Gets or sets the Fax property.  
            /// </summary>  
            [StringLength(25)]
            [Display(Name = "Fax")]
            public string Fax { get; set; }
            /// <summary>  
            /// Gets or sets the WebUserTypeID property.  
            /// </summary>  
            [Display(Name = "Web User Type")]
            [Required(ErrorMessage = "Please enter a value for WebUser Type")]
            public int WebUserTypeID { get; set; }
            /// <summary>  
            /// Gets or sets the InvalidAttempts property.  
            /// </summary>  
            [Display(Name = "Invalid Attempts")]
            public Nullable<short> InvalidAttempts { get; set; }
            /// <summary>  
            /// Gets or sets the Locked property.  
            /// </summary>  
            [Display(Name = "Locked")]
            public bool Locked { get; set; }
            /// <summary>  
            /// Gets or sets the PasswordChangeDT property.  
            /// </summary>  
            [Display(Name = "Password Last Changed")]
            public Nullable<System.DateTime> PasswordChangeDT { get; set; }
            /// <summary>  
            /// Gets or sets the AddBy property.  
            /// </summary>  
            [Required]
            [Display(Name = "Add By")]
            public int AddBy { get; set; }
            /// <summary>  
            /// Gets or sets the AddDT property.  
            /// </summary>  
            [Required]
            [Display(Name = "Add D T")]
            public System.DateTime AddDT { get; set; }
            /// <summary>  
            /// Gets or sets the ModBy property.  
            /// </summary>  
            [Display(Name = "Mod By")]
            [Required]
            public int ModBy { get; set; }
            /// <summary>  
            /// Gets or sets the ModDT property.  
            /// </summary>  
            [Required]
            [Display(Name = "Mod D T")]
            public System.DateTime ModDT { get; set; }
            /// <summary>  
            /// Gets or sets the CreationLocationID property.  
            /// </summary>  
            [Display(Name = "Creation Location")]
            public Nullable<int> CreationLocationID { get; set; }
            /// <summary>  
            /// Gets or sets the Country property.  
            /// </summary>  
            [StringLength(3)]
            [Display(Name = "Country")]
            public string Country { get; set; }
            /// <summary>  
            /// Gets or sets the Comment property.  
            /// </summary>  
            [Display(Name = "Comment")]
            [StringLength(50)]
            public string Comment { get; set; }
            /// <summary>  
            /// Gets or sets the LastLocationID property.  
            /// </summary>  
            [Display(Name = "Last Location")]
            public Nullable<int> LastLocationID { get; set; }
            /// <summary>  
            /// Gets or sets the MustChangePW property.  
            /// </summary>  
            [Display(Name = "Must Change Password")]
            public Nullable<bool> MustChangePW { get; set; }
            /// <summary>  
            /// Gets or sets the TechNumber property.  
            /// </summary>  
            [Display(Name = "Tech Number")]
            public Nullable<int> TechNumber { get; set; }
            /// <summary>  
            /// Gets or sets the CellPhone property.  
            /// </summary>  
            [Display(Name = "Cell Phone")]
            [StringLength(15)]
            public string CellPhone { get; set; }
            /// <summary>  
            /// Gets or sets the MobileCarrierID property.  
            /// </summary>  
            [Display(Name = "Mobile Carrier")]
            public Nullable<int> MobileCarrierID { get; set; }
            /// <summary>  
            /// Gets or sets the SendSystemMessages property.  
            /// </summary>  
            [Display(Name = "Send System Messages")]
            public Nullable<bool> SendSystemMessages { get; set; }
            /// <summary>  
            /// Gets or sets the SendEventLogReports property.  
            /// </summary>  
            [Display(Name = "Send Event Log Reports")]
            public Nullable<bool> SendEventLogReports { get; set; }
            /// <summary>  
            /// Gets or sets the SendScheduledReports property.  
            /// </summary>  
            [Display(Name = "Send Scheduled Reports")]
            public Nullable<bool> SendScheduledReports { get; set; }
            /// <summary>  
            /// Gets or sets the SendAppointmentReports property.  
            /// </summary>  
            [Display(Name = "Send Appointment Reports")]
            public Nullable<bool> SendAppointmentReports { get; set; }
            /// <summary>  
            /// Gets or sets the SendWirelessEventReports property.  
            /// </summary>  
            [Display(Name = "Send Wireless Event Reports")]
            public Nullable<bool> SendWirelessEventReports { get; set; }
            /// <summary>  
            /// Gets or sets the SendMissedAppointmentReports property.  
            /// </summary>  
            [Display(Name = "Send Missed Appointment Reports")]
            public Nullable<bool> SendMissedAppointmentReports { get; set; }
            /// <summary>  
            /// Gets or sets the BrandId property.  
            /// </summary>  
            [Display(Name = "Brand")]
            public Nullable<int> BrandId { get; set; }
        }

        /// <summary>
        /// Provides a string which is a combination of first and last name.
        /// </summary>
        /// <returns></returns>
        public static string GetFullName(WebUserDO oWebUser)
        {
            // A null user yields the placeholder "?" rather than throwing, so callers can drop
            // this straight into display text without checking for null first.
            if (oWebUser == null)
            {
                return "?";
            }

            // case #1 -> last name not present
            if (string.IsNullOrWhiteSpace(oWebUser.LastName))
            {
                // When the last name is null, empty or whitespace, only the first name is
                // returned, and that may itself be null or empty. For example, FirstName "Ann"
                // with LastName "  " gives "Ann" with no trailing space.
                return oWebUser.FirstName;
            }
            
            // case #2 -> both names present 
            return oWebUser.FirstName + " " + oWebUser.LastName;
        }

        /// <summary>
        /// Provides a string which is a combination of first and last name.
        /// Note that instance version puts comma between names.
        /// </summary>
        /// <returns></returns>
        public string GetFullName2()
        {
            // case #1 -> last name not present
            if (string.IsNullOrWhiteSpace(LastName))
            {
                // Same blank-last-name rule as the static version. When both names are present,
                // this version orders them last-first with a comma, so "Ann" and "Lee" give "Lee,
                // Ann", while the static GetFullName gives "Ann Lee".
                return FirstName;
            }

            // case #2 -> both names present 
            return LastName + ", " + FirstName;
        }

        /// <summary>
        /// Invalidates a login.
        /// </summary>
        /// <returns>the status of the lock</returns>
        public LoginReturnType LoginInvalidAttempt()
        {
            // Each failed login adds one to the counter, which is the only state this method keeps
            // across attempts. Nothing here resets the counter or clears Locked, so a successful
            // login must be handled elsewhere.
            InvalidAttempts = (short?)((InvalidAttempts ?? 0) + 1);

            // Three is the lockout threshold. The count runs 1 -> Failed, 2 -> WarningNextLock,
            // and 3 or more -> Locked. Any later attempt also returns Locked and sets Locked
            // again.
            if (InvalidAttempts >= 3)
            {
                // The lock is set on this object only. It takes effect only if the caller saves
                // the object afterwards.
                Locked = true;
                return LoginReturnType.Locked;
            }
            else if (InvalidAttempts == 2)
            {
                // The warning comes exactly one attempt before the lockout, so the user can be
                // told that the next failure will lock the account. If the threshold at 690
                // changes, this value must stay one below it.
                return LoginReturnType.WarningNextLock;
            }
            else
            {
                return LoginReturnType.Failed;
            }
        }

        /// <summary>
        /// Adds cross-field and role-dependent rules on top of the metadata attributes. Every
        /// failing rule is collected and returned together rather than stopping at the first one,
        /// so the form can show all problems at once. An empty list means these rules pass.
        /// </summary>
        public virtual IEnumerable<ValidationResult> Validate(ValidationContext validationContext)
        {
            List<ValidationResult> results = new List<ValidationResult>();

            // validate brand id
            if (!BrandId.HasValue || BrandId <= 0)
            {
                // A missing brand and a brand id of zero or less are treated the same, so although
                // BrandId is nullable, every valid user needs a positive brand. The member name
                // carries the "WebUser." prefix rather than the bare property name, and that key
                // is the one the error is reported under.
                var vr = new ValidationResult("Please select a Brand", new[] { "WebUser.BrandId" });
                results.Add(vr);
            }

            // The address and phone rules below apply only to technicians. Other user types may
            // leave Zip, City, State and Phone empty.
            if (this.WebUserTypeID == (int)PlusDomain.WebUserTypeID.Technician)
            {

                // Only null and zero-length values fail. A value of only spaces passes this check,
                // unlike the name checks in GetFullName, which use IsNullOrWhiteSpace.
                if (this.Zip == null || this.Zip.Length == 0)
                {
                    var vr = new ValidationResult("Please enter a value for Zip", new[] { "WebUser.Zip" });
                    results.Add(vr);
                }
                // Same null-or-empty rule as Zip. The 30-character limit on City comes from the
                // metadata class, not from this check.
                if (this.City == null || this.City.Length == 0)
                {
                    var vr = new ValidationResult("Please enter a value for City", new[] { "WebUser.City" });
                    results.Add(vr);
                }
                // Same null-or-empty rule. State is also limited to 3 characters by the metadata
                // class, so a full state name would fail that separate length rule.
                if (this.State == null || this.State.Length == 0)
                {
                    var vr = new ValidationResult("Please enter a value for State", new[] { "WebUser.State" });
                    results.Add(vr);
                }
                // Phone is the only contact number required for technicians. CellPhone and Fax
                // stay optional for every user type.
                if (this.Phone == null || this.Phone.Length == 0)
                {
                    var vr = new ValidationResult("Please enter a value for Phone", new[] { "WebUser.Phone" });
                    results.Add(vr);
                }
            }
            // Brand errors come first, followed by technician errors in the order Zip, City,
            // State, Phone.
            return results;
        }
    }
}

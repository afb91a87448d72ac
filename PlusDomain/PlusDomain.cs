
	/*
	 * Defines integer-coded enumerations for statuses, types, brands, companies, report ids and
	 * error sources. Each member has an explicit value, so reordering declarations changes
	 * nothing, while editing a number changes which member an existing integer maps to.
	 */
	namespace PlusDomain
{
	using System;
	using System.ComponentModel;
	using System.ComponentModel.DataAnnotations;
	using System.Runtime.Serialization;
	using System.Xml.Serialization;


	/// <summary>
	/// Values start at 1, so default(AdjustmentTypeID) is 0, which names no member.
	/// </summary>
	[Serializable, DataContract]
	public enum AdjustmentTypeID
	{
		Credit = 1,
		Debit = 2,
		Refund = 3,
		NSF_Check_Debit = 4,
		WriteOff = 5,
	}

	/// <summary>
	/// New is 0, so an unset AppointmentID field reads as New; New1 and New2 are negative.
	/// </summary>
	[Flags]
	public enum AppointmentID : int
	{
		New2 = -2,
		New1 = -1,
		New = 0,
	}

	[Serializable, DataContract]
	public enum AppointmentStatusID
	{
		/// <summary>
		/// Zero, so default(AppointmentStatusID) is NULL.
		/// </summary>
		NULL = 0,
		UnKept = 1,
		Kept = 2,
		Missed = 3,
		Deleted = 4,
		Canceled = 5,
		Assigned = 6,
		/// <summary>
		/// Distinct from Canceled (5): the two spellings are separate values, so a check against
		/// one does not match the other.
		/// </summary>
		Cancelled = 7,
		CancelOK = 8,
		COMPLETED = 9,
		NoStatus = 10,
		Pending = 11,
		Scheduled = 12,
	}

	/// <summary>
	/// Every member carries EnumMember, so each is part of the enum's data contract under its
	/// declared name.
	/// </summary>
	[Serializable, DataContract]
	public enum BrandID
	{
		[EnumMember]
		CydeZo = 1,
		[EnumMember]
		Guardian = 2,
		[EnumMember]
		Alremex = 3,
		[EnumMember]
		AMS = 4,
		[EnumMember]
		Blueline = 5,
		[EnumMember]
		Breathalyzer = 6,
		[EnumMember]
		CydeZoAlcoholInterlock = 7,
		[EnumMember]
		iid = 8,
		[EnumMember]
		Lifesaver = 9,
		[EnumMember]
		Lion = 10,
		[EnumMember]
		Monitech = 11,
		[EnumMember]
		PLUS = 12,
		[EnumMember]
		QT2 = 13,
		[EnumMember]
		QT2000 = 14,
		[EnumMember]
		QuickStart = 15,
		[EnumMember]
		RenbeRo = 16,
		[EnumMember]
		SOS = 17,
	}

	[Serializable, DataContract]
	public enum BuildID
	{
		LS_250_Handset_Build1 = 1,
		LS_250_Relay_Build1 = 2,
		LS_250_Camera_Standard_Build1 = 3,
		LS_250_Camera_Cell_CDMA_Build1 = 4,
		LS_250_Handset_Build2 = 5,
		LS_250_Relay_Build2 = 6,
	}

	[Serializable, DataContract]
	public enum CalibrationTypeID
	{
		STABILITY_LEGACY = 1,
		CALIBRATION_LEGACY = 2,
		CONFIRMATION_LEGACY = 3,
		STABILITY_WET = 4,
		STABILITY_DRY = 5,
		CALBLOW_WET = 6,
		CALBLOW_DRY = 7,
		CONFIRMATION_WET = 8,
		CONFIRMATION_DRY = 9
	}

	/// <summary>
	/// INTERLOCK and MMU are 0 and 1 here, while ClientTypeID gives them 1 and 5, so the two enums
	/// cannot be converted by casting the number.
	/// </summary>
	public enum ClientSelectionType
	{
		INTERLOCK = 0,
		MMU = 1,
		INTERLOCK_QUICKSERVICE = 2,
		AnyClient = 3,
		ClientName = 4,
		Install = 5,
		InstallClient = 6,
		Normal = 7,
		QuickSkin = 8,
		SerialNumber = 9,
		ServiceInstall = 10,
		Unknown = 11,
	}

	[Serializable, DataContract]
	public enum ClientStatusID
	{
		/// <summary>
		/// Zero, so an unset ClientStatusID reads as UNKNOWN. No member has the value 5.
		/// </summary>
		UNKNOWN = 0,
		Enrolled = 1,
		Installed = 2,
		Deinstalled = 3,
		Ordered = 4,
		Leads = 6,
		/// <summary>
		/// DescriptionAttribute text, readable through reflection, supplies a spaced display name;
		/// the other members have none.
		/// </summary>
		[Description("Ontario Unenrolled")]
		OntarioUnenrolled = 7,
		[Description("Ontario Final Appointment")]
		OntarioFinalAppointment = 8,
		OntarioUninstall = 9,
		NotServed = 10,
		UnenrolledUnacceptable = 11,
		Unserved = 12,
	}

	[Serializable, DataContract]
	public enum ClientTypeID
	{
		INTERLOCK = 1,
		HMU = 2,
		DirectMail = 3,
		ClickAndGo = 4,
		MMU = 5,
		Commercial = 6,
		CourtOrdered = 7,
		eIIDClient = 8,
		Enforcement = 9,
		iid = 10,
		MedicalWaiver = 11,
		PersonalVehicleDriver = 12,
		PooledVehicle = 13,
		Self = 14,
		YOA = 15,
	}

	/// <summary>
	/// Default is 0 and is what an unset CompanyID holds.
	/// </summary>
	[Serializable, DataContract, Flags]
	public enum CompanyID
	{
		Default = 0,
		CaldeNia = 2,
		JalriLia = 8,
		SystemTestGroup = 25
	}

	[Serializable, DataContract, Flags]
	public enum ContactTypeID
	{
		EmergencyContact = 1,
	}

	public enum DHSMVReportStatusID
	{
		NEWRPT = 1,
		APPROVED = 2,
		PENDING = 3,
		FAILED = 4,
		Apr_Sent = 5,
		Sent_Failed = 6,
	}

	public enum DHSMVReportTypeID
	{
		Client = 1,
		Vehicle = 2,
		Installation = 3,
		Deinstallation = 4,
		Replacement = 5,
		Service = 6,
		Exception = 7,
		Change = 8,
		Add = 9,
		Comment = 10,
		Delete = 11,
		Swap = 12,
	}

	/// <summary>
	/// Success, not Null, is 0, so an unset value reads as Success; Null has to be assigned
	/// explicitly as -1.
	/// </summary>
	[Flags]
	public enum DHSMVReturnCodeID
	{
		Null = -1,
		Success = 0,
		Error_Invalid_Date = 1,
		NotServed = 2,
		Served = 3,
	}

	/// <summary>
	/// Values are sparse and not in declaration order; each is fixed by its initializer, so only
	/// the listed numbers cast to a named member.
	/// </summary>
	[Serializable, DataContract, Flags]
	public enum EmailReportID
	{
		NIWV_EL_Report = 1,
		WI_ELSummary_Report = 2,
		AIAZ_ELvSummary_Report = 4,
		AICA_EL_Summary_Report = 5,
		IICA_EL_Summary_Report = 17,
		KS_EL_Summary_Report = 18,
		NINY_EL_Summary_Report = 35,
		NY_Deinstall_Certificate = 56,
		NY_E911Email = 58,
		NYDS_E911Email = 59,
		NY_Startup_Violation_Report = 62,
		Test2_E911_Report = 64,
		Test2_Startup_Violation_Report = 66,
		AK_Installation_Certification = 69,
		NY_DriveSafe_Missed_Appointment_7_Day = 72,
		MT_EL_Summary = 33,
		CSCD_Aggregate_Report = 91,
		CT_Missed_Appointment = 92,
		CT_ELSumamry_Report = 98,
		TX_Lockout = 112,
		MO_Failure_To_Maintain = 113,
		NY_Missed_Appt_15_Day = 114,
		NM_Violations = 82,
		WV_Missed_Appoint = 139,
		MO_ELSummary = 99,
		TEST_ElSummary = 47
	}

	[Serializable, DataContract]
	public enum EmailReportTypeID
	{
		InstantEventLog = 1,
		Scheduled = 2,
		InstantAppointment = 3,
		InstantWirelessEvent = 4,
		InstantMissedAppointment = 5,
	}

	public enum EngineRunTypeID
	{
		Voltage = 0,
		Tachometer = 1,
		Alternator = 2,
		VoltageRise = 3,
	}

	[Serializable, DataContract]
	public enum EquipmentTypeID
	{
		Handset = 1,
		Relay = 2,
		Camera_Standard = 3,
		Camera_Cell_CDMA = 4
	}

	/// <summary>
	/// Unknown is 8, not 0, so an unset value matches no member.
	/// </summary>
	public enum ErrorLogSourceID
	{
		CLIENT = 1,
		WEB = 2,
		WEBService = 3,
		LSWebService = 4,
		BUSINESS_PLUS = 5,
		PlusBusi = 6,
		ProCare = 7,
		Unknown = 8,
	}
}

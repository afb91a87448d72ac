/*
 * Declares data contracts for the XML messages exchanged with a web service. DataContract fixes
 * each type's wire name and namespace, so the serializer matches elements by those and not by the
 * C# class name. Result types carry amounts, dates, a message and PDF letters as byte arrays.
 * Detail and parameter types carry an account ID, a SubVendor and the values an operation sends.
 */
using System;
using System.Runtime.Serialization;

// The GARNOREN data contracts that neither copy of the service reference carried, with the members their callers use.
namespace PlusClientData.GARNORENWebServices {
    /// <summary>
    /// Members carry no Order, so the serializer writes and expects them in alphabetical order of
    /// property name, which is how each class lists them; renaming a property changes both its
    /// element name and its place in the message.
    /// </summary>
    [DataContract(Name="InstallResult", Namespace="http://tempuri.org/")]
    public class InstallResult {
        [DataMember] public string AccountId { get; set; }
        /// <summary>
        /// IsRequired is left false, so if a response omits this element the DateTime stays at its
        /// default, DateTime.MinValue, instead of failing to read.
        /// </summary>
        [DataMember] public DateTime EstimatedRemovalDate { get; set; }
        [DataMember] public decimal FinancialAssistanceAmount { get; set; }
        /// <summary>
        /// Byte arrays go over the wire as base64 text and are read back as the decoded bytes; an
        /// absent element leaves the array null.
        /// </summary>
        [DataMember] public byte[] FinancialLetterPDF { get; set; }
        [DataMember] public byte[] LetterPDF { get; set; }
        [DataMember] public string Message { get; set; }
    }

    [DataContract(Name="CheckInResult", Namespace="http://tempuri.org/")]
    public class CheckInResult {
        [DataMember] public DateTime EstimatedRemovalDate { get; set; }
        [DataMember] public decimal FinancialAssistanceAmount { get; set; }
        [DataMember] public byte[] FinancialLetterPDF { get; set; }
        [DataMember] public byte[] LetterPDF { get; set; }
        [DataMember] public string Message { get; set; }
    }

    [DataContract(Name="RemovalResult", Namespace="http://tempuri.org/")]
    public class RemovalResult {
        [DataMember] public decimal FinancialAssistanceAmount { get; set; }
        [DataMember] public byte[] FinancialLetterPDF { get; set; }
        [DataMember] public byte[] LetterPDF { get; set; }
        [DataMember] public string Message { get; set; }
    }

    [DataContract(Name="DriverRemovalEligibilityParameters", Namespace="http://tempuri.org/")]
    public class DriverRemovalEligibilityParameters {
        [DataMember] public string AccountId { get; set; }
        [DataMember] public SubVendor SubVendor { get; set; }
    }

    [DataContract(Name="DriverRemovalEligibilityResult", Namespace="http://tempuri.org/")]
    public class DriverRemovalEligibilityResult {
        /// <summary>
        /// A DateTime cannot be null, so DateTime.MinValue here is what a response without this
        /// element reads as.
        /// </summary>
        [DataMember] public DateTime InterlockEndDate { get; set; }
    }

    [DataContract(Name="RemovalDetails", Namespace="http://tempuri.org/")]
    public class RemovalDetails {
        [DataMember] public string AccountId { get; set; }
        [DataMember] public DateTime RemovalDate { get; set; }
        [DataMember] public string RemovalReason { get; set; }
        [DataMember] public SubVendor SubVendor { get; set; }
    }

    [DataContract(Name="CheckInDetails", Namespace="http://tempuri.org/")]
    public class CheckInDetails {
        [DataMember] public string AccountId { get; set; }
        [DataMember] public DateTime CheckInDate { get; set; }
        [DataMember] public string NewLicensePlateNumber { get; set; }
        [DataMember] public string NewLicensePlateState { get; set; }
        [DataMember] public DateTime ReportingPeriod { get; set; }
        [DataMember] public SubVendor SubVendor { get; set; }
    }

    [DataContract(Name="UpdateLicensePlateDetails", Namespace="http://tempuri.org/")]
    public class UpdateLicensePlateDetails {
        [DataMember] public string AccountId { get; set; }
        [DataMember] public string Message { get; set; }
        [DataMember] public string NewLicensePlateNumber { get; set; }
        [DataMember] public string NewLicensePlateState { get; set; }
        [DataMember] public SubVendor SubVendor { get; set; }
    }

    [DataContract(Name="cUserResetCode", Namespace="http://tempuri.org/")]
    public class cUserResetCode {
        [DataMember] public string ResetCode { get; set; }
    }

    // Named by the service's operations; nothing in the program reads their members.
    [DataContract(Name="PassFailDetails", Namespace="http://tempuri.org/")] public class PassFailDetails { }
    /// <summary>
    /// With no DataMember members, these serialize as empty elements, and any child elements of an
    /// incoming one are skipped when it is read.
    /// </summary>
    [DataContract(Name="PassFailDetails1", Namespace="http://tempuri.org/")] public class PassFailDetails1 { }
    [DataContract(Name="Circumvention", Namespace="http://tempuri.org/")] public class Circumvention { }
    [DataContract(Name="Tampering", Namespace="http://tempuri.org/")] public class Tampering { }
    [DataContract(Name="UpdateEndOfLeaseDetails", Namespace="http://tempuri.org/")] public class UpdateEndOfLeaseDetails { }
    [DataContract(Name="ErrorCodes1", Namespace="http://tempuri.org/")] public class ErrorCodes1 { }
}

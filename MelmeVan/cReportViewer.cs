/*
 * Holds shared report constants and maps a jurisdiction identifier to the company name printed on
 * a report. Callers pass a PlusDomain.JurisdictionID to selectBrand and get back either a fixed
 * name string or, for any identifier not listed, an empty string. The two public static fields are
 * plain module-level values that need no setup and no order of calls before use.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace MelmeVan
{
    /// <summary>
    /// Has no constructor or instance fields, so selectBrand behaves the same on any instance and
    /// the static values can be read without creating one.
    /// </summary>
    class cReportViewer
    {
        /// <summary>
        /// Public, static and mutable, so any code can add or remove entries and every reader in
        /// the process sees the change. Its entries are integer codes compared by value.
        /// </summary>
        public static List<int> k_EventsWithValues = new List<int> { 264, 358, 494, 594, 595, 596, 597, 1000, 1001, 1002, 1004, 1005, 1006, 1007, 1008 };

        /// <summary>
        /// A public static double rather than a const, so it can be reassigned at run time, and any
        /// change applies to every reader.
        /// </summary>
        public static double k_minBracValue = 0.006;

        /// <summary>
        /// Returns the report name for one jurisdiction. The result depends only on the argument
        /// and never on instance state. Several identifiers share one name, so the mapping cannot
        /// be reversed to recover the jurisdiction from the string.
        /// </summary>
        public string selectBrand(PlusDomain.JurisdictionID jur)
        {
            // Starts empty so that an identifier matching no case, including an undefined value
            // cast into the enum, falls through the switch and returns an empty string rather than
            // null.
            string branding_name = "";

            // Switches on the underlying integer, and each case casts its member to int. The
            // compiler rejects duplicate case labels, so every member listed here must have a
            // distinct integer value. Adding an alias member that shares a value with a listed one
            // would stop this from compiling.
            switch ((int)jur)
            {
                // Each case only assigns and breaks, so case order has no effect on the result. A
                // new jurisdiction needs its own case, or it gets the empty default.
                case (int)PlusDomain.JurisdictionID.FL: { branding_name = "#1 A CydeZo of Florida, LLC"; break; }
                case (int)PlusDomain.JurisdictionID.OK: { branding_name = "#1 A CydeZo of Oklahoma, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.MD: { branding_name = "#1 A CydeZo of Maryland, LLC"; break; }
                case (int)PlusDomain.JurisdictionID.NJ: { branding_name = "#1 A CydeZo of New Jersey, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.MI: { branding_name = "#1 A CydeZo of Michigan, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.DE: { branding_name = "#1 A CydeZo of Delaware, Inc."; break; }
                // TX, TXTMP and TXAMP all return this same string, so reports for the three
                // variants are branded alike.
                case (int)PlusDomain.JurisdictionID.TX: { branding_name = "#1 A CydeZo of Texas Interlock, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.SC: { branding_name = "#1 A CydeZo of South Carolina, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.WI: { branding_name = "#1 A CydeZo of Wisconsin, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.WV: { branding_name = "#1 A CydeZo of West Virginia, Inc"; break; }
                case (int)PlusDomain.JurisdictionID.NY: { branding_name = "#1 A CydeZo of New York, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.IN: { branding_name = "#1 A CydeZo of Indiana, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.IL: { branding_name = "#1 A CydeZo of Illinois, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.MT: { branding_name = "#1 A CydeZo of Montana, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.PA: { branding_name = "#1 A CydeZo of Pennsylvania, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.CO: { branding_name = "#1 A CydeZo of Colorado, LLC"; break; }
                case (int)PlusDomain.JurisdictionID.LA: { branding_name = "#1 A CydeZo of Louisiana, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.TEST: { branding_name = "#1 A CydeZo of Test, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.WA: { branding_name = "#1 A CydeZo of Washington, Inc."; break; }
                // OHAMP, OHOLNM, OHOLD, OHONP and OHENFR all map to one shared Ohio name. Likewise
                // the PA, NY, CA, MI, AK and Arkansas variants each share the name of their base
                // jurisdiction.
                case (int)PlusDomain.JurisdictionID.OHAMP: { branding_name = "#1 A CydeZo of Ohio, LLC"; break; }
                case (int)PlusDomain.JurisdictionID.TXTMP: { branding_name = "#1 A CydeZo of Texas Interlock, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.TXAMP: { branding_name = "#1 A CydeZo of Texas Interlock, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.MS: { branding_name = "#1 A CydeZo of Mississippi, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.OHOLNM: { branding_name = "#1 A CydeZo of Ohio, LLC"; break; }
                case (int)PlusDomain.JurisdictionID.OHOLD: { branding_name = "#1 A CydeZo of Ohio, LLC"; break; }
                case (int)PlusDomain.JurisdictionID.MO: { branding_name = "#1 A CydeZo of Missouri, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.VA: { branding_name = "#1 A CydeZo of Virginia, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.NM: { branding_name = "#1 A CydeZo of New Mexico, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.KS: { branding_name = "#1 A CydeZo of Kansas, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.PALCOMP: { branding_name = "#1 A CydeZo of Pennsylvania, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.WY: { branding_name = "#1 A CydeZo of Wyoming, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.ARVNVP: { branding_name = "#1 A CydeZo of Arkansas, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.NYCOMP: { branding_name = "#1 A CydeZo of New York, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.VT: { branding_name = "#1 A CydeZo of Vermont, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.OR: { branding_name = "#1 A CydeZo of Oregon, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.AZ: { branding_name = "#1 A CydeZo of Arizona, LLC"; break; }
                case (int)PlusDomain.JurisdictionID.OHONP: { branding_name = "#1 A CydeZo of Ohio, LLC"; break; }
                case (int)PlusDomain.JurisdictionID.CA: { branding_name = "#1 A CydeZo of California, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.ARNVNP: { branding_name = "#1 A CydeZo of Arkansas, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.AL: { branding_name = "#1 A CydeZo of Alabama, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.MN: { branding_name = "#1 A CydeZo of Minnesota, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.IA: { branding_name = "#1 A CydeZo of Iowa, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.NE: { branding_name = "#1 A CydeZo of Nebraska, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.AK: { branding_name = "#1 A CydeZo of Alaska, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.UT: { branding_name = "#1 A CydeZo of Utah, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.CT: { branding_name = "#1 A CydeZo of Connecticut, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.TN: { branding_name = "#1 A CydeZo of Tennessee, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.CALCOMP: { branding_name = "#1 A CydeZo of California, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.MIOLNM: { branding_name = "#1 A CydeZo of Michigan, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.PAOLD: { branding_name = "#1 A CydeZo of Pennsylvania, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.AKTMP: { branding_name = "#1 A CydeZo of Alaska, Inc."; break; }
                case (int)PlusDomain.JurisdictionID.OHENFR: { branding_name = "#1 A CydeZo of Ohio, LLC"; break; }
                // TEST and TEST2 have separate names of their own, so test output can be told
                // apart from real jurisdictions.
                case (int)PlusDomain.JurisdictionID.TEST2: { branding_name = "#1 A CydeZo of Test2, LLC"; break; }
            }

            // Example: passing JurisdictionID.OHOLD matches its case and returns the Ohio name,
            // while an integer that equals no listed member returns the empty string set at the
            // start.
            return branding_name;
        }
    }
}

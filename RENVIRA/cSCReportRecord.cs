/*
 * Plain data holders for service-report records: one row shape for a report grid and one event
 * item shape.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace RENVIRA
{
   public class cSCReportGridData
   {
      public int SCReportID { get; set; }
      public string SCReportTitle { get; set; }
      public long ClientID { get; set; }

      /// <summary>
      /// Display names are the labels that annotation-aware UI uses in place of the property names.
      /// </summary>
      [Display(Name = "Client Name")]
      public string ClientName { get; set; }

      [Display(Name = "Service Date")]
      public DateTime ServiceDate { get; set; }

      public string Service { get; set; }

      /// <summary>
      /// Nullable because a row may have no upload time.
      /// </summary>
      public DateTime? UploadDT { get; set; }

      [Display(Name = "Error Message")]
      public string SCExceptionMessage { get; set; }

      public int EventLogID { get; set; }

      /// <summary>
      /// Plain flag.
      /// </summary>
      public bool Hide { get; set; }

      public cSCReportGridData()
      {
      }
   }

   public class cSCReportEventItem
   {
      public long SCReportID { get; set; }
      public long EventID { get; set; }
      public string ServiceType { get; set; }
      /// <summary>
      /// ServiceDate and Success are nullable, so an event item can carry neither value.
      /// </summary>
      public DateTime? ServiceDate { get; set; }
      public bool? Success { get; set; }
      public string SerialNumber { get; set; }
      public string VIN { get; set; }

      public cSCReportEventItem()
      {
      }
   }
}

/*
 * Holds one MD report client record: ids, the person's license and address details, vehicle
 * details, service and log dates, comments and exception details. Ids and dates are kept as Object
 * and text as String until save, where they are converted. Setting DLNum through DOB, or TitleNum,
 * IssuingState or Odometer, to a different value appends the field's name to m_arrDirtyFields.
 * SaveMDClient reads that list to decide which linked client and vehicle fields to copy. The
 * report data manager is created on first use.
 */
#region Using

using System;
using System.Collections.Generic;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Xml.Serialization;
using Microsoft.VisualBasic;

using PlusCommon;
using PlusBusiCommon;
using PlusResource;
using PlusDomain;
using PlusDataMgr;
using PlusDataTransfer;
using PlusBusi;

#endregion

namespace MELTEVIK
{
  [Serializable()]
  public partial class cMDClient : cPlusBusiBase
  {
    /// <summary>
    /// Not serialized, so after deserialization it is null until DataMgrBase creates a new one.
    /// </summary>
    [NonSerialized()]
    private cMDReportMgr m_oDataMgr;

    /// <summary>
    /// Ids and dates are held as Object so they can be null or unconverted; the save converts each
    /// with cNull, passing -1 as the fallback for integer ids.
    /// </summary>
    private Object m_oiMDClientRecordID;
    private Object m_oiClientID;
    private Object m_oiEventlogID;
    private Object m_oiMDFileID;
    private Object m_oiRecordID;
    private String m_osDLNum;
    private String m_osDLState;
    private String m_osFirstName;
    private String m_osMidInitial;
    private String m_osLastName;
    private String m_osHomeAddr1;
    private String m_osCity;
    private String m_osState;
    private String m_osZip;
    private Object m_odDOB;
    private String m_osTitleNum;
    private String m_osIssuingState;
    private String m_osOdometer;
    private Object m_odServiceDT;
    private String m_osMDServiceTypeCode;
    private String m_osSerialNumber;
    private Object m_odLogBeginDT;
    private Object m_odLogEndDT;
    private String m_osComment1;
    private String m_osComment2;
    private Object m_oiExceptionID;
    private String m_osExceptionFile;
    /// <summary>
    /// Id of the record this one replaces; SaveMDClient sets it when a file-linked record is saved
    /// outside a hide/unhide.
    /// </summary>
    private Object m_oiReplacesMDClientRecordID;
    /// <summary>
    /// Written with the record on save; whether a save replaces the record depends on
    /// SaveMDClient's hideUnhide argument, not on this value.
    /// </summary>
    private Boolean m_hide;
    /// <summary>
    /// Names of changed fields in order of change. A field changed twice appears twice, which does
    /// no harm because readers only call Contains.
    /// </summary>
    private List<String> m_arrDirtyFields = new List<String>();

    #region Public Methods

    public cMDClient ( ) : base ()
    {
      //default constructor

    }


    public cMDClient ( cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null ) : base (oJurInfo, oConfigInfo)
    {

    }

  

    #endregion

    #region Protected Methods


    /// <summary>
    /// Creates the report manager on the first call from the current config and jurisdiction
    /// connection string, then returns the same instance on later calls.
    /// </summary>
    protected virtual cDataMgrBase DataMgrBase ( )
    {
      if (this.m_oDataMgr == null)
      {
          this.m_oDataMgr = new cMDReportMgr (this.ConfigInfo(), this.GetConnectionStringJur());
      }
      return this.m_oDataMgr;
    }

    /// <summary>
    /// Casts whatever DataMgrBase returns; an override returning another manager type would make
    /// this throw InvalidCastException.
    /// </summary>
    protected cMDReportMgr DataMgr ( )
    {
      return (cMDReportMgr)(this.DataMgrBase());
    }

    #endregion

    #region Public and Private Properties

    public Object MDClientRecordID
    {
      get
      {
        return this.m_oiMDClientRecordID;
      }
      set
      {
        this.m_oiMDClientRecordID = value;
      }
    }

    public Object ClientID
    {
      get
      {
        return this.m_oiClientID;
      }
      set
      {
        this.m_oiClientID = value;
      }
    }

    public Object EventlogID
    {
      get
      {
        return this.m_oiEventlogID;
      }
      set
      {
        this.m_oiEventlogID = value;
      }
    }

    public Object MDFileID
    {
      get
      {
        return this.m_oiMDFileID;
      }
      set
      {
        this.m_oiMDFileID = value;
      }
    }

    public Object RecordID
    {
      get
      {
        return this.m_oiRecordID;
      }
      set
      {
        this.m_oiRecordID = value;
      }
    }

    public String DLNum
    {
      get
      {
        return this.m_osDLNum;
      }
      set
      {
        // Marks DLNum dirty only when the new value differs by string comparison. For example,
        // "123" over null or over "124" adds an entry; "123" over "123" does not. The value is
        // stored either way.
        if ((this.m_osDLNum != value))
        {
          this.m_arrDirtyFields.Add("DLNum");
        }
        this.m_osDLNum = value;
      }
    }

    public String DLState
    {
      get
      {
        return this.m_osDLState;
      }
      set
      {
        if ((this.m_osDLState != value))
        {
          this.m_arrDirtyFields.Add("DLState");
        }
        this.m_osDLState = value;
      }
    }

    public String FirstName
    {
      get
      {
        return this.m_osFirstName;
      }
      set
      {
        if ((this.m_osFirstName != value))
        {
          this.m_arrDirtyFields.Add("FirstName");
        }
        this.m_osFirstName = value;
      }
    }

    public String MidInitial
    {
      get
      {
        return this.m_osMidInitial;
      }
      set
      {
        if ((this.m_osMidInitial != value))
        {
          this.m_arrDirtyFields.Add("MidInitial");
        }
        this.m_osMidInitial = value;
      }
    }

    public String LastName
    {
      get
      {
        return this.m_osLastName;
      }
      set
      {
        if ((this.m_osLastName != value))
        {
          this.m_arrDirtyFields.Add("LastName");
        }
        this.m_osLastName = value;
      }
    }

    public String HomeAddr1
    {
      get
      {
        return this.m_osHomeAddr1;
      }
      set
      {
        if ((this.m_osHomeAddr1 != value))
        {
          this.m_arrDirtyFields.Add("HomeAddr1");
        }
        this.m_osHomeAddr1 = value;
      }
    }

    public String City
    {
      get
      {
        return this.m_osCity;
      }
      set
      {
        if ((this.m_osCity != value))
        {
          this.m_arrDirtyFields.Add("City");
        }
        this.m_osCity = value;
      }
    }

    public String State
    {
      get
      {
        return this.m_osState;
      }
      set
      {
        if ((this.m_osState != value))
        {
          this.m_arrDirtyFields.Add("State");
        }
        this.m_osState = value;
      }
    }

    public String Zip
    {
      get
      {
        return this.m_osZip;
      }
      set
      {
        if ((this.m_osZip != value))
        {
          this.m_arrDirtyFields.Add("Zip");
        }
        this.m_osZip = value;
      }
    }

    /// <summary>
    /// Tracked like the string fields, so a changed DOB is copied to the linked client on save.
    /// </summary>
    public Object DOB
    {
      get
      {
        return this.m_odDOB;
      }
      set
      {
        if ((this.m_odDOB != value))
        {
          this.m_arrDirtyFields.Add("DOB");
        }
        this.m_odDOB = value;
      }
    }

    /// <summary>
    /// The three vehicle fields tracked here decide whether SaveMDClient loads and updates the
    /// linked vehicle.
    /// </summary>
    public String TitleNum
    {
      get
      {
        return this.m_osTitleNum;
      }
      set
      {
        if ((this.m_osTitleNum != value))
        {
          this.m_arrDirtyFields.Add("TitleNum");
        }
        this.m_osTitleNum = value;
      }
    }

    public String IssuingState
    {
      get
      {
        return this.m_osIssuingState;
      }
      set
      {
        if ((this.m_osIssuingState != value))
        {
          this.m_arrDirtyFields.Add("IssuingState");
        }
        this.m_osIssuingState = value;
      }
    }

    public String Odometer
    {
      get
      {
        return this.m_osOdometer;
      }
      set
      {
        if ((this.m_osOdometer != value))
        {
          this.m_arrDirtyFields.Add("Odometer");
        }
        this.m_osOdometer = value;
      }
    }

    /// <summary>
    /// From here on, setters record no dirty entry, so these values never trigger a client or
    /// vehicle update; they are still written with the MD record.
    /// </summary>
    public Object ServiceDT
    {
      get
      {
        return this.m_odServiceDT;
      }
      set
      {
        this.m_odServiceDT = value;
      }
    }

    public String MDServiceTypeCode
    {
      get
      {
        return this.m_osMDServiceTypeCode;
      }
      set
      {
        this.m_osMDServiceTypeCode = value;
      }
    }

    public String SerialNumber
    {
      get
      {
        return this.m_osSerialNumber;
      }
      set
      {
        this.m_osSerialNumber = value;
      }
    }

    public Object LogBeginDT
    {
      get
      {
        return this.m_odLogBeginDT;
      }
      set
      {
        this.m_odLogBeginDT = value;
      }
    }

    public Object LogEndDT
    {
      get
      {
        return this.m_odLogEndDT;
      }
      set
      {
        this.m_odLogEndDT = value;
      }
    }

    public String Comment1
    {
      get
      {
        return this.m_osComment1;
      }
      set
      {
        this.m_osComment1 = value;
      }
    }

    public String Comment2
    {
      get
      {
        return this.m_osComment2;
      }
      set
      {
        this.m_osComment2 = value;
      }
    }

    public Object ExceptionID
    {
      get
      {
        return this.m_oiExceptionID;
      }
      set
      {
        this.m_oiExceptionID = value;
      }
    }

    public String ExceptionFile
    {
      get
      {
        return this.m_osExceptionFile;
      }
      set
      {
        this.m_osExceptionFile = value;
      }
    }

    public Object ReplacesMDClientRecordID
    {
      get
      {
        return this.m_oiReplacesMDClientRecordID;
      }
      set
      {
        this.m_oiReplacesMDClientRecordID = value;
      }
    }

    public Boolean Hide
    {
      get
      {
        return this.m_hide;
      }
      set
      {
        this.m_hide = value;
      }
    }
    #endregion
  }

  /// <summary>
  /// Explicit values fix each member's number regardless of member order.
  /// </summary>
  public enum MDReportTypeID
  {

    // MDReportType
    MDCLIENT = 0,

    MDEVENT = 1,
  }
}

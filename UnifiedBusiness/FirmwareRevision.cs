/*
 * Reads firmware revision rows from the Plus base database and returns them as a
 * FirmwareRevisionRepository stamped with the requested jurisdiction id and the local time of the
 * read. The id -99 returns every revision with both force flags false. Any other id joins the
 * jurisdiction cross-reference table, so only revisions linked to that jurisdiction come back,
 * carrying that link's ForceUpdate and ForceRecall. FirmwareRevisionItem.UnitType folds several
 * specific unit type ids into their base part type.
 */
using System.Linq;
using System.Collections.Generic;
using System.Data.SqlClient;
using System;
using PlusDomain;
using Microsoft.EntityFrameworkCore;

namespace UnifiedBusiness
{
    public class FirmwareRevision
    {
        /// <summary>
        /// JurisdictionID echoes the id that was asked for, including -99, and LastUpdateDate is
        /// the DateTime.Now of the read.
        /// </summary>
        public class FirmwareRevisionRepository
        {
            public int JurisdictionID;
            public DateTime LastUpdateDate;
            public List<FirmwareRevisionItem> FirmwareRevisionItems;

            public FirmwareRevisionRepository()
            {
                // Starting with an empty list means a repository built by hand never exposes a
                // null list; GetFirmwareRevisions replaces this list with its query result.
                FirmwareRevisionItems = new List<FirmwareRevisionItem>();
            }
        }

        /// <summary>What a repository entry is; the repository holds firmware files.</summary>
        public enum FirmwareCategory
        {
            File
        }

        public class FirmwareRevisionItem
        {
            public int FirmwareRevisionID;
            public string FirmwareRevisionDescription;
            public string DeviceDisplayDescription;
            public int UnitTypeID;
            public bool ForceUpdate;
            public bool ForceRecall;
            public string FileName;
            public string FirmwareBank;
            /// <summary>0: the file stands alone, not one part of a multi-file load (every revision read here is one file).</summary>
            public int LoadID = 0;
            public FirmwareCategory Category = FirmwareCategory.File;

            /// <summary>The unit part the file is for: the FC250's part types and the firmware types name their part.</summary>
            public UnitTypeID UnitType
            {
                get
                {
                    // The stored int is cast to the enum and mapped. For example, a stored RelayFW
                    // or Relay2 id reads back as Relay, while an id not listed here, such as
                    // Handset itself, comes back unchanged.
                    switch ((UnitTypeID)UnitTypeID)
                    {
                        case PlusDomain.UnitTypeID.SL_500_70: case PlusDomain.UnitTypeID.HandsetFW: return PlusDomain.UnitTypeID.Handset;
                        case PlusDomain.UnitTypeID.Relay2: case PlusDomain.UnitTypeID.RelayFW: return PlusDomain.UnitTypeID.Relay;
                        case PlusDomain.UnitTypeID.CM500_70: case PlusDomain.UnitTypeID.CameraFW: return PlusDomain.UnitTypeID.Camera;
                        default: return (UnitTypeID)UnitTypeID;
                    }
                }
            }

            /// <summary>
            /// These defaults only hold for items built outside the queries. The query initializers
            /// overwrite every field set here, so ForceUpdate's true never survives a read, while
            /// LoadID and Category keep their field defaults.
            /// </summary>
            public FirmwareRevisionItem()
            {
                FirmwareRevisionID = 0;
                FirmwareRevisionDescription = "0";
                DeviceDisplayDescription = "0";
                UnitTypeID = 0;
                ForceUpdate = true;
                ForceRecall = false;
                FirmwareBank = "";
                FileName = "";
            }
        }
        
        public FirmwareRevisionRepository GetFirmwareRevisions(int iJurisdictionID)
        {
            BaseContext _BaseContext = new BaseContext("PlusBaseDb");
            // -99 means all jurisdictions. There is no cross-reference row to read the force flags
            // from, so both are fixed at false.
            if (iJurisdictionID == -99)
            {
                var q = from fwr in _BaseContext.FirmwareRevisions
                        select new FirmwareRevisionItem()
                        {
                            DeviceDisplayDescription = fwr.DisplayDescription,
                            FileName = fwr.FileName,
                            FirmwareRevisionDescription = fwr.ActualDescription,
                            FirmwareRevisionID = fwr.FirmwareRevisionID,
                            ForceRecall = false,
                            ForceUpdate = false,
                            UnitTypeID = fwr.UnitTypeID == null ? 0 : (int)fwr.UnitTypeID,
                            FirmwareBank = fwr.FirmwareBank
                        };

                // ToList runs the query here, so the repository holds loaded items rather than a
                // deferred query.
                List<FirmwareRevisionItem> FirmwareRevisionItems = q.ToList<FirmwareRevisionItem>();

                FirmwareRevisionRepository _FirmwareRevisionRepository = new FirmwareRevisionRepository();
                _FirmwareRevisionRepository.JurisdictionID = iJurisdictionID;
                _FirmwareRevisionRepository.LastUpdateDate = DateTime.Now;
                _FirmwareRevisionRepository.FirmwareRevisionItems = FirmwareRevisionItems;
                return _FirmwareRevisionRepository;
            }
            else
            {
                // Because this is an inner join, a revision with no cross-reference row for this
                // jurisdiction is left out, and one with two matching rows appears twice.
                var q = from fwr in _BaseContext.FirmwareRevisions
                        join fwrx in _BaseContext.FirmwareRevisionJurisdictionXREFs on fwr.FirmwareRevisionID equals fwrx.FirmwareRevisionID
                        where fwrx.JurisdictionID == iJurisdictionID
                        select new FirmwareRevisionItem()
                        {
                            DeviceDisplayDescription = fwr.DisplayDescription,
                            FileName = fwr.FileName,
                            FirmwareRevisionDescription = fwr.ActualDescription,
                            FirmwareRevisionID = fwr.FirmwareRevisionID,
                            ForceRecall = fwrx.ForceRecall,
                            ForceUpdate = fwrx.ForceUpdate,
                            UnitTypeID = fwr.UnitTypeID == null ? 0 : (int)fwr.UnitTypeID,
                            FirmwareBank = fwr.FirmwareBank
                        };

                List<FirmwareRevisionItem> FirmwareRevisionItems = q.ToList<FirmwareRevisionItem>();

                FirmwareRevisionRepository _FirmwareRevisionRepository = new FirmwareRevisionRepository();
                _FirmwareRevisionRepository.JurisdictionID = iJurisdictionID;
                _FirmwareRevisionRepository.LastUpdateDate = DateTime.Now;
                _FirmwareRevisionRepository.FirmwareRevisionItems = FirmwareRevisionItems;
                return _FirmwareRevisionRepository;
            }
        }
       
    }

}

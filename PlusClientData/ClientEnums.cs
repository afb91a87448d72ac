using PlusDomain;

namespace PlusClientData {
    /// <summary>Appointment states the client compares with an appointment's AppointmentStatusID.</summary>
    public enum AppointmentStatus {
        Open = (int)AppointmentStatusID.UnKept,
        Missed = (int)AppointmentStatusID.Missed,
    }

    /// <summary>Appointment states the client compares with an appointment's AppointmentStatusID: not yet kept, cancelled.</summary>
    public enum eAppointmentStatus {
        NotScheduled = (int)AppointmentStatusID.UnKept,
        Canceled = (int)AppointmentStatusID.Canceled,
    }

    /// <summary>The payment type of Colorado's financial assistance (a cPayment's PaymentTypeID).</summary>
    public enum PaymentType {
        FINCLASSISTANCE = (int)PaymentTypeID.CO_FinancialAssistance,
    }

    /// <summary>The payment type of Colorado's financial assistance, a credit to the invoice (a cPayment's PaymentTypeID).</summary>
    public enum PayType {
        Credit = (int)PaymentTypeID.CO_FinancialAssistance,
    }

    /// <summary>The service an invoice item is for.</summary>
    public enum ServiceReason {
        Install = (int)ServiceID.Install,
    }

    public static class Intellilock {
        /// <summary>The service invoiced when a service ends in a device error for tech support (a number after PlusDomain.ServiceID's).</summary>
        public enum ServiceID {
            WarnTechSupport = 125,
        }
    }

    public partial class cClientData {
        /// <summary>The handset unit types of each brand (PlusDomain.UnitTypeID), as FC250.SetManufacturerConfigFromUnitType takes them.</summary>
        public enum eUnitTypeID {
            FC250 = (int)UnitTypeID.BLESAMPLEHEAD250L,
            FC250_G = (int)UnitTypeID.BLESAMPLEHEAD250G,
            FC250_Alremex = (int)UnitTypeID.BLESampleHead250AlreMex,
        }

        /// <summary>Conviction states the client compares with a snapshot's ConvictionStateID (PlusDomain.RegionID).</summary>
        public enum eConvictionState {
            CA = (int)RegionID.CA_STATE,
        }

        public static class enumClientDataConstants {
            /// <summary>
            /// Contractor invoice payment items (the servicepayment table): 16 is the calibration service fee
            /// PlusDataMgr.cInvoiceMgr.SaveContractorInvoice writes; the on-time install service is the next one.
            /// </summary>
            public enum enumServicePaymentID {
                DeviceMonitorCalibration = 16,
                InstallOnTimeService = 17,
            }
        }
    }
}

namespace PlusClientData.Utility {
    public static class LocationsShared {
        /// <summary>Locations the client names.</summary>
        public enum eLocationID {
            Test_Center = (int)LocationID.TEST_Default,
        }
    }
}

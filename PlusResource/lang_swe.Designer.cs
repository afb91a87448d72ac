namespace PlusResource {
    public partial class lang_swe {
        
        public static string TXT_OR_NOT_REPORTABLE {
            get {
                return ResourceManager.GetString("TXT_OR_NOT_REPORTABLE", resourceCulture);
            }
        }
        
        public static string TXT_OR_NOT_SENT {
            get {
                return ResourceManager.GetString("TXT_OR_NOT_SENT", resourceCulture);
            }
        }
        
        public static string TXT_OR_READY_TO_SEND {
            get {
                return ResourceManager.GetString("TXT_OR_READY_TO_SEND", resourceCulture);
            }
        }
        
        public static string TXT_OR_REPORTID {
            get {
                return ResourceManager.GetString("TXT_OR_REPORTID", resourceCulture);
            }
        }
        
        public static string TXT_OR_STATUSID {
            get {
                return ResourceManager.GetString("TXT_OR_STATUSID", resourceCulture);
            }
        }
        
        public static string TXT_OR_UNINSTALL_FINAL {
            get {
                return ResourceManager.GetString("TXT_OR_UNINSTALL_FINAL", resourceCulture);
            }
        }
        
        public static string TXT_PACKLIST_BORDER_TITLE {
            get {
                return ResourceManager.GetString("TXT_PACKLIST_BORDER_TITLE", resourceCulture);
            }
        }
        
        public static string TXT_PACKLIST_HDR_DATESHIP {
            get {
                return ResourceManager.GetString("TXT_PACKLIST_HDR_DATESHIP", resourceCulture);
            }
        }
        
        public static string TXT_PACKLIST_HDR_NUMITEMS {
            get {
                return ResourceManager.GetString("TXT_PACKLIST_HDR_NUMITEMS", resourceCulture);
            }
        }
        
        public static string TXT_PACKLIST_HDR_SHIPPEDTO {
            get {
                return ResourceManager.GetString("TXT_PACKLIST_HDR_SHIPPEDTO", resourceCulture);
            }
        }
        
        public static string TXT_PACKLIST_LOCACTION {
            get {
                return ResourceManager.GetString("TXT_PACKLIST_LOCACTION", resourceCulture);
            }
        }
        
        public static string TXT_PACKLIST_TITLE {
            get {
                return ResourceManager.GetString("TXT_PACKLIST_TITLE", resourceCulture);
            }
        }
        
        public static string TXT_PACKLIST_VIEW_REPORT {
            get {
                return ResourceManager.GetString("TXT_PACKLIST_VIEW_REPORT", resourceCulture);
            }
        }
        
        public static string TXT_PAM_UNIFIED_OPTION {
            get {
                return ResourceManager.GetString("TXT_PAM_UNIFIED_OPTION", resourceCulture);
            }
        }
        
        public static string TXT_PASSWORD_LABLE {
            get {
                return ResourceManager.GetString("TXT_PASSWORD_LABLE", resourceCulture);
            }
        }
        
        public static string TXT_PASSWORD_TITLE {
            get {
                return ResourceManager.GetString("TXT_PASSWORD_TITLE", resourceCulture);
            }
        }
        
        public static string TXT_PAYMENT_ADD {
            get {
                return ResourceManager.GetString("TXT_PAYMENT_ADD", resourceCulture);
            }
        }
        
        public static string TXT_PAYMENT_AMT {
            get {
                return ResourceManager.GetString("TXT_PAYMENT_AMT", resourceCulture);
            }
        }
        
        public static string TXT_PAYMENT_LIST {
            get {
                return ResourceManager.GetString("TXT_PAYMENT_LIST", resourceCulture);
            }
        }
        
        public static string TXT_PAYMENT_REFNO {
            get {
                return ResourceManager.GetString("TXT_PAYMENT_REFNO", resourceCulture);
            }
        }
        
        public static string TXT_PAYMENT_TYPE {
            get {
                return ResourceManager.GetString("TXT_PAYMENT_TYPE", resourceCulture);
            }
        }
        
        public static string TXT_PAYMENT_TYPE_AVALIABLE {
            get {
                return ResourceManager.GetString("TXT_PAYMENT_TYPE_AVALIABLE", resourceCulture);
            }
        }
        
        public static string TXT_PAYMENTTYPEMOD_PAYMENT_TYPE {
            get {
                return ResourceManager.GetString("TXT_PAYMENTTYPEMOD_PAYMENT_TYPE", resourceCulture);
            }
        }
        
        public static string TXT_PHONEMOD_DISPLAY {
            get {
                return ResourceManager.GetString("TXT_PHONEMOD_DISPLAY", resourceCulture);
            }
        }
        
        public static string TXT_PLATE {
            get {
                return ResourceManager.GetString("TXT_PLATE", resourceCulture);
            }
        }
        
        public static string TXT_PLUS_BUSI_BASE_INVALID_EMAIL_ADDRESS {
            get {
                return ResourceManager.GetString("TXT_PLUS_BUSI_BASE_INVALID_EMAIL_ADDRESS", resourceCulture);
            }
        }
        
        public static string TXT_PLUS_BUSI_BASE_VEHICLE_YEAR_NOT_VALID_RANGE {
            get {
                return ResourceManager.GetString("TXT_PLUS_BUSI_BASE_VEHICLE_YEAR_NOT_VALID_RANGE", resourceCulture);
            }
        }
        
        public static string TXT_POPULATE_ALL_JURISDICTIONS {
            get {
                return ResourceManager.GetString("TXT_POPULATE_ALL_JURISDICTIONS", resourceCulture);
            }
        }
        
        public static string TXT_PRINT_FORM_TITLE {
            get {
                return ResourceManager.GetString("TXT_PRINT_FORM_TITLE", resourceCulture);
            }
        }
        
        public static string TXT_PRIOR_BALANCE {
            get {
                return ResourceManager.GetString("TXT_PRIOR_BALANCE", resourceCulture);
            }
        }
        
        public static string TXT_PRNTFORM_FRENCH {
            get {
                return ResourceManager.GetString("TXT_PRNTFORM_FRENCH", resourceCulture);
            }
        }
        
        public static string TXT_PRNTFORM_SERVICE {
            get {
                return ResourceManager.GetString("TXT_PRNTFORM_SERVICE", resourceCulture);
            }
        }
        
        public static string TXT_PRNTFORM_SPANISH {
            get {
                return ResourceManager.GetString("TXT_PRNTFORM_SPANISH", resourceCulture);
            }
        }
        
        public static string TXT_PRNTFORM_SWEDISH {
            get {
                return ResourceManager.GetString("TXT_PRNTFORM_SWEDISH", resourceCulture);
            }
        }
        
        public static string TXT_PROCESSMOD_ERRORS {
            get {
                return ResourceManager.GetString("TXT_PROCESSMOD_ERRORS", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_ACTIVE_ONLY {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_ACTIVE_ONLY", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_CITY {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_CITY", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_ACTIVE {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_ACTIVE", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_ADD_REGION {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_ADD_REGION", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_ADDRESS {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_ADDRESS", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_CELL {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_CELL", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_CITY {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_CITY", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_COUNTY {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_COUNTY", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_EMAIL {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_EMAIL", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_ENTITY_TYPE {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_ENTITY_TYPE", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_FAX {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_FAX", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_PHONE {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_PHONE", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_SELECT_REGION {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_SELECT_REGION", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_SEND_APPT_RTP {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_SEND_APPT_RTP", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_SEND_EVNT_LOG_RTP {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_SEND_EVNT_LOG_RTP", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_SEND_MISSED_APPT_RPT {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_SEND_MISSED_APPT_RPT", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_SEND_SCHDUL_RTP {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_SEND_SCHDUL_RTP", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_SEND_SYS_MESG {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_SEND_SYS_MESG", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_SEND_WIRELESS_EVNT_RTP {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_SEND_WIRELESS_EVNT_RTP", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_STATE {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_STATE", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_TYPE {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_TYPE", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_EDIT_ZIP {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_EDIT_ZIP", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_ENTITY {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_ENTITY", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_FIRST_NAME {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_FIRST_NAME", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_HEADER_ADDRESS {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_HEADER_ADDRESS", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_HEADER_CITY {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_HEADER_CITY", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_HEADER_ENTITY_NAME {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_HEADER_ENTITY_NAME", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_HEADER_FIRST_NAME {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_HEADER_FIRST_NAME", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_HEADER_LAST_NAME {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_HEADER_LAST_NAME", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_HEADER_MONITOR_TYPE {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_HEADER_MONITOR_TYPE", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_HEADER_PHONE {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_HEADER_PHONE", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_HEADER_STATE {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_HEADER_STATE", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_HEADER_USER_NAME {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_HEADER_USER_NAME", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_LAST_NAME {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_LAST_NAME", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_LINK_ADD_SITE_ACCESS {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_LINK_ADD_SITE_ACCESS", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_LINK_EDIT {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_LINK_EDIT", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_REGION_ID {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_REGION_ID", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_REMOVE_LINK {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_REMOVE_LINK", resourceCulture);
            }
        }
        
        public static string TXT_PROGRAM_MONITOR_TYPE_LIST {
            get {
                return ResourceManager.GetString("TXT_PROGRAM_MONITOR_TYPE_LIST", resourceCulture);
            }
        }
        
        public static string TXT_PROMO_ACTIVE {
            get {
                return ResourceManager.GetString("TXT_PROMO_ACTIVE", resourceCulture);
            }
        }
        
        public static string TXT_PROMO_ADD {
            get {
                return ResourceManager.GetString("TXT_PROMO_ADD", resourceCulture);
            }
        }
        
        public static string TXT_PROMO_CREATE {
            get {
                return ResourceManager.GetString("TXT_PROMO_CREATE", resourceCulture);
            }
        }
        
        public static string TXT_PROMO_DESCRIPTION {
            get {
                return ResourceManager.GetString("TXT_PROMO_DESCRIPTION", resourceCulture);
            }
        }
        
        public static string TXT_PROMO_EDIT {
            get {
                return ResourceManager.GetString("TXT_PROMO_EDIT", resourceCulture);
            }
        }
        
        public static string TXT_PROMO_JURISDICTION {
            get {
                return ResourceManager.GetString("TXT_PROMO_JURISDICTION", resourceCulture);
            }
        }
        
        public static string TXT_PROMO_LIST {
            get {
                return ResourceManager.GetString("TXT_PROMO_LIST", resourceCulture);
            }
        }
        
        public static string TXT_PROMO_LOCATION {
            get {
                return ResourceManager.GetString("TXT_PROMO_LOCATION", resourceCulture);
            }
        }
        
        public static string TXT_PROMO_SAVED {
            get {
                return ResourceManager.GetString("TXT_PROMO_SAVED", resourceCulture);
            }
        }
        
        public static string TXT_PROMOMOD_ACTIVE {
            get {
                return ResourceManager.GetString("TXT_PROMOMOD_ACTIVE", resourceCulture);
            }
        }
        
        public static string TXT_PROMOMOD_DESCRIPTION {
            get {
                return ResourceManager.GetString("TXT_PROMOMOD_DESCRIPTION", resourceCulture);
            }
        }
        
        public static string TXT_PROMOMOD_JURISIDICTION {
            get {
                return ResourceManager.GetString("TXT_PROMOMOD_JURISIDICTION", resourceCulture);
            }
        }
        
        public static string TXT_PROMOMOD_LOCATION {
            get {
                return ResourceManager.GetString("TXT_PROMOMOD_LOCATION", resourceCulture);
            }
        }
        
        public static string TXT_PROMOMOD_PROMO {
            get {
                return ResourceManager.GetString("TXT_PROMOMOD_PROMO", resourceCulture);
            }
        }
        
        public static string TXT_PROMOPAGE_EDIT {
            get {
                return ResourceManager.GetString("TXT_PROMOPAGE_EDIT", resourceCulture);
            }
        }
        
        public static string TXT_QS_DBG_CAL_FAILURE {
            get {
                return ResourceManager.GetString("TXT_QS_DBG_CAL_FAILURE", resourceCulture);
            }
        }
        
        public static string TXT_QS_DBG_CAL_INFO {
            get {
                return ResourceManager.GetString("TXT_QS_DBG_CAL_INFO", resourceCulture);
            }
        }
        
        public static string TXT_QS_DBG_CAL_NEEDED {
            get {
                return ResourceManager.GetString("TXT_QS_DBG_CAL_NEEDED", resourceCulture);
            }
        }
        
        public static string TXT_QS_DBG_CAL_SUCCESS {
            get {
                return ResourceManager.GetString("TXT_QS_DBG_CAL_SUCCESS", resourceCulture);
            }
        }
        
        public static string TXT_QS_DBG_LAST_CAL_DT {
            get {
                return ResourceManager.GetString("TXT_QS_DBG_LAST_CAL_DT", resourceCulture);
            }
        }
        
        public static string TXT_QUANTITY {
            get {
                return ResourceManager.GetString("TXT_QUANTITY", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_CALIBRATION {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_CALIBRATION", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_CHECKING_FOR_FIRMWARE_UPDATE {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_CHECKING_FOR_FIRMWARE_UPDATE", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_CHECKING_FOR_WIRELESS_DATA {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_CHECKING_FOR_WIRELESS_DATA", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_CLEAR_CLIENT_INFO {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_CLEAR_CLIENT_INFO", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_CLEAR_EVENT_LOG {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_CLEAR_EVENT_LOG", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_CLEAR_EVENTLOG {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_CLEAR_EVENTLOG", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_CLEARING_CLIENT_INFO {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_CLEARING_CLIENT_INFO", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_DEINSTALL {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_DEINSTALL", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_DONE {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_DONE", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_EARLYRECALL {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_EARLYRECALL", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_ERROR_BAD_IMAGE {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_ERROR_BAD_IMAGE", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_ERROR_COULDNT_TRANSFER {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_ERROR_COULDNT_TRANSFER", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_ERROR_MULTIPLE_FACES {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_ERROR_MULTIPLE_FACES", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_ERROR_NO_FACE {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_ERROR_NO_FACE", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_FAILED {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_FAILED", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_FIRMWARE_UPDATE_CHECK {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_FIRMWARE_UPDATE_CHECK", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_INSTALL {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_INSTALL", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_MONITOR {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_MONITOR", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_MSG_GET_INSTALL_STATUS {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_MSG_GET_INSTALL_STATUS", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_PROCESSING_IMAGE {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_PROCESSING_IMAGE", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_REFERENCE_PHOTO {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_REFERENCE_PHOTO", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_RESET_OPTIONS {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_RESET_OPTIONS", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_RESET_SERVICE_DT {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_RESET_SERVICE_DT", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_RESET_VIOLATIONS {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_RESET_VIOLATIONS", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_SELF_TEST {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_SELF_TEST", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_SEND_INSTALL_CHANGE {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_SEND_INSTALL_CHANGE", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_SENDING_CHANGE_TO_SERVER {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_SENDING_CHANGE_TO_SERVER", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_SET_SERVICE_DT {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_SET_SERVICE_DT", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_STABILITY_CHECK {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_STABILITY_CHECK", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_START_WDMS_CONN {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_START_WDMS_CONN", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_STORE_EVENTLOG {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_STORE_EVENTLOG", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_SYNC_CLOCK {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_SYNC_CLOCK", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_UNABLE_TO_VERIFY_REFIMG {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_UNABLE_TO_VERIFY_REFIMG", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_UPLOAD_OPTIONS {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_UPLOAD_OPTIONS", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_WIRELESS_DATA_CHECK {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_WIRELESS_DATA_CHECK", resourceCulture);
            }
        }
        
        public static string TXT_QUICK_SERVICE_WRITE_CLIENT_INFO {
            get {
                return ResourceManager.GetString("TXT_QUICK_SERVICE_WRITE_CLIENT_INFO", resourceCulture);
            }
        }
        
        public static string TXT_REBUILD_FROMLLF_BUTTON_REBUILD {
            get {
                return ResourceManager.GetString("TXT_REBUILD_FROMLLF_BUTTON_REBUILD", resourceCulture);
            }
        }
        
        public static string TXT_REBUILD_FROMLLF_LABLE_EVENTS {
            get {
                return ResourceManager.GetString("TXT_REBUILD_FROMLLF_LABLE_EVENTS", resourceCulture);
            }
        }
        
        public static string TXT_REBUILD_FROMLLF_LABLE_IMAGES {
            get {
                return ResourceManager.GetString("TXT_REBUILD_FROMLLF_LABLE_IMAGES", resourceCulture);
            }
        }
        
        public static string TXT_REBUILD_FROMLLF_TITLE {
            get {
                return ResourceManager.GetString("TXT_REBUILD_FROMLLF_TITLE", resourceCulture);
            }
        }
        
        public static string TXT_RECPAYMENTS_DISCLAIMER {
            get {
                return ResourceManager.GetString("TXT_RECPAYMENTS_DISCLAIMER", resourceCulture);
            }
        }
        
        public static string TXT_RECPAYMENTS_EMAIL_BODY {
            get {
                return ResourceManager.GetString("TXT_RECPAYMENTS_EMAIL_BODY", resourceCulture);
            }
        }
        
        public static string TXT_RECPAYMENTS_EMAIL_SUBJ {
            get {
                return ResourceManager.GetString("TXT_RECPAYMENTS_EMAIL_SUBJ", resourceCulture);
            }
        }
        
        public static string TXT_RED {
            get {
                return ResourceManager.GetString("TXT_RED", resourceCulture);
            }
        }
        
        public static string TXT_REFERRAL_ADD_REF {
            get {
                return ResourceManager.GetString("TXT_REFERRAL_ADD_REF", resourceCulture);
            }
        }
        
        public static string TXT_REFERRAL_ADD_REFERRAL {
            get {
                return ResourceManager.GetString("TXT_REFERRAL_ADD_REFERRAL", resourceCulture);
            }
        }
        
        public static string TXT_REFERRAL_EDIT_REF {
            get {
                return ResourceManager.GetString("TXT_REFERRAL_EDIT_REF", resourceCulture);
            }
        }
        
        public static string TXT_REFERRAL_LIST {
            get {
                return ResourceManager.GetString("TXT_REFERRAL_LIST", resourceCulture);
            }
        }
        
        public static string TXT_REFFERAL_SAVED {
            get {
                return ResourceManager.GetString("TXT_REFFERAL_SAVED", resourceCulture);
            }
        }
        
        public static string TXT_REGION_ADD {
            get {
                return ResourceManager.GetString("TXT_REGION_ADD", resourceCulture);
            }
        }
        
        public static string TXT_REGION_CANCEL {
            get {
                return ResourceManager.GetString("TXT_REGION_CANCEL", resourceCulture);
            }
        }
        
        public static string TXT_REGION_DESCRIPTION {
            get {
                return ResourceManager.GetString("TXT_REGION_DESCRIPTION", resourceCulture);
            }
        }
        
        public static string TXT_REGION_EDIT {
            get {
                return ResourceManager.GetString("TXT_REGION_EDIT", resourceCulture);
            }
        }
        
        public static string TXT_REGION_EDITLINK {
            get {
                return ResourceManager.GetString("TXT_REGION_EDITLINK", resourceCulture);
            }
        }
        
        public static string TXT_REGION_GETCHILDLIST_DESCRIPTION {
            get {
                return ResourceManager.GetString("TXT_REGION_GETCHILDLIST_DESCRIPTION", resourceCulture);
            }
        }
        
        public static string TXT_REGION_GETCHILDLIST_PARENTREGION {
            get {
                return ResourceManager.GetString("TXT_REGION_GETCHILDLIST_PARENTREGION", resourceCulture);
            }
        }
        
        public static string TXT_REGION_GETCHILDLIST_TAXRATE {
            get {
                return ResourceManager.GetString("TXT_REGION_GETCHILDLIST_TAXRATE", resourceCulture);
            }
        }
        
        public static string TXT_REGION_PARENT_REGION {
            get {
                return ResourceManager.GetString("TXT_REGION_PARENT_REGION", resourceCulture);
            }
        }
        
        public static string TXT_REGION_PARENTREGIONID {
            get {
                return ResourceManager.GetString("TXT_REGION_PARENTREGIONID", resourceCulture);
            }
        }
        
        public static string TXT_REGION_REGION_ID {
            get {
                return ResourceManager.GetString("TXT_REGION_REGION_ID", resourceCulture);
            }
        }
        
        public static string TXT_REGION_REGIONID {
            get {
                return ResourceManager.GetString("TXT_REGION_REGIONID", resourceCulture);
            }
        }
        
        public static string TXT_REGION_REGIONTYPEID {
            get {
                return ResourceManager.GetString("TXT_REGION_REGIONTYPEID", resourceCulture);
            }
        }
        
        public static string TXT_REGION_SAVE {
            get {
                return ResourceManager.GetString("TXT_REGION_SAVE", resourceCulture);
            }
        }
    }
}

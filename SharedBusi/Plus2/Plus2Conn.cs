namespace SharedBusi.Plus2 {
    using System.Runtime.Serialization;
    using System.ServiceModel;
    using PlusCommon;
    using PlusDataTransfer;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="SystemAlertToID", Namespace="http://schemas.datacontract.org/2004/07/PlusDataTransfer")]
    public enum SystemAlertToID : int {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        PlusAdmin = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        SYS_ADMIN = 2,
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://v2.interlockportal.example/LSA_Webservice/", ConfigurationName="Plus2.LSA_Service")]
    public interface LSA_Service {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/InitialSecurityLoad", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/InitialSecurityLoadResp" +
            "onse")]
        string InitialSecurityLoad(long p_sUserID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/Ping", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/PingResponse")]
        void Ping();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/Ping2", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/Ping2Response")]
        string Ping2(string sSessionToken, string sPayload);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SendAlert", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SendAlertResponse")]
        string SendAlert(string sSessionToken, SystemAlertToID nSendToID, string sSubject, string sMessage);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ProcessLogin", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ProcessLoginResponse")]
        string ProcessLogin(string sUserName, string sPassword);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ForgotPassword", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ForgotPasswordResponse")]
        string ForgotPassword(string sSessionToken, string sUserName, string sEmail, int eLanguage);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ResetUserPassword", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ResetUserPasswordResponse")]
        string ResetUserPassword(string sSessionToken, string sUserName, int eLanguage);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetSecurityForWebUser", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetSecurityForWebUserResp" +
            "onse")]
        string GetSecurityForWebUser(string sSessionToken);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetSystemMessageList", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetSystemMessageListRespo" +
            "nse")]
        string GetSystemMessageList(string sSessionToken, long iRecipientID, int iSystemMessageTypeID, bool bViewed, int nJurID, bool bNoComm);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetJurisdiction_ByLocation", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetJurisdiction_ByLocatio" +
            "nResponse")]
        string GetJurisdiction_ByLocation(string sSessionToken, int iLocationID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetLocationListWebUser", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetLocationListWebUserRes" +
            "ponse")]
        string GetLocationListWebUser(string sSessionToken);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ChangePassword", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ChangePasswordResponse")]
        string ChangePassword(string sSessionToken, string sUserName, string sOldPassword, string sNewPassword);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetOfflineDataCheck", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetOfflineDataCheckRespon" +
            "se")]
        string GetOfflineDataCheck(string sSessionToken, System.DateTime dLastSync, int iLocationID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetOfflineSnapshot", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetOfflineSnapshotResponse" +
            "")]
        string GetOfflineSnapshot(string sSessionToken, System.DateTime dBeginSyncDT, System.DateTime dEndSyncDT, int iLocationID, int iLastRecord, int iReturnSize, int nJurID, long iClientID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetOfflineAppointmentSnapshot", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetOfflineAppointmentSnap" +
            "shotResponse")]
        string GetOfflineAppointmentSnapshot(string sSessionToken, System.DateTime dBeginSyncDT, System.DateTime dEndSyncDT, int iLocationID, int iLastRecord, int iReturnSize, int nJurID, long iClientID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetServerDateTime", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetServerDateTimeResponse")]
        System.DateTime GetServerDateTime(string sSessionToken, int nLocation);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SetInvoiceCompleted", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SetInvoiceCompletedRespo" +
            "nse")]
        void SetInvoiceCompleted(string sSessionToken, int iInvoiceID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SetSystemMessageViewed", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SetSystemMessageViewedRespons" +
            "e")]
        void SetSystemMessageViewed(string sSessionToken, int iSystemMessageID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetInvoiceIncompleteList", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetInvoiceIncomplete" +
            "ListResponse")]
        string GetInvoiceIncompleteList(string sSessionToken, long iVehicleID, int nJurID, bool bNoComm);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetAppointmentList", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetAppointmentListResponse")]
        string GetAppointmentList(string sSessionToken, long iVehicleID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SaveSolution", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SaveSolutionResponse")]
        string SaveSolution(string sSessionToken, string sObjectXML, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ProcessEventLogUploaded", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ProcessEventLogUploadedResp" +
            "onse")]
        int ProcessEventLogUploaded(string sSessionToken, cEventLogDR oLogHeaderData, bool bManualProcess, int nJurID, int nWebUserID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetFeeGroupListCount", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetFeeGroupListCountRespo" +
            "nse")]
        string GetFeeGroupListCount(string sSessionToken, int iLocationID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetClientVehicleVerify", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetClientVehicleVerifyRes" +
            "ponse")]
        string GetClientVehicleVerify(string sSessionToken, long iClientID, string sSerial, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetVehicleList", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetVehicleListResponse")]
        string GetVehicleList(string sSessionToken, long iClientID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetClientListByLocation", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetClientListByLocat" +
            "ionResponse")]
        string GetClientListByLocation(string sSessionToken, int iLocationID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetVehicle", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetVehicleResponse")]
        string GetVehicle(string sSessionToken, long iVehicleID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetInvoiceServiceInfo", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetInvoiceServiceInfoRes" +
            "ponse")]
        string GetInvoiceServiceInfo(string sSessionToken, int iInvoiceID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/LoadInvoice", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/LoadInvoiceResponse")]
        string LoadInvoice(string sSessionToken, int iInvoiceID, int iApptID, int iLocationID, long iVehicleID, int iServiceID, long iClientID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetServiceVerifyInstall", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetServiceVerifyInstallR" +
            "esponse")]
        string GetServiceVerifyInstall(string sSessionToken, long iClientID, string sSerial, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetInstall_ActiveDetail_BySerial", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetInstall_ActiveD" +
            "etail_BySerialResponse")]
        string GetInstall_ActiveDetail_BySerial(string sSessionToken, string sSerial, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetFileDownloadList", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetFileDownloadListResp" +
            "onse")]
        string GetFileDownloadList(string sSessionToken, System.DateTime dtLastDownloadDate, int iTerminalId, int iLocationID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetFileUploadList", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetFileUploadListRespon" +
            "se")]
        string GetFileUploadList(string sSessionToken, int iTerminalId, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/MarkFileUploadComplete", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/MarkFileUploadCompleteRe" +
            "sponse")]
        void MarkFileUploadComplete(string sSessionToken, int iFileUploadID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SaveUnitLocation", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SaveUnitLocationResponse")]
        string SaveUnitLocation(string sSessionToken, string sObjectSerialized, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ProcessErrorLog", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ProcessErrorLogResponse")]
        void ProcessErrorLog(string sSessionToken, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetNextInvoiceNumber", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetNextInvoiceNumberRespo" +
            "nse")]
        string GetNextInvoiceNumber(string sSessionToken, int iLocationID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetTerminalInfo", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetTerminalInfoResponse")]
        string GetTerminalInfo(string sSessionToken, string sMACAddress, int iLocationID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SaveTerminal", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SaveTerminalResponse")]
        string SaveTerminal(string sSessionToken, string sObjectXML, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetStaticDataBaseUpdateCheck", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetStaticDataBaseUpdate" +
            "CheckResponse")]
        bool GetStaticDataBaseUpdateCheck(string sSessionToken, System.DateTime dLastSync, int iTableToCheck, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetStaticDataBase", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetStaticDataBaseResp" +
            "onse")]
        string GetStaticDataBase(string sSessionToken, int iTableToCheck, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetStaticDataLocationUpda" +
            "teCheck", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetStaticDataLocationUpdateCheckResponse")]
        bool GetStaticDataLocationUpdateCheck(string sSessionToken, System.DateTime dLastSync, int iTableToCheck, int iLocationID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetStaticDataLocation", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetStaticDataLocationRespon" +
            "se")]
        string GetStaticDataLocation(string sSessionToken, int iTableToCheck, int iLocationID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetJurisdictionInformationByJu" +
            "rID", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetJurisdictionInformationByJurIDResponse")]
        string GetJurisdictionInformationByJurID(string sSessionToken, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/CheckManifestZip", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/CheckManifestZipResponse")]
        int CheckManifestZip(string sSessionToken, string sZipFileName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ProcessUploadedManifest", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/ProcessUploadedManifestRe" +
            "sponse")]
        string ProcessUploadedManifest(string sSessionToken, string sZipFileName, bool bManualProcess, int nJurID, int nWebUserID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetRandomTestTimeListLocatio" +
            "n", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetRandomTestTimeListLocationResponse")]
        string GetRandomTestTimeListLocation(string sSessionToken, int iLocationID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/VerifyUnitExists", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/VerifyUnitExistsResponse")]
        bool VerifyUnitExists(string sSessionToken, string sSerial, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetOntarioLicenseStatus", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetOntarioLicenseStatus" +
            "Response")]
        string GetOntarioLicenseStatus(string sSessionToken, string sDLNum, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetOptionSettingFile", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetOptionSettingFileRe" +
            "sponse")]
        string GetOptionSettingFile(string sSessionToken, int optionSettingID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetColoradoServicingComplia" +
            "nce", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetColoradoServicingComplianceResponse")]
        SharedBusiCommon.COServicingCompliance.ServicingComplianceDO GetColoradoServicingCompliance(long vehicleID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetColoradoClientVehicleDeta" +
            "ils", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetColoradoClientVehicleDetailsResponse")]
        SharedBusiCommon.COServicingCompliance.ClientVehicleDetails GetColoradoClientVehicleDetails(long vehicleID, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SaveColoradoServicingCompli" +
            "ance", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/SaveColoradoServicingComplianceResponse")]
        bool SaveColoradoServicingCompliance(SharedBusiCommon.COServicingCompliance.ServicingComplianceDO record, int nJurID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/InsertColoradoXmitRecord", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/InsertColoradoXmitRecordRes" +
            "ponse")]
        bool InsertColoradoXmitRecord(long vehicleID, int recordType, string data, ref int taskRunDetailID, ref int taskRunLogID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/UpdateColoradoXmitRecord", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/UpdateColoradoXmitRecordRes" +
            "ponse")]
        void UpdateColoradoXmitRecord(int taskRunDetailID, int taskRunLogID, bool isSuccess, string returnValue, string notes);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/getProcessingLogs", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/getProcessingLogsResponse")]
        ProcessingLog[] getProcessingLogs(string sFileName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetLastServiceDateForVehic" +
            "leBeforeDate", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetLastServiceDateForVehicleBeforeDateRespons" +
            "e")]
        cEventLogDR GetLastServiceDateForVehicleBeforeDate(long vehicleID, System.DateTime dtStartDate, int JurisdictionID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetJurisdictionList", ReplyAction="http://v2.interlockportal.example/LSA_Webservice/LSA_Service/GetJurisdictionListRespo" +
            "nse")]
        cTupleID[] GetJurisdictionList();
    }
}

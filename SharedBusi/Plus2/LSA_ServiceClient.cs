namespace SharedBusi.Plus2 {
    using System;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class LSA_ServiceClient : System.ServiceModel.ClientBase<LSA_Service>, LSA_Service {
        
        public LSA_ServiceClient() {
        }
        
        public LSA_ServiceClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public LSA_ServiceClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public LSA_ServiceClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public LSA_ServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public string InitialSecurityLoad(long p_sUserID) {
            return base.Channel.InitialSecurityLoad(p_sUserID);
        }
        
        public void Ping() {
            base.Channel.Ping();
        }
        
        public string Ping2(string sSessionToken, string sPayload) {
            return base.Channel.Ping2(sSessionToken, sPayload);
        }
        
        public string SendAlert(string sSessionToken, SharedBusi.Plus2.SystemAlertToID nSendToID, string sSubject, string sMessage) {
            return base.Channel.SendAlert(sSessionToken, nSendToID, sSubject, sMessage);
        }
        
        public string ProcessLogin(string sUserName, string sPassword) {
            return base.Channel.ProcessLogin(sUserName, sPassword);
        }
        
        public string ForgotPassword(string sSessionToken, string sUserName, string sEmail, int eLanguage) {
            return base.Channel.ForgotPassword(sSessionToken, sUserName, sEmail, eLanguage);
        }
        
        public string ResetUserPassword(string sSessionToken, string sUserName, int eLanguage) {
            return base.Channel.ResetUserPassword(sSessionToken, sUserName, eLanguage);
        }
        
        public string GetSecurityForWebUser(string sSessionToken) {
            return base.Channel.GetSecurityForWebUser(sSessionToken);
        }
        
        public string GetSystemMessageList(string sSessionToken, long iRecipientID, int iSystemMessageTypeID, bool bViewed, int nJurID, bool bNoComm) {
            return base.Channel.GetSystemMessageList(sSessionToken, iRecipientID, iSystemMessageTypeID, bViewed, nJurID, bNoComm);
        }
        
        public string GetJurisdiction_ByLocation(string sSessionToken, int iLocationID) {
            return base.Channel.GetJurisdiction_ByLocation(sSessionToken, iLocationID);
        }
        
        public string GetLocationListWebUser(string sSessionToken) {
            return base.Channel.GetLocationListWebUser(sSessionToken);
        }
        
        public string ChangePassword(string sSessionToken, string sUserName, string sOldPassword, string sNewPassword) {
            return base.Channel.ChangePassword(sSessionToken, sUserName, sOldPassword, sNewPassword);
        }
        
        public string GetOfflineDataCheck(string sSessionToken, System.DateTime dLastSync, int iLocationID, int nJurID) {
            return base.Channel.GetOfflineDataCheck(sSessionToken, dLastSync, iLocationID, nJurID);
        }
        
        public string GetOfflineSnapshot(string sSessionToken, System.DateTime dBeginSyncDT, System.DateTime dEndSyncDT, int iLocationID, int iLastRecord, int iReturnSize, int nJurID, long iClientID) {
            return base.Channel.GetOfflineSnapshot(sSessionToken, dBeginSyncDT, dEndSyncDT, iLocationID, iLastRecord, iReturnSize, nJurID, iClientID);
        }
        
        public string GetOfflineAppointmentSnapshot(string sSessionToken, System.DateTime dBeginSyncDT, System.DateTime dEndSyncDT, int iLocationID, int iLastRecord, int iReturnSize, int nJurID, long iClientID) {
            return base.Channel.GetOfflineAppointmentSnapshot(sSessionToken, dBeginSyncDT, dEndSyncDT, iLocationID, iLastRecord, iReturnSize, nJurID, iClientID);
        }
        
        public System.DateTime GetServerDateTime(string sSessionToken, int nLocation) {
            return base.Channel.GetServerDateTime(sSessionToken, nLocation);
        }
        
        public void SetInvoiceCompleted(string sSessionToken, int iInvoiceID, int nJurID) {
            base.Channel.SetInvoiceCompleted(sSessionToken, iInvoiceID, nJurID);
        }
        
        public void SetSystemMessageViewed(string sSessionToken, int iSystemMessageID, int nJurID) {
            base.Channel.SetSystemMessageViewed(sSessionToken, iSystemMessageID, nJurID);
        }
        
        public string GetInvoiceIncompleteList(string sSessionToken, long iVehicleID, int nJurID, bool bNoComm) {
            return base.Channel.GetInvoiceIncompleteList(sSessionToken, iVehicleID, nJurID, bNoComm);
        }
        
        public string GetAppointmentList(string sSessionToken, long iVehicleID, int nJurID) {
            return base.Channel.GetAppointmentList(sSessionToken, iVehicleID, nJurID);
        }
        
        public string SaveSolution(string sSessionToken, string sObjectXML, int nJurID) {
            return base.Channel.SaveSolution(sSessionToken, sObjectXML, nJurID);
        }
        
        public int ProcessEventLogUploaded(string sSessionToken, PlusDataTransfer.cEventLogDR oLogHeaderData, bool bManualProcess, int nJurID, int nWebUserID) {
            return base.Channel.ProcessEventLogUploaded(sSessionToken, oLogHeaderData, bManualProcess, nJurID, nWebUserID);
        }
        
        public string GetFeeGroupListCount(string sSessionToken, int iLocationID, int nJurID) {
            return base.Channel.GetFeeGroupListCount(sSessionToken, iLocationID, nJurID);
        }
        
        public string GetClientVehicleVerify(string sSessionToken, long iClientID, string sSerial, int nJurID) {
            return base.Channel.GetClientVehicleVerify(sSessionToken, iClientID, sSerial, nJurID);
        }
        
        public string GetVehicleList(string sSessionToken, long iClientID, int nJurID) {
            return base.Channel.GetVehicleList(sSessionToken, iClientID, nJurID);
        }
        
        public string GetClientListByLocation(string sSessionToken, int iLocationID, int nJurID) {
            return base.Channel.GetClientListByLocation(sSessionToken, iLocationID, nJurID);
        }
        
        public string GetVehicle(string sSessionToken, long iVehicleID, int nJurID) {
            return base.Channel.GetVehicle(sSessionToken, iVehicleID, nJurID);
        }
        
        public string GetInvoiceServiceInfo(string sSessionToken, int iInvoiceID, int nJurID) {
            return base.Channel.GetInvoiceServiceInfo(sSessionToken, iInvoiceID, nJurID);
        }
        
        public string LoadInvoice(string sSessionToken, int iInvoiceID, int iApptID, int iLocationID, long iVehicleID, int iServiceID, long iClientID, int nJurID) {
            return base.Channel.LoadInvoice(sSessionToken, iInvoiceID, iApptID, iLocationID, iVehicleID, iServiceID, iClientID, nJurID);
        }
        
        public string GetServiceVerifyInstall(string sSessionToken, long iClientID, string sSerial, int nJurID) {
            return base.Channel.GetServiceVerifyInstall(sSessionToken, iClientID, sSerial, nJurID);
        }
        
        public string GetInstall_ActiveDetail_BySerial(string sSessionToken, string sSerial, int nJurID) {
            return base.Channel.GetInstall_ActiveDetail_BySerial(sSessionToken, sSerial, nJurID);
        }
        
        public string GetFileDownloadList(string sSessionToken, System.DateTime dtLastDownloadDate, int iTerminalId, int iLocationID, int nJurID) {
            return base.Channel.GetFileDownloadList(sSessionToken, dtLastDownloadDate, iTerminalId, iLocationID, nJurID);
        }
        
        public string GetFileUploadList(string sSessionToken, int iTerminalId, int nJurID) {
            return base.Channel.GetFileUploadList(sSessionToken, iTerminalId, nJurID);
        }
        
        public void MarkFileUploadComplete(string sSessionToken, int iFileUploadID, int nJurID) {
            base.Channel.MarkFileUploadComplete(sSessionToken, iFileUploadID, nJurID);
        }
        
        public string SaveUnitLocation(string sSessionToken, string sObjectSerialized, int nJurID) {
            return base.Channel.SaveUnitLocation(sSessionToken, sObjectSerialized, nJurID);
        }
        
        public void ProcessErrorLog(string sSessionToken, int nJurID) {
            base.Channel.ProcessErrorLog(sSessionToken, nJurID);
        }
        
        public string GetNextInvoiceNumber(string sSessionToken, int iLocationID, int nJurID) {
            return base.Channel.GetNextInvoiceNumber(sSessionToken, iLocationID, nJurID);
        }
        
        public string GetTerminalInfo(string sSessionToken, string sMACAddress, int iLocationID, int nJurID) {
            return base.Channel.GetTerminalInfo(sSessionToken, sMACAddress, iLocationID, nJurID);
        }
        
        public string SaveTerminal(string sSessionToken, string sObjectXML, int nJurID) {
            return base.Channel.SaveTerminal(sSessionToken, sObjectXML, nJurID);
        }
        
        /// <summary>
        /// Checks if the db needs loading
        /// </summary>
        /// <param name="sSessionToken">SessionToken returned from InitialSecurityLoad.</param>
        /// <param name="dLastSync">The date time of the last DB sync.</param>
        /// <param name="iTableToCheck">ClientDownLoadTableNames enum value.</param>
        /// <param name="nJurID">Jurisdiction ID</param>
        /// <returns>bool</returns>
        public bool GetStaticDataBaseUpdateCheck(string sSessionToken, System.DateTime dLastSync, int iTableToCheck, int nJurID) {
            return base.Channel.GetStaticDataBaseUpdateCheck(sSessionToken, dLastSync, iTableToCheck, nJurID);
        }
        
        /// <summary>
        /// Returns a list of client static data for the specified table
        ///            You should call GetStaticDataBaseUpdateCheck first to see if data needs updated
        /// </summary>
        /// <param name="sSessionToken">SessionToken returned from InitialSecurityLoad.</param>
        /// <param name="iTableToCheck">ClientDownLoadTableNames enum value.</param>
        /// <param name="nJurID">Jurisdiction ID</param>
        /// <returns>Return Values: List&lt;&gt; of DataRowObjects. You must identify the object being returned.
        ///             Example: List&lt;FeeDR&gt;</returns>
        public string GetStaticDataBase(string sSessionToken, int iTableToCheck, int nJurID) {
            return base.Channel.GetStaticDataBase(sSessionToken, iTableToCheck, nJurID);
        }
        
        /// <summary>
        /// Checks if the db needs loading
        /// </summary>
        /// <param name="sSessionToken">SessionToken returned from InitialSecurityLoad.</param>
        /// <param name="dLastSync">The date time of the last DB sync.</param>
        /// <param name="iTableToCheck">ClientDownLoadTableNames enum value.</param>
        /// <param name="iLocationID">The location of ID of the machine.</param>
        /// <param name="nJurID">Jurisdiction ID</param>
        public bool GetStaticDataLocationUpdateCheck(string sSessionToken, System.DateTime dLastSync, int iTableToCheck, int iLocationID, int nJurID) {
            return base.Channel.GetStaticDataLocationUpdateCheck(sSessionToken, dLastSync, iTableToCheck, iLocationID, nJurID);
        }
        
        /// <summary>
        /// Returns a list of client static data for the specified table for a location
        ///             you should call GetStaticDataLocationUpdateCheck first to see if data needs updated
        /// </summary>
        /// <param name="sSessionToken">SessionToken returned from InitialSecurityLoad.</param>
        /// <param name="iTableToCheck">ClientDownLoadTableNames enum value.</param>
        /// <param name="iLocationID">The location of ID of the machine.</param>
        /// <param name="nJurID">Jurisdiction ID</param>
        /// <returns> Return Values: List&lt;&gt; of DataRowObjects. You must identify the object being returned.
        ///                                        Example: List&lt;ClientUserRoleDR&gt;</returns>
        public string GetStaticDataLocation(string sSessionToken, int iTableToCheck, int iLocationID, int nJurID) {
            return base.Channel.GetStaticDataLocation(sSessionToken, iTableToCheck, iLocationID, nJurID);
        }
        
        public string GetJurisdictionInformationByJurID(string sSessionToken, int nJurID) {
            return base.Channel.GetJurisdictionInformationByJurID(sSessionToken, nJurID);
        }
        
        /// <summary>
        /// Checks the Manifest zip import folder for the zip file name specified. If the file is
        ///     found then 1 is returned to indicate the file was found. If not found -1 is
        ///     returned to indicate not found.
        /// </summary>
        public int CheckManifestZip(string sSessionToken, string sZipFileName) {
            return base.Channel.CheckManifestZip(sSessionToken, sZipFileName);
        }
        
        public string ProcessUploadedManifest(string sSessionToken, string sZipFileName, bool bManualProcess, int nJurID, int nWebUserID) {
            return base.Channel.ProcessUploadedManifest(sSessionToken, sZipFileName, bManualProcess, nJurID, nWebUserID);
        }
        
        public string GetRandomTestTimeListLocation(string sSessionToken, int iLocationID, int nJurID) {
            return base.Channel.GetRandomTestTimeListLocation(sSessionToken, iLocationID, nJurID);
        }
        
        public bool VerifyUnitExists(string sSessionToken, string sSerial, int nJurID) {
            return base.Channel.VerifyUnitExists(sSessionToken, sSerial, nJurID);
        }
        
        public string GetOntarioLicenseStatus(string sSessionToken, string sDLNum, int nJurID) {
            return base.Channel.GetOntarioLicenseStatus(sSessionToken, sDLNum, nJurID);
        }
        
        public string GetOptionSettingFile(string sSessionToken, int optionSettingID, int nJurID) {
            return base.Channel.GetOptionSettingFile(sSessionToken, optionSettingID, nJurID);
        }
        
        public SharedBusiCommon.COServicingCompliance.ServicingComplianceDO GetColoradoServicingCompliance(long vehicleID, int nJurID) {
            return base.Channel.GetColoradoServicingCompliance(vehicleID, nJurID);
        }
        
        public SharedBusiCommon.COServicingCompliance.ClientVehicleDetails GetColoradoClientVehicleDetails(long vehicleID, int nJurID) {
            return base.Channel.GetColoradoClientVehicleDetails(vehicleID, nJurID);
        }
        
        public bool SaveColoradoServicingCompliance(SharedBusiCommon.COServicingCompliance.ServicingComplianceDO record, int nJurID) {
            return base.Channel.SaveColoradoServicingCompliance(record, nJurID);
        }
        
        public bool InsertColoradoXmitRecord(long vehicleID, int recordType, string data, ref int taskRunDetailID, ref int taskRunLogID) {
            return base.Channel.InsertColoradoXmitRecord(vehicleID, recordType, data, ref taskRunDetailID, ref taskRunLogID);
        }
        
        public void UpdateColoradoXmitRecord(int taskRunDetailID, int taskRunLogID, bool isSuccess, string returnValue, string notes) {
            base.Channel.UpdateColoradoXmitRecord(taskRunDetailID, taskRunLogID, isSuccess, returnValue, notes);
        }
        
        /// <summary>
        /// Gets the Task Run Detail Import Logs for the specified file name
        /// </summary>
        public SharedBusi.Plus2.ProcessingLog[] getProcessingLogs(string sFileName) {
            return base.Channel.getProcessingLogs(sFileName);
        }
        
        public PlusDataTransfer.cEventLogDR GetLastServiceDateForVehicleBeforeDate(long vehicleID, System.DateTime dtStartDate, int JurisdictionID) {
            return base.Channel.GetLastServiceDateForVehicleBeforeDate(vehicleID, dtStartDate, JurisdictionID);
        }
        
        public PlusCommon.cTupleID[] GetJurisdictionList() {
            return base.Channel.GetJurisdictionList();
        }
    }
}

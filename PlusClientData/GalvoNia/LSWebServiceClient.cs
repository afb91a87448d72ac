/*
 * Wraps the ILSWebService contract in a WCF client proxy whose every operation hands its channel
 * call to WebCall.Run, so the request runs with the calling thread's SynchronizationContext
 * cleared and restored afterwards. Both constructors pass the endpoint to
 * KnownTypesOperationBehavior.Apply, which replaces each operation's serializer behavior with one
 * that adds the contract's ServiceKnownType types to every serializer it builds. Apply has to run
 * before the first call touches Channel, because the client opens its channel factory then and
 * reads the operation behaviors at that point. Operations with ref parameters copy them into
 * locals around the call, because a lambda cannot capture a ref parameter.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PlusDataTransfer;

namespace PlusClientData.GalvoNia {
    /// <summary>Client proxy of ILSWebService; the endpoint comes from the config name or from a binding and address.</summary>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class LSWebServiceClient : System.ServiceModel.ClientBase<PlusClientData.GalvoNia.ILSWebService>, PlusClientData.GalvoNia.ILSWebService {
        /// <summary>
        /// Takes the binding and behaviors from the named endpoint in the application's
        /// configuration but sends to remoteAddress instead of the configured address; Apply runs
        /// after the base constructor has built Endpoint and before any operation can open the
        /// channel.
        /// </summary>
        public LSWebServiceClient(string endpointConfigurationName, string remoteAddress) : base(endpointConfigurationName, remoteAddress) { KnownTypesOperationBehavior.Apply(Endpoint); }
        /// <summary>
        /// Builds the endpoint in code from the binding and address, with no configuration read;
        /// the same Apply step follows, so proxies from either constructor serialize alike.
        /// </summary>
        public LSWebServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress) { KnownTypesOperationBehavior.Apply(Endpoint); }
        /// <summary>
        /// A lambda whose body is a void call converts only to Action, so this resolves to
        /// WebCall.Run(Action); operations that return a value resolve to the generic overload,
        /// which C# prefers when the lambda's expression has a type.
        /// </summary>
        public void OnlineCheck() { WebCall.Run(() => Channel.OnlineCheck()); }
        /// <summary>
        /// Login sends only the credentials and no DataWebSession; most calls below pass the
        /// session object, which goes into each request as a data contract.
        /// </summary>
        public PlusClientData.cSecurityLocalLoginDR IID_Login(string userName, string password) { return WebCall.Run(() => Channel.IID_Login(userName, password)); }
        /// <summary>
        /// The proxy adds nothing to the arguments: session, IDs and JSON strings go to the channel
        /// exactly as given, and a string result comes back as the service sent it, so any parsing
        /// of JSON is left to the caller.
        /// </summary>
        public string IID_GetStaticDataLocation(DataWebSession session, int staticDataGroup, int locationID, int jurisdictionID) { return WebCall.Run(() => Channel.IID_GetStaticDataLocation(session, staticDataGroup, locationID, jurisdictionID)); }
        public cTerminalInfoDR IID_VerifyTerminal(DataWebSession session, int locationID, string machineName, int pcID) { return WebCall.Run(() => Channel.IID_VerifyTerminal(session, locationID, machineName, pcID)); }
        /// <summary>
        /// manifestJSON travels as a plain string; the serializer does not look inside it, so its
        /// shape is agreed only between the caller and the service.
        /// </summary>
        public string IID_SyncManifest(DataWebSession session, string manifestJSON, int jurisdictionID) { return WebCall.Run(() => Channel.IID_SyncManifest(session, manifestJSON, jurisdictionID)); }
        /// <summary>
        /// The server's date and time are returned as received; nothing here adjusts them to the
        /// local clock.
        /// </summary>
        public DateTime IID_GetServerDateTime(DataWebSession session, int locationID) { return WebCall.Run(() => Channel.IID_GetServerDateTime(session, locationID)); }
        public string IID_GetLocationListWebUser(DataWebSession session) { return WebCall.Run(() => Channel.IID_GetLocationListWebUser(session)); }
        public string IID_GetJurisdiction_ByLocation(DataWebSession session, int locationID) { return WebCall.Run(() => Channel.IID_GetJurisdiction_ByLocation(session, locationID)); }
        public string IID_GetClientListByLocation(DataWebSession session, int locationID, int jurisdictionID) { return WebCall.Run(() => Channel.IID_GetClientListByLocation(session, locationID, jurisdictionID)); }
        public string IID_GetSystemMessageList(DataWebSession session, long recipientID, int messageType, bool viewed, int jurisdictionID, bool sent) { return WebCall.Run(() => Channel.IID_GetSystemMessageList(session, recipientID, messageType, viewed, jurisdictionID, sent)); }
        public void IID_SetSystemMessageViewed(DataWebSession session, int systemMessageID, int jurisdictionID) { WebCall.Run(() => Channel.IID_SetSystemMessageViewed(session, systemMessageID, jurisdictionID)); }
        public string IID_GetFileDownloadList(DataWebSession session, DateTime lastDownloadDT, int terminalId, int locationID, int jurisdictionID) { return WebCall.Run(() => Channel.IID_GetFileDownloadList(session, lastDownloadDT, terminalId, locationID, jurisdictionID)); }
        public string IID_GetFileUploadList(DataWebSession session, int terminalId, int jurisdictionID) { return WebCall.Run(() => Channel.IID_GetFileUploadList(session, terminalId, jurisdictionID)); }
        public void IID_MarkFileUploadComplete(DataWebSession session, int fileUploadID, int jurisdictionID) { WebCall.Run(() => Channel.IID_MarkFileUploadComplete(session, fileUploadID, jurisdictionID)); }
        /// <summary>
        /// A fault from the service surfaces as an exception thrown by the channel and passes
        /// through WebCall.Run unchanged; it never turns into a false result.
        /// </summary>
        public bool IID_VerifyUnit_Exists(DataWebSession session, string serialNumber, int jurisdictionID) { return WebCall.Run(() => Channel.IID_VerifyUnit_Exists(session, serialNumber, jurisdictionID)); }
        /// <summary>
        /// Sends no session, only the serial number and jurisdiction; the int is returned as the
        /// service sent it.
        /// </summary>
        public int IID_GetUnitType(string serialNumber, int jurisdictionID) { return WebCall.Run(() => Channel.IID_GetUnitType(serialNumber, jurisdictionID)); }
        public string IID_GetInstallActiveDetail_BySerial(DataWebSession session, string serialNumber, int jurisdictionID) { return WebCall.Run(() => Channel.IID_GetInstallActiveDetail_BySerial(session, serialNumber, jurisdictionID)); }
        /// <summary>
        /// skipSerials goes over as a serialized list; a null list is sent as a null element, not
        /// as an empty list.
        /// </summary>
        public string IID_GetServiceVerifyInstall(DataWebSession session, long clientID, string handsetSerial, List<string> skipSerials, int jurisdictionID) { return WebCall.Run(() => Channel.IID_GetServiceVerifyInstall(session, clientID, handsetSerial, skipSerials, jurisdictionID)); }
        public string IID_GetAppointmentList(DataWebSession session, long vehicleID, int jurisdictionID) { return WebCall.Run(() => Channel.IID_GetAppointmentList(session, vehicleID, jurisdictionID)); }
        public string IID_GetInvoiceIncompleteList(DataWebSession session, long vehicleID, int jurisdictionID, bool noComm) { return WebCall.Run(() => Channel.IID_GetInvoiceIncompleteList(session, vehicleID, jurisdictionID, noComm)); }
        public string IID_GetInvoiceServiceInfo(DataWebSession session, int invoiceID, int jurisdictionID) { return WebCall.Run(() => Channel.IID_GetInvoiceServiceInfo(session, invoiceID, jurisdictionID)); }
        /// <summary>
        /// Seven IDs are passed positionally and several share a type (int or long), so swapping
        /// two of the same type still compiles; the order here has to match the contract's
        /// parameter order.
        /// </summary>
        public string IID_LoadInvoice(DataWebSession session, int invoiceID, int appointmentID, int clientLocationID, long vehicleID, int serviceID, long clientID, int jurisdictionID) { return WebCall.Run(() => Channel.IID_LoadInvoice(session, invoiceID, appointmentID, clientLocationID, vehicleID, serviceID, clientID, jurisdictionID)); }
        public string IID_GetNextInvoiceNumber(DataWebSession session, int locationID, int jurisdictionID) { return WebCall.Run(() => Channel.IID_GetNextInvoiceNumber(session, locationID, jurisdictionID)); }
        public void IID_UpdateInvoiceSnapshotSerial(DataWebSession session, string serialRemark, int clientSnapshotID, int clientLocationID, int jurisdictionID, int invoiceID) { WebCall.Run(() => Channel.IID_UpdateInvoiceSnapshotSerial(session, serialRemark, clientSnapshotID, clientLocationID, jurisdictionID, invoiceID)); }
        public string IID_SaveSolution(DataWebSession session, string solutionJSON, int jurisdictionID) { return WebCall.Run(() => Channel.IID_SaveSolution(session, solutionJSON, jurisdictionID)); }
        public string IID_SaveUnitLocation(DataWebSession session, string unitLocationJSON, int jurisdictionID) { return WebCall.Run(() => Channel.IID_SaveUnitLocation(session, unitLocationJSON, jurisdictionID)); }
        public void AddClientComment(DataWebSession session, long clientID, int jurisdictionID, int webUserID, string comment) { WebCall.Run(() => Channel.AddClientComment(session, clientID, jurisdictionID, webUserID, comment)); }
        public bool CheckDirectPayEnabled(DataWebSession session, int feeGroupID, int locationID, int jurisdictionID, long clientID, int serviceID) { return WebCall.Run(() => Channel.CheckDirectPayEnabled(session, feeGroupID, locationID, jurisdictionID, clientID, serviceID)); }
        public bool CheckDuplicateVINforClient(DataWebSession session, string vin, long clientID, int jurisdictionID, long vehicleID) { return WebCall.Run(() => Channel.CheckDuplicateVINforClient(session, vin, clientID, jurisdictionID, vehicleID)); }
        public bool CheckForActiveOrOnFileCards(DataWebSession session, long clientID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.CheckForActiveOrOnFileCards(session, clientID, jurisdictionID, webUserID)); }
        public bool CheckForInvoiceDirectPay(DataWebSession session, long clientID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.CheckForInvoiceDirectPay(session, clientID, jurisdictionID, webUserID)); }
        /// <summary>
        /// Sends no session, only the jurisdiction and web user IDs.
        /// </summary>
        public bool CheckForRecurringBillingSave(int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.CheckForRecurringBillingSave(jurisdictionID, webUserID)); }
        public string CheckForUnInvoicedItems(DataWebSession session, long clientID, int serviceID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.CheckForUnInvoicedItems(session, clientID, serviceID, jurisdictionID, webUserID)); }
        public decimal CheckForUnInvoicedItemsWithActiveCard(DataWebSession session, long clientID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.CheckForUnInvoicedItemsWithActiveCard(session, clientID, jurisdictionID, webUserID)); }
        public bool CheckForWirelessData(DataWebSession session, int jurisdictionID, string serialNumber, int days, string deviceKind) { return WebCall.Run(() => Channel.CheckForWirelessData(session, jurisdictionID, serialNumber, days, deviceKind)); }
        public bool CheckInstalledCameraForRecall(DataWebSession session, long vehicleID) { return WebCall.Run(() => Channel.CheckInstalledCameraForRecall(session, vehicleID)); }
        public bool CheckInstalledRelayForRecall(DataWebSession session, long vehicleID) { return WebCall.Run(() => Channel.CheckInstalledRelayForRecall(session, vehicleID)); }
        public bool CheckRandomIAL(DataWebSession session, int jurisdictionID, int regionID, int productID) { return WebCall.Run(() => Channel.CheckRandomIAL(session, jurisdictionID, regionID, productID)); }
        public bool ClientHasInterpreterInstall(DataWebSession session, long clientID, int jurisdictionID) { return WebCall.Run(() => Channel.ClientHasInterpreterInstall(session, clientID, jurisdictionID)); }
        public bool ClientHasUnremovedInstallsAtVehicle(DataWebSession session, int jurisdictionID, long clientID, long vehicleID) { return WebCall.Run(() => Channel.ClientHasUnremovedInstallsAtVehicle(session, jurisdictionID, clientID, vehicleID)); }
        public string ClientServiceCheck(DataWebSession session, long vehicleID, int jurisdictionID) { return WebCall.Run(() => Channel.ClientServiceCheck(session, vehicleID, jurisdictionID)); }
        public int CreateAppointment(DataWebSession session, int jurisdictionID, cAppointmentDR appointment, int webUserID) { return WebCall.Run(() => Channel.CreateAppointment(session, jurisdictionID, appointment, webUserID)); }
        public int FailedStabilitiesInLastSixMonths(DataWebSession session, string handsetSerialNumber, int jurisdictionID) { return WebCall.Run(() => Channel.FailedStabilitiesInLastSixMonths(session, handsetSerialNumber, jurisdictionID)); }
        public int GetActiveSolutionByLocationID_PCID(DataWebSession session, int locationID, int pcID, int webUserID) { return WebCall.Run(() => Channel.GetActiveSolutionByLocationID_PCID(session, locationID, pcID, webUserID)); }
        public List<PlusDomain.AdjustmentTypeDO> GetAdjustmentTypes(int jurisdictionID) { return WebCall.Run(() => Channel.GetAdjustmentTypes(jurisdictionID)); }
        public string GetAppointmentCreationInfo(DataWebSession session, int jurisdictionID, int webUserID, int clientLocationID, long clientID) { return WebCall.Run(() => Channel.GetAppointmentCreationInfo(session, jurisdictionID, webUserID, clientLocationID, clientID)); }
        public List<cAppointmentDR> GetClientAppointments(DataWebSession session, int jurisdictionID, long clientID, int webUserID) { return WebCall.Run(() => Channel.GetClientAppointments(session, jurisdictionID, clientID, webUserID)); }
        /// <summary>
        /// double? lets the service send no rate: a null comes back as null, not as zero.
        /// </summary>
        public double? GetClientDailyRate(DataWebSession session, long clientID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.GetClientDailyRate(session, clientID, jurisdictionID, webUserID)); }
        /// <summary>
        /// The result is the cClientInfoDR contract, whose ClientID and InstalledUnits are read
        /// from the response by name under that contract's declared namespace.
        /// </summary>
        public cClientInfoDR GetClientInfo(DataWebSession session, int jurisdictionID, long clientID) { return WebCall.Run(() => Channel.GetClientInfo(session, jurisdictionID, clientID)); }
        public int GetClientMonitoringIntvl_fleet(DataWebSession session, long clientID, int jurisdictionID) { return WebCall.Run(() => Channel.GetClientMonitoringIntvl_fleet(session, clientID, jurisdictionID)); }
        public cInvoiceHistDR[] GetClientPaymentHistoryLast3Days(DataWebSession session, long clientID, int jurisdictionID) { return WebCall.Run(() => Channel.GetClientPaymentHistoryLast3Days(session, clientID, jurisdictionID)); }
        public bool GetEnableWirelessCheckMMU(DataWebSession session, int locationID, int jurisdictionID) { return WebCall.Run(() => Channel.GetEnableWirelessCheckMMU(session, locationID, jurisdictionID)); }
        public List<cFeeListLocClientDR> GetFeeList(DataWebSession session, int jurisdictionID, int locationID) { return WebCall.Run(() => Channel.GetFeeList(session, jurisdictionID, locationID)); }
        public List<cInstallDR> GetInstallsByClientDeviceID(DataWebSession session, long clientID, int deviceTypeID) { return WebCall.Run(() => Channel.GetInstallsByClientDeviceID(session, clientID, deviceTypeID)); }
        public string GetInternationalLocationDateTime(DataWebSession session, int locationID, string timeZoneID) { return WebCall.Run(() => Channel.GetInternationalLocationDateTime(session, locationID, timeZoneID)); }
        public List<cInvoiceTaxDR> GetInvoiceTaxRates(int locationID, int jurisdictionID) { return WebCall.Run(() => Channel.GetInvoiceTaxRates(locationID, jurisdictionID)); }
        public int GetLocationDefaultMonitoringDays(DataWebSession session, int locationID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.GetLocationDefaultMonitoringDays(session, locationID, jurisdictionID, webUserID)); }
        public int GetLocationMonitorInterval(int jurisdictionID, int locationID, int webUserID) { return WebCall.Run(() => Channel.GetLocationMonitorInterval(jurisdictionID, locationID, webUserID)); }
        public DateTime GetMaxNextCheckInDate(DataWebSession session, long vehicleID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.GetMaxNextCheckInDate(session, vehicleID, jurisdictionID, webUserID)); }
        public ClientMMUInstallDR GetMMUInstallStatus(DataWebSession session, int jurisdictionID, string handsetSerialNumber, string mmuBaseSerialNumber, string pamSerialNumber) { return WebCall.Run(() => Channel.GetMMUInstallStatus(session, jurisdictionID, handsetSerialNumber, mmuBaseSerialNumber, pamSerialNumber)); }
        public string GetMMUInstallableClients(DataWebSession session, int jurisdictionID, int locationID, bool all) { return WebCall.Run(() => Channel.GetMMUInstallableClients(session, jurisdictionID, locationID, all)); }
        public string GetNextAppointment(DataWebSession session, int locationID, string fromDT, long clientID) { return WebCall.Run(() => Channel.GetNextAppointment(session, locationID, fromDT, clientID)); }
        public int GetPAMLocationDefaultMonitoringDays(DataWebSession session, int locationID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.GetPAMLocationDefaultMonitoringDays(session, locationID, jurisdictionID, webUserID)); }
        public List<cPaymentTypeListDR> GetPaymentTypeList(int jurisdictionID) { return WebCall.Run(() => Channel.GetPaymentTypeList(jurisdictionID)); }
        public List<cServiceFeeListLocationDR> GetServiceFeeList(DataWebSession session, int jurisdictionID, int locationID) { return WebCall.Run(() => Channel.GetServiceFeeList(session, jurisdictionID, locationID)); }
        public string GetSolutionManufacturers() { return WebCall.Run(() => Channel.GetSolutionManufacturers()); }
        public string GetUnifiedLocationInformation(DataWebSession session, int locationID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.GetUnifiedLocationInformation(session, locationID, jurisdictionID, webUserID)); }
        public string GetUnifiedOptionFileForClientAndServiceType(DataWebSession session, long clientID, int serviceID, int jurisdictionID, int unifiedOptionID) { return WebCall.Run(() => Channel.GetUnifiedOptionFileForClientAndServiceType(session, clientID, serviceID, jurisdictionID, unifiedOptionID)); }
        public string GetUnitTypesForJurisdiction(DataWebSession session, int jurisdictionID) { return WebCall.Run(() => Channel.GetUnitTypesForJurisdiction(session, jurisdictionID)); }
        public List<cInstallDR> GetVehicleInstalls(DataWebSession session, long vehicleID) { return WebCall.Run(() => Channel.GetVehicleInstalls(session, vehicleID)); }
        public string GetVehiclePaidToDate(DataWebSession session, long vehicleID, int locationID, int jurisdictionID) { return WebCall.Run(() => Channel.GetVehiclePaidToDate(session, vehicleID, locationID, jurisdictionID)); }
        public bool GetVinVerificationEnabled(int locationID) { return WebCall.Run(() => Channel.GetVinVerificationEnabled(locationID)); }
        public void InsertIntoUnInvoiced(DataWebSession session, long clientID, long vehicleID, int feeID, bool charge, int webUserID, int jurisdictionID) { WebCall.Run(() => Channel.InsertIntoUnInvoiced(session, clientID, vehicleID, feeID, charge, webUserID, jurisdictionID)); }
        public bool IsCameraInstalled(DataWebSession session, long vehicleID) { return WebCall.Run(() => Channel.IsCameraInstalled(session, vehicleID)); }
        public bool IsFranchiseLocation(int locationID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.IsFranchiseLocation(locationID, jurisdictionID, webUserID)); }
        public string LoadInvoiceDetails(DataWebSession session, int jurisdictionID, int invoiceID) { return WebCall.Run(() => Channel.LoadInvoiceDetails(session, jurisdictionID, invoiceID)); }
        public bool LocationGetAllowInstantDeinstall(int locationID, int jurisdictionID) { return WebCall.Run(() => Channel.LocationGetAllowInstantDeinstall(locationID, jurisdictionID)); }
        public decimal LocationGetMinimumPayment(int locationID, int jurisdictionID) { return WebCall.Run(() => Channel.LocationGetMinimumPayment(locationID, jurisdictionID)); }
        /// <summary>
        /// This and MarkAppointmentsKeptForDate2 differ only in the last argument, a DateTime here
        /// and an appointment ID there; apptTypes is sent as given.
        /// </summary>
        public void MarkAppointmentsKeptForDate(DataWebSession session, int jurisdictionID, string by, long id, List<int> apptTypes, DateTime keptDT) { WebCall.Run(() => Channel.MarkAppointmentsKeptForDate(session, jurisdictionID, by, id, apptTypes, keptDT)); }
        public void MarkAppointmentsKeptForDate2(DataWebSession session, int jurisdictionID, string by, long id, List<int> apptTypes, int appointmentID) { WebCall.Run(() => Channel.MarkAppointmentsKeptForDate2(session, jurisdictionID, by, id, apptTypes, appointmentID)); }
        public void MoveAppointmentsToNewVehicle(DataWebSession session, long vehicleID, long newVehicleID, int locationID, int jurisdictionID, DateTime fromDT) { WebCall.Run(() => Channel.MoveAppointmentsToNewVehicle(session, vehicleID, newVehicleID, locationID, jurisdictionID, fromDT)); }
        public string PAM_CheckIfReferencePhotoExists(long clientID) { return WebCall.Run(() => Channel.PAM_CheckIfReferencePhotoExists(clientID)); }
        public bool QS_CheckForCameraFeeGroup(DataWebSession session, long clientID, int webUserID, int jurisdictionID) { return WebCall.Run(() => Channel.QS_CheckForCameraFeeGroup(session, clientID, webUserID, jurisdictionID)); }
        /// <summary>
        /// DataWebSession.Check4HandsetRelay and Check4HandsetCamera call this operation through
        /// the ILSWebService their WebService delegate returns, passing the session itself, its
        /// JurisdictionID and the serial number.
        /// </summary>
        public bool QS_CheckForRecall(DataWebSession session, int jurisdictionID, string serialNumber) { return WebCall.Run(() => Channel.QS_CheckForRecall(session, jurisdictionID, serialNumber)); }
        public bool QS_CheckForUnitInstalls(DataWebSession session, string unitListJSON, int jurisdictionID) { return WebCall.Run(() => Channel.QS_CheckForUnitInstalls(session, unitListJSON, jurisdictionID)); }
        public string QS_CheckInstallStatus(DataWebSession session, int jurisdictionID, string serialNumber, int webUserID) { return WebCall.Run(() => Channel.QS_CheckInstallStatus(session, jurisdictionID, serialNumber, webUserID)); }
        public bool QS_ClientIDInThisJur(DataWebSession session, long clientID, int jurisdictionID) { return WebCall.Run(() => Channel.QS_ClientIDInThisJur(session, clientID, jurisdictionID)); }
        /// <summary>
        /// Here vehicleID comes first and the session last, unlike most calls; QS_GetClientNSD,
        /// QS_GetInstallableClients, QS_IsValidInvoiceItems and QS_OpenAppointments also take the
        /// session in a later position, and each forwards its arguments in the contract's order.
        /// </summary>
        public int QS_CreateApp(long vehicleID, int serviceType, DataWebSession session) { return WebCall.Run(() => Channel.QS_CreateApp(vehicleID, serviceType, session)); }
        /// <summary>
        /// beginDT may be null and is then sent as null; no time is filled in here.
        /// </summary>
        public int QS_CreateInstantAppointment(DataWebSession session, int jurisdictionID, long vehicleID, DateTime? beginDT, int serviceType, int locationID, int webUserID) { return WebCall.Run(() => Channel.QS_CreateInstantAppointment(session, jurisdictionID, vehicleID, beginDT, serviceType, locationID, webUserID)); }
        public string QS_GetAppointmentsForLocation(DataWebSession session, int locationID, int jurisdictionID) { return WebCall.Run(() => Channel.QS_GetAppointmentsForLocation(session, locationID, jurisdictionID)); }
        public int QS_GetClientBrandID(DataWebSession session, long clientID, int jurisdictionID) { return WebCall.Run(() => Channel.QS_GetClientBrandID(session, clientID, jurisdictionID)); }
        public string QS_GetClientNSD(long vehicleID, int jurisdictionID, DataWebSession session) { return WebCall.Run(() => Channel.QS_GetClientNSD(vehicleID, jurisdictionID, session)); }
        public string QS_GetClientOptionsForInstall(DataWebSession session, long clientID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.QS_GetClientOptionsForInstall(session, clientID, jurisdictionID, webUserID)); }
        public bool QS_GetDisallowServicePayments(int locationID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.QS_GetDisallowServicePayments(locationID, jurisdictionID, webUserID)); }
        public string QS_GetFirmwareRepository(int webUserID, int jurisdictionID) { return WebCall.Run(() => Channel.QS_GetFirmwareRepository(webUserID, jurisdictionID)); }
        public string QS_GetInstallableClients(int jurisdictionID, int locationID, DataWebSession session, bool all) { return WebCall.Run(() => Channel.QS_GetInstallableClients(jurisdictionID, locationID, session, all)); }
        public string QS_GetInstallableClientsWithProgramType(int jurisdictionID, int locationID, DataWebSession session, bool all, string programTypesJSON) { return WebCall.Run(() => Channel.QS_GetInstallableClientsWithProgramType(jurisdictionID, locationID, session, all, programTypesJSON)); }
        public string QS_GetInstallsForVehicle(DataWebSession session, long vehicleID, int jurisdictionID) { return WebCall.Run(() => Channel.QS_GetInstallsForVehicle(session, vehicleID, jurisdictionID)); }
        public string QS_GetRegionRules(long clientID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.QS_GetRegionRules(clientID, jurisdictionID, webUserID)); }
        public string QS_GetServiceStart(DataWebSession session, string startDataJSON) { return WebCall.Run(() => Channel.QS_GetServiceStart(session, startDataJSON)); }
        public string QS_GetStepsForService(DataWebSession session, int serviceTypeID, int jurisdictionID, int locationID) { return WebCall.Run(() => Channel.QS_GetStepsForService(session, serviceTypeID, jurisdictionID, locationID)); }
        public string QS_GetUnifiedOptionFileForClient(DataWebSession session, long clientID, int jurisdictionID) { return WebCall.Run(() => Channel.QS_GetUnifiedOptionFileForClient(session, clientID, jurisdictionID)); }
        public string QS_GetVehicleForVehicleEdit(DataWebSession session, long vehicleID, int jurisdictionID) { return WebCall.Run(() => Channel.QS_GetVehicleForVehicleEdit(session, vehicleID, jurisdictionID)); }
        public int QS_GetlientMonitoringIntvl(DataWebSession session, long clientID, int jurisdictionID) { return WebCall.Run(() => Channel.QS_GetlientMonitoringIntvl(session, clientID, jurisdictionID)); }
        /// <summary>
        /// A lambda cannot capture a ref parameter, so the value is copied into b, the lambda
        /// passes b by ref, and b is copied back afterwards; if the call throws, the copy-back is
        /// skipped and noPhoneNumber keeps the caller's value.
        /// </summary>
        public void QS_IsClientPhoneNumberNull(long clientID, int jurisdictionID, ref bool noPhoneNumber) { bool b = noPhoneNumber; WebCall.Run(() => Channel.QS_IsClientPhoneNumberNull(clientID, jurisdictionID, ref b)); noPhoneNumber = b; }
        public bool QS_IsValidInvoiceItems(long vehicleID, int serviceID, DataWebSession session) { return WebCall.Run(() => Channel.QS_IsValidInvoiceItems(vehicleID, serviceID, session)); }
        public void QS_ResetInvoicePayDates(DataWebSession session, long vehicleID, int jurisdictionID) { WebCall.Run(() => Channel.QS_ResetInvoicePayDates(session, vehicleID, jurisdictionID)); }
        public void QS_DeleteBadInvoice(DataWebSession session, long vehicleID, int serviceID, int jurisdictionID) { WebCall.Run(() => Channel.QS_DeleteBadInvoice(session, vehicleID, serviceID, jurisdictionID)); }
        public void QS_LogEvent(DataWebSession session, string eventName) { WebCall.Run(() => Channel.QS_LogEvent(session, eventName)); }
        public void QS_LogMessage(DataWebSession session, string logItemJSON) { WebCall.Run(() => Channel.QS_LogMessage(session, logItemJSON)); }
        public List<cAppointmentDR> QS_OpenAppointments(int jurisdictionID, string handsetSerial, DateTime? fromDT, int hours, DataWebSession session) { return WebCall.Run(() => Channel.QS_OpenAppointments(jurisdictionID, handsetSerial, fromDT, hours, session)); }
        public bool QS_ProcessInstallChanges(DataWebSession session, string installChangesJSON, int jurisdictionID) { return WebCall.Run(() => Channel.QS_ProcessInstallChanges(session, installChangesJSON, jurisdictionID)); }
        /// <summary>
        /// Returns the PlusBusi response type directly; reading its object-typed member back
        /// depends on the known types Apply adds to the serializers.
        /// </summary>
        public PlusBusi.cQuickService.QuickServiceStartResponse QS_QuickServiceStart(DataWebSession session, string serialNumber) { return WebCall.Run(() => Channel.QS_QuickServiceStart(session, serialNumber)); }
        /// <summary>
        /// The interval travels as a byte, so only values 0 to 255 can be sent; callers must narrow
        /// their value to byte before calling.
        /// </summary>
        public void QS_SaveClientMonitoringIntvl(DataWebSession session, long clientID, byte monitoringIntvl, int jurisdictionID) { WebCall.Run(() => Channel.QS_SaveClientMonitoringIntvl(session, clientID, monitoringIntvl, jurisdictionID)); }
        /// <summary>
        /// o starts as the same reference as response; whatever the channel writes back through ref
        /// o, including a new object, becomes response only once the call returns without throwing.
        /// </summary>
        public void QS_StartRequest(DataWebSession session, ref PlusBusi.cQuickService.QuickServiceStartResponse response, PlusBusi.cQuickService.QuickServiceStartRequest request) { var o = response; WebCall.Run(() => Channel.QS_StartRequest(session, ref o, request)); response = o; }
        public void QS_UpdateFirmwareForUnit(DataWebSession session, int jurisdictionID, string serialNumber, int deviceType, string firmwareVersion, int webUserID) { WebCall.Run(() => Channel.QS_UpdateFirmwareForUnit(session, jurisdictionID, serialNumber, deviceType, firmwareVersion, webUserID)); }
        public void QS_UpdateHSOnlyInterlockExchangeRecords(DataWebSession session, long vehicleID, string handsetSerialNumber, int jurisdictionID, long swapToVehicleID, DateTime nextServiceDT, int webUserID) { WebCall.Run(() => Channel.QS_UpdateHSOnlyInterlockExchangeRecords(session, vehicleID, handsetSerialNumber, jurisdictionID, swapToVehicleID, nextServiceDT, webUserID)); }
        public void RecordCalibration(DataWebSession session, int jurisdictionID, cCalibrationDR calibration, int webUserID) { WebCall.Run(() => Channel.RecordCalibration(session, jurisdictionID, calibration, webUserID)); }
        /// <summary>
        /// Callers can pass a PlusBusi.cDeviceFailureDR here, since its implicit operator copies
        /// each of its fields into this contract's backing fields before the call.
        /// </summary>
        public void RecordDeviceFailure(DataWebSession session, int jurisdictionID, cDeviceFailureDR deviceFailure, int webUserID) { WebCall.Run(() => Channel.RecordDeviceFailure(session, jurisdictionID, deviceFailure, webUserID)); }
        public bool RecordInstallChange(DataWebSession session, int jurisdictionID, cInstallChangeDR installChange) { return WebCall.Run(() => Channel.RecordInstallChange(session, jurisdictionID, installChange)); }
        public int SaveContractorInvoice(DataWebSession session, long clientID, long vehicleID, int locationID, DateTime serviceDT, int serviceID, int webUserID, int jurisdictionID) { return WebCall.Run(() => Channel.SaveContractorInvoice(session, clientID, vehicleID, locationID, serviceDT, serviceID, webUserID, jurisdictionID)); }
        public void SaveEngineRunType(DataWebSession session, long vehicleID, int engineRunType, int jurisdictionID) { WebCall.Run(() => Channel.SaveEngineRunType(session, vehicleID, engineRunType, jurisdictionID)); }
        public string SaveInvoice(DataWebSession session, string invoiceJSON, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.SaveInvoice(session, invoiceJSON, jurisdictionID, webUserID)); }
        public void SetClientIndigentStatus(DataWebSession session, long clientID, int jurisdictionID, int webUserID, bool indigent) { WebCall.Run(() => Channel.SetClientIndigentStatus(session, clientID, jurisdictionID, webUserID, indigent)); }
        /// <summary>
        /// Unlike most calls, webUserID, vehicleID, storedDT and clientID go as strings, so
        /// formatting them, including the date in storedDT, is up to the caller; the service
        /// receives them as given.
        /// </summary>
        public void StoreRecurringBillingFromClient(DataWebSession session, int gateID, string ccLastFour, string cardType, string webUserID, string vehicleID, string storedDT, int locationID, int jurisdictionID, string clientID) { WebCall.Run(() => Channel.StoreRecurringBillingFromClient(session, gateID, ccLastFour, cardType, webUserID, vehicleID, storedDT, locationID, jurisdictionID, clientID)); }
        public bool UnInvoicedChargeInLastTwoHours(DataWebSession session, long clientID, int jurisdictionID, int webUserID) { return WebCall.Run(() => Channel.UnInvoicedChargeInLastTwoHours(session, clientID, jurisdictionID, webUserID)); }
        public void UpdateClientContractEndDate(DataWebSession session, long clientID, int jurisdictionID, int webUserID) { WebCall.Run(() => Channel.UpdateClientContractEndDate(session, clientID, jurisdictionID, webUserID)); }
        public void UpdateFirmwareVersion(DataWebSession session, int jurisdictionID, string serialNumber, int deviceType, string firmwareVersion) { WebCall.Run(() => Channel.UpdateFirmwareVersion(session, jurisdictionID, serialNumber, deviceType, firmwareVersion)); }
        public void UpdateIMEINumber(DataWebSession session, string imeiNumber, string cameraSerialNumber, bool goodIMEI, int webUserID, int locationID, int jurisdictionID) { WebCall.Run(() => Channel.UpdateIMEINumber(session, imeiNumber, cameraSerialNumber, goodIMEI, webUserID, locationID, jurisdictionID)); }
        public void UpdateVehicleLastServiceComplete(DataWebSession session, long vehicleID, DateTime serviceDT, int locationID, int serviceID, int webUserID, int jurisdictionID) { WebCall.Run(() => Channel.UpdateVehicleLastServiceComplete(session, vehicleID, serviceDT, locationID, serviceID, webUserID, jurisdictionID)); }
        /// <summary>
        /// The image is sent as a byte array, which the serializer writes as base64 text, about a
        /// third larger than the raw bytes: a 300 KB image becomes roughly 400 KB of message, which
        /// has to fit the binding's message size limits.
        /// </summary>
        public PlusDomain.MMUReferenceImageUploadResult UploadReferenceImage(DataWebSession session, int jurisdictionID, long clientID, byte[] image) { return WebCall.Run(() => Channel.UploadReferenceImage(session, jurisdictionID, clientID, image)); }
    }

    /// <summary>
    /// Runs a web call with no SynchronizationContext on the calling thread: Mono's HTTP client may otherwise post a step of
    /// the request to the WinForms context of a UI thread that is blocked waiting for it, and the call hangs until its timeout.
    /// </summary>
    internal static class WebCall {
        /// <summary>
        /// Returns whatever fCall returns and lets whatever it throws propagate; the context swap
        /// is the only thing added around the call.
        /// </summary>
        public static T Run<T>(Func<T> fCall) {
            // SynchronizationContext.Current belongs to the current thread, so this reads, and
            // below changes, only the calling thread's context.
            System.Threading.SynchronizationContext oContext = System.Threading.SynchronizationContext.Current;
            // On a thread with no context, such as a pool thread, there is nothing to clear or
            // restore, so the call runs directly.
            if (oContext == null) return fCall();
            // Setting null leaves Current null for the duration of the call, so a nested
            // WebCall.Run on this thread takes the fast path above.
            System.Threading.SynchronizationContext.SetSynchronizationContext(null);
            try {
                return fCall();
            } finally {
                // The finally block restores the saved context whether fCall returns or throws
                // (fault, timeout, communication error), so the thread does not come out of a
                // failed call without its context; the exception itself passes on unchanged.
                System.Threading.SynchronizationContext.SetSynchronizationContext(oContext);
            }
        }

        /// <summary>
        /// Wraps the void call in a function that returns a dummy 0 so both overloads share one
        /// save-and-restore path; the 0 is discarded.
        /// </summary>
        public static void Run(Action aCall) {
            Run(() => { aCall(); return 0; });
        }
    }

    /// <summary>
    /// Serializers that also know the contract's ServiceKnownType types: Mono's client leaves them out, so an object-typed
    /// member (QuickServiceStartResponse.ClientsOptions) would not read back.
    /// </summary>
    internal class KnownTypesOperationBehavior : System.ServiceModel.Description.DataContractSerializerOperationBehavior {
        /// <summary>
        /// The ServiceKnownType types of the contract, read once in Apply and shared by the
        /// behavior of every operation on that endpoint.
        /// </summary>
        private readonly Type[] m_aKnownTypes;

        /// <summary>
        /// Private, so Apply creates every instance; base(oOperation) ties the behavior to that
        /// operation in the same way as the behavior it replaces.
        /// </summary>
        private KnownTypesOperationBehavior(System.ServiceModel.Description.OperationDescription oOperation, Type[] aKnownTypes) : base(oOperation) {
            m_aKnownTypes = aKnownTypes;
        }

        public static void Apply(System.ServiceModel.Description.ServiceEndpoint oEndpoint) {
            // Reads the ServiceKnownType attributes on the contract interface; with none, aTypes
            // is empty and every serializer gets only the known types it had before.
            Type[] aTypes = oEndpoint.Contract.ContractType.GetCustomAttributes(typeof(System.ServiceModel.ServiceKnownTypeAttribute), true)
                .Cast<System.ServiceModel.ServiceKnownTypeAttribute>().Select(x => x.Type).ToArray();
            // Each operation gets its own behavior instance, and all of them share the same aTypes
            // array.
            foreach (System.ServiceModel.Description.OperationDescription oOperation in oEndpoint.Contract.Operations) {
                // Operation behaviors sit in a collection keyed by type, and the replacement's
                // type differs from its base, so without this Remove both behaviors would stay on
                // the operation; removing the default first leaves only the replacement.
                // Serializer settings made on the removed behavior before this point are not
                // carried over to the new one.
                oOperation.Behaviors.Remove<System.ServiceModel.Description.DataContractSerializerOperationBehavior>();
                oOperation.Behaviors.Add(new KnownTypesOperationBehavior(oOperation, aTypes));
            }
        }

        /// <summary>
        /// The base class calls this when it needs a serializer for a message part; the list passed
        /// on is the operation's own known types followed by aTypes, so known types [A] and aTypes
        /// [B, C] give [A, B, C]. A null list is treated as empty so that Concat does not throw.
        /// </summary>
        public override System.Runtime.Serialization.XmlObjectSerializer CreateSerializer(Type type, string name, string ns, IList<Type> knownTypes) {
            return base.CreateSerializer(type, name, ns, (knownTypes ?? new Type[0]).Concat(m_aKnownTypes).ToList());
        }

        /// <summary>
        /// The overload for names given as XmlDictionaryString; it adds the same types as the
        /// string overload, so serializers built through this overload also include the contract's
        /// ServiceKnownType types.
        /// </summary>
        public override System.Runtime.Serialization.XmlObjectSerializer CreateSerializer(Type type, System.Xml.XmlDictionaryString name, System.Xml.XmlDictionaryString ns, IList<Type> knownTypes) {
            return base.CreateSerializer(type, name, ns, (knownTypes ?? new Type[0]).Concat(m_aKnownTypes).ToList());
        }
    }
}

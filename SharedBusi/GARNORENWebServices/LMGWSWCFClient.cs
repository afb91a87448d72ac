namespace SharedBusi.GARNORENWebServices
{
    using System.Diagnostics;


    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class LMGWSWCFClient : System.ServiceModel.ClientBase<ILMGWSWCF>, ILMGWSWCF
    {
        public LMGWSWCFClient()
        {
        }

        public LMGWSWCFClient(string endpointConfigurationName) :
            base(endpointConfigurationName)
        {
        }

        public LMGWSWCFClient(string endpointConfigurationName, string remoteAddress) :
            base(endpointConfigurationName, remoteAddress)
        {
        }

        public LMGWSWCFClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) :
            base(endpointConfigurationName, remoteAddress)
        {
        }

        public LMGWSWCFClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) :
            base(binding, remoteAddress)
        {
        }

        
        #region "GetDriverEligibility"
        public void GetDriverEligibility(Driver Driver, ref DriverEligibilityResult DriverEligibilityResult, ref Errors Errors)
        {
            this.Channel.GetDriverEligibility(Driver, ref DriverEligibilityResult, ref Errors);
        }
        #endregion

        #region "GetInterlockVehicles"
        public void GetInterlockVehicles(Driver Driver, ref VehiclesResult VehiclesResult, ref Errors Errors)
        {
            this.Channel.GetInterlockVehicles(Driver, ref VehiclesResult, ref Errors);
        }
        #endregion

        #region "InstallInterlock"
        public void InstallInterlock(InstallDetails InstallDetails, ref InstallResult InstallResult, ref Errors Errors, long PlusVehicleID)
        {
            this.Channel.InstallInterlock(InstallDetails, ref InstallResult, ref Errors, PlusVehicleID);
        }
        #endregion

        #region "GetDriverRemovalEligibility"
        public void GetDriverRemovalEligibility(DriverRemovalEligibilityParameters DriverRemovalEligibilityParameters, ref DriverRemovalEligibilityResult DriverRemovalEligibilityResult, ref Errors Errors)
        {
            this.Channel.GetDriverRemovalEligibility(DriverRemovalEligibilityParameters, ref DriverRemovalEligibilityResult, ref Errors);
        }
        #endregion
        
        #region "RemoveInterlock"
        public void RemoveInterlock(RemovalDetails RemovalDetails, ref RemovalResult RemovalResult, ref Errors Errors, long PlusVehicleID)
        {
            this.Channel.RemoveInterlock(RemovalDetails, ref RemovalResult, ref Errors, PlusVehicleID);
        }
        #endregion

        #region "CheckInVehicle"
        public void CheckInVehicle(CheckInDetails CheckInDetails, ref CheckInResult CheckInResult, ref Errors Errors, long PlusVehicleID)
        {
            this.Channel.CheckInVehicle(CheckInDetails, ref CheckInResult, ref Errors, PlusVehicleID);
        }
        #endregion
        
        #region "PassFailVehicle"
        public void PassFailVehicle(PassFailDetails PassFailDetails, ref Errors Errors)
        {
            this.Channel.PassFailVehicle(PassFailDetails, ref Errors);
        }
        #endregion

        #region "InterlockCircumvention"
        public void InterlockCircumvention(ref Circumvention Circumvention, ref Errors Errors)
        {
            this.Channel.InterlockCircumvention(ref Circumvention, ref Errors);
        }
        #endregion

        #region "UpdateLicensePlate"
        public void UpdateLicensePlate(ref UpdateLicensePlateDetails UpdateLicensePlateDetails, ref Errors Errors)
        {
            this.Channel.UpdateLicensePlate(ref UpdateLicensePlateDetails, ref Errors);
        }
        #endregion
        
        #region "InterlockTampering"
        public void InterlockTampering(ref Tampering Tampering, ref Errors Errors)
        {
            this.Channel.InterlockTampering(ref Tampering, ref Errors);
        }
        #endregion

        #region "UpdateEndOfLease"
        public void UpdateEndOfLease(ref UpdateEndOfLeaseDetails UpdateEndOfLeaseDetails, ref Errors Errors)
        {
            this.Channel.UpdateEndOfLease(ref UpdateEndOfLeaseDetails, ref Errors);
        }
        #endregion

        #region "PassFailVehicleImages"
        public void PassFailVehicleImages(PassFailDetails1 PassFailImgDetails, EventLog evtLog, DownloadImages dnlImages, ref ErrorCodes1[] Errors)
        {
            this.Channel.PassFailVehicleImages(PassFailImgDetails, evtLog, dnlImages, ref Errors);
        }
        #endregion

        #region "ClientAppointmentCheckIn"
        public void ClientAppointmentCheckIn(long ClientID)
        {
            this.Channel.ClientAppointmentCheckIn(ClientID);
        }
        #endregion
    }
}

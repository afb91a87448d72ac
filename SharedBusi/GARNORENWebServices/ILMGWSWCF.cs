namespace SharedBusi.GARNORENWebServices {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="GARNORENWebServices.ILMGWSWCF")]
    public interface ILMGWSWCF {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/GetDriverEligibility", ReplyAction="http://tempuri.org/ILMGWSWCF/GetDriverEligibilityResponse")]
        void GetDriverEligibility(SharedBusi.GARNORENWebServices.Driver Driver, out SharedBusi.GARNORENWebServices.DriverEligibilityResult DriverEligibilityResult, out SharedBusi.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/GetInterlockVehicles", ReplyAction="http://tempuri.org/ILMGWSWCF/GetInterlockVehiclesResponse")]
        void GetInterlockVehicles(SharedBusi.GARNORENWebServices.Driver Driver, out SharedBusi.GARNORENWebServices.VehiclesResult VehiclesResult, out SharedBusi.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/InstallInterlock", ReplyAction="http://tempuri.org/ILMGWSWCF/InstallInterlockResponse")]
        void InstallInterlock(SharedBusi.GARNORENWebServices.InstallDetails InstallDetails, out SharedBusi.GARNORENWebServices.InstallResult InstallResult, out SharedBusi.GARNORENWebServices.Errors Errors, long PlusVehicleID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/GetDriverRemovalEligibility", ReplyAction="http://tempuri.org/ILMGWSWCF/GetDriverRemovalEligibilityResponse")]
        void GetDriverRemovalEligibility(SharedBusi.GARNORENWebServices.DriverRemovalEligibilityParameters DriverRemovalEligibilityParameters, out SharedBusi.GARNORENWebServices.DriverRemovalEligibilityResult DriverRemovalEligibilityResult, out SharedBusi.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/RemoveInterlock", ReplyAction="http://tempuri.org/ILMGWSWCF/RemoveInterlockResponse")]
        void RemoveInterlock(SharedBusi.GARNORENWebServices.RemovalDetails RemovalDetails, out SharedBusi.GARNORENWebServices.RemovalResult RemovalResult, out SharedBusi.GARNORENWebServices.Errors Errors, long PlusVehicleID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/CheckInVehicle", ReplyAction="http://tempuri.org/ILMGWSWCF/CheckInVehicleResponse")]
        void CheckInVehicle(SharedBusi.GARNORENWebServices.CheckInDetails CheckInDetails, out SharedBusi.GARNORENWebServices.CheckInResult CheckInResult, out SharedBusi.GARNORENWebServices.Errors Errors, long PlusVehicleID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/PassFailVehicle", ReplyAction="http://tempuri.org/ILMGWSWCF/PassFailVehicleResponse")]
        void PassFailVehicle(SharedBusi.GARNORENWebServices.PassFailDetails PassFailDetails, out SharedBusi.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/InterlockCircumvention", ReplyAction="http://tempuri.org/ILMGWSWCF/InterlockCircumventionResponse")]
        void InterlockCircumvention(ref SharedBusi.GARNORENWebServices.Circumvention Circumvention, out SharedBusi.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/UpdateLicensePlate", ReplyAction="http://tempuri.org/ILMGWSWCF/UpdateLicensePlateResponse")]
        void UpdateLicensePlate(ref SharedBusi.GARNORENWebServices.UpdateLicensePlateDetails UpdateLicensePlateDetails, out SharedBusi.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/InterlockTampering", ReplyAction="http://tempuri.org/ILMGWSWCF/InterlockTamperingResponse")]
        void InterlockTampering(ref SharedBusi.GARNORENWebServices.Tampering Tampering, out SharedBusi.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/UpdateEndOfLease", ReplyAction="http://tempuri.org/ILMGWSWCF/UpdateEndOfLeaseResponse")]
        void UpdateEndOfLease(ref SharedBusi.GARNORENWebServices.UpdateEndOfLeaseDetails UpdateEndOfLeaseDetails, out SharedBusi.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/PassFailVehicleImages", ReplyAction="http://tempuri.org/ILMGWSWCF/PassFailVehicleImagesResponse")]
        void PassFailVehicleImages(SharedBusi.GARNORENWebServices.PassFailDetails1 PassFailImgDetails, SharedBusi.GARNORENWebServices.EventLog evtLog, SharedBusi.GARNORENWebServices.DownloadImages dnlImages, out SharedBusi.GARNORENWebServices.ErrorCodes1[] Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/ClientAppointmentCheckIn", ReplyAction="http://tempuri.org/ILMGWSWCF/ClientAppointmentCheckInResponse")]
        void ClientAppointmentCheckIn(long ClientID);
    }
}

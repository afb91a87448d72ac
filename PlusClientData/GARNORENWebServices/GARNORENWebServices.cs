namespace PlusClientData.GARNORENWebServices {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Runtime.Serialization.DataContractAttribute(Name="EventLog", Namespace="http://schemas.datacontract.org/2004/07/GARNORENWebServicesWCF.CoDriveWSImages")]
    public class EventLog : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        private System.ComponentModel.PropertyChangedEventHandler PropertyChanged1Field;
        
        private string addressFieldField;
        
        private string deviceModelFieldField;
        
        private string deviceSerialNumberFieldField;
        
        private short eventCountFieldField;
        
        private DetailEvent[] eventsFieldField;
        
        private System.Nullable<int> odometerFieldField;
        
        private string phoneFieldField;
        
        private string serviceCenterFieldField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Name="PropertyChanged", IsRequired=true)]
        public System.ComponentModel.PropertyChangedEventHandler PropertyChanged1 {
            get {
                return this.PropertyChanged1Field;
            }
            set {
                if ((object.ReferenceEquals(this.PropertyChanged1Field, value) != true)) {
                    this.PropertyChanged1Field = value;
                    this.RaisePropertyChanged("PropertyChanged1");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string addressField {
            get {
                return this.addressFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.addressFieldField, value) != true)) {
                    this.addressFieldField = value;
                    this.RaisePropertyChanged("addressField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string deviceModelField {
            get {
                return this.deviceModelFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.deviceModelFieldField, value) != true)) {
                    this.deviceModelFieldField = value;
                    this.RaisePropertyChanged("deviceModelField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string deviceSerialNumberField {
            get {
                return this.deviceSerialNumberFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.deviceSerialNumberFieldField, value) != true)) {
                    this.deviceSerialNumberFieldField = value;
                    this.RaisePropertyChanged("deviceSerialNumberField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public short eventCountField {
            get {
                return this.eventCountFieldField;
            }
            set {
                if ((this.eventCountFieldField.Equals(value) != true)) {
                    this.eventCountFieldField = value;
                    this.RaisePropertyChanged("eventCountField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public DetailEvent[] eventsField {
            get {
                return this.eventsFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.eventsFieldField, value) != true)) {
                    this.eventsFieldField = value;
                    this.RaisePropertyChanged("eventsField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.Nullable<int> odometerField {
            get {
                return this.odometerFieldField;
            }
            set {
                if ((this.odometerFieldField.Equals(value) != true)) {
                    this.odometerFieldField = value;
                    this.RaisePropertyChanged("odometerField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string phoneField {
            get {
                return this.phoneFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.phoneFieldField, value) != true)) {
                    this.phoneFieldField = value;
                    this.RaisePropertyChanged("phoneField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string serviceCenterField {
            get {
                return this.serviceCenterFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.serviceCenterFieldField, value) != true)) {
                    this.serviceCenterFieldField = value;
                    this.RaisePropertyChanged("serviceCenterField");
                }
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Runtime.Serialization.DataContractAttribute(Name="DetailEvent", Namespace="http://schemas.datacontract.org/2004/07/GARNORENWebServicesWCF.CoDriveWSImages")]
    public class DetailEvent : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        private System.ComponentModel.PropertyChangedEventHandler PropertyChanged1Field;
        
        private double bACFieldField;
        
        private string detailedEventFieldField;
        
        private System.DateTime eventDateFieldField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Name="PropertyChanged", IsRequired=true)]
        public System.ComponentModel.PropertyChangedEventHandler PropertyChanged1 {
            get {
                return this.PropertyChanged1Field;
            }
            set {
                if ((object.ReferenceEquals(this.PropertyChanged1Field, value) != true)) {
                    this.PropertyChanged1Field = value;
                    this.RaisePropertyChanged("PropertyChanged1");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public double bACField {
            get {
                return this.bACFieldField;
            }
            set {
                if ((this.bACFieldField.Equals(value) != true)) {
                    this.bACFieldField = value;
                    this.RaisePropertyChanged("bACField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string detailedEventField {
            get {
                return this.detailedEventFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.detailedEventFieldField, value) != true)) {
                    this.detailedEventFieldField = value;
                    this.RaisePropertyChanged("detailedEventField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.DateTime eventDateField {
            get {
                return this.eventDateFieldField;
            }
            set {
                if ((this.eventDateFieldField.Equals(value) != true)) {
                    this.eventDateFieldField = value;
                    this.RaisePropertyChanged("eventDateField");
                }
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Runtime.Serialization.DataContractAttribute(Name="DownloadImages", Namespace="http://schemas.datacontract.org/2004/07/GARNORENWebServicesWCF.CoDriveWSImages")]
    public class DownloadImages : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        private System.ComponentModel.PropertyChangedEventHandler PropertyChanged1Field;
        
        private DownloadImage[] downloadImageFieldField;
        
        private short imageCountFieldField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Name="PropertyChanged", IsRequired=true)]
        public System.ComponentModel.PropertyChangedEventHandler PropertyChanged1 {
            get {
                return this.PropertyChanged1Field;
            }
            set {
                if ((object.ReferenceEquals(this.PropertyChanged1Field, value) != true)) {
                    this.PropertyChanged1Field = value;
                    this.RaisePropertyChanged("PropertyChanged1");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public DownloadImage[] downloadImageField {
            get {
                return this.downloadImageFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.downloadImageFieldField, value) != true)) {
                    this.downloadImageFieldField = value;
                    this.RaisePropertyChanged("downloadImageField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public short imageCountField {
            get {
                return this.imageCountFieldField;
            }
            set {
                if ((this.imageCountFieldField.Equals(value) != true)) {
                    this.imageCountFieldField = value;
                    this.RaisePropertyChanged("imageCountField");
                }
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Runtime.Serialization.DataContractAttribute(Name="DownloadImage", Namespace="http://schemas.datacontract.org/2004/07/GARNORENWebServicesWCF.CoDriveWSImages")]
    public class DownloadImage : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        private System.ComponentModel.PropertyChangedEventHandler PropertyChanged1Field;
        
        private string imageSourceFieldField;
        
        private string imageStringFieldField;
        
        private System.DateTime timestampFieldField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(Name="PropertyChanged", IsRequired=true)]
        public System.ComponentModel.PropertyChangedEventHandler PropertyChanged1 {
            get {
                return this.PropertyChanged1Field;
            }
            set {
                if ((object.ReferenceEquals(this.PropertyChanged1Field, value) != true)) {
                    this.PropertyChanged1Field = value;
                    this.RaisePropertyChanged("PropertyChanged1");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string imageSourceField {
            get {
                return this.imageSourceFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.imageSourceFieldField, value) != true)) {
                    this.imageSourceFieldField = value;
                    this.RaisePropertyChanged("imageSourceField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string imageStringField {
            get {
                return this.imageStringFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.imageStringFieldField, value) != true)) {
                    this.imageStringFieldField = value;
                    this.RaisePropertyChanged("imageStringField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.DateTime timestampField {
            get {
                return this.timestampFieldField;
            }
            set {
                if ((this.timestampFieldField.Equals(value) != true)) {
                    this.timestampFieldField = value;
                    this.RaisePropertyChanged("timestampField");
                }
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="GARNORENWebServices.ILMGWSWCF")]
    public interface ILMGWSWCF {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/GetDriverEligibility", ReplyAction="http://tempuri.org/ILMGWSWCF/GetDriverEligibilityResponse")]
        void GetDriverEligibility(PlusClientData.GARNORENWebServices.Driver Driver, ref PlusClientData.GARNORENWebServices.DriverEligibilityResult DriverEligibilityResult, ref PlusClientData.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/GetInterlockVehicles", ReplyAction="http://tempuri.org/ILMGWSWCF/GetInterlockVehiclesResponse")]
        void GetInterlockVehicles(PlusClientData.GARNORENWebServices.Driver Driver, ref PlusClientData.GARNORENWebServices.VehiclesResult VehiclesResult, ref PlusClientData.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/InstallInterlock", ReplyAction="http://tempuri.org/ILMGWSWCF/InstallInterlockResponse")]
        void InstallInterlock(PlusClientData.GARNORENWebServices.InstallDetails InstallDetails, ref PlusClientData.GARNORENWebServices.InstallResult InstallResult, ref PlusClientData.GARNORENWebServices.Errors Errors, long PlusVehicleID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/GetDriverRemovalEligibility", ReplyAction="http://tempuri.org/ILMGWSWCF/GetDriverRemovalEligibilityResponse")]
        void GetDriverRemovalEligibility(PlusClientData.GARNORENWebServices.DriverRemovalEligibilityParameters DriverRemovalEligibilityParameters, ref PlusClientData.GARNORENWebServices.DriverRemovalEligibilityResult DriverRemovalEligibilityResult, ref PlusClientData.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/RemoveInterlock", ReplyAction="http://tempuri.org/ILMGWSWCF/RemoveInterlockResponse")]
        void RemoveInterlock(PlusClientData.GARNORENWebServices.RemovalDetails RemovalDetails, ref PlusClientData.GARNORENWebServices.RemovalResult RemovalResult, ref PlusClientData.GARNORENWebServices.Errors Errors, long PlusVehicleID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/CheckInVehicle", ReplyAction="http://tempuri.org/ILMGWSWCF/CheckInVehicleResponse")]
        void CheckInVehicle(PlusClientData.GARNORENWebServices.CheckInDetails CheckInDetails, ref PlusClientData.GARNORENWebServices.CheckInResult CheckInResult, ref PlusClientData.GARNORENWebServices.Errors Errors, long PlusVehicleID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/PassFailVehicle", ReplyAction="http://tempuri.org/ILMGWSWCF/PassFailVehicleResponse")]
        void PassFailVehicle(PlusClientData.GARNORENWebServices.PassFailDetails PassFailDetails, ref PlusClientData.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/InterlockCircumvention", ReplyAction="http://tempuri.org/ILMGWSWCF/InterlockCircumventionResponse")]
        void InterlockCircumvention(ref PlusClientData.GARNORENWebServices.Circumvention Circumvention, ref PlusClientData.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/UpdateLicensePlate", ReplyAction="http://tempuri.org/ILMGWSWCF/UpdateLicensePlateResponse")]
        void UpdateLicensePlate(ref PlusClientData.GARNORENWebServices.UpdateLicensePlateDetails UpdateLicensePlateDetails, ref PlusClientData.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/InterlockTampering", ReplyAction="http://tempuri.org/ILMGWSWCF/InterlockTamperingResponse")]
        void InterlockTampering(ref PlusClientData.GARNORENWebServices.Tampering Tampering, ref PlusClientData.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/UpdateEndOfLease", ReplyAction="http://tempuri.org/ILMGWSWCF/UpdateEndOfLeaseResponse")]
        void UpdateEndOfLease(ref PlusClientData.GARNORENWebServices.UpdateEndOfLeaseDetails UpdateEndOfLeaseDetails, ref PlusClientData.GARNORENWebServices.Errors Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/PassFailVehicleImages", ReplyAction="http://tempuri.org/ILMGWSWCF/PassFailVehicleImagesResponse")]
        void PassFailVehicleImages(PlusClientData.GARNORENWebServices.PassFailDetails1 PassFailImgDetails, PlusClientData.GARNORENWebServices.EventLog evtLog, PlusClientData.GARNORENWebServices.DownloadImages dnlImages, ref PlusClientData.GARNORENWebServices.ErrorCodes1[] Errors);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/ClientAppointmentCheckIn", ReplyAction="http://tempuri.org/ILMGWSWCF/ClientAppointmentCheckInResponse")]
        void ClientAppointmentCheckIn(long ClientID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/GetTechSignatureReportCount", ReplyAction="http://tempuri.org/ILMGWSWCF/GetTechSignatureReportCountResponse")]
        int GetTechSignatureReportCount(int vLocationID, long vClientID, int vWebUserID, int vAppointmentID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ILMGWSWCF/GenerateResetCodeForPlusWebUser", ReplyAction="http://tempuri.org/ILMGWSWCF/GenerateResetCodeForPlusWebUserResponse")]
        PlusClientData.GARNORENWebServices.cUserResetCode GenerateResetCodeForPlusWebUser(string vUsername, string vPassword, int vWebUserID, int vPortalId);
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class LMGWSWCFClient : System.ServiceModel.ClientBase<PlusClientData.GARNORENWebServices.ILMGWSWCF>, PlusClientData.GARNORENWebServices.ILMGWSWCF {
        
        public LMGWSWCFClient() {
        }
        
        public LMGWSWCFClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public LMGWSWCFClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public LMGWSWCFClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public LMGWSWCFClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public void GetDriverEligibility(PlusClientData.GARNORENWebServices.Driver Driver, ref PlusClientData.GARNORENWebServices.DriverEligibilityResult DriverEligibilityResult, ref PlusClientData.GARNORENWebServices.Errors Errors) {
            base.Channel.GetDriverEligibility(Driver, ref DriverEligibilityResult, ref Errors);
        }
        
        public void GetInterlockVehicles(PlusClientData.GARNORENWebServices.Driver Driver, ref PlusClientData.GARNORENWebServices.VehiclesResult VehiclesResult, ref PlusClientData.GARNORENWebServices.Errors Errors) {
            base.Channel.GetInterlockVehicles(Driver, ref VehiclesResult, ref Errors);
        }
        
        public void InstallInterlock(PlusClientData.GARNORENWebServices.InstallDetails InstallDetails, ref PlusClientData.GARNORENWebServices.InstallResult InstallResult, ref PlusClientData.GARNORENWebServices.Errors Errors, long PlusVehicleID) {
            base.Channel.InstallInterlock(InstallDetails, ref InstallResult, ref Errors, PlusVehicleID);
        }
        
        public void GetDriverRemovalEligibility(PlusClientData.GARNORENWebServices.DriverRemovalEligibilityParameters DriverRemovalEligibilityParameters, ref PlusClientData.GARNORENWebServices.DriverRemovalEligibilityResult DriverRemovalEligibilityResult, ref PlusClientData.GARNORENWebServices.Errors Errors) {
            base.Channel.GetDriverRemovalEligibility(DriverRemovalEligibilityParameters, ref DriverRemovalEligibilityResult, ref Errors);
        }
        
        public void RemoveInterlock(PlusClientData.GARNORENWebServices.RemovalDetails RemovalDetails, ref PlusClientData.GARNORENWebServices.RemovalResult RemovalResult, ref PlusClientData.GARNORENWebServices.Errors Errors, long PlusVehicleID) {
            base.Channel.RemoveInterlock(RemovalDetails, ref RemovalResult, ref Errors, PlusVehicleID);
        }
        
        public void CheckInVehicle(PlusClientData.GARNORENWebServices.CheckInDetails CheckInDetails, ref PlusClientData.GARNORENWebServices.CheckInResult CheckInResult, ref PlusClientData.GARNORENWebServices.Errors Errors, long PlusVehicleID) {
            base.Channel.CheckInVehicle(CheckInDetails, ref CheckInResult, ref Errors, PlusVehicleID);
        }
        
        public void PassFailVehicle(PlusClientData.GARNORENWebServices.PassFailDetails PassFailDetails, ref PlusClientData.GARNORENWebServices.Errors Errors) {
            base.Channel.PassFailVehicle(PassFailDetails, ref Errors);
        }
        
        public void InterlockCircumvention(ref PlusClientData.GARNORENWebServices.Circumvention Circumvention, ref PlusClientData.GARNORENWebServices.Errors Errors) {
            base.Channel.InterlockCircumvention(ref Circumvention, ref Errors);
        }
        
        public void UpdateLicensePlate(ref PlusClientData.GARNORENWebServices.UpdateLicensePlateDetails UpdateLicensePlateDetails, ref PlusClientData.GARNORENWebServices.Errors Errors) {
            base.Channel.UpdateLicensePlate(ref UpdateLicensePlateDetails, ref Errors);
        }
        
        public void InterlockTampering(ref PlusClientData.GARNORENWebServices.Tampering Tampering, ref PlusClientData.GARNORENWebServices.Errors Errors) {
            base.Channel.InterlockTampering(ref Tampering, ref Errors);
        }
        
        public void UpdateEndOfLease(ref PlusClientData.GARNORENWebServices.UpdateEndOfLeaseDetails UpdateEndOfLeaseDetails, ref PlusClientData.GARNORENWebServices.Errors Errors) {
            base.Channel.UpdateEndOfLease(ref UpdateEndOfLeaseDetails, ref Errors);
        }
        
        public void PassFailVehicleImages(PlusClientData.GARNORENWebServices.PassFailDetails1 PassFailImgDetails, PlusClientData.GARNORENWebServices.EventLog evtLog, PlusClientData.GARNORENWebServices.DownloadImages dnlImages, ref PlusClientData.GARNORENWebServices.ErrorCodes1[] Errors) {
            base.Channel.PassFailVehicleImages(PassFailImgDetails, evtLog, dnlImages, ref Errors);
        }
        
        public void ClientAppointmentCheckIn(long ClientID) {
            base.Channel.ClientAppointmentCheckIn(ClientID);
        }
        
        public int GetTechSignatureReportCount(int vLocationID, long vClientID, int vWebUserID, int vAppointmentID) {
            return base.Channel.GetTechSignatureReportCount(vLocationID, vClientID, vWebUserID, vAppointmentID);
        }
        
        public PlusClientData.GARNORENWebServices.cUserResetCode GenerateResetCodeForPlusWebUser(string vUsername, string vPassword, int vWebUserID, int vPortalId) {
            return base.Channel.GenerateResetCodeForPlusWebUser(vUsername, vPassword, vWebUserID, vPortalId);
        }
    }
}

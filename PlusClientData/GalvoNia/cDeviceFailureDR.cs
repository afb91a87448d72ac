namespace PlusClientData.GalvoNia {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="cDeviceFailureDR", Namespace="http://schemas.datacontract.org/2004/07/PlusBusi")]
    [System.SerializableAttribute()]
    public partial class cDeviceFailureDR : PlusBusiCommon.cObject, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        private int AppointmentIDk__BackingFieldField;
        
        private System.DateTime DeviceFailureDTk__BackingFieldField;
        
        private int DeviceFailureIDk__BackingFieldField;
        
        private System.Nullable<int> JurisdictionIDk__BackingFieldField;
        
        private int LocationIDk__BackingFieldField;
        
        private string Messagek__BackingFieldField;
        
        private bool ProcessorSyncedk__BackingFieldField;
        
        private string SerialNumberk__BackingFieldField;

        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Name="<AppointmentID>k__BackingField", IsRequired=true)]
        public int AppointmentIDk__BackingField {
            get {
                return this.AppointmentIDk__BackingFieldField;
            }
            set {
                if ((this.AppointmentIDk__BackingFieldField.Equals(value) != true)) {
                    this.AppointmentIDk__BackingFieldField = value;
                    this.RaisePropertyChanged("AppointmentIDk__BackingField");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Name="<DeviceFailureDT>k__BackingField", IsRequired=true)]
        public System.DateTime DeviceFailureDTk__BackingField {
            get {
                return this.DeviceFailureDTk__BackingFieldField;
            }
            set {
                if ((this.DeviceFailureDTk__BackingFieldField.Equals(value) != true)) {
                    this.DeviceFailureDTk__BackingFieldField = value;
                    this.RaisePropertyChanged("DeviceFailureDTk__BackingField");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Name="<DeviceFailureID>k__BackingField", IsRequired=true)]
        public int DeviceFailureIDk__BackingField {
            get {
                return this.DeviceFailureIDk__BackingFieldField;
            }
            set {
                if ((this.DeviceFailureIDk__BackingFieldField.Equals(value) != true)) {
                    this.DeviceFailureIDk__BackingFieldField = value;
                    this.RaisePropertyChanged("DeviceFailureIDk__BackingField");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Name="<JurisdictionID>k__BackingField", IsRequired=true)]
        public System.Nullable<int> JurisdictionIDk__BackingField {
            get {
                return this.JurisdictionIDk__BackingFieldField;
            }
            set {
                if ((this.JurisdictionIDk__BackingFieldField.Equals(value) != true)) {
                    this.JurisdictionIDk__BackingFieldField = value;
                    this.RaisePropertyChanged("JurisdictionIDk__BackingField");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Name="<LocationID>k__BackingField", IsRequired=true)]
        public int LocationIDk__BackingField {
            get {
                return this.LocationIDk__BackingFieldField;
            }
            set {
                if ((this.LocationIDk__BackingFieldField.Equals(value) != true)) {
                    this.LocationIDk__BackingFieldField = value;
                    this.RaisePropertyChanged("LocationIDk__BackingField");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Name="<Message>k__BackingField", IsRequired=true)]
        public string Messagek__BackingField {
            get {
                return this.Messagek__BackingFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.Messagek__BackingFieldField, value) != true)) {
                    this.Messagek__BackingFieldField = value;
                    this.RaisePropertyChanged("Messagek__BackingField");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Name="<ProcessorSynced>k__BackingField", IsRequired=true)]
        public bool ProcessorSyncedk__BackingField {
            get {
                return this.ProcessorSyncedk__BackingFieldField;
            }
            set {
                if ((this.ProcessorSyncedk__BackingFieldField.Equals(value) != true)) {
                    this.ProcessorSyncedk__BackingFieldField = value;
                    this.RaisePropertyChanged("ProcessorSyncedk__BackingField");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute(Name="<SerialNumber>k__BackingField", IsRequired=true)]
        public string SerialNumberk__BackingField {
            get {
                return this.SerialNumberk__BackingFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.SerialNumberk__BackingFieldField, value) != true)) {
                    this.SerialNumberk__BackingFieldField = value;
                    this.RaisePropertyChanged("SerialNumberk__BackingField");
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
}

namespace TelmeVan.APIClient.QueryAPI {
    using System;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="Node", Namespace="http://schemas.datacontract.org/2004/07/TelmeVan.Premisys")]
    [System.SerializableAttribute()]
    public partial class Node : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime CreatedTimeStampField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DescriptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool ExpandedField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsSystemGeneratedField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.DateTime Modified_TimeStampField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NameField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private short NameSpace_IDField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private short Node_IDField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<short> Parent_NameSpace_IDField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<short> Parent_Node_IDField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string Parent_UI_IDField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<short> SubType_IDField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string UI_IDField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.DateTime CreatedTimeStamp {
            get {
                return this.CreatedTimeStampField;
            }
            set {
                if ((this.CreatedTimeStampField.Equals(value) != true)) {
                    this.CreatedTimeStampField = value;
                    this.RaisePropertyChanged("CreatedTimeStamp");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Description {
            get {
                return this.DescriptionField;
            }
            set {
                if ((object.ReferenceEquals(this.DescriptionField, value) != true)) {
                    this.DescriptionField = value;
                    this.RaisePropertyChanged("Description");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool Expanded {
            get {
                return this.ExpandedField;
            }
            set {
                if ((this.ExpandedField.Equals(value) != true)) {
                    this.ExpandedField = value;
                    this.RaisePropertyChanged("Expanded");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsSystemGenerated {
            get {
                return this.IsSystemGeneratedField;
            }
            set {
                if ((this.IsSystemGeneratedField.Equals(value) != true)) {
                    this.IsSystemGeneratedField = value;
                    this.RaisePropertyChanged("IsSystemGenerated");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.DateTime Modified_TimeStamp {
            get {
                return this.Modified_TimeStampField;
            }
            set {
                if ((this.Modified_TimeStampField.Equals(value) != true)) {
                    this.Modified_TimeStampField = value;
                    this.RaisePropertyChanged("Modified_TimeStamp");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Name {
            get {
                return this.NameField;
            }
            set {
                if ((object.ReferenceEquals(this.NameField, value) != true)) {
                    this.NameField = value;
                    this.RaisePropertyChanged("Name");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public short NameSpace_ID {
            get {
                return this.NameSpace_IDField;
            }
            set {
                if ((this.NameSpace_IDField.Equals(value) != true)) {
                    this.NameSpace_IDField = value;
                    this.RaisePropertyChanged("NameSpace_ID");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public short Node_ID {
            get {
                return this.Node_IDField;
            }
            set {
                if ((this.Node_IDField.Equals(value) != true)) {
                    this.Node_IDField = value;
                    this.RaisePropertyChanged("Node_ID");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<short> Parent_NameSpace_ID {
            get {
                return this.Parent_NameSpace_IDField;
            }
            set {
                if ((this.Parent_NameSpace_IDField.Equals(value) != true)) {
                    this.Parent_NameSpace_IDField = value;
                    this.RaisePropertyChanged("Parent_NameSpace_ID");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<short> Parent_Node_ID {
            get {
                return this.Parent_Node_IDField;
            }
            set {
                if ((this.Parent_Node_IDField.Equals(value) != true)) {
                    this.Parent_Node_IDField = value;
                    this.RaisePropertyChanged("Parent_Node_ID");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Parent_UI_ID {
            get {
                return this.Parent_UI_IDField;
            }
            set {
                if ((object.ReferenceEquals(this.Parent_UI_IDField, value) != true)) {
                    this.Parent_UI_IDField = value;
                    this.RaisePropertyChanged("Parent_UI_ID");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<short> SubType_ID {
            get {
                return this.SubType_IDField;
            }
            set {
                if ((this.SubType_IDField.Equals(value) != true)) {
                    this.SubType_IDField = value;
                    this.RaisePropertyChanged("SubType_ID");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string UI_ID {
            get {
                return this.UI_IDField;
            }
            set {
                if ((object.ReferenceEquals(this.UI_IDField, value) != true)) {
                    this.UI_IDField = value;
                    this.RaisePropertyChanged("UI_ID");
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

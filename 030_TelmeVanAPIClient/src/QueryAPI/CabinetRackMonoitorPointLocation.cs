namespace TelmeVan.APIClient.QueryAPI {
    using System.Runtime.Serialization;
    
    
    [System.Runtime.Serialization.DataContractAttribute(Name="Cabinet.RackMonoitorPointLocation", Namespace="http://schemas.datacontract.org/2004/07/TelmeVan.Premisys")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    public enum CabinetRackMonoitorPointLocation : short {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        FrontDpi = 153,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        BackDpi = 154,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        LeftPanel = 155,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        RightPanel = 156,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        TopPanel = 157,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        FrontElectronic = 158,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        FrontMechanical = 159,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        BackElectronic = 160,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        BackMechanical = 161,
    }
}

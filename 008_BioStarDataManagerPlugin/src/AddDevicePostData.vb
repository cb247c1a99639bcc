''' <summary>The body of the BioStar POST /devices that creates a device: {"Device":{...}}.</summary>
Public Class AddDevicePostData
    Public Property Device As Device
End Class

Public Class Device
    Public Property id As String
    Public Property name As String
    Public Property device_type_id As DeviceTypeId
    Public Property lan As Lan
    Public Property system As SystemInfo
    Public Property capacity As Capacity
    Public Property support_occupancy As String
    Public Property pktversion As String
    Public Property device_group_id As DeviceGroupId
End Class

Public Class DeviceTypeId
    Public Property id As String
End Class

Public Class Lan
    Public Property ip As String
    Public Property connection_mode As String
End Class

''' <summary>The device's system block; the handheld sends it empty.</summary>
Public Class SystemInfo
End Class

Public Class Capacity
    Public Property support_alphanumeric As String
End Class

Public Class DeviceGroupId
    Public Property id As Integer
End Class

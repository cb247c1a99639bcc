Namespace Ralvaria.Models.XPressEntry

    ''' <summary>How a device's LAN connection is made: Direct, the server connects to the device.</summary>
    Public Enum LanConnectionMode
        Direct = 0
    End Enum

End Namespace

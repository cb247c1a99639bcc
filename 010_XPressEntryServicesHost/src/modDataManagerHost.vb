Imports Ralvaria.Models.modXPEModelDataTypes

''' <summary>
''' The data managers hosted by the services: the plug-ins loaded from DataManagers\&lt;Name&gt; Plugin\
''' under the program's folder, for each enabled entry of g_Settings.DataManagerSettingsList.
''' </summary>
Public Module modDataManagerHost

    ''' <summary>Loads and starts the enabled data managers.</summary>
    Public Sub StartDataManagers()
    End Sub

    ''' <summary>Runs the sync that the services were asked for on one data manager (Guid.Empty: all).</summary>
    Public Sub DataManagerSync(ByVal gDataManager As Guid, ByVal eSyncType As SyncType)
    End Sub

    ''' <summary>Stops the data managers.</summary>
    Public Sub StopDataManagers()
    End Sub

End Module

' The database tool's own module: the texts that modDatabaseXPE shows while it works.
Friend Module modDatabaseTool

    Public Function GetLocalizedResource(sKey As String) As String
        Return XPressEntry.modLocalization.GetLocalizedResource(sKey)
    End Function

End Module

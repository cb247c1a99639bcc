Imports System.Resources

Namespace XPressEntry

    ''' <summary>The programs' user-interface texts by key, e.g. "modDatabaseXPE_2150_Running_Migration".</summary>
    Public Module modLocalization

        Private ReadOnly s_rm As New ResourceManager("XPressEntry.Strings", GetType(modLocalization).Assembly)

        ''' <summary>
        ''' The text of a key from the string table Strings.resx, in the current user-interface
        ''' culture where a table for it ships (else English); the key itself when no table holds it.
        ''' </summary>
        Public Function GetLocalizedResource(sKey As String) As String
            Return If(s_rm.GetString(sKey), sKey)
        End Function

    End Module

End Namespace

Imports Ralvaria.DatabaseSync

Namespace XPressEntry

    ''' <summary>What the programs share with the XPressEntry API's callers.</summary>
    Public NotInheritable Class modAPIInterface

        ''' <summary>The current time as the database stores it (modDatabase.UtcNowForDBInsert).</summary>
        Public Shared Function UtcNowForDBInsert() As DateTime
            Return modDatabase.UtcNowForDBInsert()
        End Function

    End Class

End Namespace

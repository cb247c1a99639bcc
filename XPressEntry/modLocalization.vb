Namespace XPressEntry

    ''' <summary>The programs' user-interface texts by key, e.g. "modDatabaseXPE_2150_Running_Migration".</summary>
    Public Module modLocalization

        ''' <summary>
        ''' The text of a key. No translated tables ship with the code, so a key gives the words
        ''' after its number: "frmMain_11382_All_" gives "All ", "modDatabaseXPE_2150_Running_Migration"
        ''' gives "Running Migration".
        ''' </summary>
        Public Function GetLocalizedResource(sKey As String) As String
            Dim parts = sKey.Split("_"c)
            Dim iStart = Array.FindIndex(parts, Function(p) p.Length > 0 AndAlso p.All(AddressOf Char.IsDigit)) + 1
            If iStart <= 0 OrElse iStart >= parts.Length Then Return sKey
            Return String.Join(" ", parts, iStart, parts.Length - iStart)
        End Function

    End Module

End Namespace

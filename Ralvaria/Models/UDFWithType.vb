Namespace Ralvaria.Models

    ''' <summary>A user-defined field of the users table: its name, type and optional lookup.</summary>
    <Serializable>
    Public Class UDFWithType
        Public Enum UDF_TYPES
            [STRING] = 0
            UDF_TEXT = 0
        End Enum

        Public sName As String
        Public iType As UDF_TYPES
        Public bShowGlobally As Boolean
        Public sLookupTable As String
        Public sLookupField As String
        Public sLookupValue As String

        Public Sub New(sUDFName As String, iUDFType As UDF_TYPES)
            sName = sUDFName
            iType = iUDFType
        End Sub
    End Class

End Namespace

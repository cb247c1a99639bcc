Imports System.Data
Imports System.Web.Script.Serialization
Imports Ralvaria.Utilities

Namespace Ralvaria.Models

    ''' <summary>One user-defined field, a row of table udfs.</summary>
    Public Class UDFData
        Public id As Integer
        Public external_id As String
        Public name As String
        Public display_index As Integer
        Public udf_type As Integer
        Public show_globally As Boolean

        Public Sub New(dr As DataRow)
            ' A null id falls back to -1, the same value BaseData uses for no record. The other
            ' integer columns use NullToInteger's own default. Every column named here must exist
            ' in the row's table, or the DataRow indexer throws.
            id = modGeneral.NullToInteger(dr("id"), -1)
            external_id = modGeneral.NullToString(dr("external_id"))
            name = modGeneral.NullToString(dr("name"))
            display_index = modGeneral.NullToInteger(dr("display_index"))
            udf_type = modGeneral.NullToInteger(dr("udf_type"))
            show_globally = modGeneral.NullToBoolean(dr("show_globally"))
        End Sub
    End Class

    ''' <summary>
    ''' A handheld reader profile, a row of table reader_profiles. Its settings are the row's
    ''' setting columns, which SerializedJsonSettings gives as one JSON object (json_settings).
    ''' </summary>
    Public Class ReaderProfileData
        ''' <summary>
        ''' Entries must stay lower case, because the constructor compares each column name only
        ''' after lower-casing it.
        ''' </summary>
        Private Shared ReadOnly s_NotSettings As String() = {"id", "external_id", "external_data", "name", "created_at", "updated_at", "deleted_at", "json_settings"}

        Public id As Integer = -1
        Public name As String = ""
        ''' <summary>
        ''' The ordinal sort makes the JSON keys come out in a fixed order whatever the column
        ''' order. Keys keep each column name's own case.
        ''' </summary>
        Private ReadOnly m_dictSettings As New SortedDictionary(Of String, Object)(StringComparer.Ordinal)

        ''' <summary>
        ''' With no row, the dictionary stays empty and SerializedJsonSettings gives "{}".
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(dr As DataRow)
            id = modGeneral.NullToInteger(dr("id"), -1)
            name = modGeneral.NullToString(dr("name"))
            For Each col As DataColumn In dr.Table.Columns
                ' For example, a column "Name" is skipped because it lower-cases to "name", while
                ' "Allow_Manual" is kept under the key "Allow_Manual".
                If s_NotSettings.Contains(col.ColumnName.ToLowerInvariant()) Then Continue For
                Dim o = dr(col)
                ' A DBNull becomes Nothing, so the serializer writes null.
                If IsDBNull(o) Then o = Nothing
                ' Binary columns go in as base-64 text.
                If TypeOf o Is Byte() Then o = Convert.ToBase64String(CType(o, Byte()))
                m_dictSettings(col.ColumnName) = o
            Next
        End Sub

        Public Function SerializedJsonSettings() As String
            ' The raised MaxJsonLength keeps large settings, such as base-64 data, from making
            ' Serialize throw at the default limit.
            Return New JavaScriptSerializer() With {.MaxJsonLength = Integer.MaxValue}.Serialize(m_dictSettings)
        End Function
    End Class

End Namespace

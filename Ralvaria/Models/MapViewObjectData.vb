Namespace Ralvaria.Models

    ''' <summary>An object placed on a map view (table map_view_objects); RecordData is the record it shows, such as a zone.</summary>
    Public Class MapViewObjectData
        Inherits BaseData
        Public RecordData As BaseData
    End Class

End Namespace

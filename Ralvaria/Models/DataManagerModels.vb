Imports System.Data

Namespace Ralvaria.Models

    ' The records that the data managers hand to the server: each public field is named like a
    ' column of the table of the same name (groups, users, ...), where the server saves it.

    Public Class GroupData
        Inherits BaseData
        ''' <summary>
        ''' Only the implicit parameterless constructor exists in these classes, so unlike
        ''' ReaderData they are never filled from a DataRow through Fill; the caller sets each
        ''' field.
        ''' </summary>
        Public name As String = ""
    End Class

    Public Class UserData
        Inherits BaseData
        Public first_name As String = ""
        Public last_name As String = ""
        Public employee_no As String = ""
        ''' <summary>
        ''' Stays -1 until set. BaseDataDependency.Apply can write a saved company's id here, but it
        ''' looks the field up by its exact name, case included, so renaming breaks that mapping.
        ''' </summary>
        Public company_id As Integer = -1
        Public active As Boolean = True
        Public is_visitor As Boolean
        Public host_id As Integer = -1
        ''' <summary>
        ''' Left unset, both dates stay DateTime.MinValue.
        ''' </summary>
        Public start_date As DateTime
        Public end_date As DateTime
        ''' <summary>Custom field values by UDF number.</summary>
        Public htCustomFields As Hashtable
    End Class

    Public Class CompanyData
        Inherits BaseData
        Public name As String = ""
    End Class

    Public Class PictureData
        Inherits BaseData
        Public user_id As Integer = -1
        ''' <summary>
        ''' Raw image bytes, kept as they are; file_type is a separate string with no check that it
        ''' matches them.
        ''' </summary>
        Public picture As Byte()
        Public file_type As String = ""
    End Class

    Public Class TimezoneData
        Inherits BaseData
        Public name As String = ""
        Public description As String = ""
    End Class

    Public Class TimezoneIntervalData
        Inherits BaseData
        Public timezone_id As Integer = -1
        Public start_time As DateTime
        Public end_time As DateTime
        ''' <summary>
        ''' One flag per weekday, all False by default.
        ''' </summary>
        Public monday, tuesday, wednesday, thursday, friday, saturday, sunday As Boolean
    End Class

    Public Class GroupUserData
        Inherits BaseData
        ''' <summary>
        ''' A link row: each id is -1 until set or mapped through a dependency.
        ''' </summary>
        Public group_id As Integer = -1
        Public user_id As Integer = -1
    End Class

    Public Class GroupReaderData
        Inherits BaseData
        Public group_id As Integer = -1
        Public reader_id As Integer = -1
        Public timezone_id As Integer = -1
    End Class

    Public Class GroupZoneData
        Inherits BaseData
        Public group_id As Integer = -1
        Public zone_id As Integer = -1
        Public timezone_id As Integer = -1
    End Class

End Namespace

Imports System.Data
Imports System.Reflection
Imports Ralvaria.Utilities

Namespace Ralvaria.Models

    ''' <summary>A record of the XPressEntry database; New(dr) fills the public fields named like the row's columns.</summary>
    Public Class BaseData
        Public id As Integer = -1
        ''' <summary>The record's key in the system it comes from (a data manager's id with its prefix).</summary>
        Public external_id As String = ""
        Public external_data As String = ""
        Public deleted_at As DateTime
        ''' <summary>Records whose field takes this record's id once the server has saved it.</summary>
        Public lstDependencies As New List(Of BaseDataDependency)

        Public Sub New()
        End Sub

        Public Sub New(dr As DataRow)
            Fill(dr)
        End Sub

        ''' <summary>Fills the fields from the row; a derived class calls it itself, after its field initialisers have run.</summary>
        Protected Sub Fill(dr As DataRow)
            For Each col As DataColumn In dr.Table.Columns
                Dim fi = Me.GetType().GetField(col.ColumnName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If fi Is Nothing OrElse IsDBNull(dr(col)) Then Continue For
                Dim o = dr(col)
                If fi.FieldType.IsEnum Then
                    o = [Enum].ToObject(fi.FieldType, modGeneral.NullToInteger(o))
                ElseIf fi.FieldType Is GetType(Integer) Then
                    o = modGeneral.NullToInteger(o)
                ElseIf fi.FieldType Is GetType(Boolean) Then
                    o = modGeneral.NullToBoolean(o)
                ElseIf fi.FieldType Is GetType(DateTime) Then
                    o = modGeneral.NullToDate(o)
                ElseIf fi.FieldType Is GetType(String) Then
                    o = modGeneral.NullToString(o)
                End If
                fi.SetValue(Me, o)
            Next
        End Sub
    End Class

    ''' <summary>A record (data) whose field field_to_map takes the id of the record it depends on, once that is saved.</summary>
    Public Class BaseDataDependency
        Public field_to_map As String = ""
        Public data As BaseData
        Public description As String = ""

        Public Sub New()
        End Sub

        Public Sub New(sField As String, oData As BaseData, sDescription As String)
            field_to_map = sField
            data = oData
            description = sDescription
        End Sub

        ''' <summary>Sets the field of the dependent record to the id.</summary>
        Public Sub Apply(iID As Integer)
            data?.GetType().GetField(field_to_map)?.SetValue(data, iID)
        End Sub
    End Class

    ''' <summary>An activity as the programs show it: who, where and when.</summary>
    Public Class ActivityData
        Inherits BaseData
        Public user_id As Integer = -1
        Public user_name As String = ""
        Public badge_no As String = ""
        Public reader_name As String = ""
        Public door_name As String = ""
        Public zone_start_name As String = ""
        Public zone_end_name As String = ""
        Public timestamp As DateTime
        Public entry_granted As Boolean
        Public notes As String = ""
        Public full_text As String = ""
        Public reader_id As Integer = -1
        Public door_id As Integer = -1
        Public badge_id As Integer = -1
        Public zone_start_id As Integer = -1
        Public zone_end_id As Integer = -1
        Public ignore_occupancy_update As Boolean

        Public Sub New()
        End Sub

        Public Sub New(dr As DataRow)
            Fill(dr)
        End Sub
    End Class

    ''' <summary>A badge scan at a reader: entry or exit of a user.</summary>
    Public Class BadgeActivityData
        Inherits ActivityData
    End Class

    ''' <summary>A scan at a muster reader.</summary>
    Public Class MusterActivityData
        Inherits ActivityData
    End Class

    ''' <summary>A login or logout of a user at a reader.</summary>
    Public Class ReaderActivityData
        Inherits ActivityData
        Public logged_out_at As Object
    End Class

    ''' <summary>The zone a user was last seen in, and where and when.</summary>
    Public Class UserLastZoneData
        Inherits BaseData
        Public current_zone_id As Integer = -1
        Public current_zone_timestamp As DateTime
        Public last_seen_reader_id As Integer = -1
        Public last_seen_timestamp As DateTime
    End Class

    Public Class ReaderData
        Inherits BaseData
        Public name As String = ""
        Public guid As String = ""
        Public credential As String = ""
        Public freedom_key As String = ""
        Public last_ip_address As String = ""
        Public door_id As Integer = -1

        Public Sub New()
        End Sub

        Public Sub New(dr As DataRow)
            Fill(dr)
        End Sub

        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class

    Public Class DoorData
        Inherits BaseData
        Public name As String = ""
        Public zone_1_id As Integer = -1
        Public zone_2_id As Integer = -1
        Public external_entry_reader_id As Integer = -1
        Public external_exit_reader_id As Integer = -1
        Public paired_external_data As String = ""

        Public Sub New()
        End Sub

        Public Sub New(dr As DataRow)
            Fill(dr)
        End Sub

        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class

    Public Class BadgeData
        Inherits BaseData
        Public badge_no As String = ""
        Public user_id As Integer = -1
        Public raw_badge_data As String = ""
        Public facility_code As String = ""
        ''' <summary>Why the badge is not valid; "" when it is.</summary>
        Public invalid As String = ""
        Public activation_date As DateTime?
        Public expiration_date As DateTime?
    End Class

    ''' <summary>An alarm (panic, alert) of table alarm_activities.</summary>
    Public Class AlarmActivityData
        Inherits BaseData
        Public description As String = ""
    End Class

    ''' <summary>A zone and the number of people in it.</summary>
    Public Class ZoneData
        Inherits BaseData
        Public name As String = ""
        Public description As String = ""
        Public zone_occupancy As Integer

        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class

    ''' <summary>A stored fingerprint of a user, a row of table fingerprints.</summary>
    Public Class FingerprintData
        Inherits BaseData
    End Class

    Public Module modXPEModelDataTypes
        ''' <summary>The kinds of data-manager synchronisation.</summary>
        Public Enum SyncType
            Full
            [Partial]
            ZoneOccupancy
            Activity
        End Enum
    End Module

End Namespace

Namespace Ralvaria.Alerts

    ''' <summary>An alert, a row of table alerts.</summary>
    Public Class AlertData
        Inherits Models.BaseData
        Public name As String = ""
        Public description As String = ""
        Public alert_source As String = ""
        Public alert_source_type As modAlerts.ALERT_SOURCE_TYPES
        Public acknowledged_flags As Integer

        Public Sub New()
        End Sub

        Public Sub New(dr As DataRow)
            Fill(dr)
        End Sub
    End Class

End Namespace

Imports System.Data.Common
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Utilities

''' <summary>Checks whether a badge holder may pass a reader.</summary>
Public Class cXPEValidations

    ''' <summary>
    ''' True when a group of the user (groups_users) is allowed at the reader (groups_readers) or
    ''' in the zone entered (groups_zones); sMessage tells the result.
    ''' </summary>
    Public Shared Function VerifyUserPermission(iReaderID As Integer, ByRef sMessage As String, sVerificationMethods As String, drUser As DataRow, iZoneID As Integer,
                                                Optional bCheckBattery As Boolean = True, Optional iDoorID As Integer = -1, Optional iReaderMode As Integer = -1) As Boolean
        Dim lstParams As New List(Of DbParameter) From {
            NewDbParameter("@user_id", DbType.Int32, modGeneral.NullToInteger(drUser("user_id"), -1)),
            NewDbParameter("@reader_id", DbType.Int32, iReaderID),
            NewDbParameter("@zone_id", DbType.Int32, iZoneID)}
        Dim sSQL = "SELECT COUNT(*) FROM groups_users gu WHERE gu.user_id = @user_id AND gu.deleted_at IS NULL AND (" &
                   "gu.group_id IN (SELECT group_id FROM groups_readers WHERE reader_id = @reader_id AND deleted_at IS NULL) OR " &
                   "gu.group_id IN (SELECT group_id FROM groups_zones WHERE zone_id = @zone_id AND deleted_at IS NULL))"
        Dim sErr As String = ""
        Dim rows = GetDataRowsBySQL(sSQL, lstParams, Nothing, Nothing, sErr)
        If rows IsNot Nothing AndAlso modGeneral.NullToInteger(rows(0)(0)) > 0 Then
            sMessage = "Access Granted"
            Return True
        End If
        sMessage = If(sErr = "", "Access Denied: no group of the user allows this reader or zone", "Access Denied: " & sErr)
        Return False
    End Function

End Class

Namespace DataManagerBase

    ''' <summary>Values shared by the server and its data-manager plug-ins.</summary>
    Public Module modDataManagerEnums

        ''' <summary>The kind of a data manager; settings store the number (data_manager_type).</summary>
        Public Enum DATAMANAGER_TYPE
            _NONE_ = 0
            XPRESS = 1
            MANUAL = 2
            CSV = 3
            LDAP = 4
            EASYSTAFF = 5
            INSOFT_USER_TABLE = 6
            KONECTA_DATABASE = 7
            DM_AMAG = 8
            BerlinerWHDB = 9
            GENETEC = 10
            CCURE_9000 = 11
            ONGUARD = 12
            BIOSTAR = 13
        End Enum

        ''' <summary>
        ''' The lists (tables) a data manager syncs; software events store the number (software_event_queue.type).
        ''' The table lists carry the local table names, in lower case as the C# plug-ins spell them.
        ''' </summary>
        Public Enum LISTS
            Base = 0
            users = 1
            badges = 2
            groups = 3
            groups_users = 4
            groups_readers = 5
            groups_zones = 6
            readers = 7
            zones = 8
            doors = 9
            timezones = 10
            timezone_intervals = 11
            companies = 12
            attachments = 13
            logs = 14
            occupancy = 15
            CARDHOLDERS = 16
            CARDHOLDERGROUPS = 17
            BADGEKEYPADS = 18
            USERDATA_AND_BADGES = 19
            PERSONNEL_UDF = 20
            TRANSACTIONS = 21
            Activity = 22
            ACCESS_LEVEL_ENTITY = 23
        End Enum

        ''' <summary>The result of handing one XPressEntry activity to a data manager (AddActivity).</summary>
        Public Enum ACTIVITY_RESULT
            ACTIVITY_NONE = 0
            ACTIVITY_SUCCESS = 1
            ACTIVITY_NO_MAP = 2
            ACTIVITY_CONNECTION_ERROR = 3
            ACTIVITY_DB_ERROR = 4
            ACTIVITY_UPLOAD_ERROR = 5
        End Enum

        ''' <summary>The result of a data manager's daily activity upload.</summary>
        Public Enum DAILY_ACTIVITY_RESULT
            ACTIVITY_NONE = 0
            ACTIVITY_SUCCESS = 1
            ACTIVITY_CONNECTION_ERROR = 3
            ACTIVITY_DB_ERROR = 4
        End Enum

    End Module

End Namespace

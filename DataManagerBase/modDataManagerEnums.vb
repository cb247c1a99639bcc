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
        End Enum

    End Module

End Namespace

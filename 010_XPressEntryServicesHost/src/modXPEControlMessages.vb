' The commands that the server sends to handhelds through table messages (message_type), each
' with the acknowledgement that the handheld sends back.
Public Module modXPEControlMessages
    Public Enum XPE_CONTROL_MESSAGES
        CUSTOM_MESSAGE = 1
        CUSTOM_MESSAGE_ACK = 2
        RESTART_HH = 3
        RESTART_HH_ACK = 4
        RESTART_SOFTWARE = 5
        RESTART_SOFTWARE_ACK = 6
        INSTALL_HH_SOFTWARE = 7
        INSTALL_HH_SOFTWARE_ACK = 8
        UPLOAD_AND_CHECK_HH_DB = 9
        UPLOAD_AND_CHECK_HH_DB_ACK = 10
        VACUUM_HH_DATABASE = 11
        VACUUM_HH_DATABASE_ACK = 12
        RUN_SCRIPT = 13
        RUN_SCRIPT_ACK = 14
        REMOTE_CONTROL = 15
        REMOTE_CONTROL_ACK = 16
        RUN_SQL = 17
        RUN_SQL_ACK = 18
        RUN_SCALAR_SQL = 19
        RUN_SCALAR_SQL_ACK = 20
        DB_INTEGRITY_CHECK = 21
        DB_INTEGRITY_CHECK_ACK = 22
        DB_RESET_AND_UPDATE = 23
        DB_RESET_AND_UPDATE_ACK = 24
        UPLOAD_FILE = 25
        RESEND_BADGE_ACTIVITIES = 26
    End Enum
End Module

''' <summary>
''' Container only: it has no members of its own, so the nested types are referenced as
''' SCSMultiAccessObjects.SCSMultiAccessLoginData and so on.
''' </summary>
Public Class SCSMultiAccessObjects

    ' This class defines a data structure specifically for handling REST API
    ' login requests for the SCS MultiAccess platform.
    Public Class SCSMultiAccessLoginData

        ' Prevent us from refreshing the token
        Public Property refresh_token As Boolean = False

        ' The client ID
        Public Property client_id As String = Nothing

        ' The client secret
        Public Property client_secret As String = Nothing

        ' The grant type of the request
        Public Property grant_type As String = "client_credentials"

        ' This method sets up the data in the structure to allow for
        ' a login action against the REST API
        Public Sub New(ByVal client_id As String,
                       ByVal client_secret As String)

            ' Set the client_id to the correct value
            Me.client_id = client_id

            ' Set the client_secret to the correct value
            Me.client_secret = client_secret

        End Sub

    End Class

    ' This class defines a data structure for handling activity data to be
    ' passed around from the monitoring modules into the data manager
    ' module.
    Public Class SCSMultiAccessActivityData

        ' This is an integer that represents the activity ID
        Public Property activityId As Integer = 0

        ' This is a date-time object that represents the activity 
        ' date and time
        Public Property activityTimestamp As DateTime = #12:00:00 AM#

        ' This is an integer that represents the badge ID
        Public Property badgeId As Integer = 0

        ' This is a string that represents the badge number
        Public Property badgeNumber As String = Nothing

        ' This is a boolean that represents the activity result
        Public Property activityResult As Boolean = False

        ' This is a string that represents the activity notes
        Public Property activityNotes As String = Nothing

        ' This is an integer that represents the door ID
        Public Property doorId As Integer = 0

        ' This is an integer that represents the reader ID
        Public Property readerId As Integer = 0

        ' This method sets up the basic properties of the class
        ' to allow activity data to be passed around from the 
        ' monitoring modules into the data manager module.
        Public Sub New(ByVal activityId As Integer,
                       ByVal activityTimestamp As DateTime,
                       ByVal badgeId As Integer,
                       ByVal badgeNumber As String,
                       ByVal activityResult As Boolean,
                       ByVal activityNotes As String,
                       ByVal doorId As Integer,
                       ByVal readerId As Integer)

            ' Me. is required because each parameter shares its property's name; without it the
            ' parameter would be assigned to itself and the property would stay at its default.
            Me.activityId = activityId
            ' The only constructor sets every property, so initializer defaults such as the
            ' time-only literal (midnight on 1 January 0001) never survive construction.
            Me.activityTimestamp = activityTimestamp
            Me.badgeId = badgeId
            ' No validation happens here, so badgeNumber and activityNotes may be Nothing, and
            ' zero or negative IDs are stored as given.
            Me.badgeNumber = badgeNumber
            Me.activityResult = activityResult
            Me.activityNotes = activityNotes
            Me.doorId = doorId
            Me.readerId = readerId

        End Sub

    End Class

    ' This class defines a data structure for handling event data to be
    ' passed to the SCS MultiAccess web sockets listener service.
    Public Class SCSMAEventData

        ' This is a string that represents the event type (create, update, delete)
        Public Property type As String = "create"

        ' This is a string that represents the entity type (cardholder)
        Public Property entity As String = "cardholder"

        ' This is an integer that represents the user ID
        Public Property userId As Integer = 0

        ' This is an integer that represents the badge ID
        Public Property badgeId As Integer = 0

        ' This is an integer that represents the rule ID
        Public Property ruleId As Integer = 0

        ' This method sets up the basic properties of the class
        ' to allow event data to be passed around from the 
        ' monitoring modules into the data manager module.
        Public Sub New(ByVal type As String,
                       ByVal entity As String,
                       ByVal userId As Integer,
                       ByVal badgeId As Integer,
                       ByVal ruleId As Integer)

            ' Any string is accepted, not only create, update or delete, and the "create" and
            ' "cardholder" defaults are always replaced by the arguments.
            Me.type = type
            Me.entity = entity
            Me.userId = userId
            Me.badgeId = badgeId
            Me.ruleId = ruleId

        End Sub

    End Class

End Class

Imports Newtonsoft.Json

Public Class QueryRequest
    Public Property Query As QueryData
    'Universal query model for use with the BioStar API
End Class


Public Class QueryData

    ''' <summary>
    ''' Lowercase names serialize as written and become the JSON keys.
    ''' </summary>
    Public Property limit As Integer
    Public Property offset As Integer
    Public Property conditions As List(Of Condition)
    Public Property orders As List(Of Order)
    'Universal Query model for use with the BioStar API
End Class

Public Class Condition
    Public Property column As String
    ''' <summary>
    ''' Operator is a VB keyword, so the attribute maps this property to the JSON key
    ''' "operator".
    ''' </summary>
    <JsonProperty("operator")>
    Public Property operatorCode As Integer
    Public Property values As List(Of Object)
    'Universal Condition model for use with the biostar API
End Class

Public Class Order
    Public Property column As String
    Public Property descending As Boolean
    'Universal Order model for use with the biostar API
End Class

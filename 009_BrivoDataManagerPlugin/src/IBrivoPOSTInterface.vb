Imports System.IO
Imports System.ServiceModel
Imports System.ServiceModel.Web

''' <summary>
''' The website that will be interacted with to retrieve/update user information
''' </summary>
<ServiceContract()>
Public Interface IBrivoPOSTInterface
    ''' <summary>
    ''' Accepts posted data
    ''' </summary>
    <OperationContract()>
    <WebInvoke(Method:="POST", UriTemplate:="{*content}", RequestFormat:=WebMessageFormat.Json, ResponseFormat:=WebMessageFormat.Json, BodyStyle:=WebMessageBodyStyle.Bare)>
    Sub PostSimpleData(ByVal content As String)
    ''' <summary>
    ''' The default favicon to be used in the web page console
    ''' </summary>
    <OperationContract()>
    <WebGet(UriTemplate:="/favicon.ico")>
    Function FavIcon() As Stream

End Interface

' Declares a WCF web contract of GET operations that each return a raw Stream: a root page, a
' zone's occupancy page and download, and JavaScript, image and favicon files.
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.IO

<ServiceContract()>
Public Interface IWebOccupancy
    <OperationContract(), WebGet(UriTemplate:="/")>
    Function BaseRoute() As Stream

    ''' <summary>
    ''' zone_id is taken from the first URL path segment as an unparsed string.
    ''' </summary>
    <OperationContract(), WebGet(UriTemplate:="/{zone_id}/download")>
    Function DownloadOccupancy(ByVal zone_id As String) As Stream

    <OperationContract(), WebGet(UriTemplate:="/{zone_id}/")>
    Function GetOccupancy(ByVal zone_id As String) As Stream

    ''' <summary>
    ''' The file name comes from the final path segment.
    ''' </summary>
    <OperationContract(), WebGet(UriTemplate:="/js/{js_file}")>
    Function GetJSFile(ByVal js_file As String) As Stream

    <OperationContract(), WebGet(UriTemplate:="/img/{img_file}")>
    Function GetImgFile(ByVal img_file As String) As Stream

    <OperationContract(), WebGet(UriTemplate:="/favicon.ico")>
    Function FavIcon() As Stream
End Interface

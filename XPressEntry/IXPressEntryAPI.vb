Imports Ralvaria.Models

Namespace XPressEntry

    ''' <summary>
    ''' The XPressEntry server's API as a data manager sees it: the server hands its instance in
    ''' with the setting xpe_api_instance (the Genetec plug-in reads its handhelds and which of them
    ''' are connected, to tell RIO which doors are online).
    ''' </summary>
    Public Interface IXPressEntryAPI
        Function GetAllHandhelds(ByRef sErr As String) As List(Of ReaderData)
        Function GetConnectedReaderStreams() As List(Of ReaderData)
    End Interface

End Namespace

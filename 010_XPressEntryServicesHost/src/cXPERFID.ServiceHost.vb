' The service host that cXPERFID saves the readers' activities through (set by its constructor).
Partial Public Class cXPERFID
    Private m_serviceHost As cXPEServiceHost = Nothing
End Class

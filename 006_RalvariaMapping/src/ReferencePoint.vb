''' <summary>A reference point of a map: a pixel of the original image and the GPS position it shows.</summary>
Public Class ReferencePoint
    Public point As PointF
    Public latitude As Double
    Public longitude As Double

    ''' <summary>The GPS position as MapInformation passes coordinates on: latitude in X, longitude in Y.</summary>
    Public Function GetGeoPoint() As PointF
        Return New PointF(CSng(latitude), CSng(longitude))
    End Function
End Class

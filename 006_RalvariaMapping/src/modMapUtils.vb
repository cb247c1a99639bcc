Imports System.Windows.Forms

Public Module modMapUtils

    ''' <summary>The dot colours of the reference points 0, 1 and 2 on a map.</summary>
    Public m_mapRefPointColors As Color() = {Color.Red, Color.Lime, Color.Blue}

    ''' <summary>
    ''' The map pixel of a GPS position (latitude in X, longitude in Y), through reference points:
    ''' geoPoints(i) is shown at mapPoints(i). The positions are laid flat around the first reference
    ''' point (east right, north up, a degree of longitude cos(latitude) degrees of latitude long);
    ''' three points that are not in a line then fix an affine map, two fix a turn, a scale and a shift.
    ''' </summary>
    Public Function getMapPointFromGeoCoordinate(geoPoints As PointF(), mapPoints As PointF(), geo As PointF) As PointF
        If geoPoints.Length < 2 OrElse mapPoints.Length <> geoPoints.Length Then Throw New ArgumentException("At least two reference points are needed")
        Dim cosLat As Double = Math.Cos(geoPoints(0).X * Math.PI / 180)
        Dim east = Function(g As PointF) (CDbl(g.Y) - geoPoints(0).Y) * cosLat
        Dim south = Function(g As PointF) CDbl(geoPoints(0).X) - g.X
        Dim px As Double = east(geo), py As Double = south(geo)
        Dim m = mapPoints
        If geoPoints.Length >= 3 Then
            Dim bx = east(geoPoints(1)), by = south(geoPoints(1)), cx = east(geoPoints(2)), cy = south(geoPoints(2))
            Dim det As Double = bx * cy - cx * by
            If Math.Abs(det) > 1.0E-12 Then
                ' geo = s (b - a) + t (c - a) in the plane (a is its origin); the same s and t on the map.
                Dim s As Double = (px * cy - cx * py) / det, t As Double = (bx * py - px * by) / det
                Return New PointF(CSng(m(0).X + s * (m(1).X - m(0).X) + t * (m(2).X - m(0).X)),
                                  CSng(m(0).Y + s * (m(1).Y - m(0).Y) + t * (m(2).Y - m(0).Y)))
            End If
        End If
        ' Two points: map = k geo + map(0) in complex numbers, k = (map(1) - map(0)) / geo(1).
        Dim zx = east(geoPoints(1)), zy = south(geoPoints(1))
        Dim wx As Double = m(1).X - m(0).X, wy As Double = m(1).Y - m(0).Y
        Dim n As Double = zx * zx + zy * zy
        If n = 0 Then Throw New ArgumentException("The reference points are at the same place")
        Dim kx As Double = (wx * zx + wy * zy) / n, ky As Double = (wy * zx - wx * zy) / n
        Return New PointF(CSng(m(0).X + kx * px - ky * py), CSng(m(0).Y + kx * py + ky * px))
    End Function

    ''' <summary>True when the point lies on the picture box (its own coordinates).</summary>
    Public Function IsPointInPictureBox(p As PointF, pb As PictureBox) As Boolean
        Return p.X >= 0 AndAlso p.Y >= 0 AndAlso p.X < pb.Width AndAlso p.Y < pb.Height
    End Function

End Module

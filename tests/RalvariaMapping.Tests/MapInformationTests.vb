Imports System.Windows.Forms
Imports Ralvaria.Controls
Imports Ralvaria.Mapping
Imports Ralvaria.Models
Imports Xunit

Public Class MapInformationTests

    Private Shared Function WhiteMap(iWidth As Integer, iHeight As Integer) As Bitmap
        Dim bmp As New Bitmap(iWidth, iHeight)
        Using g = Graphics.FromImage(bmp)
            g.Clear(Color.White)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' A north-up map of 1 pixel = 0.00001 degree of latitude at latitude 40 (a degree of longitude
    ''' is cos(40°) as long there), with two reference points.
    ''' </summary>
    <Fact>
    Public Sub GetMapPointFromGPSLatLong_PlacesAPositionThroughTheReferencePoints()
        ' At latitude 40, a degree of longitude is cos(40°) ≈ 0.766 times as long as a degree of
        ' latitude. One pixel therefore spans 0.00001 / 0.766 ≈ 0.0000131 degree of longitude.
        Dim lonPerPixel As Double = 0.00001 / Math.Cos(40 * Math.PI / 180)
        Dim map As New MapInformation()
        ' With no reference points set, the conversion throws.
        Assert.Throws(Of Exception)(Function() map.GetMapPointFromGPSLatLong(40.002, -75))
        ' The two points are 800 pixels apart horizontally and 400 apart vertically, with y
        ' growing downward. 400 pixels of height equal 0.004 degree of latitude.
        map.refPoints(0) = New ReferencePoint With {.point = New PointF(100, 500), .latitude = 40.0, .longitude = -75.0}
        map.refPoints(1) = New ReferencePoint With {.point = New PointF(900, 100), .latitude = 40.004, .longitude = -75.0 + 800 * lonPerPixel}
        ' Latitude 40.004 lies 400 pixels above y = 500, giving y = 100. Longitude -75 gives x =
        ' 100.
        Dim p = map.GetMapPointFromGPSLatLong(40.004, -75.0)
        Assert.InRange(p.X, 99.0F, 101.0F)
        Assert.InRange(p.Y, 99.0F, 101.0F)
        ' A third reference point fixes the map without assuming its scale is the same both ways.
        map.refPoints(2) = New ReferencePoint With {.point = New PointF(100, 100), .latitude = 40.004, .longitude = -75.0}
        ' 200 longitude pixels right of x = 100 gives x = 300. 0.001 degree of latitude is 100
        ' pixels up from y = 500, giving y = 400.
        p = map.GetMapPointFromGPSLatLong(40.001, -75.0 + 200 * lonPerPixel)
        Assert.InRange(p.X, 299.0F, 301.0F)
        Assert.InRange(p.Y, 399.0F, 401.0F)
    End Sub

    <Fact>
    Public Sub MaximizeMapInPanel_ZoomsTheMapToThePanelAndConvertsPixelsBothWays()
        Dim map As New MapInformation()
        map.SetOriginalImage(WhiteMap(1600, 1000))
        Dim zoom As New gTrackBar.gTrackBar()
        Dim pic As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize}
        Dim pnl As New CustomPanel With {.Size = New Size(800, 600)}
        map.MaximizeMapInPanel(zoom, pic, pnl)
        ' At 49 percent, 1600 × 0.49 = 784 and 1000 × 0.49 = 490. This fits inside the 800 × 600
        ' panel, and the picture box shows the zoomed image.
        Assert.Equal(49, zoom.Value)
        Assert.Equal(New Size(784, 490), map.GetZoomedImage().Size)
        Assert.Equal(New Size(784, 490), pic.Image.Size)

        Dim x, y As Integer
        ' Conversions scale by the zoom both ways: 800 × 0.49 = 392, 500 × 0.49 = 245, and 392 /
        ' 0.49 = 800.
        map.ConvertXYToZoomed(800, 500, x, y)
        Assert.Equal({392, 245}, {x, y})
        map.ConvertZoomedToXY(392, 245, x, y)
        Assert.Equal({800, 500}, {x, y})
        ' A float round trip through the zoomed space must land within 0.1 pixel of the starting
        ' point.
        Dim p = map.ConvertZoomedToPoint(map.ConvertPointToZoomed(New PointF(1000, 200)))
        Assert.InRange(p.X, 999.9F, 1000.1F)
        Assert.InRange(p.Y, 199.9F, 200.1F)
    End Sub

    ''' <summary>
    ''' Builds a zone box anchored at (x, y) with the given count, over an empty record.
    ''' </summary>
    Private Shared Function Zone(x As Single, y As Single, iCount As Integer) As MapZoneRect
        Return New MapZoneRect(New PointF(x, y), New MapViewObjectData With {.RecordData = New BaseData()}, iCount)
    End Function

    <Fact>
    Public Sub UpdateMap_DrawsZoneBoxesWithCountsWithoutOverlapping()
        Dim map As New MapInformation()
        map.SetOriginalImage(WhiteMap(400, 200))
        ' The second box moves right (below it runs off the map), the third wraps to the top left.
        Dim a = Zone(100, 100, 7), b = Zone(100, 100, 3), c = Zone(300, 100, 12)
        map.lstMapZoneRect.AddRange({a, b, c})
        Dim pic As New PictureBox With {.Size = New Size(400, 200)}
        map.UpdateMap(New CustomPanel(), pic, 100)

        ' Each box is 100 × 60. Box a at (100, 100) takes its own point. Box b sits right after a
        ' with a 5-pixel gap: 100 + 100 + 5 = 205. Below a it would span 165–225 on a map 200
        ' high.
        Assert.Equal(New RectangleF(100, 100, 100, 60), a.rectangle)
        Assert.Equal(New RectangleF(205, 100, 100, 60), b.rectangle)
        ' Box c's own spot at x 300–400 would overlap b, which spans 205–305.
        Assert.Equal(New RectangleF(0, 0, 100, 60), c.rectangle)
        Assert.False(a.rectangle.IntersectsWith(b.rectangle) OrElse a.rectangle.IntersectsWith(c.rectangle) OrElse b.rectangle.IntersectsWith(c.rectangle))

        Dim bmp = DirectCast(pic.Image, Bitmap)
        Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(101, 101).ToArgb())           ' the name bar
        Assert.Equal(Color.SteelBlue.ToArgb(), bmp.GetPixel(102, 145).ToArgb())     ' the count box
        ' The boxes are drawn on the picture's image, and the original image stays white.
        Assert.Equal(Color.White.ToArgb(), DirectCast(map.GetOriginalImage(), Bitmap).GetPixel(101, 101).ToArgb())
        ' The point (250, 120) lies inside b's box (205–305, 100–160) and outside a's.
        Assert.Same(b, map.HitDetectZoneRects(New Point(250, 120)))
    End Sub

    <Fact>
    Public Sub UpdateMap_AfterZoomingInDrawsTheZonesThatOnlyTheLargerMapHolds()
        Dim map As New MapInformation()
        map.SetOriginalImage(WhiteMap(1600, 1000))
        Dim zone1 = Zone(1200, 800, 5)
        map.lstMapZoneRect.Add(zone1)
        Dim pic As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize}
        Dim pnl As New CustomPanel With {.Size = New Size(800, 600)}
        pnl.Controls.Add(pic)
        ' Creating the panel's control handle lets the picture box and panel sizes take effect.
        pnl.CreateControl()
        map.ZoomImage(25)
        map.UpdateMap(pnl, pic, 25)
        ' At 25 percent, 1600 × 1000 becomes 400 × 250.
        Assert.Equal(New Size(400, 250), pic.Size)

        map.ZoomImage(50)
        map.UpdateMap(pnl, pic, 50)
        Assert.Equal(New Size(800, 500), pic.Size)
        ' At 50 percent the zone's spot is (1200 × 0.5, 800 × 0.5) = (600, 400). The box keeps its
        ' 100 × 60 size rather than scaling.
        Assert.Equal(New RectangleF(600, 400, 100, 60), zone1.rectangle)
        Assert.Equal(Color.Red.ToArgb(), DirectCast(pic.Image, Bitmap).GetPixel(601, 401).ToArgb())
    End Sub

    <Fact>
    Public Sub UpdateMap_AfterZoomingInKeepsTheSameSpotOfTheMapInView()
        Dim map As New MapInformation()
        map.SetOriginalImage(WhiteMap(1600, 1000))
        Dim pic As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize}
        Dim pnl As New CustomPanel With {.Size = New Size(800, 600), .AutoScroll = True}
        pnl.Controls.Add(pic)
        pnl.CreateControl()
        map.UpdateMap(pnl, pic, 100)
        pnl.HorizontalScroll.Value = 400
        ' Twice the size, so 400 of 1600 pixels becomes 800 of 3200.
        map.ZoomImage(200)
        map.UpdateMap(pnl, pic, 200)
        ' The left edge of the view stays on original pixel 400, since 800 / 2 = 400.
        Assert.Equal(800, pnl.HorizontalScroll.Value)
    End Sub

    <Fact>
    Public Sub Labels_ShowTheNamesOfTheZonesReadersAndDoors()
        ' The label of a zone, reader or door box reads the name of the record it holds.
        Dim zoneLabel As New MapZoneRect(New PointF(10, 10), New MapViewObjectData With {.RecordData = New ZoneData With {.name = "Lobby"}}, 4)
        Assert.Equal("Lobby", zoneLabel.Name())
        Assert.Equal("Reader 1", New MapPointNames(New PointF(5, 5), New ReaderData With {.name = "Reader 1"}).Name())
        Assert.Equal("Main door", New MapPointNames(New PointF(5, 5), New DoorData With {.name = "Main door"}).Name())
    End Sub

End Class

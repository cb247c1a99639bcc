' Holds a map image at its original and zoomed scales, converts points between the two pixel
' spaces, and paints overlays onto the picture box that shows the map. SetOriginalImage must run
' first because it caches the size that ZoomImage and every converter read. ZoomImage builds the
' zoomed bitmap at a percentage scale and records the factor; while that factor is zero, the
' converters pass points through unchanged. UpdateMap copies the current image, draws reference
' dots, zone boxes, named points and a test reader dot on the copy, then swaps it into the picture
' box and keeps the panel's scroll position in proportion. Zone boxes store their drawn bounds for
' hit testing, and MapUtils supplies collision nudging, font shrinking and rounded-corner paths.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Ralvaria.Controls
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports gTrackBar
Imports Newtonsoft.Json

''' <summary>
''' A plain latitude/longitude pair with no range checks.
''' </summary>
Public Structure GeoCoordinate
    Public Latitude As Double
    Public Longitude As Double

    Public Sub New(lat As Double, lon As Double)
        Latitude = lat
        Longitude = lon
    End Sub
End Structure

Public Class MapInformation

    ''' <summary>
    ''' Zone boxes drawn by UpdateMap, which orders them by iZOrder and writes each one's drawn
    ''' bounds back into its rectangle field.
    ''' </summary>
    Public lstMapZoneRect As New List(Of MapZoneRect)
    Public lstMapPointNames As New List(Of MapPointNames)
    ''' <summary>
    ''' Pixel size of the original image, cached by SetOriginalImage and used as the denominator or
    ''' numerator in every coordinate conversion.
    ''' </summary>
    Public iHeight As Integer = 0
    Public iWidth As Integer = 0
    ''' <summary>
    ''' Pixel size of the current zoomed image, refreshed whenever a zoomed image is set or rebuilt.
    ''' </summary>
    Public iZoomedHeight As Integer = 0
    Public iZoomedWidth As Integer = 0
    Public iOriginX As Integer = 0
    Public iOriginY As Integer = 0
    ''' <summary>
    ''' Last percentage passed to ZoomImage; zero means no zoom has been applied yet, and the
    ''' converters then treat zoomed and original coordinates as identical.
    ''' </summary>
    Public iCurrentZoomFactor As Integer = 0
    Public bAntiCollide As Boolean = True
    Public imgMapImageOriginal As Image = Nothing
    Public imgMapImageZoomed As Image = Nothing
    ''' <summary>
    ''' Loaded from the project resources when the object is created.
    ''' </summary>
    Public imgLocationIcon As Image = My.Resources.Device_Location
    Public bShowRefPointsOnMap As Boolean = False


    ''' <summary>
    ''' Assigning Nothing to a PointF gives (0,0), and UpdateMap skips drawing when the point equals
    ''' that value or either coordinate is -1.
    ''' </summary>
    Public testReaderPoint As PointF = Nothing

    Private mapRefPointsDictionary As New Dictionary(Of Integer, ReferencePoint)

    ''' <summary>
    ''' The setter replaces the whole dictionary reference, so later edits to the passed dictionary
    ''' show up here.
    ''' </summary>
    Property refPoints As Dictionary(Of Integer, ReferencePoint)
        Get
            Return mapRefPointsDictionary
        End Get
        Set(value As Dictionary(Of Integer, ReferencePoint))
            mapRefPointsDictionary = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when every reference point sits at (0,0), and also when the dictionary has no
    ''' entries at all; one point off the origin makes it False.
    ''' </summary>
    Public Function isReferencePointsEmpty() As Boolean

        For Each kvp In mapRefPointsDictionary
            If kvp.Value.point.X = 0 AndAlso kvp.Value.point.Y = 0 Then
                Continue For
            Else
                Return False
            End If
        Next

        Return True

    End Function


    ''' <summary>
    ''' Caches the image's dimensions alongside it; a Nothing argument throws on the Height read
    ''' before those dimensions change.
    ''' </summary>
    Public Sub SetOriginalImage(imgOriginal As Image)

        Me.imgMapImageOriginal = imgOriginal
        iHeight = imgOriginal.Height
        iWidth = imgOriginal.Width

    End Sub

    Public Function GetOriginalImage() As Image
        Return Me.imgMapImageOriginal
    End Function
    Public Function GetZoomedImage() As Image
        Return Me.imgMapImageZoomed
    End Function


    ''' <summary>
    ''' Replaces the reference only; the previous zoomed image is not disposed here, unlike in
    ''' SetImageZoom.
    ''' </summary>
    Public Sub SetZoomedImage(imgZoomed As Image)

        Me.imgMapImageZoomed = imgZoomed
        iZoomedWidth = imgZoomed.Width
        iZoomedHeight = imgZoomed.Height

    End Sub

    ''' <summary>
    ''' A zero factor is raised to 1, which SetImageZoom reads as 1 percent. The sizes are read back
    ''' from the field afterwards because SetImageZoom swaps that field by reference.
    ''' </summary>
    Public Sub ZoomImage(iZoomFactor As Integer)

        If iZoomFactor = 0 Then
            iZoomFactor = 1
        End If

        SetImageZoom(Me.imgMapImageZoomed, Me.imgMapImageOriginal, iZoomFactor)
        iZoomedWidth = imgMapImageZoomed.Width
        iZoomedHeight = imgMapImageZoomed.Height
        iCurrentZoomFactor = iZoomFactor

    End Sub

    ''' <summary>
    ''' When a zoom has been applied, each coordinate is divided by an original dimension and
    ''' multiplied by the matching zoomed dimension. The Double result is rounded when it is stored
    ''' in the Integer ByRef output.
    ''' </summary>
    Public Sub ConvertXYToZoomed(xLoc As Integer, yLoc As Integer, ByRef xZoomed As Integer, ByRef yZoomed As Integer)

        If iCurrentZoomFactor <> 0 Then
            xZoomed = xLoc / Me.iHeight * Me.iZoomedHeight
            yZoomed = yLoc / Me.iWidth * Me.iZoomedWidth
        Else
            xZoomed = xLoc
            yZoomed = yLoc
        End If

    End Sub

    ''' <summary>
    ''' Reverses the zoom scaling. For example, an original width of 1000 and a zoomed width of 2000
    ''' turn zoomed x = 500 into 500 / 2000 * 1000 = 250.
    ''' </summary>
    Public Sub ConvertZoomedToXY(xZoomed As Integer, yZoomed As Integer, ByRef xLoc As Integer, ByRef yLoc As Integer)

        If iCurrentZoomFactor <> 0 Then
            xLoc = xZoomed / Me.iZoomedWidth * Me.iWidth
            yLoc = yZoomed / Me.iZoomedHeight * Me.iHeight
        Else
            xLoc = xZoomed
            yLoc = yZoomed
        End If

    End Sub

    ''' <summary>
    ''' Scales a point in original pixels into the zoomed image's pixels and keeps the fractions,
    ''' since PointF holds Singles; every overlay position in UpdateMap goes through this.
    ''' </summary>
    Public Function ConvertPointToZoomed(p As PointF) As PointF
        Dim pZoomed As PointF
        If iCurrentZoomFactor <> 0 Then
            pZoomed.X = p.X / Me.iHeight * Me.iZoomedHeight
            pZoomed.Y = p.Y / Me.iWidth * Me.iZoomedWidth
        Else
            pZoomed.X = p.X
            pZoomed.Y = p.Y
        End If
        Return pZoomed
    End Function

    ''' <summary>
    ''' Multiplies before dividing, so the fraction is kept in single precision instead of being
    ''' rounded to an Integer.
    ''' </summary>
    Public Function ConvertZoomedToPoint(pZoomed As PointF) As PointF
        Dim p As PointF
        If iCurrentZoomFactor <> 0 Then
            p.X = pZoomed.X * Me.iHeight / Me.iZoomedHeight
            p.Y = pZoomed.Y * Me.iWidth / Me.iZoomedWidth
        Else
            p.X = pZoomed.X
            p.Y = pZoomed.Y
        End If
        Return p
    End Function

    ''' <summary>
    ''' Builds two parallel arrays from the dictionary in its enumeration order: map pixel points
    ''' and their geographic counterparts. They pass to modMapUtils together with the query, which
    ''' is packed as X = latitude and Y = longitude in single precision.
    ''' </summary>
    Public Function GetMapPointFromGPSLatLong(latitude As Double, longitude As Double) As PointF
        If Me.isReferencePointsEmpty() Then
            ' The reference-point check guards the conversion, which needs at least one point away
            ' from the origin.
            Throw New Exception("Reference Points are empty")
        End If
        Dim refPointsVB = New List(Of PointF)()
        Dim refPointsGeo = New List(Of PointF)()
        For Each key In Me.mapRefPointsDictionary.Keys
            refPointsVB.Add(Me.mapRefPointsDictionary(key).point)
            refPointsGeo.Add(Me.mapRefPointsDictionary(key).GetGeoPoint())
        Next
        Dim refPointsVBArray = refPointsVB.ToArray()
        Return modMapUtils.getMapPointFromGeoCoordinate(refPointsGeo.ToArray(), refPointsVBArray, New PointF(CType(latitude, Single), CType(longitude, Single)))
    End Function

    ''' <summary>
    ''' zoomLevel is a percentage, so 150 turns an 800x600 source into a 1200x900 premultiplied-ARGB
    ''' bitmap. A zero level leaves imageToSet untouched.
    ''' </summary>
    Public Sub SetImageZoom(ByRef imageToSet As Image, srcImage As Image, zoomLevel As Integer)

        Dim zoomFactor As Double = zoomLevel / 100

        If zoomLevel <> 0 Then
            Dim newBMP As Bitmap = Nothing

            Try
                newBMP = New Bitmap(CInt(zoomFactor * srcImage.Width), CInt(zoomFactor * srcImage.Height), System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
            Catch ex As Exception
                ' If the bitmap cannot be allocated, for example when it is too large, the
                ' previous zoomed image is kept and the method returns quietly.
                Return
            End Try

            ' The old target is disposed only when it is not the source itself, so the original
            ' image survives when both references point to the same object.
            If imageToSet IsNot Nothing AndAlso imageToSet IsNot srcImage Then imageToSet.Dispose()
            imageToSet = newBMP
            Dim newGFX As Graphics = Graphics.FromImage(newBMP)
            newGFX.SmoothingMode = SmoothingMode.HighQuality
            Dim destRect As New Rectangle(0, 0, newBMP.Width, newBMP.Height)
            newGFX.DrawImage(srcImage, destRect, 0, 0, srcImage.Width, srcImage.Height, GraphicsUnit.Pixel)
            newGFX.Dispose()

        End If

    End Sub


    ''' <summary>
    ''' Scans the zone boxes in list order and returns the first whose last drawn rectangle contains
    ''' the location, or Nothing. The rectangles are in zoomed pixels, as UpdateMap stored them.
    ''' </summary>
    Public Function HitDetectZoneRects(location As Point) As MapZoneRect


        ConvertZoomedToPoint((location))

        For Each mzr As MapZoneRect In lstMapZoneRect
            If mzr.rectangle.Contains(location) Then
                Return mzr
            End If
        Next

        Return Nothing

    End Function


    ''' <summary>
    ''' Picks the largest zoom at which the whole map fits the panel, using 99 rather than 100 as
    ''' the base percentage. For example, a 800x500 panel and a 1000x400 map give x = Fix(0.8 * 99)
    ''' = 79 and y = Fix(1.25 * 99) = 123, so the smaller value, 79, is used.
    ''' </summary>
    Public Sub MaximizeMapInPanel(ByRef TrackBarZoom As gTrackBar.gTrackBar, ByRef picMap As PictureBox, ByRef pnlMap As CustomPanel)
        Try

            Dim iZoom As Integer
            Dim x_zoom As Integer
            Dim y_zoom As Integer

            iZoom = 99

            x_zoom = CInt(Fix((pnlMap.Width / Me.iWidth) * iZoom))
            y_zoom = CInt(Fix((pnlMap.Height / Me.iHeight) * iZoom))

            If x_zoom < y_zoom Then  'If X covers more than y
                iZoom = x_zoom
            Else
                iZoom = y_zoom  'If Y covers more 
            End If

            ' The track bar is set first, and its value, which the control may clamp, then drives
            ' both the zoom and the redraw.
            TrackBarZoom.Value = iZoom
            ZoomImage(TrackBarZoom.Value)
            UpdateMap(pnlMap, picMap, TrackBarZoom.Value)

        Catch ex As Exception
#If DEBUG Then
            ' Errors are swallowed; they are shown only in debug builds.
            MsgBox(ex.Message)
#End If
        End Try
    End Sub

    ''' <summary>
    ''' Draws onto a fresh copy of the zoomed or original image, so overlays never land on the
    ''' cached images. At zoom 100 the original image is used; otherwise the zoomed one is used, and
    ''' the method returns early when no zoomed image exists yet.
    ''' </summary>
    Public Sub UpdateMap(ByRef thisPanel As CustomPanel, ByRef thisMap As PictureBox, iZoom As Integer)

        Dim bMap As Bitmap = Nothing
        Dim zoomedBitmap As Image = Nothing
        Dim oldImage As Image = Nothing

        Dim scrollXValue As Integer
        Dim scrollYValue As Integer
        Dim scrollXMax As Integer
        Dim scrollYMax As Integer

        Dim dotHalf As Integer
        Dim dotDiameter As Integer

        Try

            ' The picture box's previous image is kept so the Finally block can dispose it once it
            ' has been replaced.
            oldImage = thisMap.Image

            If iZoom <> 100 Then
                If Not Me.GetZoomedImage Is Nothing Then
                    bMap = New Bitmap(Me.GetZoomedImage())
                Else
                    ' Returning here still runs Finally, but the picture box still holds oldImage,
                    ' so nothing is disposed.
                    Return
                End If
            Else
                bMap = New Bitmap(Me.GetOriginalImage())
            End If
            If bMap Is Nothing Then Throw New Exception("Invalid Map Image")

            'Save current scroll
            scrollXValue = thisPanel.HorizontalScroll.Value
            ' The scroll values and maxima are captured before the image changes, so they can be
            ' rescaled to the new scroll range after redrawing.
            scrollYValue = thisPanel.VerticalScroll.Value
            scrollXMax = thisPanel.HorizontalScroll.Maximum
            scrollYMax = thisPanel.VerticalScroll.Maximum

            thisMap.Image = bMap


            Using g As Graphics = Graphics.FromImage(bMap)
                g.SmoothingMode = SmoothingMode.AntiAlias

                ' The value 20 / 2 is stored in an Integer, giving 10, which the point-name labels
                ' below also use as their offset.
                dotDiameter = 20
                dotHalf = dotDiameter / 2

                Dim Width As Integer = bMap.Width
                Dim Height As Integer = bMap.Height

                If bShowRefPointsOnMap Then


                    For Each rpKeyValue As KeyValuePair(Of Integer, ReferencePoint) In Me.refPoints
                        Dim newPoint As New PointF

                        ' Only keys below 3 other than -1 are drawn, and the key also indexes the
                        ' color table in modMapUtils. The ContainsKey test always holds for a key
                        ' taken from this same enumeration.
                        If rpKeyValue.Key <> -1 AndAlso
                            (rpKeyValue.Key < 3 AndAlso
                            Me.refPoints.ContainsKey(rpKeyValue.Key)) Then

                            Dim rp As PointF = Me.refPoints.Item(rpKeyValue.Key).point

                            If rp.X <> -1 AndAlso
                                      rp.Y <> -1 Then

                                newPoint = ConvertPointToZoomed(rp)

                                ' A dot whose zoomed X or Y is exactly 0 is treated as unset and
                                ' skipped.
                                If newPoint.X <> 0 AndAlso
                                   newPoint.Y <> 0 Then
                                    'Draw
                                    Using refBrush As New SolidBrush(modMapUtils.m_mapRefPointColors(rpKeyValue.Key))
                                        g.FillEllipse(refBrush, newPoint.X - dotHalf, newPoint.Y - dotHalf, dotDiameter, dotDiameter)
                                    End Using

                                End If

                            End If


                        End If
                    Next
                End If 'bShowRefPointsOnMap


                ' Holds the rectangles already placed in this pass; each new box is checked for
                ' collisions against only the ones drawn before it.
                Dim existingRectangles As New List(Of RectangleF) ' To store existing rectangle positions
                Dim existingMapZoneRects As New List(Of MapZoneRect)
                Dim existingPointNames As New List(Of MapPointNames)

                'Map Zone Rects
                For Each mpr As MapZoneRect In lstMapZoneRect.OrderBy(Function(mzr) mzr.iZOrder)

                    ' Zone boxes are placed with their top-left corner at the zoomed point and are
                    ' sorted by ascending iZOrder, so higher values paint on top.
                    Dim newPointMapZoneRect As PointF = ConvertPointToZoomed(mpr.point)

                    'Draw MapZone Rects only if point is inmap picture bound
                    If modMapUtils.IsPointInPictureBox(newPointMapZoneRect, thisMap) Then

                        ' The box is never smaller than its minimum size; the defaults give 100x60
                        ' because 100 is larger than 60 and 60 is larger than 30.
                        Dim iW As Integer = Math.Max(mpr.iMinWidth, mpr.iWidth)
                        Dim iH As Integer = Math.Max(mpr.iMinHeight, mpr.iHeight)

                        ' The drawn bounds are written back to the zone object, which is what
                        ' HitDetectZoneRects tests later.
                        mpr.rectangle = New RectangleF((newPointMapZoneRect.X), (newPointMapZoneRect.Y), (iW), (iH))

                        If Me.bAntiCollide Then
                            mpr.rectangle = MapUtils.AdjustRectanglePosition(mpr.rectangle, existingRectangles, thisMap)
                        End If

                        'Name
                        Dim rectName As New RectangleF(mpr.rectangle.X, mpr.rectangle.Y, iW, (iH / 2))
                        Dim brushBg As New SolidBrush(mpr.nameBgColor)
                        g.FillRectangle(brushBg, rectName)
                        brushBg.Dispose()


                        Dim strFormat As New StringFormat()
                        strFormat.LineAlignment = StringAlignment.Center
                        strFormat.Alignment = mpr.nameTextAllignment

                        Dim textBrush As New SolidBrush(mpr.nameTextColor)
                        Dim rectTextArea As New RectangleF(rectName.X + 5, rectName.Y, rectName.Width - 10, rectName.Height)
                        ' The font is shrunk in half-point steps until the name fits the text
                        ' area, but never below 8 points. A shrunken copy is disposed after
                        ' drawing, while the zone's own font is kept.
                        Dim fontAdjusted = MapUtils.GetAdjustedFont(g, mpr.Name(), mpr.nameFont, rectTextArea.Size, 8)
                        g.DrawString(mpr.Name(), fontAdjusted, textBrush, rectTextArea, strFormat)
                        textBrush.Dispose()
                        If fontAdjusted IsNot mpr.nameFont Then fontAdjusted.Dispose()

                        'Count
                        Dim rectCount As New RectangleF(mpr.rectangle.X, mpr.rectangle.Y + (iH / 2), iW, (iH / 2))

#Region "Rounded Rectangle"
                        Dim roundedRect As GraphicsPath = MapUtils.GetRoundedRectangle(rectCount)
                        Dim brushCount As New SolidBrush(mpr.countBgColor)
                        g.FillPath(brushCount, roundedRect)
                        brushCount.Dispose()
                        roundedRect.Dispose()
#End Region

                        Dim countTextBrush As New SolidBrush(mpr.countTextColor)
                        strFormat.Alignment = mpr.countTextAllignment
                        Dim rectTextAreaCount As New RectangleF(rectCount.X + 5, rectCount.Y, rectCount.Width - 10, rectCount.Height)
                        g.DrawString(mpr.count.ToString(), mpr.countFont, countTextBrush, rectTextAreaCount, strFormat)
                        countTextBrush.Dispose()
                        strFormat.Dispose()

                        ' Add the new rectangle position to the list of existing positions
                        existingRectangles.Add(mpr.rectangle)
                        existingMapZoneRects.Add(mpr)

                    End If


                Next 'mapZoneRect

                'PointNames
                For Each pn As MapPointNames In lstMapPointNames


                    ' Point-name dots are centered on the zoomed point with the point's own
                    ' diameter. The label is drawn dotHalf (10) pixels to the right of and above
                    ' the point, and the label is drawn even when the dot is skipped.
                    Dim newPointPointName As PointF = ConvertPointToZoomed(pn.point)

                    If modMapUtils.IsPointInPictureBox(newPointPointName, thisMap) Then

                        Dim dotHalfPointName As Integer = pn.diameter / 2

                        If newPointPointName.X <> 0 AndAlso
                           newPointPointName.Y <> 0 Then
                            'Draw
                            Using pnBrush As New SolidBrush(pn.nameBgColor)
                                g.FillEllipse(pnBrush, newPointPointName.X - dotHalfPointName, newPointPointName.Y - dotHalfPointName, pn.diameter, pn.diameter)
                            End Using

                        End If

                        Dim strFormat As New StringFormat()
                        strFormat.LineAlignment = StringAlignment.Near
                        strFormat.Alignment = pn.nameTextAllignment

                        Dim textBrush As New SolidBrush(pn.nameTextColor)
                        Dim fontAdjusted As Font = pn.nameFont
                        g.DrawString(pn.Name(), fontAdjusted, textBrush, newPointPointName.X + dotHalf, newPointPointName.Y - dotHalf)
                        textBrush.Dispose()
                        strFormat.Dispose()

                        existingPointNames.Add(pn)

                    End If

                Next 'pn

                ' The value 25 / 2 = 12.5 is stored in an Integer, and VB rounds half to even, so
                ' dotHalf becomes 12.
                dotDiameter = 25
                dotHalf = dotDiameter / 2

                ' Comparing against Nothing compares against PointF (0,0), so the test dot appears
                ' only when it has been set to something other than the origin and -1.
                If (testReaderPoint <> Nothing AndAlso testReaderPoint.X <> -1 AndAlso testReaderPoint.Y <> -1) Then

                    Dim newPoint As PointF = ConvertPointToZoomed(testReaderPoint)

                    If newPoint.X <> 0 AndAlso
                       newPoint.Y <> 0 Then
                        'Draw
                        Using orangeBrush As New SolidBrush(Color.Orange)
                            g.FillEllipse(orangeBrush, newPoint.X - dotHalf, newPoint.Y - dotHalf, dotDiameter, dotDiameter)
                        End Using

                    End If

                End If

            End Using

            ' The image is assigned again after drawing so the picture box picks up the finished
            ' bitmap and can resize itself.
            thisMap.Image = bMap

            'Compensation of any change in max after drawing
            If thisPanel.HorizontalScroll.Maximum <> scrollXMax AndAlso scrollXMax <> 0 Then
                ' Keeps the view at the same relative spot. For example, a value of 200 with an
                ' old maximum of 1000 becomes 200 * 1500 / 1000 = 300 when the maximum grows to
                ' 1500. An old maximum of 0 skips the scaling and avoids dividing by zero.
                scrollXValue = scrollXValue * (thisPanel.HorizontalScroll.Maximum / scrollXMax)
            End If
            thisPanel.HorizontalScroll.Value = scrollXValue

            If thisPanel.VerticalScroll.Maximum <> scrollYMax AndAlso scrollYMax <> 0 Then
                scrollYValue = scrollYValue * (thisPanel.VerticalScroll.Maximum / scrollYMax)
            End If
            thisPanel.VerticalScroll.Value = scrollYValue

            thisPanel.Invalidate()

        Catch ex As Exception

            Dim sDebug As String = ex.Message & Chr(13)
            sDebug = sDebug & String.Format("Parmeter Values(__,___,___)")

#If DEBUG Then
            MsgBox(sDebug)
#End If

        Finally

            If zoomedBitmap IsNot Nothing Then zoomedBitmap.Dispose()
            ' The old image is freed only when the picture box now shows a different one, so an
            ' early return or an exception before the swap leaves it alone.
            If oldImage IsNot Nothing AndAlso oldImage IsNot thisMap.Image Then oldImage.Dispose()

        End Try

    End Sub

End Class

''' <summary>
''' A labelled box on the map with a name strip over a count box; its position is in original-image
''' pixels, and its rectangle holds the last drawn bounds in zoomed pixels.
''' </summary>
Public Class MapZoneRect

    Public data As MapViewObjectData
    Public point As PointF
    Public count As Integer = 0

    Public nameBgColor As Color
    Public countBgColor As Color
    Public nameTextColor As Color
    Public countTextColor As Color
    Public nameFont As Font
    Public countFont As Font

    Public iMinWidth As Integer
    Public iMinHeight As Integer
    Public iWidth As Integer
    Public iHeight As Integer

    Public iZOrder As Integer = 0
    Public rectangle As RectangleF
    Public nameTextAllignment As StringAlignment
    Public countTextAllignment As StringAlignment

    Function Name() As String
        ' The name comes from RecordData's ToString, with a fixed placeholder when the data or its
        ' record is missing.
        Return If(Me.data IsNot Nothing AndAlso Me.data.RecordData IsNot Nothing, Me.data.RecordData.ToString(), "Empty Name")
    End Function

    Public Sub New(point As PointF, dataObj As BaseData, count As Integer)
        Me.point = point
        Me.data = dataObj
        Me.count = count
        ' Each instance creates two Font objects of its own.
        Me.nameFont = New Font("Arial", 13, FontStyle.Bold)
        Me.countFont = New Font("Arial", 13, FontStyle.Bold)
        Me.nameBgColor = Color.Red
        Me.countBgColor = Color.SteelBlue
        Me.nameTextColor = Color.White
        Me.countTextColor = Color.White
        Me.iWidth = 100
        Me.iHeight = 60
        Me.iMinWidth = 60
        Me.iMinHeight = 30
        Me.nameTextAllignment = StringAlignment.Center
        Me.countTextAllignment = StringAlignment.Center
    End Sub

End Class

''' <summary>
''' A named dot on the map; its position is in original-image pixels, and diameter sets the dot's
''' size in zoomed pixels.
''' </summary>
Public Class MapPointNames
    Public data As BaseData
    Public point As PointF
    Public diameter As Integer = 25
    Public nameBgColor As Color
    Public nameTextColor As Color
    Public nameFont As Font

    Public nameTextAllignment As StringAlignment
    Public countTextAllignment As StringAlignment

    Function Name() As String
        Return If(data IsNot Nothing, data.ToString(), "Empty Name")
    End Function

    Public Sub New(point As PointF, dataObj As BaseData)
        Me.point = point
        Me.data = dataObj
        Me.nameFont = New Font("Arial", 13, FontStyle.Bold)
        Me.nameBgColor = Color.Red
        Me.nameTextColor = Color.White
        Me.nameTextAllignment = StringAlignment.Center
        Me.countTextAllignment = StringAlignment.Center
    End Sub

End Class

Public Class MapUtils

    ''' <summary>
    ''' Tries a single move when the box overlaps an earlier one. It first moves the box down by its
    ''' height plus 5; if that still collides or passes the picture box's bottom, it moves right by
    ''' its width plus 5 instead. If that passes the right edge, the box wraps to x = 0 one row
    ''' down, or to y = 0 when that row would pass the bottom. The final position is not checked for
    ''' overlap again.
    ''' </summary>
    Public Shared Function AdjustRectanglePosition(rect As RectangleF, existingRectangles As List(Of RectangleF), pb As PictureBox) As RectangleF
        Dim newRect As RectangleF = rect
        Dim maxPadding As Single = 5
        Dim maxWeight As Single = rect.Width + maxPadding
        Dim maxHeight As Single = rect.Height + maxPadding

        ' Check if the rectangle overlaps with any existing rectangle and adjust its position if needed
        If existingRectangles.Any(Function(r) r.IntersectsWith(newRect)) Then

            ' For example, a 100x60 box at (50,40) first moves to (50,105).
            newRect.Y += maxHeight

            If existingRectangles.Any(Function(r) r.IntersectsWith(newRect)) OrElse newRect.Bottom > pb.Height Then


                newRect.Y = rect.Y

                ' Y is restored first, so the same box would instead move to (155,40).
                newRect.X += maxWeight

                If newRect.Right > pb.Width Then
                    newRect.X = 0
                    newRect.Y += maxHeight

                    If newRect.Bottom > pb.Height Then
                        newRect.Y = 0
                        maxHeight = maxHeight + rect.Height + maxPadding

                    End If
                End If

            End If


        End If

        Return newRect

    End Function

    ''' <summary>
    ''' Measures the text and rebuilds the font 0.5 points smaller until it fits both dimensions of
    ''' the area or its size is no longer above minFontSize. A 13-point font therefore takes at most
    ''' 10 steps to reach 8 points.
    ''' </summary>
    Public Shared Function GetAdjustedFont(g As Graphics, text As String, font As Font, layoutArea As SizeF, Optional minFontSize As Single = 8) As Font

        Dim testFont As Font = font
        Dim textSize As SizeF = g.MeasureString(text, testFont)
        While (textSize.Width > layoutArea.Width OrElse textSize.Height > layoutArea.Height) AndAlso testFont.Size > minFontSize
            Dim newFontSize As Single = testFont.Size - 0.5F
            Dim nextFont As New Font(testFont.FontFamily, newFontSize, testFont.Style)
            ' Intermediate fonts are disposed while the caller's font never is, so the caller owns
            ' the returned font only when it differs from the font passed in.
            If testFont IsNot font Then testFont.Dispose()
            testFont = nextFont
            textSize = g.MeasureString(text, testFont)
        End While

        Return testFont

    End Function
    ' Function to create GraphicsPath for rounded rectangle
    Public Shared Function GetRoundedRectangle(rectangle As RectangleF) As GraphicsPath

        Dim path As New GraphicsPath()
        Dim cornerRadius As Single = 10 ' Adjust corner radius as needed
        ' The arc box is 10x10, so each corner is drawn with a radius of 5.
        Dim arcRectangle As New RectangleF(rectangle.Location, New SizeF(cornerRadius, cornerRadius))

        ' Top left corner
        path.AddArc(arcRectangle, 180, 90)

        ' Top right corner
        arcRectangle.X = rectangle.Right - cornerRadius
        path.AddArc(arcRectangle, 270, 90)

        ' Bottom right corner
        arcRectangle.Y = rectangle.Bottom - cornerRadius
        path.AddArc(arcRectangle, 0, 90)

        ' Bottom left corner
        arcRectangle.X = rectangle.Left
        path.AddArc(arcRectangle, 90, 90)

        path.CloseFigure()
        Return path
    End Function


End Class

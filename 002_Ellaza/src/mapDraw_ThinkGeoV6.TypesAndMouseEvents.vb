' Turns mouse actions on the map into latitude/longitude and acts on them according to mode flags
' held by the class. A click can append its position to a text file, place or erase a custom text
' annotation, or fix a point of a multi-segment distance/bearing measurement. Mouse movement
' updates the position labels and, while measuring, previews the segment from the last fixed point
' to the cursor. Down and move share the CoordinatesMeasurePoints array, its
' CoordinatesMeasurementLines index and the running totals TotLenN/TotLenS. Mouse up enforces the
' boundary extent and announces an extent change.
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition
Imports ThinkGeo.MapSuite.Shapes

Imports System.IO
Imports System.Windows.Forms

Imports ThinkGeo.MapSuite.WindowsForm
Imports Syncfusion.Windows.Forms.Tools

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper, IDisposable


#Region "Constants"

    'Constants
    Enum Max_Coordinates
        North = 70
        South = -60
        East = 0
        West = -355
    End Enum

    Enum AlternateTrack
        DirectHit
        Left
        Right
        Normal
    End Enum

    Enum LayerType
        Rain
        ArchivedRain
        Tides
        ArchivedTides
        Floods
        ArchivedFloods
        WindProbs
        ArchivedWindProbs
        RiverGages
        ArchivedRiverGages
    End Enum

#End Region

#Region "Fields"

    ''' <summary>
    ''' Handler signatures for events raised to listeners; Map_MouseUp raises MapExtentChanged with
    ''' no arguments, matching the parameterless shape of MapExtentChangedEventHandler.
    ''' </summary>
    Public Delegate Sub DisplayAdvisoryEventHandler(ByVal advisory As Advisory)
    Public Delegate Sub DisplayForecastHourEventHandler(ByVal theHour As Integer)
    Public Delegate Sub MapExtentChangedEventHandler()
    Public Delegate Sub MapLocationClickedEventHandler(ByVal whereClicked As LatLonPoint)
    Public Delegate Sub RefreshMapEventHandler()

    ' state control variables


#End Region

#Region "Properties"


#End Region

#Region "Map and Map Events"

    ''' <summary>
    ''' Converts the click to degrees, then runs each active mode in turn: click recording,
    ''' annotation placement, annotation erasure and measurement. When recording succeeds, the
    ''' method returns before the other modes see the click.
    ''' </summary>
    Private Sub Map_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim ClickFile As String = ""
        Dim erasenum As Short
        Dim erasedist As Single
        Dim erasedistLon As Single
        Dim erasedistLat As Single
        Dim ThisLat, ThisLon As Single
        Dim iCountHeight As Integer
        Dim DegreesPerPixelLat As Single
        Dim iCountWidth As Integer
        Dim DegreesPerPixelLon As Single
        Dim FirstPoint As Short
        Dim FirstLat As Single
        Dim FirstLon As Single
        Dim SecondLat As Single
        Dim SecondLon As Single
        Dim ClickLine As String = ""

        _mouseClickLocation = e

        iCountHeight = Map.Height
        ' Degrees per pixel. For example, a 40-degree span over an 800-pixel map gives 0.05
        ' degrees per pixel.
        DegreesPerPixelLat = LatitudeHeight / iCountHeight

        iCountWidth = Map.Width
        DegreesPerPixelLon = LongitudeWidth / iCountWidth

        ' Latitude is counted down from the top edge and longitude rightward from the left edge.
        ' With a top edge of 40 and 0.05 degrees per pixel, a click at y=200 gives 40 - 10 = 30.
        LastClickedMapPosition.Lat = CSng(Map.CurrentExtent.UpperLeftPoint.Y - (e.Location.Y * DegreesPerPixelLat))
        LastClickedMapPosition.Lon = CSng(Map.CurrentExtent.LowerLeftPoint.X + (e.Location.X * DegreesPerPixelLon))
        ' These fractions are measured from the top-left pixel, unlike the annotation percentages
        ' below, which are measured from the lower-left corner.
        LastClickedMapPosition.PctLat = CSng(e.Location.Y / iCountHeight)  'used for the custom text pct placement
        LastClickedMapPosition.PctLon = CSng(e.Location.X / iCountWidth)  'used for the custom text pct placement

        If RecordingClicksToLatLonFile Then
            Try
                'create a lat-lon file to be used with the canned track capability
                ClickFile = Folders.HurrevacAppDataDirectory & "\latslons.txt"
                ' File number 4 is opened for append, so each click adds one "lat,lon" line. If
                ' writing throws, the exception is caught and the click falls through to the other
                ' modes.
                FileOpen(4, ClickFile, OpenMode.Append)
                ClickLine = Format(LastClickedMapPosition.Lat, "##.##")
                ClickLine = ClickLine & "," + Format(LastClickedMapPosition.Lon, "###.##")
                PrintLine(4, ClickLine)
                FileClose()
                Exit Sub
            Catch ex As Exception

            End Try
        End If

        If SettingAnnotationLocation Then
            CustomAnnotation(ThisAnnotationNumber).TextLocation.Lat = LastClickedMapPosition.Lat
            CustomAnnotation(ThisAnnotationNumber).TextLocation.Lon = LastClickedMapPosition.Lon
            ' The fractions are taken from the lower-left corner. With the extent bottom at 10, a
            ' height of 40 and a click at latitude 30, PctLat is 0.5.
            CustomAnnotation(ThisAnnotationNumber).TextLocation.PctLat = CSng(Math.Abs(LastClickedMapPosition.Lat - Map.CurrentExtent.LowerLeftPoint.Y) / LatitudeHeight)
            CustomAnnotation(ThisAnnotationNumber).TextLocation.PctLon = CSng(Math.Abs(LastClickedMapPosition.Lon - Map.CurrentExtent.LowerLeftPoint.X) / LongitudeWidth)
            DoTextAnnotations()
            ' The flag is cleared so that one click places exactly one annotation.
            SettingAnnotationLocation = False
        End If

        If ErasingAnnotationLocation Then
            erasedist = 10000
            ' Only slots 1 to 10 are searched, and slots with empty text are skipped. Nearness is
            ' the sum of the latitude and longitude gaps in degrees. If every slot is empty,
            ' nothing is cleared.
            For erasenum = 1 To 10
                erasedistLat = 10000
                erasedistLon = 10000
                ' Screen-anchored annotations are converted back to degrees through the current
                ' extent, so the comparison uses where the text sits now.
                If Not CustomAnnotation(erasenum).TextAtLatLon Then 'convert to lat_lon using either ATl/Lon or percentages of screen (preferred)
                    ThisLat = LatitudeHeight * CustomAnnotation(erasenum).TextLocation.PctLat + Map.CurrentExtent.LowerLeftPoint.Y
                    ThisLon = LongitudeWidth * CustomAnnotation(erasenum).TextLocation.PctLon + Map.CurrentExtent.LowerLeftPoint.X
                Else
                    ThisLat = CustomAnnotation(erasenum).TextLocation.Lat
                    ThisLon = CustomAnnotation(erasenum).TextLocation.Lon
                End If
                erasedistLat = Math.Abs(LastClickedMapPosition.Lat - ThisLat)
                erasedistLon = Math.Abs(LastClickedMapPosition.Lon - ThisLon)
                If erasedistLat + erasedistLon < erasedist And Not (CustomAnnotation(erasenum).Text = "") Then
                    erasedist = erasedistLat + erasedistLon
                    FirstPoint = erasenum
                End If
            Next erasenum
            ' The nearest text is cleared and annotations are redrawn only when that text was
            ' within 10 combined degrees, but the map is always refreshed.
            If erasedist < 10 Then
                ' FirstPoint is set only when a non-empty slot beats the starting distance of
                ' 10000, so passing the under-10 test means it names a real slot.
                CustomAnnotation(FirstPoint).Text = ""
                DoTextAnnotations()
            End If
            ErasingAnnotationLocation = False
            Map.Refresh()
        End If

        If SettingCoordinatesMeasurement Then

            ' This flag turns on the rubber-band preview in Map_MouseMove.
            CoordinatesMeasurementLineOn = True
            'increment lines on: add one
            CoordinatesMeasurementLines = CoordinatesMeasurementLines + 1
            ' After 30 lines, earlier points shift down one slot so each further click lands in
            ' slot 30.
            If CoordinatesMeasurementLines > 30 Then
                Dim shiftnum As Integer
                For shiftnum = 0 To 29
                    CoordinatesMeasurePoints(shiftnum).Lat = CoordinatesMeasurePoints(shiftnum + 1).Lat
                    CoordinatesMeasurePoints(shiftnum).Lon = CoordinatesMeasurePoints(shiftnum + 1).Lon
                Next shiftnum
                CoordinatesMeasurementLines = 30 ' bound to a max of 30 lines
            End If
            'store the basic coordinates for dist, bearing computations.
            CoordinatesMeasurePoints(CoordinatesMeasurementLines).Lat = LastClickedMapPosition.Lat
            CoordinatesMeasurePoints(CoordinatesMeasurementLines).Lon = LastClickedMapPosition.Lon

            ' On the first click, slot 0 also gets the point, so the next mouse move measures from
            ' it.
            If CoordinatesMeasurementLines = 1 Then  ' set previous from to this point
                CoordinatesMeasurePoints(CoordinatesMeasurementLines - 1).Lat = LastClickedMapPosition.Lat
                CoordinatesMeasurePoints(CoordinatesMeasurementLines - 1).Lon = LastClickedMapPosition.Lon
            End If

            ' Map_MouseMove keeps overwriting the current slot with the cursor, so slot n-1 holds
            ' roughly this click and slot n-2 holds the previous fixed point. For example, click A
            ' fills slots 0 and 1 with A, and moving to B rewrites slot 1 with B. Clicking at B
            ' then sets the count to 2 and stores B in slot 2, and segment 0→1 (A→B) is added to
            ' the totals.
            If CoordinatesMeasurementLines > 1 Then  ' get previous segment points to measure from
                FirstLat = CoordinatesMeasurePoints(CoordinatesMeasurementLines - 2).Lat
                FirstLon = CoordinatesMeasurePoints(CoordinatesMeasurementLines - 2).Lon
                SecondLat = CoordinatesMeasurePoints(CoordinatesMeasurementLines - 1).Lat
                SecondLon = CoordinatesMeasurePoints(CoordinatesMeasurementLines - 1).Lon
            End If

            'save previous dialog box values
            PreviousSegNauticalText = MeasurementForm.SegNauticalText.Text
            PreviousSegStatuteText = MeasurementForm.SegStatuteText.Text
            PreviousTotNauticalText = MeasurementForm.TotNauticalText.Text
            PreviousTotStatuteText = MeasurementForm.TotStatuteText.Text
            PreviousBearingToText = MeasurementForm.BearingToText.Text
            ComputeDistance(FirstLon, FirstLat, SecondLon, SecondLat, DistN, DistS)
            ' These running totals hold the fixed segments only; Map_MouseMove adds the live
            ' segment for display without changing them.
            TotLenN = DistN + TotLenN
            TotLenS = DistS + TotLenS
            DoCoordinatesMeasurement()
        End If

        ' SelectedLocation receives the pixel coordinates of the click, not the converted degrees.
        SelectedLocation.Lon = MouseClickLocation.X
        SelectedLocation.Lat = MouseClickLocation.Y

    End Sub

    ''' <summary>
    ''' Unlike Map_MouseDown, this handler converts the cursor with ExtentHelper.ToWorldCoordinate
    ''' instead of manual scaling. It then refreshes the labels and, when measuring, the live
    ''' segment.
    ''' </summary>
    Private Sub Map_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim n As Integer
        Dim orient As Integer
        Dim strOrient As String = ""
        Dim minLat, minLong, nLat, nLong As Single
        Dim height, width As Integer

        NewFilesBlinkerOn = False

        ' These Static values persist across calls. positionChanged is true only after a move of
        ' more than 5 pixels on either axis from the last recorded point, and both axes are then
        ' re-recorded together.
        Static previousY As Integer
        Static previousX As Integer
        Dim positionChanged As Boolean

        If Math.Abs(previousY - e.Location.Y) > 5 Then
            positionChanged = True
            previousY = e.Location.Y
            previousX = e.Location.X
        End If
        If Math.Abs(previousX - e.Location.X) > 5 Then
            positionChanged = True
            previousY = e.Location.Y
            previousX = e.Location.X
        End If

        height = Map.Height
        minLat = LatitudeHeight / height
        width = Map.Width
        minLong = LongitudeWidth / width

        Dim ysp As ScreenPointF = New ScreenPointF(e.X, e.Y)
        Dim thePoint As PointShape = ExtentHelper.ToWorldCoordinate(Map.CurrentExtent, ysp, CSng(Map.Width), CSng(Map.Height))
        nLat = CSng(thePoint.Y)
        nLong = CSng(thePoint.X)

        _lastMovedPosition = New LatLonPoint(nLat, nLong)
        ' Positive latitudes show N; zero or negative ones show S with the sign dropped, so -12.3
        ' shows "12.3S".
        _locationLabelLat.Text = "Lat: " & IIf(nLat > 0, Math.Round(nLat, 2) & "N", -Math.Round(nLat, 2) & "S")
        ' Longitudes above -180 show as W with the sign flipped, so -80.5 gives "80.5W". Values at
        ' or below -180 are shifted by 360 and shown as E, so -200 gives "160E".
        _locationLabelLon.Text = "Lon: " & IIf(nLong > -180, -Math.Round(nLong, 2) & "W", Math.Round(360 + nLong, 2) & "E")

        If SettingCoordinatesMeasurement Then
            MeasurementForm.LatToText.Text = Format(nLat, "##.##")
            MeasurementForm.LonToText.Text = Format(nLong, "###.##")

            ' The cursor is written into the current slot and redrawn only after a move of more
            ' than 5 pixels, which limits redraws.
            If CoordinatesMeasurementLineOn And positionChanged Then
                CoordinatesMeasurePoints(CoordinatesMeasurementLines).Lat = nLat
                CoordinatesMeasurePoints(CoordinatesMeasurementLines).Lon = nLong
                DoCoordinatesMeasurement()
            End If

            ' The live segment runs from the last fixed point in slot n-1 to the cursor. The
            ' totals shown are the stored totals plus that segment, held in Integers, so they are
            ' rounded to whole miles.
            If CoordinatesMeasurementLineOn Then
                Dim firstLat, firstLon, secondLat, secondLon As Single
                firstLat = CoordinatesMeasurePoints(CoordinatesMeasurementLines - 1).Lat  'point to the segment's start point
                firstLon = CoordinatesMeasurePoints(CoordinatesMeasurementLines - 1).Lon
                ComputeDistance(firstLon, firstLat, nLong, nLat, DistN, DistS)
                Dim tempTotalLenNm, tempTotalLenSm As Integer
                tempTotalLenNm = DistN + TotLenN
                tempTotalLenSm = DistS + TotLenS
                MeasurementForm.SegNauticalText.Text = Format(DistN, "#####")
                MeasurementForm.SegStatuteText.Text = Format(DistS, "#####")
                MeasurementForm.TotNauticalText.Text = Format(tempTotalLenNm, "#####")
                MeasurementForm.TotStatuteText.Text = Format(tempTotalLenSm, "#####")
                ' Longitudes are passed as absolute values, so west-negative degrees reach
                ' ComputeAzimuth as positive numbers.
                ComputeAzimuth(firstLat, Math.Abs(firstLon), nLat, Math.Abs(nLong), orient, strOrient)
                MeasurementForm.BearingToText.Text = Str(orient) & " deg. (" & strOrient & ")"
            End If
        End If


    End Sub

    ''' <summary>
    ''' If a drag set MapBoundaryLimitReached, the extent snaps back to LimitedBoundaryExtent and
    ''' the flag is cleared. MapExtentChanged is raised on every mouse up either way.
    ''' </summary>
    Private Sub Map_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If MapBoundaryLimitReached Then
            Map.CurrentExtent = LimitedBoundaryExtent
            MapBoundaryLimitReached = False
        End If
        RaiseEvent MapExtentChanged()
    End Sub

#End Region

#Region "Picture Box Events"



#End Region

End Class

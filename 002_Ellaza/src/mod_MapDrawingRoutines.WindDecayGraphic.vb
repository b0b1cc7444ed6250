' Draws the wind decay fan for the current storm as filled map polygons, one per category code 1
' to 6. It first removes the shapes named "MEOW1" up to the stored shape count from a shared
' overlay, and stops there if these shapes are not wanted. It then reads a land outline from a
' config file. For the current area it collects the matching points of each category and clips
' them to that outline. GetBoundaryPoints turns the clipped region into the BoundaryArray points
' that become a polygon layer. TotalMEOWShapes ties the steps together: it names each new layer,
' drives the next erase, and decides whether the legend is drawn.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports Ellaza.A_PublicSubs
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

Partial Module mod_MapDrawingRoutines

    '*** wind decay "speed decay" fan graphic for a storm ***
    Public Sub DoWindDecayGraphic()

        Dim LandCount As Short ' number of points in cfg file
        Dim i, j, k As Short
        ' The land outline file holds a point count followed by that many Lat, Lon value pairs,
        ' read in that order.
        Dim LandFanFileName As String = A_PublicSubs.Folders.HurrevacAppDataDirectory & "\meowland.cfg" 'filename for cfg file
        Dim WindCnt As Short
        Dim CntMEOWPoints As Short
        Dim MEOWSize As Short
        ' Reused scratch buffer for every category: CntMEOWPoints is reset to zero before each
        ' pass, so only the first CntMEOWPoints entries belong to the category being drawn.
        Dim MEOWPoints(1000) As A_PublicSubs.LatLon
        Dim RoughMEOWPath As GraphicsPath
        Dim RoughMEOWRegion As System.Drawing.Region
        Dim MEOWPoint1 As PointF
        Dim MEOWPoint2 As PointF
        ' Colour and alpha tables are indexed directly by category code 1 to 6, and index 0 is
        ' left unset.
        Dim MEOWColor(6) As System.Drawing.Color
        Dim MEOWTrans(6) As Integer
        Dim MEOWCode As Short
        Dim MEOWPath As GraphicsPath
        Dim pointF1 As PointF
        Dim pointF2 As PointF
        Dim MEOWRegion As System.Drawing.Region
        Dim MEOWBrush2 As SolidBrush
        Dim MEOWPts As Integer
        Dim row As Short
        Dim MEOWText As String
        ' Scale factor applied to every coordinate before it goes into a GraphicsPath, so both
        ' paths and the region intersection work in the same scaled units.
        MEOWSize = 10
        Try
            'MEOW
            For row = 1 To A_PublicSubs.TotalMEOWShapes
                ' Layers were added as "MEOW1", "MEOW2" and so on, because the count is raised
                ' before each DrawMEOWShape call, so looping from 1 to the old count removes every
                ' shape from the last run.
                MEOWOverlay().Layers.Remove("MEOW" & row)
            Next row
            ' Reset before drawing so that the new shapes are numbered again from 1.
            A_PublicSubs.TotalMEOWShapes = 0
            If OtherWantedItems.MEOWs = False Then
                ' Refreshing here lets the layers just removed disappear from the map even though
                ' nothing new is drawn.
                Ellaza.StormMap.Refresh()
                OtherDisplayedItems.MEOWs = False
                Exit Sub
            End If
        Catch e As Exception
        End Try
        'fill in pens/colors


        MEOWColor(1) = Color.Blue
        ' The alpha is out of 255, so Color.FromArgb(40, Color.Blue) fills with blue at about 16
        ' percent opacity, while the codes 3 to 6 use 50.
        MEOWTrans(1) = 40
        MEOWColor(2) = Color.Yellow
        MEOWTrans(2) = 40
        MEOWColor(3) = Color.Red
        MEOWTrans(3) = 50
        MEOWColor(4) = Color.Red
        MEOWTrans(4) = 50
        MEOWColor(5) = Color.Red
        MEOWTrans(5) = 50
        MEOWColor(6) = Color.Red
        MEOWTrans(6) = 50


        'load MEOW cat points
        Try

            Dim LocalLL() As A_PublicSubs.LatLon
            ' FileOpen uses file number 1, and the parameterless FileClose below closes every file
            ' opened with FileOpen.
            FileOpen(1, LandFanFileName, OpenMode.Input)
            Input(1, LandCount) 'number of landfall points entered
            ' Redim the bufferedpoints array appropriately  
            ReDim LocalLL(LandCount)

            ' Loads the outline into indexes 0 to LandCount-1, and the extra top element from
            ' ReDim stays unused.
            For i = 1 To LandCount
                Input(1, LocalLL(i - 1).Lat) '
                Input(1, LocalLL(i - 1).Lon) '
            Next i

            FileClose()

            RoughMEOWPath = New GraphicsPath
            MEOWPoint1 = New PointF
            MEOWPoint2 = New PointF

            ' Joins consecutive outline points, so 4 points give 3 lines and CloseFigure adds the
            ' fourth edge back to the first point.
            For j = 1 To LandCount - 1

                MEOWPoint1.X = LocalLL(j - 1).Lon * MEOWSize
                MEOWPoint1.Y = LocalLL(j - 1).Lat * MEOWSize
                MEOWPoint2.X = LocalLL(j).Lon * MEOWSize
                MEOWPoint2.Y = LocalLL(j).Lat * MEOWSize

                RoughMEOWPath.AddLine(MEOWPoint1, MEOWPoint2)


            Next j
            RoughMEOWPath.CloseFigure()

            RoughMEOWRegion = New System.Drawing.Region(RoughMEOWPath)

            Select Case A_PublicSubs.CurrentMEOWArea
                Case AreaOfMEOW.Northeast 'Northeast US Approach
                    A_PublicSubs.CurrentMEOWAreaText = "Northeast US Approach"
                    For MEOWCode = 1 To 6 '6/24/2014: 5-bar (T-Storm) Was removed here; Added 6-bar gulfstream
                        CntMEOWPoints = 0
                        ' An item is kept only when wind speed, forward speed and category all
                        ' match the current settings, and array order becomes the outline order.
                        For WindCnt = 0 To TotalNEMEOWItems - 1
                            If NEMEOWArray(WindCnt).MEOWWindSpeed = CurrentMEOWWindSpeed Then
                                If NEMEOWArray(WindCnt).MEOWFwdSpeed = CurrentMEOWFwdSpeed Then
                                    If NEMEOWArray(WindCnt).MEOWCat = MEOWCode Then
                                        MEOWPoints(CntMEOWPoints).Lon = NEMEOWArray(WindCnt).Lon
                                        MEOWPoints(CntMEOWPoints).Lat = NEMEOWArray(WindCnt).Lat
                                        CntMEOWPoints += 1
                                    End If
                                End If
                            End If
                        Next WindCnt
                        ' A category with no matching points is skipped and adds no layer.
                        If CntMEOWPoints > 0 Then

                            MEOWPath = New GraphicsPath
                            pointF1 = New PointF
                            pointF2 = New PointF
                            For k = 1 To CntMEOWPoints - 1
                                ' The longitude is negated and scaled, so a stored Lon of 80.5
                                ' becomes X = -805 and a Lat of 30.2 becomes Y = 302.
                                pointF1.X = -MEOWPoints(k - 1).Lon * MEOWSize
                                pointF1.Y = MEOWPoints(k - 1).Lat * MEOWSize

                                pointF2.X = -MEOWPoints(k).Lon * MEOWSize
                                pointF2.Y = MEOWPoints(k).Lat * MEOWSize

                                MEOWPath.AddLine(pointF1, pointF2)


                            Next k
                            MEOWPath.CloseFigure()
                            MEOWRegion = New System.Drawing.Region(MEOWPath)
                            ' Keeps only the part of the category polygon that lies inside the
                            ' land outline path.
                            MEOWRegion.Intersect(RoughMEOWPath)

                            ' These fixed coordinates go to GetBoundaryPoints together with the
                            ' clipped region, and MEOWPts comes back as the number of
                            ' BoundaryArray entries to use.
                            Dim PolygonLat As Single = 37.2
                            Dim PolygonLon As Single = -75.9
                            ' Fine tune bounding polygon to US States Boundaries
                            GetBoundaryPoints(PolygonLat, PolygonLon, MEOWRegion, MEOWPts)

                            ' Zero points ends the whole routine at once, so any later category is
                            ' not drawn and the legend block at the end is not reached.
                            If MEOWPts = 0 Then
                                Exit Sub

                            End If

                            'draw color part
                            MEOWText = ""
                            For row = 0 To MEOWPts - 1
                                ' Writes longitude before latitude, the x y order of well-known
                                ' text, and builds for example "-75.1 37.2,-75.3 37.0," with a
                                ' trailing comma that DrawMEOWShape trims.
                                MEOWText &= BoundaryArray(row).Lon & " " & BoundaryArray(row).Lat & ","


                            Next row

                            ' Only the Color of this brush is used: it carries the alpha and RGB
                            ' to DrawMEOWShape.
                            MEOWBrush2 = New SolidBrush(Color.FromArgb(MEOWTrans(MEOWCode), MEOWColor(MEOWCode)))


                            ' Must run before DrawMEOWShape, which names the new layer from this
                            ' count.
                            A_PublicSubs.TotalMEOWShapes = A_PublicSubs.TotalMEOWShapes + 1
                            DrawMEOWShape(MEOWText, MEOWBrush2.Color)

                        End If

                    Next MEOWCode


                ' Same steps as the Northeast case, but with the Southeast item array and its own
                ' coordinates for GetBoundaryPoints.
                Case AreaOfMEOW.Southeast 'Southeast US Approach
                    A_PublicSubs.CurrentMEOWAreaText = "Southeast US Approach"
                    For MEOWCode = 1 To 6 '6/24/2014: 5-bar (T-Storm) Was removed here; Added 6-bar gulfstream
                        CntMEOWPoints = 0
                        For WindCnt = 0 To TotalSEMEOWItems - 1
                            If SEMEOWArray(WindCnt).MEOWWindSpeed = CurrentMEOWWindSpeed Then
                                If SEMEOWArray(WindCnt).MEOWFwdSpeed = CurrentMEOWFwdSpeed Then
                                    If SEMEOWArray(WindCnt).MEOWCat = MEOWCode Then
                                        MEOWPoints(CntMEOWPoints).Lon = SEMEOWArray(WindCnt).Lon
                                        MEOWPoints(CntMEOWPoints).Lat = SEMEOWArray(WindCnt).Lat
                                        CntMEOWPoints += 1
                                    End If
                                End If
                            End If
                        Next WindCnt

                        If CntMEOWPoints > 0 Then

                            MEOWPath = New GraphicsPath
                            pointF1 = New PointF
                            pointF2 = New PointF
                            For k = 1 To CntMEOWPoints - 1
                                pointF1.X = -MEOWPoints(k - 1).Lon * MEOWSize
                                pointF1.Y = MEOWPoints(k - 1).Lat * MEOWSize

                                pointF2.X = -MEOWPoints(k).Lon * MEOWSize
                                pointF2.Y = MEOWPoints(k).Lat * MEOWSize

                                MEOWPath.AddLine(pointF1, pointF2)


                            Next k
                            MEOWPath.CloseFigure()
                            MEOWRegion = New System.Drawing.Region(MEOWPath)
                            MEOWRegion.Intersect(RoughMEOWPath)

                            Dim PolygonLat As Single = 32.94
                            Dim PolygonLon As Single = -79.4

                            ' Fine tune bounding polygon to US States Boundaries
                            GetBoundaryPoints(PolygonLat, PolygonLon, MEOWRegion, MEOWPts)
                            If MEOWPts = 0 Then
                                Exit Sub

                            End If

                            MEOWText = ""
                            For row = 0 To MEOWPts - 1
                                MEOWText &= BoundaryArray(row).Lon & " " & BoundaryArray(row).Lat & ","

                            Next row

                            MEOWBrush2 = New SolidBrush(Color.FromArgb(MEOWTrans(MEOWCode), MEOWColor(MEOWCode)))


                            A_PublicSubs.TotalMEOWShapes = A_PublicSubs.TotalMEOWShapes + 1
                            DrawMEOWShape(MEOWText, MEOWBrush2.Color)
                        End If

                    Next MEOWCode


                ' Same steps again, with the Gulf item array and its own coordinates.
                Case AreaOfMEOW.Gulf 'Gulf Coast Approach
                    A_PublicSubs.CurrentMEOWAreaText = "Gulf Coast Approach"
                    For MEOWCode = 1 To 6 '6/24/2014: 5-bar (T-Storm) Was removed here; Added 6-bar gulfstream
                        CntMEOWPoints = 0
                        For WindCnt = 0 To TotalGulfMEOWItems - 1
                            If GulfMEOWArray(WindCnt).MEOWWindSpeed = CurrentMEOWWindSpeed Then
                                If GulfMEOWArray(WindCnt).MEOWFwdSpeed = CurrentMEOWFwdSpeed Then
                                    If GulfMEOWArray(WindCnt).MEOWCat = MEOWCode Then
                                        MEOWPoints(CntMEOWPoints).Lon = GulfMEOWArray(WindCnt).Lon
                                        MEOWPoints(CntMEOWPoints).Lat = GulfMEOWArray(WindCnt).Lat
                                        CntMEOWPoints += 1
                                    End If
                                End If
                            End If
                        Next WindCnt

                        If CntMEOWPoints > 0 Then

                            MEOWPath = New GraphicsPath
                            pointF1 = New PointF
                            pointF2 = New PointF
                            For k = 1 To CntMEOWPoints - 1
                                pointF1.X = -MEOWPoints(k - 1).Lon * MEOWSize
                                pointF1.Y = MEOWPoints(k - 1).Lat * MEOWSize

                                pointF2.X = -MEOWPoints(k).Lon * MEOWSize
                                pointF2.Y = MEOWPoints(k).Lat * MEOWSize

                                MEOWPath.AddLine(pointF1, pointF2)


                            Next k
                            MEOWPath.CloseFigure()
                            MEOWRegion = New System.Drawing.Region(MEOWPath)
                            MEOWRegion.Intersect(RoughMEOWPath)

                            Dim PolygonLat As Single = 29.75
                            Dim PolygonLon As Single = -85.55

                            ' Fine tune bounding polygon to US States Boundaries
                            GetBoundaryPoints(PolygonLat, PolygonLon, MEOWRegion, MEOWPts)
                            If MEOWPts = 0 Then
                                Exit Sub

                            End If

                            MEOWText = ""
                            For row = 0 To MEOWPts - 1
                                MEOWText &= BoundaryArray(row).Lon & " " & BoundaryArray(row).Lat & ","


                            Next row

                            MEOWBrush2 = New SolidBrush(Color.FromArgb(MEOWTrans(MEOWCode), MEOWColor(MEOWCode)))


                            A_PublicSubs.TotalMEOWShapes = A_PublicSubs.TotalMEOWShapes + 1
                            DrawMEOWShape(MEOWText, MEOWBrush2.Color)
                        End If

                    Next MEOWCode

            End Select
        Catch ex As Exception


            ' After an error the routine still falls through to the legend check, so shapes
            ' already added stay counted and keep the legend.
            TimedAlert("There was an error generated in DoWindDecayGraphic")


        End Try


        ' The legend is drawn only when at least one shape was added during this run.
        If TotalMEOWShapes > 0 Then
            'legend en uiltimo

            OtherDisplayedItems.MEOWs = True
            DoMEOWLegend()
        End If

    End Sub

    ''' <summary>
    ''' Puts decay shape number TotalMEOWShapes on the map, filled with its category colour, under
    ''' the name that the erase loop of DoWindDecayGraphic removes. MEOWText holds the outline as
    ''' "lon lat," pairs.
    ''' </summary>
    Private Sub DrawMEOWShape(ByVal MEOWText As String, ByVal FillColor As Color)
        Dim MEOWLayer As New InMemoryFeatureLayer
        ' TrimEnd drops the trailing comma, so "a b,c d," becomes POLYGON((a b,c d)), parsed as
        ' one polygon feature in this layer.
        MEOWLayer.InternalFeatures.Add(New Feature(BaseShape.CreateShapeFromWellKnownData("POLYGON((" & MEOWText.TrimEnd(","c) & "))")))
        ' The alpha is copied from the passed colour as well as the RGB, so the category
        ' transparency carries over to the map fill.
        MEOWLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(GeoColor.FromArgb(FillColor.A, FillColor.R, FillColor.G, FillColor.B))
        ' Extends the ZoomLevel01 style through Level20, so the fill shows at every zoom level in
        ' that range.
        MEOWLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
        MEOWOverlay().Layers.Add("MEOW" & TotalMEOWShapes, MEOWLayer)
        ' The overlay is made visible on each add, so it shows again after being hidden.
        MEOWOverlay().IsVisible = True
    End Sub

    Private Function MEOWOverlay() As LayerOverlay
        ' Creates the "_MEOW" overlay on first use, so both the erase loop and DrawMEOWShape can
        ' call this at any time and always get the same overlay.
        If Not Ellaza.StormMap.Overlays.Contains("_MEOW") Then Ellaza.StormMap.Overlays.Add("_MEOW", New LayerOverlay With {.Name = "_MEOW"})
        Return Ellaza.StormMap.Overlays("_MEOW")
    End Function

End Module

' Shows wind speed probability overlays on the map for one supported wind threshold, taken either
' from the current forecast or from an archived folder of probability files. Both
' ShowWindProjections overloads follow the same path. They hide every overlay whose name contains
' "_WindProbabilities", then reuse a cached overlay if one with the computed name exists.
' Otherwise they load the projections, take entry 19, pad it with surrounding points, interpolate
' it at maximum detail, sort the values into ten probability bands and insert the result as a new
' overlay. Built overlays stay in Map.Overlays under their names, so later calls only toggle
' visibility. Both overloads write shared fields (_currentWindProbs, _windProbsDisplayed,
' _showWindProbsHasData, degree_Divides) that record what was last shown.
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

Partial Public Class mapDraw_ThinkGeoV6
	Implements IStormRenderHelper

	''' <summary>
	''' Shows the probability overlay for one wind threshold from the current forecast, building and
	''' caching it on first use. _currentWindProbs and _windProbsDisplayed are written before the
	''' speed is checked, so an unsupported speed still updates them and then returns without hiding
	''' or showing anything.
	''' </summary>
	Protected Sub ShowWindProjections(ByVal speed As NHCProduct.WindStrenghKts) Implements IStormRenderHelper.ShowWindProjections
		_currentWindProbs = True
		' The name suffix comes from speed.GetHashCode, which gives the same text for the same
		' enum value on every call, so the reuse test below finds an overlay built earlier for
		' this speed.
		Dim overlayname As String = "_WindProbabilities" & speed.GetHashCode.ToString
		_windProbsDisplayed = speed
		' Only the three listed thresholds go on; any other value returns before the map is
		' touched.
		Select Case speed
			Case NHCProduct.WindStrenghKts.TropicalStorm, _
			NHCProduct.WindStrenghKts.StrongTropicalStorm, _
			NHCProduct.WindStrenghKts.Hurricane
			Exit Select
			Case Else
				Exit Sub
		End Select

		' Every wind probability overlay, current or archived, is hidden first, so only the one
		' shown or built below is visible.
		For Each ov As Overlay In Map.Overlays
			' Overlays without a name are skipped, so Contains is never called on Nothing.
			If ov.Name IsNot Nothing AndAlso ov.Name.Contains("_WindProbabilities") Then
				ov.IsVisible = False
			End If
		Next
		' Reuse branch: an earlier call built this overlay, so it is only moved to position 3 and
		' shown, with no reloading or reinterpolation.
		If Map.Overlays.Contains(overlayname) Then
			If Map.Overlays.Contains("_WindProbabilities34") Then
				Map.Overlays("_WindProbabilities34").IsVisible = False
			End If

			If Map.Overlays.Contains("_WindProbabilities50") Then
				Map.Overlays("_WindProbabilities50").IsVisible = False
			End If
			If Map.Overlays.Contains("_WindProbabilities64") Then
				Map.Overlays("_WindProbabilities64").IsVisible = False
			End If
			Map.Overlays.MoveTo(overlayname, 3)
			Map.Overlays(overlayname).IsVisible = True
			Dim windProbsOverlay As LayerOverlay = CType(Map.Overlays(overlayname), LayerOverlay)
			' An overlay built from an empty interpolation has no layers, because the ten band
			' layers are added only when there are points. Layers.Count > 0 therefore gives the
			' same answer that prb.Count <> 0 gave when the overlay was built.
			_showWindProbsHasData = windProbsOverlay.Layers.Count > 0
			Exit Sub
		End If

		' Build path: the overlay gets layers only if interpolation returns points, but it is
		' inserted either way.
		Dim layOver As New LayerOverlay

		' Index into the array returned by LoadWindProjections; only this one entry is drawn.
		Dim hour As Integer = 19
		' In the wind projection loop below, all of the projections need to be interpolated
		' to the smallest increment.

		Dim myWindProbs5Shp As New MultipointShape
		Dim myWindProbs10Shp As New MultipointShape
		Dim myWindProbs20Shp As New MultipointShape
		Dim myWindProbs30Shp As New MultipointShape
		Dim myWindProbs40Shp As New MultipointShape
		Dim myWindProbs50Shp As New MultipointShape
		Dim myWindProbs60Shp As New MultipointShape
		Dim myWindProbs70Shp As New MultipointShape
		Dim myWindProbs80Shp As New MultipointShape
		Dim myWindProbs90Shp As New MultipointShape

		Dim myWindProbs5FeatureLayer As New InMemoryFeatureLayer
		Dim myWindProbs10FeatureLayer As New InMemoryFeatureLayer
		Dim myWindProbs20FeatureLayer As New InMemoryFeatureLayer
		Dim myWindProbs30FeatureLayer As New InMemoryFeatureLayer
		Dim myWindProbs40FeatureLayer As New InMemoryFeatureLayer
		Dim myWindProbs50FeatureLayer As New InMemoryFeatureLayer
		Dim myWindProbs60FeatureLayer As New InMemoryFeatureLayer
		Dim myWindProbs70FeatureLayer As New InMemoryFeatureLayer
		Dim myWindProbs80FeatureLayer As New InMemoryFeatureLayer
		Dim myWindProbs90FeatureLayer As New InMemoryFeatureLayer


		' Each array entry maps a grid point to a probability value.
		Dim bPts() As Dictionary(Of PointShape, Double)
		Select Case speed
			Case NHCProduct.WindStrenghKts.TropicalStorm
				bPts = Storm.LoadWindProjections(NHCProduct.WindStrenghKts.TropicalStorm, False, hour)
				' This speed's overlay cannot exist yet, because the reuse branch above would have
				' returned.
				If Map.Overlays.Contains("_WindProbabilities50") Then
					Map.Overlays("_WindProbabilities50").IsVisible = False
				End If
				If Map.Overlays.Contains("_WindProbabilities64") Then
					Map.Overlays("_WindProbabilities64").IsVisible = False
				End If
			Case NHCProduct.WindStrenghKts.StrongTropicalStorm
				bPts = Storm.LoadWindProjections(NHCProduct.WindStrenghKts.StrongTropicalStorm, False, hour)
				If Map.Overlays.Contains("_WindProbabilities34") Then
					Map.Overlays("_WindProbabilities34").IsVisible = False
				End If
				If Map.Overlays.Contains("_WindProbabilities64") Then
					Map.Overlays("_WindProbabilities64").IsVisible = False
				End If
			Case NHCProduct.WindStrenghKts.Hurricane
				bPts = Storm.LoadWindProjections(NHCProduct.WindStrenghKts.Hurricane, False, hour)
				If Map.Overlays.Contains("_WindProbabilities34") Then
					Map.Overlays("_WindProbabilities34").IsVisible = False
				End If
				If Map.Overlays.Contains("_WindProbabilities50") Then
					Map.Overlays("_WindProbabilities50").IsVisible = False
				End If
			Case Else
				Exit Sub
		End Select
		' Index 19 needs at least 20 entries: with 20 the method goes on, with 19 it returns. At
		' this return every wind probability overlay is already hidden and none is added, so the
		' next call for this speed loads again.
		If bPts.Length <= hour Then
			Exit Sub
		End If
		' degree_Divides is a shared field; it is set to the finest detail level before
		' interpolation and keeps that value after the call.
		degree_Divides = Storm.WindProbabilityDetail.Maximum
		' The padded dictionary replaces entry 19 in the loaded array, and interpolation works on
		' the padded version.
		bPts(hour) = AddSurroundingWindProbPoints(bPts(hour))

		Dim prb As Dictionary(Of PointShape, Double) = Storm.InterpolateWindProjections(bPts(hour), degree_Divides)
		' Records whether there is anything to draw; an empty result still produces a named, empty
		' overlay below.
		_showWindProbsHasData = prb.Count <> 0

		If prb.Count > 0 Then
			For Each kvp As KeyValuePair(Of PointShape, Double) In prb
				Dim v As Double = kvp.Value
				' Values under 5 match no band and are not plotted. Example: 37.2 fails the first
				' three tests, passes "v >= 30 AndAlso v <= 39.99999", goes to the 30 band and
				' keeps 37.2 in its Tag.
				If v >= 5 AndAlso v <= 9.99999 Then
					' Longitude is moved into negative degrees: a point at X = 275 is drawn at
					' -85, while X = -80 stays as it is. IIf evaluates both branches and returns
					' Object, which CDbl converts back.
					myWindProbs5Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
					' The point just added gets its exact probability as Tag; the band only
					' chooses which colored layer the point goes into.
					myWindProbs5Shp.Points(myWindProbs5Shp.Points.Count - 1).Tag = kvp.Value
				ElseIf v >= 10 AndAlso v <= 19.99999 Then
					myWindProbs10Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
					myWindProbs10Shp.Points(myWindProbs10Shp.Points.Count - 1).Tag = kvp.Value
				ElseIf v >= 20 AndAlso v <= 29.99999 Then
					myWindProbs20Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
					myWindProbs20Shp.Points(myWindProbs20Shp.Points.Count - 1).Tag = kvp.Value
				ElseIf v >= 30 AndAlso v <= 39.99999 Then
					myWindProbs30Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
					myWindProbs30Shp.Points(myWindProbs30Shp.Points.Count - 1).Tag = kvp.Value
				ElseIf v >= 40 AndAlso v <= 49.99999 Then
					myWindProbs40Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
					myWindProbs40Shp.Points(myWindProbs40Shp.Points.Count - 1).Tag = kvp.Value
				ElseIf v >= 50 AndAlso v <= 59.99999 Then
					myWindProbs50Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
					myWindProbs50Shp.Points(myWindProbs50Shp.Points.Count - 1).Tag = kvp.Value
				ElseIf v >= 60 AndAlso v <= 69.99999 Then
					myWindProbs60Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
					myWindProbs60Shp.Points(myWindProbs60Shp.Points.Count - 1).Tag = kvp.Value
				ElseIf v >= 70 AndAlso v <= 79.99999 Then
					myWindProbs70Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
					myWindProbs70Shp.Points(myWindProbs70Shp.Points.Count - 1).Tag = kvp.Value
				ElseIf v >= 80 AndAlso v <= 89.99999 Then
					myWindProbs80Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
					myWindProbs80Shp.Points(myWindProbs80Shp.Points.Count - 1).Tag = kvp.Value
				ElseIf v >= 90 Then
					myWindProbs90Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
					myWindProbs90Shp.Points(myWindProbs90Shp.Points.Count - 1).Tag = kvp.Value
				End If

			Next


			' Layers are added from the 5 band up to the 90 band, ten in all, even when a band's
			' shape has no points.
			layOver.Layers.Add(WindProbabilityLayer(myWindProbs5Shp, myWindProbs5FeatureLayer, WIND_PROBS_5_COLOR))
			layOver.Layers.Add(WindProbabilityLayer(myWindProbs10Shp, myWindProbs10FeatureLayer, WIND_PROBS_10_COLOR))
			layOver.Layers.Add(WindProbabilityLayer(myWindProbs20Shp, myWindProbs20FeatureLayer, WIND_PROBS_20_COLOR))
			layOver.Layers.Add(WindProbabilityLayer(myWindProbs30Shp, myWindProbs30FeatureLayer, WIND_PROBS_30_COLOR))
			layOver.Layers.Add(WindProbabilityLayer(myWindProbs40Shp, myWindProbs40FeatureLayer, WIND_PROBS_40_COLOR))
			layOver.Layers.Add(WindProbabilityLayer(myWindProbs50Shp, myWindProbs50FeatureLayer, WIND_PROBS_50_COLOR))
			layOver.Layers.Add(WindProbabilityLayer(myWindProbs60Shp, myWindProbs60FeatureLayer, WIND_PROBS_60_COLOR))
			layOver.Layers.Add(WindProbabilityLayer(myWindProbs70Shp, myWindProbs70FeatureLayer, WIND_PROBS_70_COLOR))
			layOver.Layers.Add(WindProbabilityLayer(myWindProbs80Shp, myWindProbs80FeatureLayer, WIND_PROBS_80_COLOR))
			layOver.Layers.Add(WindProbabilityLayer(myWindProbs90Shp, myWindProbs90FeatureLayer, WIND_PROBS_90_COLOR))

		End If
		' The overlay is named so the reuse branch can find it. It is inserted at position 3,
		' where the reuse branch also moves an existing overlay, so drawing order is the same
		' whether the overlay was cached or not.
		layOver.Name = overlayname
		Map.Overlays.Insert(3, overlayname, layOver)

	End Sub

	''' <summary>
	''' Shows the probability overlay for one wind threshold from the archived folder given by
	''' probsFile. It records the folder in CurrentArchivedWindProbsFile and clears
	''' _currentWindProbs before checking the speed. It then runs the same hide and reuse-or-build
	''' steps as the current-forecast overload, between SuspendLayout and ResumeLayout.
	''' </summary>
	Protected Sub ShowWindProjections(ByVal speed As NHCProduct.WindStrenghKts, ByVal probsFile As String) Implements IStormRenderHelper.ShowWindProjections
		_currentWindProbs = False
		' The folder path is part of the name, so each folder and threshold pair is cached as its
		' own overlay, and switching folders never shows another folder's data.
		Dim overlaynamePart As String = probsFile & "_WindProbabilities" & speed.GetHashCode.ToString
		CurrentArchivedWindProbsFile = probsFile
		_windProbsDisplayed = speed
		Select Case speed
			Case NHCProduct.WindStrenghKts.TropicalStorm, _
			NHCProduct.WindStrenghKts.StrongTropicalStorm, _
			NHCProduct.WindStrenghKts.Hurricane
			Exit Select
			Case Else
				Exit Sub
		End Select

		' Layout stays suspended until ResumeLayout at the end or at the short-data return.
		Map.SuspendLayout()
		' This hides every overlay whose name contains "_WindProbabilities", including the
		' current-forecast overlays and those from other archived folders. The chosen one is
		' made visible again, or built, just after.
		For Each ov As Overlay In Map.Overlays
			If ov.Name IsNot Nothing Then
				If ov.Name.Contains("_WindProbabilities") Then
					ov.IsVisible = False
				End If
			End If
		Next
		' Reuse branch: this folder and threshold were built before, so the overlay is only moved
		' to position 3 and shown.
		If Map.Overlays.Contains(overlaynamePart) Then
			Map.Overlays.MoveTo(overlaynamePart, 3)
			Map.Overlays(overlaynamePart).IsVisible = True
			Dim windProbsOverlay As LayerOverlay = CType(Map.Overlays(overlaynamePart), LayerOverlay)
			_showWindProbsHasData = windProbsOverlay.Layers.Count > 0
		Else
			Dim layOver As New LayerOverlay

			Dim hour As Integer = 19

			Dim myWindProbs5Shp As New MultipointShape
			Dim myWindProbs10Shp As New MultipointShape
			Dim myWindProbs20Shp As New MultipointShape
			Dim myWindProbs30Shp As New MultipointShape
			Dim myWindProbs40Shp As New MultipointShape
			Dim myWindProbs50Shp As New MultipointShape
			Dim myWindProbs60Shp As New MultipointShape
			Dim myWindProbs70Shp As New MultipointShape
			Dim myWindProbs80Shp As New MultipointShape
			Dim myWindProbs90Shp As New MultipointShape

			Dim myWindProbs5FeatureLayer As New InMemoryFeatureLayer
			Dim myWindProbs10FeatureLayer As New InMemoryFeatureLayer
			Dim myWindProbs20FeatureLayer As New InMemoryFeatureLayer
			Dim myWindProbs30FeatureLayer As New InMemoryFeatureLayer
			Dim myWindProbs40FeatureLayer As New InMemoryFeatureLayer
			Dim myWindProbs50FeatureLayer As New InMemoryFeatureLayer
			Dim myWindProbs60FeatureLayer As New InMemoryFeatureLayer
			Dim myWindProbs70FeatureLayer As New InMemoryFeatureLayer
			Dim myWindProbs80FeatureLayer As New InMemoryFeatureLayer
			Dim myWindProbs90FeatureLayer As New InMemoryFeatureLayer

			' WindProbsFileDate receives the folder path before probsFile is rewritten to the file
			' path.
			WindProbsFileDate(probsFile)
			' Builds the CSV path inside the folder with the same hash-code suffix as the overlay
			' name; a folder A gives A\Latest_<suffix>k.csv.
			probsFile = probsFile & "\Latest_" & speed.GetHashCode.ToString & "k.csv"

			Dim bPts() As Dictionary(Of PointShape, Double)
			Select Case speed
				Case NHCProduct.WindStrenghKts.TropicalStorm
					bPts = Storm.LoadWindProjections(probsFile, NHCProduct.WindStrenghKts.TropicalStorm, False, hour, False)
					If Map.Overlays.Contains("_WindProbabilities50") Then
						Map.Overlays("_WindProbabilities50").IsVisible = False
					End If
					If Map.Overlays.Contains("_WindProbabilities64") Then
						Map.Overlays("_WindProbabilities64").IsVisible = False
					End If
				Case NHCProduct.WindStrenghKts.StrongTropicalStorm
					bPts = Storm.LoadWindProjections(probsFile, NHCProduct.WindStrenghKts.StrongTropicalStorm, False, hour, False)
					If Map.Overlays.Contains("_WindProbabilities34") Then
						Map.Overlays("_WindProbabilities34").IsVisible = False
					End If
					If Map.Overlays.Contains("_WindProbabilities64") Then
						Map.Overlays("_WindProbabilities64").IsVisible = False
					End If
				Case NHCProduct.WindStrenghKts.Hurricane
					bPts = Storm.LoadWindProjections(probsFile, NHCProduct.WindStrenghKts.Hurricane, False, hour, False)
					If Map.Overlays.Contains("_WindProbabilities34") Then
						Map.Overlays("_WindProbabilities34").IsVisible = False
					End If
					If Map.Overlays.Contains("_WindProbabilities50") Then
						Map.Overlays("_WindProbabilities50").IsVisible = False
					End If
				Case Else
					Exit Sub
			End Select
			' With fewer than 20 entries, layout is resumed before returning so the map is not
			' left suspended. No overlay is added, so the next call for this folder and speed
			' reads the file again.
			If bPts.Length <= hour Then
				Map.ResumeLayout()
				Exit Sub
			End If
			' Sets the shared degree_Divides field to maximum detail, as the current-forecast
			' overload does, before padding and interpolating entry 19.
			degree_Divides = Storm.WindProbabilityDetail.Maximum
			bPts(hour) = AddSurroundingWindProbPoints(bPts(hour))

			Dim prb As Dictionary(Of PointShape, Double) = Storm.InterpolateWindProjections(bPts(hour), degree_Divides)
			_showWindProbsHasData = prb.Count <> 0

			' Same banding as the current-forecast overload: values under 5 are dropped, X values
			' that are not below zero are shifted by -360, and each point keeps its probability in
			' Tag.
			If prb.Count > 0 Then
				For Each kvp As KeyValuePair(Of PointShape, Double) In prb
					Dim v As Double = kvp.Value
					If v >= 5 AndAlso v <= 9.99999 Then
						myWindProbs5Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
						myWindProbs5Shp.Points(myWindProbs5Shp.Points.Count - 1).Tag = kvp.Value
					ElseIf v >= 10 AndAlso v <= 19.99999 Then
						myWindProbs10Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
						myWindProbs10Shp.Points(myWindProbs10Shp.Points.Count - 1).Tag = kvp.Value
					ElseIf v >= 20 AndAlso v <= 29.99999 Then
						myWindProbs20Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
						myWindProbs20Shp.Points(myWindProbs20Shp.Points.Count - 1).Tag = kvp.Value
					ElseIf v >= 30 AndAlso v <= 39.99999 Then
						myWindProbs30Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
						myWindProbs30Shp.Points(myWindProbs30Shp.Points.Count - 1).Tag = kvp.Value
					ElseIf v >= 40 AndAlso v <= 49.99999 Then
						myWindProbs40Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
						myWindProbs40Shp.Points(myWindProbs40Shp.Points.Count - 1).Tag = kvp.Value
					ElseIf v >= 50 AndAlso v <= 59.99999 Then
						myWindProbs50Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
						myWindProbs50Shp.Points(myWindProbs50Shp.Points.Count - 1).Tag = kvp.Value
					ElseIf v >= 60 AndAlso v <= 69.99999 Then
						myWindProbs60Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
						myWindProbs60Shp.Points(myWindProbs60Shp.Points.Count - 1).Tag = kvp.Value
					ElseIf v >= 70 AndAlso v <= 79.99999 Then
						myWindProbs70Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
						myWindProbs70Shp.Points(myWindProbs70Shp.Points.Count - 1).Tag = kvp.Value
					ElseIf v >= 80 AndAlso v <= 89.99999 Then
						myWindProbs80Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
						myWindProbs80Shp.Points(myWindProbs80Shp.Points.Count - 1).Tag = kvp.Value
					ElseIf v >= 90 Then
						myWindProbs90Shp.Points.Add(New PointShape(CDbl(IIf(kvp.Key.X < 0, kvp.Key.X, kvp.Key.X - 360)), kvp.Key.Y))
						myWindProbs90Shp.Points(myWindProbs90Shp.Points.Count - 1).Tag = kvp.Value
					End If
				Next

				layOver.Layers.Add(WindProbabilityLayer(myWindProbs5Shp, myWindProbs5FeatureLayer, WIND_PROBS_5_COLOR))
				layOver.Layers.Add(WindProbabilityLayer(myWindProbs10Shp, myWindProbs10FeatureLayer, WIND_PROBS_10_COLOR))
				layOver.Layers.Add(WindProbabilityLayer(myWindProbs20Shp, myWindProbs20FeatureLayer, WIND_PROBS_20_COLOR))
				layOver.Layers.Add(WindProbabilityLayer(myWindProbs30Shp, myWindProbs30FeatureLayer, WIND_PROBS_30_COLOR))
				layOver.Layers.Add(WindProbabilityLayer(myWindProbs40Shp, myWindProbs40FeatureLayer, WIND_PROBS_40_COLOR))
				layOver.Layers.Add(WindProbabilityLayer(myWindProbs50Shp, myWindProbs50FeatureLayer, WIND_PROBS_50_COLOR))
				layOver.Layers.Add(WindProbabilityLayer(myWindProbs60Shp, myWindProbs60FeatureLayer, WIND_PROBS_60_COLOR))
				layOver.Layers.Add(WindProbabilityLayer(myWindProbs70Shp, myWindProbs70FeatureLayer, WIND_PROBS_70_COLOR))
				layOver.Layers.Add(WindProbabilityLayer(myWindProbs80Shp, myWindProbs80FeatureLayer, WIND_PROBS_80_COLOR))
				layOver.Layers.Add(WindProbabilityLayer(myWindProbs90Shp, myWindProbs90FeatureLayer, WIND_PROBS_90_COLOR))
			End If
			' Inserted at position 3 under the folder-qualified name, so the reuse branch above
			' finds it on the next call.
			layOver.Name = overlaynamePart
			Map.Overlays.Insert(3, overlaynamePart, layOver)
		End If
		' Reached on both the reuse and build paths, which ends the suspension begun before the
		' hiding loop.
		Map.ResumeLayout()
	End Sub

End Class

' Handles the storm map's toolbar buttons: pan mode, stepping back through advisories, printing,
' toggling wind probability locations and loading public advisory text. The advisory step uses
' whichever storm set is displayed, active or archive, and moves its selected advisory back. It
' then replots the analysis and copies the matching advisory number into SelectedStorm. Each
' handler that changes map content ends with FinalizeMap(False).
Imports System.Data.SqlClient
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition
Imports Syncfusion.Windows.Forms

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

#Region " Main Form Declarations "
    ''' <summary>
    ''' Created on the first pan click from the Hand_Move resource and reused on later clicks.
    ''' </summary>
    Private _panCursor As Cursor


#End Region

#Region "Form and Menu Event Declarations"

#Region "Main Form Events"
    Private Sub PanButton_Click(sender As System.Object, e As System.EventArgs) Handles PanButton.Click
        _modeInterOver.MapMode = MapMoveMode.Pan
        ' Gives the pan button and the area-select button contrasting border and appearance
        ' styles.
        PanButton.BorderStyleAdv = CType(4, ButtonAdvBorderStyle)
        PanButton.Appearance = CType(4, ButtonAppearance)
        AreaSelectButton.BorderStyleAdv = CType(10, ButtonAdvBorderStyle)
        AreaSelectButton.Appearance = CType(3, ButtonAppearance)
        If _panCursor Is Nothing Then
            _panCursor = New Cursor(My.Resources.Hand_Move.GetHicon)
        End If
        StormMap.Cursor = _panCursor
        ' Also records the pan cursor in StormMapCursor.
        StormMapCursor = StormMap.Cursor
        StormMap.Focus()
    End Sub
    Private Sub PreviousAdvisoryButton_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles PreviousAdvisoryButton.MouseDown
        ' Before stepping, drops any alternate track, resets the forecast hour to 0 and stops the
        ' animation timer.
        DropAlternateTrack()
        FcstHour = 0

        If AnimateTimer.Enabled Then
            AnimateTimer.Enabled = False
        End If

        ' A right click steps back three records and any other button steps back one. The result
        ' is clamped at 1 with a beep, so from record 2 a right click gives -1, which becomes 1.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            CurrentStormThisRecord = CurrentStormThisRecord - 3
        Else
            CurrentStormThisRecord = CurrentStormThisRecord - 1
        End If
        EllipseHr = 0
        If CurrentStormThisRecord < 1 Then
            CurrentStormThisRecord = 1
            Beep()
        End If
        If activeStorms.Display Then

            ' The storm's own step is 1 for a left click and 3 otherwise. The next line then
            ' replaces CurrentStormThisRecord with that advisory's count position.
            activeStorms.SelectedStorm().SelectPreviousAdvisory(IIf(e.Button = Windows.Forms.MouseButtons.Left, 1, 3))
            CurrentStormThisRecord = activeStorms.SelectedStorm().SelectedAdvisory.AdvisoryCountPosition
            PlotIsForActives = True
            ' Plots twice, first with ErrorEllipsePlus34 set and then with it cleared, so the flag
            ' ends up False.
            AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
            DoAnalysisPlot()
            AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
            DoAnalysisPlot()

        Else

            archiveStorms.SelectedStorm().SelectPreviousAdvisory(IIf(e.Button = Windows.Forms.MouseButtons.Left, 1, 3))
            CurrentStormThisRecord = archiveStorms.SelectedStorm().SelectedAdvisory.AdvisoryCountPosition
            AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
            DoAnalysisPlot()
            AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
            DoAnalysisPlot()

        End If
        ' Both blocks use CurrentStormThisRecord as the second index, and each runs when its shape
        ' set is loaded.
        If ActiveStormShapesAreLoaded Then
            SelectedStorm.AdvisoryNumber = AdvisoryStats(SelectedStorm.ActiveIndex, CurrentStormThisRecord).AdvisoryNumber
        End If
        If ArchiveStormShapesAreLoaded Then
            SelectedStorm.AdvisoryNumber = ArchiveAdvisoryStats(SelectedStorm.ArchiveIndex, CurrentStormThisRecord).AdvisoryNumber
        End If
        FinalizeMap(False)
    End Sub
    Private Sub PrintToolStripButton_Click(sender As Object, e As System.EventArgs) Handles PrintToolStripButton.Click
        ShowPrintForm()

    End Sub
    Private Sub ProbsButton_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ProbsButton.MouseDown
        ' Flips the wind probability location display on every press, then redraws.
        _mapMaster.MapDisplaySettings.DisplayWindProbabilityLocations =
            Not _mapMaster.MapDisplaySettings.DisplayWindProbabilityLocations

        FinalizeMap(False)
    End Sub

#End Region

    ''' <summary>
    '''     Handles the Click event of the rdoPubAdv radio button (the public advisory text).
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    Private Sub PublicAdvyButton_Click(sender As System.Object, e As System.EventArgs) Handles rdoPubAdv.Click

        ' Passes "pub" to select the public advisory text.
        LoadArchiveAdvisoryText("pub")

    End Sub
#End Region
End Class

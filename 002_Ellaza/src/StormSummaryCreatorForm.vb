' Builds a PDF storm summary for one advisory of the selected storm and saves it where the user
' chooses. CreateStormSummary loads the public or marine advisory text into an AdvisorySplitter
' and renders a narrative, a snapshot of the map control and the full advisory text into a fresh
' EO.Pdf document. Optional wind-timing and evacuation-timing sections are added depending on
' check boxes and on locations picked through dialogs. CreatePDF rebuilds the whole document
' before saving, so any check-box or location change is picked up, and the View button is disabled
' after each change. Most storm, forecast and location data comes from shared program state such
' as Advisory1, PointForecast and EvacScenario, so those must be current before a summary is
' built.
#Region "Imports"

Imports System.IO

#End Region

Public Class StormSummaryCreatorForm : Inherits HurrevacBaseForm

#Region "_______Private Variables________"

    ''' <summary>
    ''' True makes GetAdvisoryText ask for the "pub" advisory file; False asks for the "mar" file.
    ''' </summary>
    Private _pubFile As Boolean = True 'public or marine advisory
    ''' <summary>
    ''' The map whose current view is copied as a bitmap into the PDF; when it is Nothing, toggling
    ''' the advisory-text box does not rebuild the summary.
    ''' </summary>
    Private _map As ThinkGeo.MapSuite.DesktopEdition.WinformsMap
    ''' <summary>
    ''' Only ever reset to False here, after each rebuild of the summary.
    ''' </summary>
    Private _textChangedByUser As Boolean = False
    ''' <summary>
    ''' Set after a successful save and cleared on every rebuild or wind-report refresh; the Cancel
    ''' button asks for confirmation while it is False.
    ''' </summary>
    Private _saved As Boolean = False
    ''' <summary>
    ''' Path of the last saved PDF, opened by the View button; it stays empty until the first
    ''' successful save.
    ''' </summary>
    Private _fileName As String = String.Empty
    ''' <summary>
    ''' Parsed advisory for the current summary; replaced each time CreateStormSummary or
    ''' SummaryFormSetup runs.
    ''' </summary>
    Private _advisory As AdvisorySplitter
    'Fields to hold = wind report data
    Private peakWindSpeed As Integer = 0
    ''' <summary>
    ''' Working values for the wind-timing section, filled by CalculateWindSpeedsFromReport and read
    ''' by GetPeakWindTime and WindArrivalAndDuration, so that method must run before the other two.
    ''' </summary>
    Private windWhen As String = String.Empty
    Private windVal As String = String.Empty
    Private mphSpeed As String = String.Empty
    Private tsWindWhen As String = String.Empty
    Private stsWindWhen As String = String.Empty
    Private hfWindWhen As String = String.Empty
    ''' <summary>
    ''' Hour counts at or above 34, 50 and 64 kt within the 0-72 hour forecast.
    ''' </summary>
    Private tsDuration As Integer = 0
    Private stsDuration As Integer = 0
    Private hfDuration As Integer = 0
    ''' <summary>
    ''' Document and renderer are recreated by each CreateStormSummary call; every section writer
    ''' appends to this render, so they only work after a rebuild.
    ''' </summary>
    Private PDFdoc As EO.Pdf.PdfDocument
    Private render As EO.Pdf.Acm.AcmRender
    ''' <summary>
    ''' Placeholder text shown in the evacuation location box until a scenario is chosen; the
    ''' evacuation section is skipped while it is shown.
    ''' </summary>
    Private Const SELECT_LOC As String = "<select location>"
    Private _windReportText() As String
    Private _theStorm As Storm

#End Region

#Region "_______Properties________"

    ''' <summary>
    ''' Read-only view of _advisory, used for the labels at the top of the form.
    ''' </summary>
    Private ReadOnly Property Advisory() As AdvisorySplitter
        Get
            Return _advisory
        End Get
    End Property

    ''' <summary>
    ''' Chooses the active or archive index of the selected storm, following SummaryStormIsActive,
    ''' for the zoom calls.
    ''' </summary>
    Private ReadOnly Property StormIndex() As Integer
        Get
            If SummaryStormIsActive Then
                Return SelectedStorm.ActiveIndex
            Else
                Return SelectedStorm.ArchiveIndex
            End If
        End Get
    End Property

    ''' <summary>
    ''' A storm counts as active only when its ActiveIndex is positive; an index of 0 falls back to
    ''' the archive index.
    ''' </summary>
    Private ReadOnly Property SummaryStormIsActive() As Boolean
        Get
            Return SelectedStorm.ActiveIndex > 0
        End Get
    End Property

#End Region

#Region "_______Form Level Methods________"

    ''' <summary>
    ''' Stores the advisory type, the map control and the storm; nothing is loaded until the Load
    ''' event.
    ''' </summary>
    Public Sub New(ByVal pubFile As Boolean, ByVal mapControl As ThinkGeo.MapSuite.DesktopEdition.WinformsMap, ByVal theStorm As Storm)
        'This call is required by the Windows Form Designer.
        Me.Visible = False
        InitializeComponent()

        _pubFile = pubFile

        _map = mapControl

        _theStorm = theStorm
    End Sub

    ''' <summary>
    ''' The EO.Pdf license is registered before any PDF object is created in SummaryFormSetup.
    ''' </summary>
    Private Sub StormSummaryForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False
        EO.Pdf.Runtime.AddLicense("YOUR-EO-PDF-LICENSE-KEY")
        SummaryFormSetup()
    End Sub

#End Region

#Region "_______Public Routines________"

#End Region

#Region "_______Control events________"

    ''' <summary>
    ''' Rebuilds, then offers to save, the summary.
    ''' </summary>
    Private Sub btnCreatePDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreatePDF.Click
        CreatePDF()
    End Sub

    ''' <summary>
    ''' Opens the saved file with the shell's default handler; the button is enabled only after a
    ''' successful save.
    ''' </summary>
    Private Sub btnViewPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewPDF.Click
        Process.Start(_fileName)
    End Sub

    ''' <summary>
    ''' Closes straight away once the summary has been saved; otherwise the user must confirm with
    ''' Yes.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If Not _saved Then
            If MsgBox("The summary has not been saved.  Are you sure you want to close?", vbYesNo, "Discard Changes?") = vbNo Then
                Exit Sub
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilding is needed because the advisory text is appended at the end of the PDF and is also
    ''' named in the watches-and-warnings sentence.
    ''' </summary>
    Private Sub chkAdvisoryText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAdvisoryText.CheckedChanged
        If _map Is Nothing Then
            Exit Sub
        Else
            CreateStormSummary()
            btnViewPDF.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Checking the box with no location chosen opens the scenario dialog at once; if that dialog
    ''' is cancelled the box is unchecked again.
    ''' </summary>
    Private Sub chkEvacTiming_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEvacTiming.CheckedChanged
        If chkEvacTiming.Checked Then
            If txtEvacReportLocation.Text = SELECT_LOC Then txtEvacReportLocation_Click(Me, Nothing)
            btnViewPDF.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Rerunning the wind report on check keeps the shared report data in step with the chosen
    ''' county; any change makes the saved file stale, so View is disabled.
    ''' </summary>
    Private Sub chkWindTiming_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWindTiming.CheckedChanged
        If chkWindTiming.Checked = True Then
            AddWindReport()
        End If
        btnViewPDF.Enabled = False
    End Sub

    ''' <summary>
    ''' The county dialog sets the shared SelectedCounty, which TimingLocationDisplay then reads.
    ''' </summary>
    Private Sub txtTimingReportLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTimingReportLocation.Click
        Dim res As DialogResult = SelectCountyForm.ShowDialog
        If res = DialogResult.OK Then
            TimingLocationDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Any result other than OK resets the box to the placeholder and unchecks evacuation timing,
    ''' so a summary is never built with no scenario.
    ''' </summary>
    Private Sub txtEvacReportLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEvacReportLocation.Click
        Dim res As DialogResult = EvacScenarioSelectForm.ShowDialog
        If res = DialogResult.OK Then
            EvacLocationDisplay()
        Else
            txtEvacReportLocation.Text = SELECT_LOC
            chkEvacTiming.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Enter in the box behaves like a click and opens the scenario dialog.
    ''' </summary>
    Private Sub txtEvacReportLocation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtEvacReportLocation.KeyDown
        If e.KeyCode = Keys.Return Then txtEvacReportLocation_Click(Me, Nothing)
    End Sub

    ''' <summary>
    ''' The hand cursor shows the read-only box acts like a button.
    ''' </summary>
    Private Sub txtEvacReportLocation_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEvacReportLocation.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub txtEvacReportLocation_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEvacReportLocation.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Enter in the box behaves like a click and opens the county dialog.
    ''' </summary>
    Private Sub txtTimingReportLocation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTimingReportLocation.KeyDown
        If e.KeyCode = Keys.Return Then txtTimingReportLocation_Click(Me, Nothing)
    End Sub

    Private Sub txtTimingReportLocation_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTimingReportLocation.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub txtTimingReportLocation_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTimingReportLocation.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region "_______Local Routines________"

    ''' <summary>
    ''' Builds the first summary so the labels can be filled, then loads the advisory text again on
    ''' its own to check it loaded; on failure the user is told and the form closes.
    ''' </summary>
    Private Sub SummaryFormSetup()
        Me.Visible = False
        Me.SuspendLayout()
        CreateStormSummary()
        lblStormName.Text = _advisory.HeaderText
        lblAdvisory.Text = "Advisory " & Me.Advisory.AdvisoryNumber & " (" & Me.Advisory.AdvisoryDateTime & ")"
        Me.ResumeLayout()
        Me.Visible = True

        ' Same "pub"/"mar" choice that CreateStormSummary makes.
        Dim FilType As String = "pub"
        If Me._pubFile = False Then FilType = "mar"
        Me._advisory = New AdvisorySplitter(Me.GetAdvisoryText(FilType), _theStorm)
        If _advisory Is Nothing OrElse Not _advisory.AdvisoryTextLoaded Then
            MsgBox("The storm advisory data was not successfully loaded.  This can occur if new data is being downloaded.  Please wait until all downloads finish, and then reopen the Storm Summary creator.", MsgBoxStyle.OkOnly, "Storm Data Not Loaded")
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns the advisory text for "pub" or "mar", downloading the file first when no local copy
    ''' exists. A missing public file falls back to the marine file. When the file can't be read or
    ''' holds a web page, a readable explanation is returned instead of advisory text.
    ''' </summary>
    Private Function GetAdvisoryText(ByVal FilType As String) As String

        Dim DidGet As Boolean
        Dim WasNoFil As Boolean
        Dim RemoteFilSpec As String = String.Empty
        Dim LocalFilSpec As String = String.Empty
        Dim FileFromDir As String = String.Empty
        Dim Buffer As String = String.Empty
        Dim TxtString As String = String.Empty

        ' Any other FilType leaves both paths empty, so no file is found and the download is tried
        ' with an empty name.
        Select Case FilType.Trim.ToLower
            Case "mar"
                RemoteFilSpec = RemoteRetrieveMARFilSpec
                LocalFilSpec = LocalRetrieveMARFilSpec
            Case "pub"
                RemoteFilSpec = RemoteRetrievePUBFilSpec
                LocalFilSpec = LocalRetrievePUBFilSpec
        End Select

        ' The spec values may be Nothing; empty strings keep the File.Exists and concatenation
        ' calls below from failing.
        If RemoteFilSpec Is Nothing Then RemoteFilSpec = String.Empty
        If LocalFilSpec Is Nothing Then LocalFilSpec = String.Empty

        ' An existing local copy is reused and not downloaded again.
        If Not File.Exists(LocalFilSpec) Then
            RemoteFilSpec = PrimaryWebSiteURL & "/AdvyText/" & RemoteFilSpec
            Call mod_WebAndFiles.GetWebFile(RemoteFilSpec, LocalFilSpec, DidGet)
        End If

        'GOM special order
        If FilType.Trim.ToLower = "pub" AndAlso Not File.Exists(LocalFilSpec) Then
            ' Retries with the marine file names, following the same download-if-missing rule.
            RemoteFilSpec = RemoteRetrieveMARFilSpec
            LocalFilSpec = LocalRetrieveMARFilSpec
            If RemoteFilSpec Is Nothing Then RemoteFilSpec = String.Empty
            If LocalFilSpec Is Nothing Then LocalFilSpec = String.Empty
            If Not File.Exists(LocalFilSpec) Then
                RemoteFilSpec = PrimaryWebSiteURL & "/AdvyText/" & RemoteFilSpec
                Call mod_WebAndFiles.GetWebFile(RemoteFilSpec, LocalFilSpec, DidGet)
            End If
        End If

        ' When no file exists and the download did not report success, the empty TxtString is
        ' returned unchanged.
        If Not File.Exists(LocalFilSpec) AndAlso Not DidGet Then
            'NOOP - There were too many unreported comm errors to try 4 times
        Else
            ' Dir returns the file name when the path matches an existing file, and an empty
            ' string otherwise.
            FileFromDir = Dir(LocalFilSpec)
            If FileFromDir.Trim.Length > 0 Then
                TxtString = File.ReadAllText(LocalFilSpec)
                ' The first line is read again through VB file number 1 only to test it for
                ' "DOCTYPE"; FileClose with no arguments closes every file opened this way.
                FileOpen(1, LocalFilSpec, OpenMode.Input)
                If Not EOF(1) Then Buffer = LineInput(1)
                FileClose()

                ' A first line containing "DOCTYPE" means an HTML page was saved in place of the
                ' advisory, so the text is replaced below.
                If InStr(Buffer, "DOCTYPE") > 0 Then WasNoFil = True
            Else
                TxtString = CRLF(1) & "The Advisory Text for " & SelectedStorm.StormName & " Advisory " & SelectedStorm.AdvisoryNumber & " was not downloaded." & CRLF(1) & "Either it was not found on the stormadvisories.example Website, or there was a problem in downloading." & CRLF(1) & "Please ensure that your computer is connected to the internet."
            End If

            If WasNoFil Then
                TxtString = CRLF(1) & "The Advisory Text for " & SelectedStorm.StormName & " Advisory " & SelectedStorm.AdvisoryNumber & " was not found on the Hurrevac Server." & CRLF(1) & "If this is a current storm you can try again later with Update Now button."
            End If
        End If

        Return TxtString

    End Function

    ''' <summary>
    ''' Builds the whole PDF in memory: heading, storm narrative, optional watches and warnings
    ''' paragraph, map image, optional wind and evacuation sections, and optional full advisory
    ''' text. It always returns True and leaves the summary marked unsaved.
    ''' </summary>
    Private Function CreateStormSummary() As Boolean
        Dim pub As String = "pub"
        If _pubFile = False Then pub = "mar"
        _advisory = New AdvisorySplitter(Me.GetAdvisoryText(pub), _theStorm)

        'set text
        'PDF Creation Code
        PDFdoc = New EO.Pdf.PdfDocument()

        ' Every later Render call appends to this document in order, so the sequence of calls
        ' below is the page layout.
        render = New EO.Pdf.Acm.AcmRender(PDFdoc)

        'Heading
        Dim textLine As New EO.Pdf.Acm.AcmText()
        ' Storm heading in bold 16 pt, then the advisory time and information lines in 10 pt.
        textLine = New EO.Pdf.Acm.AcmText(_advisory.HeaderText)
        textLine.Style.FontStyle = 1
        textLine.Style.FontSize = 16
        textLine.Style.FontName = "Arial"
        render.Render(textLine)
        textLine = New EO.Pdf.Acm.AcmText(_advisory.AdvisoryDateTime)
        textLine.Style.FontStyle = 0
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)

        textLine = New EO.Pdf.Acm.AcmText(_advisory.InformationOutput)
        textLine.Style.FontStyle = FontStyle.Italic
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)
        ' Two empty paragraphs leave a blank gap before the narrative.
        Dim acmParagraph As New EO.Pdf.Acm.AcmParagraph
        render.Render(acmParagraph)
        acmParagraph = New EO.Pdf.Acm.AcmParagraph
        render.Render(acmParagraph)
        textLine = New EO.Pdf.Acm.AcmText
        ' A positive category puts the category description before the name; category 0 or lower
        ' is written as a tropical storm.
        If _advisory.StormCategory > 0 Then
            textLine.Text = _advisory.StormCategroyDesc()
        End If
        textLine.Text &= _advisory.StormName
        textLine.Text &= " is currently a "
        If _advisory.StormCategory > 0 Then
            textLine.Text &= "Category "
            textLine.Text &= _advisory.StormCategory.ToString
            textLine.Text &= " "
            textLine.Text &= _advisory.MajorStormModifier
            textLine.Text &= _advisory.StormCategroyDesc.ToLower
        Else
            textLine.Text &= "tropical storm "
        End If
        textLine.Text &= "on the Saffir-Simpson Hurricane Wind Scale, with maximum sustained winds of "
        textLine.Text &= _advisory.MaxSustainedWindsMPH
        textLine.Text &= " mph ("
        textLine.Text &= _advisory.MaxSustainedWindsKTS
        textLine.Text &= " kts)"
        Dim stormSpeedText As String
        ' At forecast hour 0 the advisory's own speed is used; at other hours the plotted storm
        ' speed is used. Speeds are in knots and multiplied by 1.1508 for mph, so 10 kt gives
        ' CInt(11.508) = 12, shown as "12 mph"; the "##" format prints a speed of 0 as an empty
        ' string.
        If FcstHour = 0 Then
            Dim tempSpeed As Short = Advisory1(CurrentStormThisRecord).AdvySpeed
            If tempSpeed = 99 Then
                'Speed from advisory is missing, so need to rely on storm plot speed, which must be available
                tempSpeed = Math.Round(StormSpeed(FcstHour))
            End If
            If AdvisoryLabelsWanted.SpeedsInMPH Then
                stormSpeedText = Format(CInt(tempSpeed * 1.1508), "##") & " mph"
            Else
                stormSpeedText = Format(CInt(tempSpeed), "##") & " kts"
            End If
        Else
            If AdvisoryLabelsWanted.SpeedsInMPH Then
                stormSpeedText = Format(CInt(StormSpeed(FcstHour) * 1.1508), "##") & " mph"
            Else
                stormSpeedText = Format(CInt(StormSpeed(FcstHour)), "##") & " kts"
            End If
        End If

        Dim Characteristics() As AdvisoryRecord
        Dim X As Integer
        Dim Direc As String = String.Empty
        Dim NSEWX As String = String.Empty
        Dim Azimuth As Short
        Dim InitLatLast As Single
        Dim InitLonLast As Single
        ' Characteristics and Advisory1 refer to the same record array; X is the current record.
        Characteristics = Advisory1
        X = CurrentStormThisRecord
        InitLatLast = 0 : InitLonLast = 0
        ' The previous fix is read only when a record before the current one exists; otherwise the
        ' start point stays at 0,0.
        If CurrentStormThisRecord > 1 Then
            InitLatLast = Advisory1(CurrentStormThisRecord - 1).InitLat
            InitLonLast = Advisory1(CurrentStormThisRecord - 1).InitLon
        End If
        ' ComputeAzimuth returns a 16-point compass code for the move from the previous position
        ' to the current one; the Select turns it into words, and any other code leaves Direc
        ' empty.
        ComputeAzimuth(InitLatLast, InitLonLast, Characteristics(X).InitLat, Characteristics(X).InitLon, Azimuth, NSEWX)
        Select Case NSEWX
            Case "N" : Direc = "north"
            Case "NNE" : Direc = "north-northeast"
            Case "NE" : Direc = "northeast"
            Case "ENE" : Direc = "east-northeast"
            Case "E" : Direc = "east"
            Case "ESE" : Direc = "east-southeast"
            Case "SE" : Direc = "southeast"
            Case "SSE" : Direc = "south-southeast"
            Case "S" : Direc = "south"
            Case "SSW" : Direc = "south-southwest"
            Case "SW" : Direc = "southwest"
            Case "WSW" : Direc = "west-southwest"
            Case "W" : Direc = "west"
            Case "WNW" : Direc = "west-northwest"
            Case "NW" : Direc = "northwest"
            Case "NNW" : Direc = "north-northwest"
        End Select

        textLine.Text &= ", moving "
        textLine.Text &= Direc
        textLine.Text &= " at "
        textLine.Text &= stormSpeedText
        textLine.Text &= ".  "

        textLine.Text &= "The estimated minimum central pressure is "
        ' Str adds a leading space for positive numbers, which Trim removes.
        textLine.Text &= Str(Advisory1(CurrentStormThisRecord).AdvyPress).Trim
        textLine.Text &= " mb.  "

        Dim radRaw As Integer
        Dim tsRad As Integer
        Dim hfRad As Integer
        Dim tsRadKM As Integer
        Dim hfRadKM As Integer
        ' The hurricane-force radius is the largest of the four quadrant 64 kt radii, in nautical
        ' miles: NE 40, NW 30, SE 60, SW 20 gives 60, which is then converted to km and to miles.
        ' A radius of 0 leaves out the sentence.
        radRaw = Characteristics(X).Init64NE
        radRaw = Math.Max(radRaw, Characteristics(X).Init64NW)
        radRaw = Math.Max(radRaw, Characteristics(X).Init64SE)
        radRaw = Math.Max(radRaw, Characteristics(X).Init64SW)
        hfRadKM = radRaw
        hfRadKM = NauticalMilesToKilometersINTRounded5(hfRadKM)
        hfRad = NauticalMilesToMilesRounded5(radRaw)
        'Below outputs hurricane force wind swath radii, if one is present
        If hfRad > 0 Then
            textLine.Text &= "Hurricane-force winds extend outward up to "
            textLine.Text &= hfRad.ToString
            textLine.Text &= " miles ("
            textLine.Text &= hfRadKM.ToString
            textLine.Text &= " km) from the storm center.  "
        End If
        ' Same largest-quadrant rule for the 34 kt tropical-storm radii.
        radRaw = Characteristics(X).Init34NE
        radRaw = Math.Max(radRaw, Characteristics(X).Init34NW)
        radRaw = Math.Max(radRaw, Characteristics(X).Init34SE)
        radRaw = Math.Max(radRaw, Characteristics(X).Init34SW)
        tsRadKM = radRaw
        tsRadKM = NauticalMilesToKilometersINTRounded5(tsRadKM)
        tsRad = NauticalMilesToMilesRounded5(radRaw)
        'Below outputs tropical storm force wind swath radii, if one is present
        If tsRad > 0 Then
            textLine.Text &= "Tropical storm-force winds extend outward up to "
            textLine.Text &= tsRad.ToString
            textLine.Text &= " miles ("
            textLine.Text &= tsRadKM.ToString
            textLine.Text &= " km) from the storm center.  "
        End If

        textLine.Style.FontStyle = 0
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        textLine.Style.LineSpacing = 0.15
        render.Render(textLine)
        render.Render(New EO.Pdf.Acm.AcmParagraph)

        ' Names the watch and warning types in the advisory, then says whether they show on the
        ' map and whether the advisory text is appended.
        If _advisory.HasWatchesAndWarnings Then
            'Continuation on HurricaneWarning:
            textLine = New EO.Pdf.Acm.AcmText
            textLine.Text &= "Certain coastal locations are under "
            Dim intCount As Boolean = True
            ' The four-type case comes first, then the four three-type cases, then the six pairs,
            ' then single types. Because each earlier test needs more flags, the first match is
            ' always the fullest list; reordering would drop types from the sentence.
            If _advisory.HasHurricaneWarning AndAlso _advisory.HasHurricaneWatch AndAlso _advisory.HasTropicalStormWarning AndAlso _advisory.HasTropicalStormWatch Then
                textLine.Text &= "Hurricane Warning, Hurricane Watch, Tropical Storm Warning, and Tropical Storm Watch"
            ElseIf _advisory.HasHurricaneWarning AndAlso _advisory.HasHurricaneWatch AndAlso _advisory.HasTropicalStormWarning Then
                textLine.Text &= "Hurricane Warning, Hurricane Watch, and Tropical Storm Warning"
            ElseIf _advisory.HasHurricaneWarning AndAlso _advisory.HasHurricaneWatch AndAlso _advisory.HasTropicalStormWatch Then
                textLine.Text &= "Hurricane Warning, Hurricane Watch, and Tropical Storm Watch"
            ElseIf _advisory.HasHurricaneWarning AndAlso _advisory.HasTropicalStormWarning AndAlso _advisory.HasTropicalStormWatch Then
                textLine.Text &= "Hurricane Warning, Tropical Storm Warning, and Tropical Storm Watch"
            ElseIf _advisory.HasHurricaneWatch AndAlso _advisory.HasTropicalStormWarning AndAlso _advisory.HasTropicalStormWatch Then
                textLine.Text &= "Hurricane Watch, Tropical Storm Warning, and Tropical Storm Watch"
            ElseIf _advisory.HasHurricaneWarning AndAlso _advisory.HasHurricaneWatch Then
                textLine.Text &= "Hurricane Warning and Hurricane Watch"
            ElseIf _advisory.HasHurricaneWarning AndAlso _advisory.HasTropicalStormWatch Then
                textLine.Text &= "Hurricane Warning and Tropical Storm Watch"
            ElseIf _advisory.HasHurricaneWarning AndAlso _advisory.HasTropicalStormWarning Then
                textLine.Text &= "Hurricane Warning and Tropical Storm Warning"
            ElseIf _advisory.HasHurricaneWatch AndAlso _advisory.HasTropicalStormWatch Then
                textLine.Text &= "Hurricane Watch and Tropical Storm Watch"
            ElseIf _advisory.HasHurricaneWatch AndAlso _advisory.HasTropicalStormWarning Then
                textLine.Text &= "Hurricane Watch and Tropical Storm Warning"
            ElseIf _advisory.HasTropicalStormWarning AndAlso _advisory.HasTropicalStormWatch Then
                textLine.Text &= "Tropical Storm Warning and Tropical Storm Watch"
            ElseIf intCount = _advisory.HasHurricaneWarning Then
                textLine.Text &= "Hurricane Warning"
            ElseIf intCount = _advisory.HasHurricaneWatch Then
                textLine.Text &= "Hurricane Watch"
            ElseIf intCount = _advisory.HasTropicalStormWarning Then
                textLine.Text &= "Tropical Storm Warning"
            ElseIf intCount = _advisory.HasTropicalStormWatch Then
                textLine.Text &= "Tropical Storm Watch"
            End If
            ' WarningsWantedOn is the shared switch for drawing warnings on the map.
            If WarningsWantedOn Then
                textLine.Text &= " as illustrated in the map below"
            End If
            If chkAdvisoryText.Checked Then
                textLine.Text &= ".  The geographic extents of these watches and warnings are detailed in the advisory text at the end of this report."
            Else
                textLine.Text &= "."
            End If

            textLine.Style.FontStyle = 0
            textLine.Style.FontName = "Arial"
            textLine.Style.FontSize = 10
            textLine.Style.LineSpacing = 0.15
            render.Render(textLine)
            render.Render(New EO.Pdf.Acm.AcmParagraph)

        End If 'Watches and warnings narrative

        'Get a bitmap from the map control
        Dim mapImage As Bitmap = _map.GetBitmap(_map.Width, _map.Height)
        ' The image is sized so its longer side is 6 and the aspect ratio is kept: an 800 x 600
        ' map gives width 6 and height 6 * 600 / 800 = 4.5.
        Dim acmImage As New EO.Pdf.Acm.AcmImage(mapImage)
        If mapImage.Width > mapImage.Height Then
            acmImage.Style.Width = 6
            acmImage.Style.Height = 6 * (CType(mapImage.Height, Double) / CType(mapImage.Width, Double))
        Else
            acmImage.Style.Width = 6 * (CType(mapImage.Width, Double) / CType(mapImage.Height, Double))
            acmImage.Style.Height = 6
        End If

        'Image to the render
        render.Render(acmImage)

        'Add data from other forms
        If chkWindTiming.Checked Then
            ' The wind report is rerun before its text is written so the point forecast matches
            ' the selected county.
            AddWindReport()
            AddWindReportText()
        End If

        ' The evacuation section follows the wind section, and AddEvacReportText reads
        ' chkWindTiming to choose between a page break and a gap.
        If chkEvacTiming.Checked Then
            AddEvacReportText()
        End If

        'Add full text to the end
        If chkAdvisoryText.Checked AndAlso _advisory.AdvisoryTextLoaded Then
            ' The full advisory starts on its own page; AutoTrim False keeps its spacing and line
            ' breaks.
            render.Render(New EO.Pdf.Acm.AcmPageBreak)
            textLine = New EO.Pdf.Acm.AcmText(_advisory.FullAdvisoryText.Trim)
            textLine.AutoTrim = False
            textLine.Style.FontStyle = 0
            textLine.Style.FontName = "Arial"
            textLine.Style.FontSize = 10
            textLine.Style.LineSpacing = 0.15
            render.Render(textLine)
        End If

        ' Each rebuild makes any saved file stale until CreatePDF saves again.
        _textChangedByUser = False
        _saved = False

        Return True

    End Function

    ''' <summary>
    ''' Zooms the map, rebuilds the document so it holds the current view and options, adds page
    ''' headers and asks where to save.
    ''' </summary>
    Private Sub CreatePDF()
        lblPDFCreated.Text = String.Empty
        Dim userChoice As Windows.Forms.DialogResult

        ' The zoom runs before the rebuild because the map bitmap is taken during
        ' CreateStormSummary.
        If SummaryStormIsActive Then
            ZoomToActiveStorm(StormIndex, 15)
        Else
            ZoomToArchiveStorm(StormIndex, 15)
        End If

        'First, recreate the summary with default text
        If Not CreateStormSummary() Then

        End If
        ' The page-header handler is attached only around this last empty render and removed right
        ' after, so it runs only for pages rendered by that call.
        AddHandler render.BeforeRenderPage, AddressOf BeforeRenderPage
        Dim tempTxt As New EO.Pdf.Acm.AcmText(String.Empty) : render.Render(tempTxt)
        RemoveHandler render.BeforeRenderPage, AddressOf BeforeRenderPage
        ' The suggested file name is the storm name and advisory number, for example "Name
        ' 12.pdf".
        SavePDFDialog1.FileName = _advisory.StormName & " " & _advisory.AdvisoryNumber & ".pdf"
        userChoice = SavePDFDialog1.ShowDialog
        'check result
        If userChoice = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        ElseIf SavePDFDialog1.FileName.Trim.Length > 0 Then
            Try
                'Save a new document.
                Dim doc As New EO.Pdf.PdfDocument
                ' Save the PDF to a file.
                PDFdoc.Save(SavePDFDialog1.FileName)
                ' _fileName changes only after the save succeeds, so a failed save keeps the
                ' earlier file viewable.
                _saved = True
                _fileName = SavePDFDialog1.FileName
                RemoveHandler render.BeforeRenderPage, AddressOf BeforeRenderPage

            Catch fileIsOpenEx As IOException
                MsgBox("The PDF file " & SavePDFDialog1.FileName & " cannont be saved.  Check to see if it is currently open.  If so, close it and save again, or enter a different file name.")
            Catch xEx As Exception
                MsgBox("An error occurred saving the PDF file " & SavePDFDialog1.FileName & CRLF(2) & "Error: " & xEx.Message)
            End Try
        End If

        ' View is enabled once any save has succeeded in this form, even if the latest one was
        ' cancelled.
        btnViewPDF.Enabled = _fileName.Trim.Length > 0
        If btnViewPDF.Enabled Then lblPDFCreated.Text = "PDF file created"

    End Sub

    ''' <summary>
    ''' Runs the shared analysis report for the selected county in summary mode, which fills
    ''' PointForecast and related data used by the wind section, then refreshes the location box.
    ''' </summary>
    Private Sub AddWindReport()
        CurrentReportName = "Wind Timing for Single Location-Summary"
        CurrentReportLocation = ReportLocation.Summary
        Clipboard.Clear()

        DoAnalysisReport(True)
        TimingLocationDisplay()

        _saved = False
    End Sub

    ''' <summary>
    ''' Appends the wind analysis on a new page: heading, probabilities for the nearest reporting
    ''' point, peak wind, then arrival and duration. With no county selected or no document built,
    ''' it unchecks the wind box and adds nothing.
    ''' </summary>
    Private Sub AddWindReportText()

        If SelectedCounty < 0 OrElse render Is Nothing Then
            chkWindTiming.Checked = False
            Exit Sub
        End If

        Dim paraText As String = "Wind Analysis for " & txtTimingReportLocation.Text.Trim

        ' Must run before GetPeakWindTime and WindArrivalAndDuration, which read the fields it
        ' sets.
        CalculateWindSpeedsFromReport()

        'Start the text on the next page
        render.Render(New EO.Pdf.Acm.AcmPageBreak)

        Dim textLine As New EO.Pdf.Acm.AcmText("Wind Analysis for " & txtTimingReportLocation.Text.Trim)
        textLine.Style.FontStyle = 1
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)

        textLine = New EO.Pdf.Acm.AcmText("(Based upon " & _advisory.StormCategroyDesc() & _advisory.StormName & " Advisory " & _advisory.AdvisoryNumber & ")")
        textLine.Style.FontStyle = 2
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)
        render.Render(New EO.Pdf.Acm.AcmParagraph)


        paraText = "Wind Probabilities"
        textLine = New EO.Pdf.Acm.AcmText(paraText)
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        ' Style 4 is used for each sub-heading in this section, while 1 and 2 are used for the
        ' main headings.
        textLine.Style.FontStyle = 4
        render.Render(textLine)

        textLine = New EO.Pdf.Acm.AcmText(ClosestWindProbabilityLocationToCounty)
        textLine.Style.FontStyle = FontStyle.Regular
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)

        render.Render(New EO.Pdf.Acm.AcmParagraph)

        render.Render(New EO.Pdf.Acm.AcmParagraph)

        paraText = "Peak Wind*"
        textLine = New EO.Pdf.Acm.AcmText(paraText)
        textLine.Style.FontStyle = 4
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)

        textLine = New EO.Pdf.Acm.AcmText(GetPeakWindTime)
        textLine.Style.FontStyle = FontStyle.Regular
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)

        render.Render(New EO.Pdf.Acm.AcmParagraph)
        render.Render(New EO.Pdf.Acm.AcmParagraph)

        paraText = "Wind Arrival and Duration*"
        textLine = New EO.Pdf.Acm.AcmText(paraText)
        textLine.Style.FontStyle = 4
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)

        WindArrivalAndDuration()

        textLine = New EO.Pdf.Acm.AcmText("* These wind estimations are limited to the first 72 hours (3 days) following advisory issuance, and are subject to " &
            "considerable forecast uncertainty and generalization, especially if the storm is distant.  Maximum sustained winds (the highest surface wind maintained" &
            " over a 1 minute period) are reported here.  Wind gusts and winds at higher elevations will be greater.")
        textLine.Style.FontStyle = FontStyle.Regular
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)

        render.Render(New EO.Pdf.Acm.AcmParagraph)

    End Sub

    ''' <summary>
    ''' Appends the evacuation timing for the chosen scenario: heading, decision time with its
    ''' clearance-time basis, then a fixed explanation. With no scenario chosen or no document
    ''' built, it unchecks the box and adds nothing.
    ''' </summary>
    Private Sub AddEvacReportText()
        If txtEvacReportLocation.Text <> SELECT_LOC AndAlso Not render Is Nothing Then
            'OK
        Else
            chkEvacTiming.Checked = False
            Exit Sub
        End If

        Dim paraText As String = "Evacuation Timing for " &
            EvacScenario(ChosenEvacLocation).CountyName.Trim & ", " &
            EvacScenario(ChosenEvacLocation).StateAbbrev.Trim.ToUpper
        paraText &= " " & EvacScenario(ChosenEvacLocation).ScenarioAbbrev.Trim & " Scenario"

        ' Reruns the shared analysis report in evacuation mode so the scenario's decision hour is
        ' current.
        CurrentReportName = "Evacuation Timing Single Location-Summary"
        CurrentReportLocation = ReportLocation.Summary
        DoAnalysisReport(True)

        ' After a wind section the text continues on the same page after a gap; otherwise it
        ' starts a new page.
        If chkWindTiming.Checked Then
            render.Render(New EO.Pdf.Acm.AcmParagraph)
            render.Render(New EO.Pdf.Acm.AcmParagraph)
        Else
            'Start the text on the next page
            render.Render(New EO.Pdf.Acm.AcmPageBreak)
        End If

        Dim textLine As New EO.Pdf.Acm.AcmText(paraText)
        textLine.Style.FontStyle = 1
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)

        textLine = New EO.Pdf.Acm.AcmText("(Based upon " & _advisory.StormCategroyDesc() & _advisory.StormName & " Advisory " & _advisory.AdvisoryNumber & ")")
        textLine.Style.FontStyle = 2
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)


        Dim acmParagraph As New EO.Pdf.Acm.AcmParagraph
        render.Render(acmParagraph)

        ' A negative MaxCategory is treated as 0 for the clearance-time lookup and the text.
        Dim intCount As Integer = _advisory.MaxCategory
        If intCount < 0 Then intCount = 0
        ' The decision time is the advisory time plus the scenario's DecisionHr. A time more than
        ' 72 hours after the advisory is reported as not computable.
        Dim dtDecisionTime As Date = _advisory.AdvisoryDateAndTime.AddHours(EvacScenario(ChosenEvacLocation).DecisionHr)
        If dtDecisionTime > _advisory.AdvisoryDateAndTime.AddHours(72) Then
            'Decision time can not be computed
            paraText = "An evacuation decision time for "
            paraText &= EvacScenario(ChosenEvacLocation).CountyName.Trim & ", "
            paraText &= EvacScenario(ChosenEvacLocation).StateAbbrev.Trim.ToUpper
            paraText &= " cannot be calculated because no winds are predicted for this location within the 72-hour forecast period."
        Else
            'Decision time can be computed
            paraText = "The Evacuation Decision Time calculated by Hurrevac for " &
                EvacScenario(ChosenEvacLocation).CountyName.Trim & ", " &
                EvacScenario(ChosenEvacLocation).StateAbbrev.Trim.ToUpper
            paraText &= " is "
            paraText &= dtDecisionTime.ToLongDateString
            paraText &= " at "
            Dim bShow24HourTime As Boolean = True
            If bShow24HourTime Then
                ' 24-hour clock to 12-hour text: 0 gives "12 AM", 9 gives "9 AM", 12 gives "12
                ' PM", 15 gives "3 PM".
                Select Case dtDecisionTime.Hour
                    Case Is = 0 : paraText &= "12 AM"
                    Case Is < 12 : paraText &= dtDecisionTime.Hour.ToString & " AM"
                    Case Is = 12 : paraText &= "12 PM"
                    Case Is > 12 : paraText &= CStr(dtDecisionTime.Hour - 12) & " PM"
                End Select
            End If
            paraText &= ".  This is based on a "
            ' The last ClrTime index is the category minus 1, floored at 0: category 3 reads index
            ' 2, and categories 0 and 1 both read index 0.
            paraText &= EvacScenario(ChosenEvacLocation).ClrTime(2, 1, IIf(intCount - 1 < 0, 0, intCount - 1)).ToString
            paraText &= " hour clearance time ("
            paraText &= EvacScenario(ChosenEvacLocation).ScenarioName.Trim
            paraText &= " - Category " & intCount.ToString & ", Occupancy: " & OccupancyTitle(EvacScenario(ChosenEvacLocation).Occupancy) & ", "
            paraText &= "Response: " & ResponseTitle(EvacScenario(ChosenEvacLocation).Response) & "."
        End If

        textLine = New EO.Pdf.Acm.AcmText(paraText)
        textLine.Style.FontStyle = FontStyle.Regular
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)

        acmParagraph = New EO.Pdf.Acm.AcmParagraph : render.Render(acmParagraph)

        acmParagraph = New EO.Pdf.Acm.AcmParagraph : render.Render(acmParagraph)

        paraText = "Hurrevac calculates evacuation decision times based on a worst case, direct hit scenario.  "
        paraText &= "The reporting of a decision time by the program does not necessarily imply that evacuation is necessary, "
        paraText &= "only that if an evacuation under this scenario was needed, actions would need to be initiated by this time in order to "
        paraText &= "allow enough time for completion before arrival of tropical storm-force winds."
        textLine = New EO.Pdf.Acm.AcmText(paraText)
        textLine.Style.FontStyle = FontStyle.Regular
        textLine.Style.FontName = "Arial"
        textLine.Style.FontSize = 10
        render.Render(textLine)

        render.Render(New EO.Pdf.Acm.AcmParagraph)

    End Sub

    ''' <summary>
    ''' Shows the selected county as name plus the first two characters of its CountyFIPS; with no
    ''' county selected it unchecks the wind box instead.
    ''' </summary>
    Private Sub TimingLocationDisplay()
        If SelectedCounty < 0 Then chkWindTiming.Checked = False : Exit Sub

        txtTimingReportLocation.Text = (EdgeCoordsArray(SelectedCounty).CountyName & ", " &
                     EdgeCoordsArray(SelectedCounty).CountyFIPS.Substring(0, 2).ToUpper).Trim
        btnViewPDF.Enabled = False
    End Sub

    ''' <summary>
    ''' Shows the chosen scenario's county and state; with none chosen it unchecks the evacuation
    ''' box.
    ''' </summary>
    Private Sub EvacLocationDisplay()
        If ChosenEvacLocation < 0 Then chkEvacTiming.Checked = False : Exit Sub

        txtEvacReportLocation.Text = (EvacScenario(ChosenEvacLocation).CountyName & ", " &
                      EvacScenario(ChosenEvacLocation).StateAbbrev.ToUpper).Trim
        btnViewPDF.Enabled = False
    End Sub

#End Region

#Region "_______Density Timing Information Methods________"

    ''' <summary>
    ''' Scans forecast hours 0 to 72 of PointForecast and records the peak wind and its time, plus
    ''' onset time and hour count for 34, 50 and 64 kt winds. The counts include every hour at or
    ''' above each threshold, contiguous or not.
    ''' </summary>
    Private Sub CalculateWindSpeedsFromReport()
        'Clear out fields when new sub is called
        peakWindSpeed = 0
        windWhen = String.Empty
        windVal = String.Empty
        mphSpeed = String.Empty
        hfDuration = 0
        stsDuration = 0
        tsDuration = 0

        ' For speeds 20, 36, 40, 36, 30 kt at hours 0-4: peak 40 at hour 2, tropical-storm onset
        ' at hour 1, duration 3, and no 50 or 64 kt hours.
        For X As Integer = 0 To 72
            If PointForecast(X).WindSpeed > peakWindSpeed Then
                'new max wind speed for forecast
                peakWindSpeed = PointForecast(X).WindSpeed
                Me.windWhen = FcstHourDateTime(X).ToString()
            End If

            ' The peak check runs first, so windWhen already holds this hour's time when a
            ' threshold is first reached. A speed that first meets a threshold always exceeds
            ' every earlier speed, so each onset time is the first hour at or above its threshold.
            If PointForecast(X).WindSpeed >= 64 Then
                'hurricane force winds - update duration
                If hfDuration = 0 Then
                    'start of hf winds
                    hfWindWhen = windWhen
                End If
                hfDuration += 1
            End If

            If PointForecast(X).WindSpeed >= 50 Then
                'strong ts winds - update duration
                If stsDuration = 0 Then
                    'start of sts winds
                    stsWindWhen = windWhen
                End If
                stsDuration += 1
            End If

            If PointForecast(X).WindSpeed >= 34 Then
                'ts winds - update duration
                If tsDuration = 0 Then
                    'Start of tropical storm winds
                    tsWindWhen = windWhen
                End If
                tsDuration += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' The peak time is reported only when the peak reaches 34 kt and falls within 72 hours after
    ''' the advisory. OrElse stops before CDate when the peak is under 34 kt, which is also when
    ''' windWhen may be empty.
    ''' </summary>
    Private Function GetPeakWindTime() As String
        If peakWindSpeed < 34 OrElse CDate(windWhen) > _advisory.AdvisoryDateAndTime.AddHours(72) OrElse CDate(windWhen) < _advisory.AdvisoryDateAndTime Then
            'no ts winds expected or peak ws is not within 72 hour forecast period
            Return "No tropical storm winds are predicted for " & txtTimingReportLocation.Text.Trim & " during the next 72 hours."
        End If

        'peak wind time
        Dim peakWindText As String = "Winds in "
        peakWindText &= txtTimingReportLocation.Text.Trim
        peakWindText &= " are projected to peak at "
        peakWindText &= peakWindSpeed.ToString.Trim
        peakWindText &= "kt/"
        ' Knots to mph with factor 1.15 and rounding: 64 kt gives 73.6, shown as 74.
        peakWindText &= Math.Round((peakWindSpeed * 1.15))
        peakWindText &= "mph"
        peakWindText &= " around "
        peakWindText &= CDate(windWhen).ToShortTimeString
        peakWindText &= " on "
        peakWindText &= CDate(windWhen).ToLongDateString

        Return peakWindText

    End Function

    ''' <summary>
    ''' Writes the arrival and duration paragraphs. Without 34 kt winds inside the 72-hour window, a
    ''' single "none predicted" line is written; otherwise three paragraphs cover the 34, 50 and 64
    ''' kt thresholds.
    ''' </summary>
    Private Sub WindArrivalAndDuration()
        Dim textLine As New EO.Pdf.Acm.AcmText
        ' IsDate is checked before CDate, so an onset that was never set goes to the "none
        ' predicted" branch instead of being converted.
        If peakWindSpeed < 34 OrElse Not IsDate(tsWindWhen) OrElse (CDate(tsWindWhen) > _advisory.AdvisoryDateAndTime.AddHours(72)) OrElse (CDate(tsWindWhen) < _advisory.AdvisoryDateAndTime) Then
            'Make note that tropical storm winds are not forecast
            textLine.Text = "No tropical storm winds are predicted for " & txtTimingReportLocation.Text.Trim & " during the next 72 hours."

            textLine.Style.FontStyle = FontStyle.Regular
            textLine.Style.FontName = "Arial"
            textLine.Style.FontSize = 10
            render.Render(textLine)

            render.Render(New EO.Pdf.Acm.AcmParagraph)
        Else    'there are ts winds forecast for this location
            textLine.Text = "Tropical storm-force winds (34kt/39mph) are forecast to begin in "
            textLine.Text &= txtTimingReportLocation.Text.Trim
            textLine.Text &= " on "
            textLine.Text &= CDate(tsWindWhen).ToLongDateString
            textLine.Text &= " at "
            textLine.Text &= CDate(tsWindWhen).ToShortTimeString.ToString
            textLine.Text &= ".  Winds of this magnitude or higher are forecast to continue for "
            textLine.Text &= tsDuration.ToString
            textLine.Text &= " hours."

            textLine.Style.FontStyle = FontStyle.Regular
            textLine.Style.FontName = "Arial"
            textLine.Style.FontSize = 10
            render.Render(textLine)

            render.Render(New EO.Pdf.Acm.AcmParagraph)

            ' Special TS winds (1 val for sts, htf, and tropical storm warning)
            textLine = New EO.Pdf.Acm.AcmText
            ' A zero count means the threshold was never reached, so its onset time is not read.
            If stsDuration > 0 Then
                textLine.Text &= "Strong tropical storm-force winds (50kt/58mph) are forecast to begin in "
                textLine.Text &= txtTimingReportLocation.Text.Trim
                textLine.Text &= " on "
                textLine.Text &= CDate(stsWindWhen).ToLongDateString
                textLine.Text &= " at "
                textLine.Text &= CDate(stsWindWhen).ToShortTimeString.ToString
                textLine.Text &= ".  Winds of this magnitude or higher are forecast to continue for "
                textLine.Text &= stsDuration.ToString
                textLine.Text &= " hours."
            Else
                textLine.Text &= "50kt/58mph winds are not forecast for "
                textLine.Text &= txtTimingReportLocation.Text.Trim
                textLine.Text &= "."
            End If

            textLine.Style.FontStyle = FontStyle.Regular
            textLine.Style.FontName = "Arial"
            textLine.Style.FontSize = 10
            render.Render(textLine)

            render.Render(New EO.Pdf.Acm.AcmParagraph)

            textLine = New EO.Pdf.Acm.AcmText
            If hfDuration > 0 Then
                textLine.Text &= "Hurricane-force winds (64kt/74mph) are forecast to begin in "
                textLine.Text &= txtTimingReportLocation.Text.Trim
                textLine.Text &= " on "
                textLine.Text &= CDate(hfWindWhen).ToLongDateString.ToString
                textLine.Text &= " at "
                textLine.Text &= CDate(hfWindWhen).ToShortTimeString.ToString
                textLine.Text &= ".  Winds of this magnitude or higher are forecast to continue for "
                textLine.Text &= hfDuration.ToString
                textLine.Text &= " hours."
            Else
                textLine.Text &= "64kt/74mph winds are not forecast for "
                textLine.Text &= txtTimingReportLocation.Text.Trim
                textLine.Text &= "."
            End If

            textLine.Style.FontStyle = FontStyle.Regular
            textLine.Style.FontName = "Arial"
            textLine.Style.FontSize = 10
            render.Render(textLine)

            render.Render(New EO.Pdf.Acm.AcmParagraph)
        End If
    End Sub

    ''' <summary>
    ''' Finds the wind-probability point closest to the selected county and describes its 34, 50 and
    ''' 64 kt chances. Distance is the sum of absolute latitude and longitude differences, in
    ''' degrees, from each of the county's edge points; points with all three chances at zero are
    ''' skipped.
    ''' </summary>
    Private Function ClosestWindProbabilityLocationToCounty() As String
        Dim windProb34 As Integer
        Dim windProb50 As Integer
        Dim windProb64 As Integer

        Dim locName As String = String.Empty
        ' 1000 means "nothing found yet"; if it is never lowered, the no-winds sentence is
        ' returned.
        Dim diffZ As Decimal = 1000
        Dim diffX As Decimal
        Dim diffY As Decimal

        For X As Integer = 1 To TotalWindProbabilityLocations
            If Advisory1(CurrentStormThisRecord).WindProb34kt(X) <> 0 OrElse
                Advisory1(CurrentStormThisRecord).WindProb50kt(X) <> 0 OrElse
                Advisory1(CurrentStormThisRecord).WindProb64kt(X) <> 0 Then

                'Reformed this to get the closest location by either Lat or Long
                Dim y As Integer = 0
                ' Lat and Lon are read as pairs, with y moving in step with II.
                Dim tmpArForLoop As Single() = EdgeCoordsArray(SelectedCounty).Lat
                For II As Integer = 0 To tmpArForLoop.Length - 1
                    Dim cty As Decimal = CDec(tmpArForLoop(II))
                    Dim peerCty As Decimal = CDec(EdgeCoordsArray(SelectedCounty).Lon(y))
                    diffX = Math.Abs(System.Convert.ToSingle(cty) - WindProbLoc(X).Lat)
                    diffY = Math.Abs(System.Convert.ToSingle(peerCty) - WindProbLoc(X).Lon)
                    y += 1 'Only increment when a "point-to-point comparison makes sense
                    If (diffX + diffY) < diffZ Then
                        diffZ = diffX + diffY
                        windProb34 = Advisory1(CurrentStormThisRecord).WindProb34kt(X)
                        windProb50 = Advisory1(CurrentStormThisRecord).WindProb50kt(X)
                        windProb64 = Advisory1(CurrentStormThisRecord).WindProb64kt(X)
                        locName = WindProbLoc(X).Name
                    End If
                Next
            End If
        Next

        ' Missing probability data is reported first, before the distance result.
        If Not Advisory1(CurrentStormThisRecord).HasWindProbs Then
            Return "Wind probability information not available."
        ElseIf diffZ = 1000 Then
            Return "No tropical storm winds are predicted for " & txtTimingReportLocation.Text.Trim & " during the next 72 hours."
        Else
            ' A name ending in a space and two letters is split into proper-case place and
            ' upper-case code: "PORT TOWN FL" becomes "Port Town, FL".
            If locName.Length > 3 AndAlso locName.Substring(locName.Length - 3, 1) = " " Then
                locName = StrConv(locName.Substring(0, locName.Length - 3), VbStrConv.ProperCase) & "," & locName.Substring(locName.Length - 3, 3).ToUpper
            End If
            Dim closestLoc = locName & ", the closest reporting location, has within the 5-day forecast period of this advisory, a "
            ' Only non-zero chances are listed. All three give "a 10% ..., a 30% ..., and a 60%
            ' ...", while 64 and 50 kt alone give "..., and a ...".
            If windProb64 > 0 Then
                closestLoc &= windProb64.ToString
                closestLoc &= "% chance of at hurricane-force (64kt/74mph) winds"
            End If
            If windProb50 > 0 Then
                If windProb64 > 0 Then
                    If windProb34 > 0 Then
                        closestLoc &= ", a "
                    Else
                        closestLoc &= ", and a "
                    End If
                End If
                closestLoc &= windProb50.ToString
                closestLoc &= "% chance of at least strong tropical storm-force (50kt/58mph) winds"
            End If
            If windProb34 > 0 Then
                If windProb64 > 0 OrElse windProb50 > 0 Then closestLoc &= ", and a "
                closestLoc &= windProb34.ToString
                closestLoc &= "% chance of at least tropical storm-force (34kt/39mph) winds"
            End If
            closestLoc &= "."
            Return closestLoc
        End If

    End Function

#End Region

#Region "_______PDF Document Events________"
    ''' <summary>
    ''' Draws a light gray 10 pt header with the storm heading, advisory number and 1-based page
    ''' number at offset 40,40, so page index 1 reads "Page 2". The first page gets no header.
    ''' </summary>
    Private Sub BeforeRenderPage(ByVal sender As Object, ByVal e As EO.Pdf.Acm.AcmPageEventArgs)
        If e.Page.Index = 0 Then Exit Sub 'Until we can work out what is going on, just ignore this work

        Dim layer As New EO.Pdf.Contents.PdfTextLayer()
        layer.Font = New EO.Pdf.Drawing.PdfFont("Arial", 10)
        layer.NonStrokingColor = Color.LightGray
        Dim headerText As String = String.Format(_advisory.HeaderText & " " & _advisory.AdvisoryNumber & " - Page {0}", e.Page.Index + 1)
        Dim textContent As New EO.Pdf.Contents.PdfTextContent(headerText)
        textContent.PositionMode = CType(0, EO.Pdf.Contents.PdfTextPositionMode)
        textContent.Offset = New EO.Pdf.Drawing.PdfPoint(40, 40)

        layer.Contents.Add(textContent)

        e.Page.Contents.Add(layer)
    End Sub

    ''' <summary>
    ''' Resets the map to the standard summary look. A wind display style of NoWindRings becomes
    ''' WindDonutsOnly, the default, so wind rings are always drawn, and the menus are flagged for reset.
    ''' </summary>
    Private Sub SetMapToStandardPresentation()

        ' The analyzed-storm overlays are turned off first so only the standard layers are drawn
        ' into the map image.
        TurnOffAnalyzedStormPlots()

        If LastWindDisplayType = WindDisplay.NoWindRings Then LastWindDisplayType = WindDisplay.WindDonutsOnly

        WindDisplayType = LastWindDisplayType

        WarningsWantedOn = True
        AdvisoryLabelsWanted.AdvisoryLabelsOn = True
        AnalyzedStorm_WantedItems.ErrorSwath = True

        LabelsWanted.WindSwathLegend = True
        LabelsWanted.StormInfoLegend = True
        LabelsWanted.StormInfoBanner = False
        StormInfoLabelLocation.ScreenLocation = ScreenLocation.UpperRight
        ' The menus are flagged for reset because the display switches above are changed directly.
        MenuResetNeeded = True

        DoWindRingDisplay()

        ' Zooms to the storm at level 5, using the same active or archive choice as CreatePDF.
        If SummaryStormIsActive Then
            ZoomToActiveStorm(StormIndex, 5)
        Else
            ZoomToArchiveStorm(StormIndex, 5)
        End If

    End Sub
#End Region

End Class

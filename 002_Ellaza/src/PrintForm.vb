' Lets the user send the current text or graphic to a printer, a print preview or a file.
' PrintForm_Load settles PrintSelection and the option controls. OKButton_Click then routes to
' PrintRoutine for the printer or to PrintToFileRoutine for files, and PrintPreviewButton_Click
' mirrors the printer path. Text goes through the shared printPage handler, which pages through
' the shared FiletoPrint reader with the shared PrintFont, so both must be set before Print or a
' preview starts; reports are first written out by PrintListToFile. Graphics attach a page handler
' to the shared docToPrint for one job and remove it afterwards.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.DBNull
Imports System.Windows.Forms.DataVisualization.Charting


''' <summary>
''' Printing/Graphic Output form used to print or view report text, map graphics, stats graphics and other view graphics
''' </summary>
''' <remarks>Called from the main form (or FloatingReportForm) toolbars, that determine graphic objects for viewing and printing.</remarks>
Public Class PrintForm
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' The map image passed to the bitmap constructor; Nothing when the parameterless constructor
    ''' was used. document_PrintPage draws it, and PrintToFileRoutine saves it for PrintMap.
    ''' </summary>
    Private _mapBitMap As Bitmap
    ''' <summary>
    ''' Last folder a save went to, in the form SetGraphicsPath returns it, with a trailing
    ''' separator. It stays empty until the first save, and until then GraphicsPath reports the user
    ''' documents folder.
    ''' </summary>
    Private _graphicsPath As String = String.Empty

    ''' <summary>
    ''' The getter treats an empty or all-blank value as unset and falls back to the user documents
    ''' folder. The setter stores any value but only moves SaveFileDialog1's starting folder when
    ''' the value is not blank.
    ''' </summary>
    Public Property GraphicsPath() As String
        Get
            If _graphicsPath.Trim.Length = 0 Then Return Folders.UserDocumentsFolder Else Return _graphicsPath
        End Get
        Set(ByVal value As String)
            _graphicsPath = value
            If value.Trim.Length > 0 Then SaveFileDialog1.InitialDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Shared with printPage. Each text case assigns the font just before printing or previewing,
    ''' so the handler uses the font of the latest request: Arial for advisory and outlook text,
    ''' Courier New for reports, whose TAB-based columns need a fixed-width font.
    ''' </summary>
    Private Shared PrintFont As Font
    ''' <summary>
    ''' Reader over the text file being printed. printPage reads from it on every PrintPage event,
    ''' so its position carries from one page to the next. Each caller opens it before Print or
    ''' ShowDialog and disposes it after they return.
    ''' </summary>
    Private Shared FiletoPrint As StreamReader
    ''' <summary>
    ''' Shared document for every graphic print and preview. A page handler is added for one job and
    ''' removed right after, so only one handler draws each page. PageSetupButton_Click also hands
    ''' this document's settings to the setup dialog.
    ''' </summary>
    Private Shared docToPrint As New PrintDocument
    Private Shared pd As New PrintDocument

    ''' <summary>
    ''' Selections recorded by PrintForm_Load, so PrintWhatOption1_CheckedChanged can switch
    ''' PrintSelection back to the text or graphic choice the form opened with.
    ''' </summary>
    Public EntryPrintTextSelection As Integer
    Public EntryPrintGraphicsSelection As Integer
    ''' <summary>
    ''' True while PrintForm_Load sets options in code. The option CheckedChanged handlers return at
    ''' once while it is set, so they do not overwrite PrintSelection.
    ''' </summary>
    Public LoadingPrintSelection As Boolean
    Public SelectedStatsGraph As PictureBox

    ''' <summary>
    ''' Keeps a reference to the caller's bitmap for map printing and saving; the bitmap itself is
    ''' not copied.
    ''' </summary>
    Sub New(ByVal mapBitmap As Bitmap)
        InitializeComponent()
        Me._mapBitMap = mapBitmap
    End Sub
    ''' <summary>
    ''' Used where the image comes from another form's picture box or from a report control, so
    ''' _mapBitMap stays Nothing.
    ''' </summary>
    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The map bitmap fills the margin width in portrait or the margin height in landscape, keeping
    ''' the map's shape, from the top left margin corner. The title is drawn afterwards at (60, 60)
    ''' so it sits on top of the image.
    ''' </summary>
    Private Sub document_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim message As String
        message = " HURREVAC"
        Dim DrawFont As New Font("Arial", 14, FontStyle.Regular)

        ' The scale uses the StormMap control's on-screen proportions rather than the bitmap's
        ' pixel size. For a 600 by 400 control the ratio is 1.5. A portrait margin width of 650
        ' then gives a height of 433.33, which the Integer assignment rounds to 433. In landscape,
        ' a margin height of 650 gives a width of 975.
        Dim aspectRatio As Single = My.Forms.Ellaza.StormMap.Width / My.Forms.Ellaza.StormMap.Height
        Dim graphicsHeight, graphicsWidth As Integer
        If e.PageSettings.Landscape = False Then
            graphicsWidth = e.MarginBounds.Width
            graphicsHeight = graphicsWidth / aspectRatio
        Else
            graphicsHeight = e.MarginBounds.Height
            graphicsWidth = graphicsHeight * aspectRatio
        End If

        e.Graphics.DrawImage(_mapBitMap, e.MarginBounds.Left, e.MarginBounds.Top, graphicsWidth, graphicsHeight)
        e.Graphics.DrawString(message, DrawFont, Brushes.Black, 60, 60)
    End Sub

    ''' <summary>
    ''' Page handler for all text printing and previews. It draws up to linesPerPage lines read from
    ''' FiletoPrint, starting four font heights below the top of the drawing surface rather than at
    ''' the top margin. It asks for another page when the loop stopped because the page was full.
    ''' With a margin height of 900 and a font height of 16, linesPerPage is 56.25, so count runs
    ''' from 0 to 56 and 57 lines are drawn.
    ''' </summary>
    Private Sub printPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim linesPerPage As Single = 0
        Dim yPos As Single = 0
        Dim count As Integer = 0
        Dim leftMargin As Single = e.MarginBounds.Left
        Dim topMargin As Single = PrintFont.GetHeight(e.Graphics) * 4
        Dim line As String = Nothing


        ' Any failure while reading or drawing ends this page without a message, and HasMorePages
        ' keeps the value it had.
        Try
            e.PageSettings.Landscape = False
            linesPerPage = e.MarginBounds.Height / PrintFont.GetHeight(e.Graphics)
            ' Print each line of the file.
            While count < linesPerPage
                line = FiletoPrint.ReadLine()
                If line Is Nothing Then
                    Exit While
                End If
                ' Each line sits one font height below the previous one. With a font height of 16,
                ' topMargin is 64, so the fourth line on a page (count 3) lands at 64 + 3 × 16 =
                ' 112.
                yPos = topMargin + (count * PrintFont.GetHeight(e.Graphics))
                e.Graphics.DrawString(line, PrintFont, System.Drawing.Brushes.Black,
                   leftMargin, yPos, New StringFormat())
                count += 1
            End While

            ' If more lines exist, print another page.
            If Not (line Is Nothing) Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sends the current PrintSelection to the printer and then closes the form. Text cases build a
    ''' new PrintDocument, set the shared PrintFont and FiletoPrint for printPage, print, and
    ''' dispose the reader. Graphic cases borrow the shared docToPrint with the matching page
    ''' handler. Every case first copies PrinterSettings and PageSettings from PageSetupDialog1, so
    ''' choices made in Page Setup apply here. Print returns after the last page, so the reader can
    ''' be disposed and the handler removed right after it.
    ''' </summary>
    Private Sub PrintRoutine()
        Select Case PrintSelection
            Case TypeOfPrint.PrintMap
                ' Adding the handler just before printing and removing it afterwards keeps
                ' docToPrint from collecting handlers across prints. Any handler left attached
                ' would also run on every page of the next job.
                AddHandler docToPrint.PrintPage, AddressOf document_PrintPage
                docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                docToPrint.Print()
                RemoveHandler docToPrint.PrintPage, AddressOf document_PrintPage
                Me.Close()
            Case TypeOfPrint.PrintAdvisoryText
                ' Only an empty file name is caught here. The form then stays open, so the user
                ' can change the choice.
                If AdvisoryTextFile = "" Then
                    MsgBox("Advisory Text File not found", MsgBoxStyle.OkOnly, "File Not Found")
                    Exit Sub
                End If
                Dim pd As New PrintDocument()
                PrintFont = New Font("Arial", 10)
                FiletoPrint = New StreamReader(AdvisoryTextFile)
                AddHandler pd.PrintPage, AddressOf printPage

                pd.PrinterSettings = PageSetupDialog1.PrinterSettings
                pd.DefaultPageSettings = PageSetupDialog1.PageSettings
                pd.Print()
                FiletoPrint.Dispose()
                Me.Close()
            Case TypeOfPrint.PrintTropOutlookText
                If TropOutlookFile = "" Then
                    MsgBox("Tropical Outlook File not found", MsgBoxStyle.OkOnly, "File Not Found")
                    Exit Sub
                End If
                Dim pd As New PrintDocument()
                PrintFont = New Font("Arial", 10)
                FiletoPrint = New StreamReader(TropOutlookFile)
                AddHandler pd.PrintPage, AddressOf printPage

                pd.PrinterSettings = PageSetupDialog1.PrinterSettings
                pd.DefaultPageSettings = PageSetupDialog1.PageSettings
                pd.Print()
                FiletoPrint.Dispose()
                Me.Close()
            Case TypeOfPrint.PrintReport
                ' The report is first written by PrintListToFile to Report.txt in the application
                ' data folder, then printed from that file like any other text. If optCSV is shown
                ' and checked, that file holds the CSV form.
                Dim reportFile As String = Folders.HurrevacAppDataDirectory & "\Report.txt"
                PrintListToFile(reportFile)
                Dim pd As New PrintDocument()
                PrintFont = New Font("Courier New", 8)
                FiletoPrint = New StreamReader(reportFile)
                AddHandler pd.PrintPage, AddressOf printPage

                pd.PrinterSettings = PageSetupDialog1.PrinterSettings
                pd.DefaultPageSettings = PageSetupDialog1.PageSettings
                ' The left margin is narrowed to 10 hundredths of an inch for the wide fixed-width
                ' report. The saved value is put back after printing, so the narrow margin does
                ' not stay in these page settings.
                Dim pdLeftMargin As Integer = pd.DefaultPageSettings.Margins.Left
                pd.DefaultPageSettings.Margins.Left = 10
                pd.Print()
                FiletoPrint.Dispose()
                Me.Close()
                pd.DefaultPageSettings.Margins.Left = pdLeftMargin
            ' Report graphs and risk profiles share statsdocument_PrintPage, which finds the chart
            ' or picture box itself on the floating report or on the selected tab.
            Case TypeOfPrint.PrintReportGraph
                AddHandler docToPrint.PrintPage, AddressOf statsdocument_PrintPage
                docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                docToPrint.Print()
                RemoveHandler docToPrint.PrintPage, AddressOf statsdocument_PrintPage
                Me.Close()
            Case TypeOfPrint.PrintRiskProfile
                AddHandler docToPrint.PrintPage, AddressOf statsdocument_PrintPage
                docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                docToPrint.Print()
                RemoveHandler docToPrint.PrintPage, AddressOf statsdocument_PrintPage
                Me.Close()
            ' The river gage, gage map, raster map and tide gage prints each use a handler tied to
            ' one picture box on another form. That form's picture box must therefore hold an
            ' image when printing starts.
            Case TypeOfPrint.PrintRiverGageGraph
                AddHandler docToPrint.PrintPage, AddressOf rivergagedocument_PrintPage
                docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                docToPrint.Print()
                RemoveHandler docToPrint.PrintPage, AddressOf rivergagedocument_PrintPage
                Me.Close()
            Case TypeOfPrint.PrintRiverGageMap
                AddHandler docToPrint.PrintPage, AddressOf rivergagemapdocument_PrintPage
                docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                docToPrint.Print()
                RemoveHandler docToPrint.PrintPage, AddressOf rivergagemapdocument_PrintPage
                Me.Close()
            Case TypeOfPrint.PrintRasterViewerMap
                AddHandler docToPrint.PrintPage, AddressOf rasterviewermapdocument_PrintPage
                docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                docToPrint.Print()
                RemoveHandler docToPrint.PrintPage, AddressOf rasterviewermapdocument_PrintPage
                Me.Close()
            Case TypeOfPrint.PrintDALMELIATideGageGraph
                AddHandler docToPrint.PrintPage, AddressOf noaatidegagedocument_PrintPage
                docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                docToPrint.Print()
                RemoveHandler docToPrint.PrintPage, AddressOf noaatidegagedocument_PrintPage
                Me.Close()
            Case TypeOfPrint.PrintClrTimeText
                Dim pd As New PrintDocument()
                PrintFont = New Font("Courier New", 10)
                FiletoPrint = New StreamReader(ClrTimeTextFile)
                AddHandler pd.PrintPage, AddressOf printPage

                pd.PrinterSettings = PageSetupDialog1.PrinterSettings
                pd.DefaultPageSettings = PageSetupDialog1.PageSettings
                pd.Print()
                FiletoPrint.Dispose()
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Saves the current selection to a file the user picks, then closes the form. Text selections
    ''' copy the source file or, for a report, have PrintListToFile write it. Report graphs and risk
    ''' profiles are found among the report controls, and every other graphic comes from _mapBitMap
    ''' or from a picture box on another form. After each dialog, the folder of the chosen name goes
    ''' to Folders.DocumentExportFolder without a trailing separator, and to GraphicsPath with one,
    ''' through SetGraphicsPath. Any exception ends the routine silently and skips the final Close,
    ''' leaving the form open.
    ''' </summary>
    Private Sub PrintToFileRoutine()

        Dim I As Int16
        Dim GraphicFileName As String = ""

        Dim TObj As Bitmap = Nothing
        Dim MapPictureBox As PictureBox
        Dim Dpath As String = Folders.UserDocumentsFolder
        Dim GraphFileName As String = ""
        Dim DbCaseFileName As String = ""
        Dim SubPath As Int16

        Try
            ' PrintForm_Load labels this option "Report Text" for text selections and "Displayed
            ' Graphic" for graphic ones. Checking the label for "Graphic" therefore separates the
            ' text save path from the image paths.
            If PrintWhatOption1.Checked = True And InStr(PrintWhatOption1.Text, "Graphic") = 0 Then
                With SaveFileDialog1
                    ' The title names what is being saved; any other selection gets a title with
                    ' nothing after the dots.
                    Select Case PrintSelection
                        Case TypeOfPrint.PrintAdvisoryText
                            GraphFileName = "Advisory Text"
                        Case TypeOfPrint.PrintReport
                            GraphFileName = "Currently Displayed Report"
                        Case TypeOfPrint.PrintTropOutlookText
                            GraphFileName = "Tropical Weather Outlook"
                        Case TypeOfPrint.PrintClrTimeText
                            GraphFileName = "Clearance Times"
                        Case Else
                            GraphFileName = ""
                    End Select
                    SaveFileDialog1.FileName = ""


                    SaveFileDialog1.InitialDirectory = GraphicsPath
                    SaveFileDialog1.Title = "Select Format for saving... " & GraphFileName
                    ' optCSV only changes the filter offered here. Copied files keep their
                    ' content, and only PrintListToFile itself checks optCSV when choosing CSV
                    ' output.
                    If optCSV.Checked = True Then
                        SaveFileDialog1.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*"
                    Else
                        SaveFileDialog1.Filter = "Text File(*.txt)|*.txt|AllFiles(*.*)|*.*"
                    End If
                    SaveFileDialog1.OverwritePrompt = True
                    ' FilterIndex is 1-based, so 1 preselects the CSV or text entry; the image
                    ' dialogs below use 2 to preselect JPEG.
                    SaveFileDialog1.FilterIndex = 1

                    If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                        Dim MaxStrLen As Int16
                        ' Whether a source file name is set is checked only after the dialog
                        ' closes, so the user picks a target name first.
                        Select Case PrintSelection
                            Case TypeOfPrint.PrintAdvisoryText
                                If AdvisoryTextFile = "" Then
                                    MsgBox("Advisory Text File not found", MsgBoxStyle.OkOnly, "File Not Found")
                                    Exit Sub
                                End If
                                ' FileCopy writes the source file unchanged under the chosen name,
                                ' whatever extension was picked.
                                FileCopy(AdvisoryTextFile, SaveFileDialog1.FileName)
                            Case TypeOfPrint.PrintTropOutlookText
                                If TropOutlookFile = "" Then
                                    MsgBox("Tropical Outlook File not found", MsgBoxStyle.OkOnly, "File Not Found")
                                    Exit Sub
                                End If
                                FileCopy(TropOutlookFile, SaveFileDialog1.FileName)
                            Case TypeOfPrint.PrintClrTimeText
                                If ClrTimeTextFile = "" Then
                                    MsgBox("ClearanceTime File not found", MsgBoxStyle.OkOnly, "File Not Found")
                                    Exit Sub
                                End If
                                FileCopy(ClrTimeTextFile, SaveFileDialog1.FileName)
                            Case TypeOfPrint.PrintReport
                                ' Close does not leave this method, so the folder bookkeeping
                                ' below still runs after the form is asked to close.
                                PrintListToFile(SaveFileDialog1.FileName)
                                Close()
                            ' Selections with no text file to save end here, with nothing written
                            ' and the form left open.
                            Case Else
                                Exit Sub
                        End Select
                        ' Walks back from the end to the last backslash and keeps everything
                        ' before it. For C:\Docs\r.txt (13 characters), the backslash is at
                        ' position 8, SubPath becomes 7 and the export folder is C:\Docs. SubPath
                        ' must exceed 1, so a name without a usable backslash leaves
                        ' DocumentExportFolder unchanged.
                        MaxStrLen = Len(SaveFileDialog1.FileName)
                        For I = MaxStrLen To 1 Step -1
                            If Mid(SaveFileDialog1.FileName, I, 1) = "\" Then
                                SubPath = I - 1
                            End If
                            If SubPath > 1 Then
                                DbCaseFileName = Strings.Left(SaveFileDialog1.FileName, SubPath)
                                Folders.DocumentExportFolder = DbCaseFileName
                                Exit For
                            End If
                        Next
                        ' The file now exists, so SetGraphicsPath returns its folder with a
                        ' trailing separator and the next dialog opens there.
                        GraphicsPath = SetGraphicsPath(SaveFileDialog1.FileName)
                    End If
                End With
            ElseIf PrintSelection = TypeOfPrint.PrintReportGraph Or PrintSelection = TypeOfPrint.PrintRiskProfile Then
                Select Case PrintSelection
                    Case TypeOfPrint.PrintReportGraph
                        MapPictureBox = Nothing
                        ' The first control named reportchart or reportgraph on the floating window
                        ' (for its print) or the selected tab is used. A chart is rendered to a BMP
                        ' in memory so it can be saved like a picture box image.
                        For Each Ctrl As Control In If(PrintCalledFromFloatingReport, FloatingReportForm.Controls, My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls)
                            Select Case Ctrl.Name
                                Case "reportchart"
                                    Dim tempStream As System.IO.MemoryStream = New System.IO.MemoryStream()
                                    Dim savechart As Chart = Ctrl
                                    savechart.SaveImage(tempStream, System.Drawing.Imaging.ImageFormat.Bmp)
                                    ' The bitmap is built over the memory stream. The stream is
                                    ' left open, because GDI+ needs a stream-based bitmap's stream
                                    ' for as long as the bitmap lives.
                                    TObj = New Bitmap(tempStream)
                                    Exit For
                                Case "reportgraph"
                                    MapPictureBox = Ctrl
                                    TObj = MapPictureBox.Image
                                    Exit For
                            End Select
                        Next
                        ' If no reportchart or reportgraph control was found, TObj is still
                        ' Nothing. Once a name is chosen, the Save below throws and the outer
                        ' handler ends the routine with the form left open.
                        With SaveFileDialog1
                            SaveFileDialog1.FileName = ""
                            SaveFileDialog1.InitialDirectory = GraphicsPath
                            SaveFileDialog1.Title = "Select Format for saving Storm Stats Graph"
                            SaveFileDialog1.Filter = "Bitmap(*.bmp)|*.bmp|JPEG(*.jpg)|*.jpg|GIF(*.gif)|*.gif|TIFF(*.tif)|*.tif|PNG(*.png)|*.png|AllFiles(*.*)|*.*"
                            SaveFileDialog1.OverwritePrompt = True
                            SaveFileDialog1.FilterIndex = 2

                            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                                ' The extension, in any letter case, picks the image format. Only
                                ' .bmp, .gif, .jpg, .tif and .png are written, so a name such as
                                ' graph.jpeg saves nothing. SetGraphicsPath then returns the
                                ' documents folder unless that name already existed.
                                Select Case Path.GetExtension(SaveFileDialog1.FileName).ToUpper()
                                    Case ".BMP"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
                                    Case ".GIF"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Gif)
                                    Case ".JPG"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                                    Case ".TIF"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Tiff)
                                    Case ".PNG"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Png)
                                End Select
                                GraphicsPath = SetGraphicsPath(SaveFileDialog1.FileName)
                            End If
                            ' This scan runs whether or not the dialog was accepted. After a
                            ' cancel, FileName is still the empty string set above, so the loop
                            ' does not run and the export folder is unchanged.
                            Dim MaxStrLen As Int16

                            MaxStrLen = Len(SaveFileDialog1.FileName)
                            For I = MaxStrLen To 1 Step -1

                                If Mid(SaveFileDialog1.FileName, I, 1) = "\" Then SubPath = I - 1
                                If SubPath > 1 Then
                                    DbCaseFileName = Strings.Left(SaveFileDialog1.FileName, SubPath)
                                    Folders.DocumentExportFolder = DbCaseFileName
                                    Exit For
                                End If
                            Next
                        End With

                    ' The loop has no Exit For, so the last control named riskprofilegraph wins.
                    ' If none exists, reading .Image from Nothing throws, and the outer handler
                    ' ends the routine before any dialog opens, leaving the form open.
                    Case TypeOfPrint.PrintRiskProfile
                        Dim riskPictureBox As PictureBox = Nothing
                        For Each Ctrl As Control In If(PrintCalledFromFloatingReport, FloatingReportForm.Controls, My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls)
                            If Ctrl.Name = "riskprofilegraph" Then riskPictureBox = Ctrl
                        Next
                        TObj = riskPictureBox.Image
                        With SaveFileDialog1
                            SaveFileDialog1.FileName = ""
                            SaveFileDialog1.InitialDirectory = GraphicsPath
                            SaveFileDialog1.Title = "Select Format for saving Risk Profile Graphic"
                            SaveFileDialog1.Filter = "Bitmap(*.bmp)|*.bmp|JPEG(*.jpg)|*.jpg|GIF(*.gif)|*.gif|TIFF(*.tif)|*.tif|PNG(*.png)|*.png|AllFiles(*.*)|*.*"
                            SaveFileDialog1.OverwritePrompt = True
                            SaveFileDialog1.FilterIndex = 2

                            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                                Select Case Path.GetExtension(SaveFileDialog1.FileName).ToUpper()
                                    Case ".BMP"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
                                    Case ".GIF"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Gif)
                                    Case ".JPG"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                                    Case ".TIF"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Tiff)
                                    Case ".PNG"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Png)
                                End Select
                                GraphicsPath = SetGraphicsPath(SaveFileDialog1.FileName)
                            End If
                            Dim MaxStrLen As Int16

                            MaxStrLen = Len(SaveFileDialog1.FileName)
                            For I = MaxStrLen To 1 Step -1

                                If Mid(SaveFileDialog1.FileName, I, 1) = "\" Then SubPath = I - 1
                                If SubPath > 1 Then
                                    DbCaseFileName = Strings.Left(SaveFileDialog1.FileName, SubPath)
                                    Folders.DocumentExportFolder = DbCaseFileName
                                    Exit For
                                End If
                            Next

                        End With
                End Select
            Else
                ' TObj is the map bitmap, but only the PrintMap case below saves it. The gage,
                ' tide and raster cases save the Image of a picture box on the named form, and any
                ' other selection saves nothing.
                TObj = _mapBitMap
                With SaveFileDialog1
                    SaveFileDialog1.FileName = ""
                    SaveFileDialog1.InitialDirectory = GraphicsPath

                    SaveFileDialog1.Title = "Select Format for saving Graphic"
                    SaveFileDialog1.Filter = "Bitmap(*.bmp)|*.bmp|JPEG(*.jpg)|*.jpg|GIF(*.gif)|*.gif|TIFF(*.tif)|*.tif|PNG(*.png)|*.png|AllFiles(*.*)|*.*"
                    SaveFileDialog1.OverwritePrompt = True
                    SaveFileDialog1.FilterIndex = 2
                    If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                        Select Case PrintSelection
                            Case TypeOfPrint.PrintMap
                                Select Case Path.GetExtension(SaveFileDialog1.FileName).ToUpper()
                                    Case ".BMP"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
                                    Case ".GIF"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Gif)
                                    Case ".JPG"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                                    Case ".TIF"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Tiff)
                                    Case ".PNG"
                                        TObj.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Png)
                                End Select
                            ' These picture boxes are reached through their forms' names, so the
                            ' saved image is whatever that form's box currently shows.
                            Case TypeOfPrint.PrintDALMELIATideGageGraph
                                Select Case Path.GetExtension(SaveFileDialog1.FileName).ToUpper()
                                    Case ".BMP"
                                        TideGageForm.DALMELIATidePicture.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
                                    Case ".GIF"
                                        TideGageForm.DALMELIATidePicture.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Gif)
                                    Case ".JPG"
                                        TideGageForm.DALMELIATidePicture.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                                    Case ".TIF"
                                        TideGageForm.DALMELIATidePicture.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Tiff)
                                    Case ".PNG"
                                        TideGageForm.DALMELIATidePicture.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Png)
                                End Select
                            Case TypeOfPrint.PrintRiverGageGraph
                                Select Case Path.GetExtension(SaveFileDialog1.FileName).ToUpper()
                                    Case ".BMP"
                                        RiverGageForm.RiverPicture.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
                                    Case ".GIF"
                                        RiverGageForm.RiverPicture.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Gif)
                                    Case ".JPG"
                                        RiverGageForm.RiverPicture.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                                    Case ".TIF"
                                        RiverGageForm.RiverPicture.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Tiff)
                                    Case ".PNG"
                                        RiverGageForm.RiverPicture.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Png)
                                End Select
                            Case TypeOfPrint.PrintRiverGageMap
                                Select Case Path.GetExtension(SaveFileDialog1.FileName).ToUpper()
                                    Case ".BMP"
                                        GageViewerForm.GagePictureBox.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
                                    Case ".GIF"
                                        GageViewerForm.GagePictureBox.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Gif)
                                    Case ".JPG"
                                        GageViewerForm.GagePictureBox.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                                    Case ".TIF"
                                        GageViewerForm.GagePictureBox.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Tiff)
                                    Case ".PNG"
                                        GageViewerForm.GagePictureBox.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Png)
                                End Select
                            Case TypeOfPrint.PrintRasterViewerMap
                                Select Case Path.GetExtension(SaveFileDialog1.FileName).ToUpper()
                                    Case ".BMP"
                                        RasterMapViewerForm.MapsPictureBox.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
                                    Case ".GIF"
                                        RasterMapViewerForm.MapsPictureBox.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Gif)
                                    Case ".JPG"
                                        RasterMapViewerForm.MapsPictureBox.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                                    Case ".TIF"
                                        RasterMapViewerForm.MapsPictureBox.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Tiff)
                                    Case ".PNG"
                                        RasterMapViewerForm.MapsPictureBox.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Png)
                                End Select
                        End Select
                        ' Called after every accepted dialog, even when no case wrote a file. In
                        ' that case SetGraphicsPath returns the documents folder unless the chosen
                        ' file already existed.
                        GraphicsPath = SetGraphicsPath(SaveFileDialog1.FileName)
                    End If
                    Dim MaxStrLen As Int16
                    MaxStrLen = Len(SaveFileDialog1.FileName)
                    For I = MaxStrLen To 1 Step -1

                        If Mid(SaveFileDialog1.FileName, I, 1) = "\" Then SubPath = I - 1
                        If SubPath > 1 Then
                            DbCaseFileName = Strings.Left(SaveFileDialog1.FileName, SubPath)
                            Folders.DocumentExportFolder = DbCaseFileName
                            Exit For
                        End If
                    Next
                End With
            End If
            ' Reached only when nothing above threw.
            Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This returns the folder of filePath (split at '\' or '/') with a trailing separator, but only when the file
    ''' exists. For "C:\Docs\map.png" it returns "C:\Docs\". The result is built up in the function
    ''' name, which starts as Nothing and concatenates as an empty string.
    ''' </summary>
    Private Function SetGraphicsPath(ByVal filePath As String) As String
        If File.Exists(filePath) Then
            ' Splitting on both separators and joining all but the last piece drops the file name.
            ' Each kept piece is followed by the platform separator, so C:/Docs/map.png also comes
            ' back as C:\Docs\ on Windows.
            Dim fileArray() As String = filePath.Split("\"c, "/"c)
            For i As Integer = 0 To fileArray.Length - 2
                SetGraphicsPath &= fileArray(i)
                SetGraphicsPath &= Path.DirectorySeparatorChar
            Next
        Else
            ' A cancelled dialog (empty name) or a save that wrote nothing lands here, so
            ' GraphicsPath resets to the documents folder.
            Return Folders.UserDocumentsFolder

        End If
    End Function

    Private Sub PrintListToFile(ByVal ThisFile As String)


        Dim I, J As Integer
        Dim Headline As String = ""
        Dim tabChar, strLine As String
        Dim ListtabChar As Int16
        Dim ExplanationText As String = ""
        Dim CautionaryNarrative As String = ""
        Dim TxtWork As String = ""
        Dim TestChar As String = ""
        Dim TypeOfReportText As String = ""
        ' Starts as an empty grid, so the writers below still have a grid object when no
        ' reportlist control exists; the found grid replaces it.
        Dim x As New DataGridView
        ' Holds a line feed. It is appended to the last field of each row written with Print,
        ' which adds no line end of its own, so the next row starts on a new line.
        tabChar = vbLf
        If PrintCalledFromFloatingReport = True Then
            For Each CtrlName As Control In FloatingReportForm.Controls
                Dim textCtrlName As String = CtrlName.Name.ToLower.Trim
                If textCtrlName = "headlinelabel" Then
                    Headline = CtrlName.Text
                ElseIf textCtrlName = "typeofreportlabel" Then
                    TypeOfReportText = CtrlName.Text
                ElseIf textCtrlName = "explanationlabel" Then
                    ExplanationText = CtrlName.Text
                ElseIf textCtrlName = "cautionarylabel" Then
                    CautionaryNarrative = CtrlName.Text
                ElseIf textCtrlName = "reportlist" Then
                    x = CtrlName
                    I = 0
                    J = x.RowCount - 1

                End If
            Next
        Else
            ' If the selected tab's name lacks "Report", the method returns before writing
            ' anything, and ThisFile is left as it was.
            If InStr(My.Forms.Ellaza.TextAndMapTab.SelectedTab.Name, "Report") = 0 Then Exit Sub
            Dim SelectedTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv = My.Forms.Ellaza.TextAndMapTab.SelectedTab
            For Each CtrlName As Control In SelectedTabPage.Controls
                Dim textCtrlName As String = CtrlName.Name.ToLower.Trim
                If textCtrlName = "headlinelabel" Then
                    Headline = CtrlName.Text
                ElseIf textCtrlName = "typeofreportlabel" Then
                    TypeOfReportText = CtrlName.Text
                ElseIf textCtrlName = "explanationlabel" Then
                    ExplanationText = CtrlName.Text
                ElseIf textCtrlName = "cautionarylabel" Then
                    CautionaryNarrative = CtrlName.Text
                ElseIf textCtrlName = "reportlist" Then
                    x = CtrlName
                    I = 0
                    J = x.RowCount - 1
                End If
            Next
        End If
        ' PrintForm_Load hides optCSV for graphic selections, so CSV is written only for text
        ' selections with the option checked.
        If optCSV.Visible = True AndAlso optCSV.Checked = True Then
            Dim outputline As String = String.Empty
            Dim strRecord As String = String.Empty
            ' Opening with a path alone replaces any existing file rather than appending to it.
            Dim w As New IO.StreamWriter(ThisFile)
            Try
                ' Header row: each trimmed HeaderText is followed by a comma, then the last comma
                ' is removed, so columns Name and Time give Name,Time.
                For index = 0 To x.Columns.Count - 1
                    strRecord &= x.Columns(index).HeaderText.Trim & ","
                Next
                strRecord = strRecord.Remove(strRecord.Length - 1, 1)
                w.WriteLine(strRecord)
                For rowindex = 0 To x.Rows.Count - 1
                    strRecord = String.Empty
                    For colindex = 0 To x.Columns.Count - 1
                        ' DBNull and empty (Nothing) cells become empty fields, and every other
                        ' value is trimmed before it is written.
                        If Not TypeOf x.Item(colindex, rowindex).Value Is DBNull AndAlso x.Item(colindex, rowindex).Value IsNot Nothing Then
                            outputline = x.Item(colindex, rowindex).Value.ToString.Trim
                        Else
                            outputline = String.Empty
                        End If
                        strRecord &= outputline & ","
                    Next
                    ' Uses the same trailing-comma removal as the header, so a row with cells 5,
                    ' empty and 7 becomes 5,,7.
                    strRecord = strRecord.Remove(strRecord.Length - 1, 1)
                    w.WriteLine(strRecord)
                Next

            Finally
                ' Runs even if a cell read throws, so the file is closed before the exception
                ' passes to the caller.
                If Not (w Is Nothing) Then
                    CType(w, IDisposable).Dispose()
                End If
            End Try

        Else
            Try

                ' Fixed-width text is written through file number 1 with the Visual Basic file
                ' functions. OpenMode.Output creates the file or empties an existing one.
                FileOpen(1, ThisFile, OpenMode.Output, OpenAccess.Default)
                PrintLine(1, Headline & tabChar)
                PrintLine(1, tabChar)
                PrintLine(1, TypeOfReportText & tabChar)
                Dim TestSelectedRows As Boolean = False
                ' Rows are filtered only when the grid has a selection and ReportExtent1 is
                ' checked; otherwise every row is written.
                If x.SelectedRows.Count > 0 Then TestSelectedRows = True
                Dim WordWrapLength As Int16 = 110
                Dim ColCount As Int16 = x.ColumnCount
                Dim CurWidth(ColCount - 1) As Single
                Dim RowCount As Int16 = x.RowCount

                ' Each column gets a share of the 110-character line in proportion to its
                ' on-screen width, truncated, plus 2. A 200-pixel column in an 800-pixel grid gets
                ' Int(110 × 0.25) + 2 = 29 characters.
                For CurCol = 0 To ColCount - 1
                    CurWidth(CurCol) = Int(WordWrapLength * (x.Columns(CurCol).Width / x.Width)) + 2 ' 10 pt Font occupies 110 characters for an 8.5 X 11inch report page
                Next

                ' TabStop is the sum of the earlier widths, so widths 29, 17 and 40 start the
                ' columns at 0, 29 and 46. TAB moves the print position to that column before the
                ' text is written.
                Dim TabStop As Short = 0
                For CurCol = 0 To ColCount - 1
                    If CurCol > 0 Then TabStop = TabStop + CurWidth(CurCol - 1)
                    ' Headings use the column Name here, while the CSV path uses HeaderText.
                    TxtWork = Trim(x.Columns(CurCol).Name)
                    ' Text is cut to one less than the column width so a space is left before the
                    ' next column; a width of 29 allows 28 characters.
                    If Len(TxtWork) > CurWidth(CurCol) - 1 Then TxtWork = Strings.Left(TxtWork, CurWidth(CurCol) - 1)
                    If CurCol = ColCount - 1 Then
                        Print(1, TAB(TabStop), TxtWork & tabChar)
                    Else
                        Print(1, TAB(TabStop), TxtWork)
                    End If
                Next

                ' A rule of 110 dashes, matching the line width, goes under the headings and again
                ' after the rows.
                TestChar = ""
                For DashCount As Int16 = 1 To WordWrapLength
                    TestChar = TestChar & "-"
                Next

                PrintLine(1, " ")
                PrintLine(1, " " & TestChar)
                For I = CShort(I) To CShort(J)
                    Dim ThisRowOkToPrint As Boolean = False

                    If TestSelectedRows = True And ReportExtent1.Checked = True Then
                        ThisRowOkToPrint = False
                        ' Linear search of the selection for this row's index; the row is written
                        ' only if it is found.
                        For listindex = 0 To x.SelectedRows.Count - 1
                            If x.Rows(I).Index = x.SelectedRows(listindex).Index Then
                                ThisRowOkToPrint = True
                                Exit For
                            End If
                        Next
                    Else
                        ThisRowOkToPrint = True
                    End If
                    If ThisRowOkToPrint Then
                        TabStop = 0
                        For CurCol = 0 To ColCount - 1
                            ' Leading spaces are removed so each value starts right at its tab
                            ' stop.
                            TxtWork = LTrim(x.Rows(I).Cells(CurCol).Value)
                            ' A blank first cell drops the whole row. Nothing has been printed for
                            ' that row yet, so leaving the column loop writes no text and no line
                            ' end for it.
                            If CurCol = 0 Then
                                If Trim(TxtWork) = "" Then Exit For
                            End If
                            If CurCol > 0 Then TabStop = TabStop + CurWidth(CurCol - 1)
                            If Len(TxtWork) > CurWidth(CurCol) - 1 Then TxtWork = Strings.Left(TxtWork, CurWidth(CurCol) - 1)
                            If CurCol = ColCount - 1 Then
                                Print(1, TAB(TabStop), TxtWork & tabChar)
                            Else
                                Print(1, TAB(TabStop), TxtWork)
                            End If
                        Next
                    End If
                Next
                PrintLine(1, tabChar)
                PrintLine(1, TestChar & tabChar)

                ' The explanation is split into lines at each CR or LF, with ListtabChar as the
                ' scan position. At a break character, the text before it is written, the text
                ' after it becomes the new TxtWork, and scanning restarts. Empty pieces are
                ' skipped, so a CR LF pair gives one line. For AB, CR, LF, C, the lines written
                ' are AB and C.
                strLine = ""
                TxtWork = ""
                TxtWork = ExplanationText
                PrintLine(1, tabChar)
                Do
                    If TxtWork = "" Then Exit Do
                    ListtabChar = ListtabChar + 1
                    ' The end test comes before the character test, so the last piece is written
                    ' whole even if it ends in a break character, and the scan stops there.
                    If ListtabChar = Len(TxtWork) Then
                        If Not TxtWork = "" Then
                            PrintLine(1, TxtWork)
                            Exit Do
                        End If
                    End If
                    TestChar = Mid(TxtWork, ListtabChar, 1)
                    If TestChar = vbLf Or TestChar = vbCr Then


                        strLine = Strings.Left(TxtWork, ListtabChar - 1)
                        If Not strLine = "" Then PrintLine(1, strLine)
                        TxtWork = Strings.Right(TxtWork, Len(TxtWork) - ListtabChar)
                        ListtabChar = 0
                    End If
                Loop
                TxtWork = CautionaryNarrative
                ' ListtabChar still holds the end position of the explanation scan, so it is reset
                ' before the cautionary narrative is split the same way.
                ListtabChar = 0
                PrintLine(1, tabChar)
                Do
                    If TxtWork = "" Then Exit Do
                    ListtabChar = ListtabChar + 1
                    If ListtabChar = Len(TxtWork) Then
                        If Not TxtWork = "" Then
                            PrintLine(1, TxtWork)
                            Exit Do
                        End If
                    End If
                    TestChar = Mid(TxtWork, ListtabChar, 1)
                    If TestChar = vbLf Or TestChar = vbCr Then

                        strLine = Strings.Left(TxtWork, ListtabChar - 1)
                        If Not strLine = "" Then PrintLine(1, strLine)
                        TxtWork = Strings.Right(TxtWork, Len(TxtWork) - ListtabChar)
                        ListtabChar = 0
                    End If
                Loop
                ' FileClose with no arguments closes every file opened with FileOpen, here file
                ' number 1.
                FileClose()

            Catch ex As Exception
                ' A failure while writing closes the file and is otherwise dropped, leaving
                ' whatever had been written so far.
                FileClose()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Page handler for report graphs and risk profiles. It finds the image among the report
    ''' controls and scales it to the margin width in portrait or the margin height in landscape,
    ''' using the control's on-screen proportions. It then paints the page white, draws the image at
    ''' the top left margin corner, and draws the title at (60, 60).
    ''' </summary>
    Private Sub statsdocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim message As String
        message = " HURREVAC"
        Dim DrawFont As New Font("Arial", 14, FontStyle.Regular)

        Dim graphicsHeight, graphicsWidth As Integer
        Dim StatsGraph As PictureBox = Nothing
        Dim aspectRatio As Single

        Dim TObj As Bitmap = Nothing

        ' On the floating window, control names are matched exactly; the selected-tab search below
        ' lower-cases them first.
        If PrintCalledFromFloatingReport = True Then
            For Each CtrlName As Control In FloatingReportForm.Controls
                ' The names are tested in every pass with no Exit For, so the last matching
                ' control on the floating report wins; a chart is rendered to a bitmap.
                If CtrlName.Name = "reportgraph" Then
                    StatsGraph = CtrlName
                End If
                If CtrlName.Name = "riskprofilegraph" Then
                    StatsGraph = CtrlName
                End If
                If CtrlName.Name = "reportchart" Then
                    Dim tempStream As New System.IO.MemoryStream()
                    CType(CtrlName, Chart).SaveImage(tempStream, System.Drawing.Imaging.ImageFormat.Bmp)
                    TObj = New Bitmap(tempStream)
                    aspectRatio = CtrlName.Width / CtrlName.Height
                End If
            Next
            ' A picture box found anywhere in the loop replaces a rendered chart, along with the
            ' picture box's own proportions.
            If StatsGraph IsNot Nothing Then
                TObj = StatsGraph.Image
                aspectRatio = StatsGraph.Width / StatsGraph.Height
            End If
        Else
            ' On the main tab, the first control whose lower-cased name matches wins, and the loop
            ' stops there.
            For Each Ctrl As Control In My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls
                Select Case Ctrl.Name.ToLower.Trim
                    Case "reportchart"
                        Dim tempStream As System.IO.MemoryStream = New System.IO.MemoryStream()
                        Dim savechart As Chart = Ctrl
                        savechart.SaveImage(tempStream, System.Drawing.Imaging.ImageFormat.Bmp)
                        aspectRatio = Ctrl.Width / Ctrl.Height
                        TObj = New Bitmap(tempStream)
                        Exit For
                    Case "reportgraph"
                        StatsGraph = Ctrl
                        TObj = StatsGraph.Image
                        aspectRatio = StatsGraph.Width / StatsGraph.Height
                        Exit For
                    Case "riskprofilegraph"
                        StatsGraph = Ctrl
                        TObj = StatsGraph.Image
                        aspectRatio = StatsGraph.Width / StatsGraph.Height
                        Exit For
                End Select
            Next
        End If
        ' A 500 by 250 control gives a ratio of 2. A portrait margin width of 650 then yields an
        ' image 650 by 325, and a landscape margin height of 650 yields 1300 by 650.
        If e.PageSettings.Landscape = False Then
            graphicsWidth = e.MarginBounds.Width
            graphicsHeight = graphicsWidth / aspectRatio
        Else
            graphicsHeight = e.MarginBounds.Height
            graphicsWidth = graphicsHeight * aspectRatio
        End If

        ' Painting the page white before drawing gives a white background behind the image and the
        ' title.
        e.Graphics.Clear(Color.White)

        e.Graphics.DrawImage(TObj, e.MarginBounds.Left, e.MarginBounds.Top, graphicsWidth, graphicsHeight)


        e.Graphics.DrawString(message, DrawFont, Brushes.Black, 60, 60)

    End Sub

    ''' <summary>
    ''' Prints the image of RiverGageForm's RiverPicture, scaled from the picture box's size; the
    ''' image must be a Bitmap for the CType below to succeed.
    ''' </summary>
    Private Sub rivergagedocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim message As String
        message = " HURREVAC"
        Dim DrawFont As New Font("Arial", 14, FontStyle.Regular)
        Dim SelectedPicture As PictureBox = RiverGageForm.RiverPicture
        ' A 900 by 300 box gives a ratio of 3. A portrait margin width of 650 then gives a height
        ' of 216.67, rounded to 217, and a landscape margin height of 650 asks for a width of
        ' 1950.
        Dim aspectRatio As Single = SelectedPicture.Width / SelectedPicture.Height
        Dim graphicsHeight, graphicsWidth As Integer
        If e.PageSettings.Landscape = False Then
            graphicsWidth = e.MarginBounds.Width
            graphicsHeight = graphicsWidth / aspectRatio
        Else
            graphicsHeight = e.MarginBounds.Height
            graphicsWidth = graphicsHeight * aspectRatio
        End If

        ' HURREVAC Text Subroutine 
        e.Graphics.Clear(Color.White)
        Dim TObj As Bitmap = CType(SelectedPicture.Image, Bitmap)
        e.Graphics.DrawImage(TObj, e.MarginBounds.Left, e.MarginBounds.Top, graphicsWidth, graphicsHeight)

        e.Graphics.DrawString(message, DrawFont, Brushes.Black, 60, 60)
    End Sub

    ''' <summary>
    ''' Same layout as the river gage graph, but the image and the proportions come from
    ''' GageViewerForm's GagePictureBox.
    ''' </summary>
    Private Sub rivergagemapdocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim message As String
        message = " HURREVAC"
        Dim DrawFont As New Font("Arial", 14, FontStyle.Regular)
        Dim SelectedPicture As PictureBox = GageViewerForm.GagePictureBox
        Dim aspectRatio As Single = SelectedPicture.Width / SelectedPicture.Height
        Dim graphicsHeight, graphicsWidth As Integer
        If e.PageSettings.Landscape = False Then
            graphicsWidth = e.MarginBounds.Width
            graphicsHeight = graphicsWidth / aspectRatio
        Else
            graphicsHeight = e.MarginBounds.Height
            graphicsWidth = graphicsHeight * aspectRatio
        End If

        ' HURREVAC Text Subroutine 
        e.Graphics.Clear(Color.White)
        Dim TObj As Bitmap = CType(SelectedPicture.Image, Bitmap)
        e.Graphics.DrawImage(TObj, e.MarginBounds.Left, e.MarginBounds.Top, graphicsWidth, graphicsHeight)

        e.Graphics.DrawString(message, DrawFont, Brushes.Black, 60, 60)
    End Sub
    ''' <summary>
    ''' Same layout again, taking the image and the proportions from RasterMapViewerForm's
    ''' MapsPictureBox.
    ''' </summary>
    Private Sub rasterviewermapdocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim message As String
        message = " HURREVAC"
        Dim DrawFont As New Font("Arial", 14, FontStyle.Regular)
        Dim SelectedPicture As PictureBox = RasterMapViewerForm.MapsPictureBox
        Dim aspectRatio As Single = SelectedPicture.Width / SelectedPicture.Height
        Dim graphicsHeight, graphicsWidth As Integer
        If e.PageSettings.Landscape = False Then
            graphicsWidth = e.MarginBounds.Width
            graphicsHeight = graphicsWidth / aspectRatio
        Else
            graphicsHeight = e.MarginBounds.Height
            graphicsWidth = graphicsHeight * aspectRatio
        End If

        ' HURREVAC Text Subroutine 
        e.Graphics.Clear(Color.White)
        Dim TObj As Bitmap = CType(SelectedPicture.Image, Bitmap)
        e.Graphics.DrawImage(TObj, e.MarginBounds.Left, e.MarginBounds.Top, graphicsWidth, graphicsHeight)

        e.Graphics.DrawString(message, DrawFont, Brushes.Black, 60, 60)
    End Sub
    ''' <summary>
    ''' Same layout again, taking the image and the proportions from TideGageForm's
    ''' DALMELIATidePicture.
    ''' </summary>
    Private Sub noaatidegagedocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim message As String
        message = " HURREVAC"
        Dim DrawFont As New Font("Arial", 14, FontStyle.Regular)
        Dim SelectedPicture As PictureBox = TideGageForm.DALMELIATidePicture
        Dim aspectRatio As Single = SelectedPicture.Width / SelectedPicture.Height
        Dim graphicsHeight, graphicsWidth As Integer
        If e.PageSettings.Landscape = False Then
            graphicsWidth = e.MarginBounds.Width
            graphicsHeight = graphicsWidth / aspectRatio
        Else
            graphicsHeight = e.MarginBounds.Height
            graphicsWidth = graphicsHeight * aspectRatio
        End If

        ' HURREVAC Text Subroutine 
        e.Graphics.Clear(Color.White)
        Dim TObj As Bitmap = CType(SelectedPicture.Image, Bitmap)
        e.Graphics.DrawImage(TObj, e.MarginBounds.Left, e.MarginBounds.Top, graphicsWidth, graphicsHeight)

        e.Graphics.DrawString(message, DrawFont, Brushes.Black, 60, 60)
    End Sub

    ''' <summary>True where a report is what is printed: a report tab is selected, or the floating
    ''' window's Print opened this form.</summary>
    Private Function ReportIsPrinted() As Boolean
        Return InStr(My.Forms.Ellaza.TextAndMapTab.SelectedTab.Name, "Report") > 0 OrElse PrintCalledFromFloatingReport
    End Function

    ''' <summary>
    ''' Runs once as the form opens. It settles PrintSelection, enables and labels the options for a
    ''' graphic or a text selection, and finally checks printer output and the matching
    ''' what-to-print option. LoadingPrintSelection stays true throughout, so the CheckedChanged
    ''' handlers fired by these assignments return without changing PrintSelection.
    ''' </summary>
    Private Sub PrintForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadingPrintSelection = True
        ' A report tab, or a print from the floating window, forces report printing. A report tab takes
        ' the report name from the tab's tooltip; the floating window's print keeps the name its button
        ' set (the window's AccessibleName). The name tests below then override it. "risk profile" is
        ' tested last, so it wins over "Graph".
        If ReportIsPrinted() Then
            PrintSelection = TypeOfPrint.PrintReport
            If Not PrintCalledFromFloatingReport Then CurrentReportName = My.Forms.Ellaza.TextAndMapTab.SelectedTab.ToolTipText
            If InStr(CurrentReportName, "Graph") > 0 Then PrintSelection = TypeOfPrint.PrintReportGraph
            If InStr(LCase(CurrentReportName), "risk profile") > 0 Then PrintSelection = TypeOfPrint.PrintRiskProfile
        End If
        Select Case PrintSelection
            ' A PrintSelection of 0 is handled the same as PrintMap: the first option is disabled,
            ' graphics-file output is offered, and the CSV option is hidden.
            Case 0, TypeOfPrint.PrintMap
                PrintWhatOption1.Enabled = False
                ReportExtent1.Enabled = False
                ReportExtent2.Enabled = False
                PrintOutput2.Enabled = True
                PrintOutput2.Text = "To Graphics File"
                optCSV.Visible = False
            Case TypeOfPrint.PrintReportGraph, TypeOfPrint.PrintRiverGageGraph, _
                TypeOfPrint.PrintRasterViewerMap, TypeOfPrint.PrintRiverGageMap, _
                TypeOfPrint.PrintRiskProfile, TypeOfPrint.PrintDALMELIATideGageGraph
                ' Stored so PrintWhatOption1_CheckedChanged can return to this graphic when the
                ' first option is picked again.
                EntryPrintGraphicsSelection = PrintSelection
                PrintWhatOption1.Enabled = True
                PrintWhatOption1.Text = "Displayed Graphic"
                ReportExtent1.Enabled = False
                ReportExtent2.Enabled = False
                PrintOutput2.Enabled = True
                PrintOutput2.Text = "To Graphics File"
                optCSV.Visible = False
            ' Clearance times lock both extent options with ReportExtent2 checked, while printer,
            ' text-file and CSV output stay available.
            Case TypeOfPrint.PrintClrTimeText

                EntryPrintTextSelection = PrintSelection
                PrintWhatOption1.Enabled = True
                PrintWhatOption1.Text = "Report Text"
                ReportExtent1.Enabled = False
                ReportExtent2.Checked = True
                ReportExtent2.Enabled = False
                PrintOutput1.Enabled = True
                PrintOutput2.Enabled = True
                PrintOutput2.Text = "To Text File"
                optCSV.Visible = True
            ' All other selections, such as advisory text, the outlook and plain reports, get both
            ' extent options, so PrintListToFile can limit a report to its selected rows.
            Case Else
                EntryPrintTextSelection = PrintSelection
                PrintWhatOption1.Enabled = True
                PrintWhatOption1.Text = "Report Text"
                ReportExtent1.Enabled = True
                ReportExtent2.Enabled = True
                PrintOutput1.Enabled = True
                PrintOutput2.Enabled = True
                ReportExtent2.Checked = True
                PrintOutput2.Text = "To Text File"
                optCSV.Visible = True
        End Select
        ' Printer output is the default, which also enables Preview and Page Setup through
        ' PrintOutput2_CheckedChanged.
        PrintOutput1.Checked = True
        Select Case PrintSelection
            Case TypeOfPrint.PrintAdvisoryText, TypeOfPrint.PrintTropOutlookText, TypeOfPrint.PrintReport, _
                TypeOfPrint.PrintReportGraph, TypeOfPrint.PrintRiverGageGraph, _
                TypeOfPrint.PrintRasterViewerMap, TypeOfPrint.PrintRiverGageMap, _
                TypeOfPrint.PrintRiskProfile, TypeOfPrint.PrintDALMELIATideGageGraph
                ' Graphic and text selections start with the first option checked, and the map
                ' starts with the second.
                PrintWhatOption1.Checked = True
            Case 0, TypeOfPrint.PrintMap
                PrintWhatOption2.Checked = True
        End Select
        LoadingPrintSelection = False
    End Sub

    ''' <summary>
    ''' Recomputes PrintSelection when the first what-to-print option changes. For text it then
    ''' enables the extent options; for graphics it disables them and relabels the file output.
    ''' Radio buttons raise this event both when the option becomes checked and when it is cleared.
    ''' </summary>
    Private Sub PrintWhatOption1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintWhatOption1.CheckedChanged
        If LoadingPrintSelection = True Then Exit Sub

        ' A selection of 0 becomes advisory text before the choice below.
        If PrintSelection = 0 Then PrintSelection = TypeOfPrint.PrintAdvisoryText
        If PrintWhatOption1.Checked = True And InStr(PrintWhatOption1.Text, "Graphic") = 0 Then
            PrintSelection = CType(EntryPrintTextSelection, TypeOfPrint)
            ' A report whose name contains "Graph" stays a report graph even on the text option.
            If ReportIsPrinted() AndAlso InStr(CurrentReportName, "Graph") > 0 Then PrintSelection = TypeOfPrint.PrintReportGraph
        Else
            ' This branch also runs when the option is being cleared;
            ' PrintWhatOption2_CheckedChanged sets PrintMap for the second option.
            PrintSelection = CType(EntryPrintGraphicsSelection, TypeOfPrint)
        End If
        ' Any selection outside these seven graphic kinds is treated as text.
        If PrintSelection <> TypeOfPrint.PrintMap And PrintSelection <> TypeOfPrint.PrintReportGraph And _
        PrintSelection <> TypeOfPrint.PrintRiverGageGraph And PrintSelection <> TypeOfPrint.PrintDALMELIATideGageGraph And _
        PrintSelection <> TypeOfPrint.PrintRiverGageMap And PrintSelection <> TypeOfPrint.PrintRasterViewerMap And _
                PrintSelection <> TypeOfPrint.PrintRiskProfile Then

            ReportExtent1.Enabled = True
            ReportExtent2.Enabled = True
            PrintOutput1.Enabled = True
            PrintOutput2.Enabled = True
            ReportExtent2.Checked = True
            PrintOutput2.Text = "To Text File"
        Else
            ReportExtent1.Enabled = False
            ReportExtent2.Enabled = False
            PrintOutput2.Enabled = True
            PrintOutput2.Text = "To Graphics File"
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' PrintOutput1 means the printer; any other output choice saves to a file.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        If PrintOutput1.Checked = True Then
            PrintRoutine()
        Else
            PrintToFileRoutine()
        End If
    End Sub


    Private Sub PrintPreviewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreviewButton.Click
        ' Where a report is printed (a report tab, or the floating window's print), graph and risk
        ' profile reports are previewed as graphics even when the first option is checked.
        If PrintWhatOption1.Checked = True And (Not ReportIsPrinted() OrElse (InStr(CurrentReportName, "Graph") = 0 And InStr(LCase(CurrentReportName), "risk profile") = 0)) Then
            ' Text previews build a new PrintDocument around printPage, just as printing does.
            ' ShowDialog blocks until the preview closes, so the reader is disposed only after the
            ' preview has read it. Only the report preview copies the Page Setup settings; the
            ' other text previews use the document's defaults.
            Select Case PrintSelection
                Case TypeOfPrint.PrintAdvisoryText
                    If AdvisoryTextFile = "" Then
                        MsgBox("Advisory Text File not found", MsgBoxStyle.OkOnly, "File Not Found")
                        Exit Sub
                    End If
                    Dim pd As New PrintDocument()
                    PrintFont = New Font("Arial", 10)
                    FiletoPrint = New StreamReader(AdvisoryTextFile)
                    AddHandler pd.PrintPage, AddressOf printPage

                    PrintPreviewDialog1.Document = pd
                    PrintPreviewDialog1.ShowDialog()
                    FiletoPrint.Dispose()
                Case TypeOfPrint.PrintTropOutlookText
                    If TropOutlookFile = "" Then
                        MsgBox("Tropical Outlook File not found", MsgBoxStyle.OkOnly, "File Not Found")
                        Exit Sub
                    End If
                    Dim pd As New PrintDocument()
                    PrintFont = New Font("Arial", 10)
                    FiletoPrint = New StreamReader(TropOutlookFile)
                    AddHandler pd.PrintPage, AddressOf printPage

                    PrintPreviewDialog1.Document = pd
                    PrintPreviewDialog1.ShowDialog()
                    FiletoPrint.Dispose()
                Case TypeOfPrint.PrintReport
                    Dim reportFile As String = Folders.HurrevacAppDataDirectory & "\Report.txt"
                    ' The report is rewritten to Report.txt on each preview, so the preview
                    ' reflects the current grid and options.
                    PrintListToFile(reportFile)
                    If reportFile = "" Then
                        MsgBox("Report File not found", MsgBoxStyle.OkOnly, "File Not Found")
                        Exit Sub
                    End If
                    Dim pd As New PrintDocument()
                    PrintFont = New Font("Courier New", 8)
                    FiletoPrint = New StreamReader(reportFile)
                    AddHandler pd.PrintPage, AddressOf printPage

                    pd.PrinterSettings = PageSetupDialog1.PrinterSettings
                    pd.DefaultPageSettings = PageSetupDialog1.PageSettings
                    Dim pdLeftMargin As Integer = pd.DefaultPageSettings.Margins.Left
                    ' Uses the same narrowed left margin, and the same restore afterwards, as
                    ' PrintRoutine.
                    pd.DefaultPageSettings.Margins.Left = 10
                    PrintPreviewDialog1.Document = pd
                    PrintPreviewDialog1.ShowDialog()
                    FiletoPrint.Dispose()
                    pd.DefaultPageSettings.Margins.Left = pdLeftMargin

                Case TypeOfPrint.PrintClrTimeText
                    If ClrTimeTextFile = "" Then
                        MsgBox(ClrTimeTextFile & " not found", MsgBoxStyle.OkOnly, "File Not Found")
                        Exit Sub
                    End If
                    Dim pd As New PrintDocument()
                    PrintFont = New Font("Courier New", 8)
                    FiletoPrint = New StreamReader(ClrTimeTextFile)
                    AddHandler pd.PrintPage, AddressOf printPage

                    PrintPreviewDialog1.Document = pd
                    PrintPreviewDialog1.ShowDialog()
                    FiletoPrint.Dispose()
                Case TypeOfPrint.PrintRiverGageGraph
                    AddHandler docToPrint.PrintPage, AddressOf rivergagedocument_PrintPage
                    docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                    docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                    PrintPreviewDialog1.Document = docToPrint
                    PrintPreviewDialog1.ShowDialog()
                    RemoveHandler docToPrint.PrintPage, AddressOf rivergagedocument_PrintPage
                Case TypeOfPrint.PrintRiverGageMap
                    AddHandler docToPrint.PrintPage, AddressOf rivergagemapdocument_PrintPage
                    docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                    docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                    PrintPreviewDialog1.Document = docToPrint
                    PrintPreviewDialog1.ShowDialog()
                    RemoveHandler docToPrint.PrintPage, AddressOf rivergagemapdocument_PrintPage
                Case TypeOfPrint.PrintRasterViewerMap
                    AddHandler docToPrint.PrintPage, AddressOf rasterviewermapdocument_PrintPage
                    docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                    docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                    PrintPreviewDialog1.Document = docToPrint
                    PrintPreviewDialog1.ShowDialog()
                    RemoveHandler docToPrint.PrintPage, AddressOf rasterviewermapdocument_PrintPage
                Case TypeOfPrint.PrintDALMELIATideGageGraph
                    AddHandler docToPrint.PrintPage, AddressOf noaatidegagedocument_PrintPage
                    docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                    docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                    PrintPreviewDialog1.Document = docToPrint
                    PrintPreviewDialog1.ShowDialog()
                    RemoveHandler docToPrint.PrintPage, AddressOf noaatidegagedocument_PrintPage
                ' Selections with no text preview land here with a message and no preview.
                Case Else
                    MsgBox("You need to select the text to print first...", MsgBoxStyle.OkOnly, "Text Not Found")
                    Exit Sub
            End Select
        Else
            ' Only the map, the report graphs and the risk profiles have a graphic preview on this
            ' branch; other selections show nothing here.
            Select Case PrintSelection
                Case TypeOfPrint.PrintMap
                    AddHandler docToPrint.PrintPage, AddressOf document_PrintPage
                    docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                    docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                    PrintPreviewDialog1.Document = docToPrint
                    PrintPreviewDialog1.ShowDialog()
                    RemoveHandler docToPrint.PrintPage, AddressOf document_PrintPage
                Case TypeOfPrint.PrintReportGraph, TypeOfPrint.PrintRiskProfile
                    AddHandler docToPrint.PrintPage, AddressOf statsdocument_PrintPage
                    docToPrint.PrinterSettings = PageSetupDialog1.PrinterSettings
                    docToPrint.DefaultPageSettings = PageSetupDialog1.PageSettings
                    PrintPreviewDialog1.Document = docToPrint
                    PrintPreviewDialog1.ShowDialog()
                    RemoveHandler docToPrint.PrintPage, AddressOf statsdocument_PrintPage
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Hands docToPrint's settings to the dialog. The print and preview paths read
    ''' PageSetupDialog1.PrinterSettings and PageSettings, so whatever the dialog holds after
    ''' closing is applied. The dialog result is not used.
    ''' </summary>
    Private Sub PageSetupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PageSetupButton.Click
        PageSetupDialog1.Document = docToPrint
        PageSetupDialog1.PrinterSettings = docToPrint.PrinterSettings
        PageSetupDialog1.PageSettings = docToPrint.DefaultPageSettings
        Dim result As DialogResult = PageSetupDialog1.ShowDialog()

    End Sub

    ''' <summary>
    ''' Shared by the two output options and optCSV: Preview and Page Setup are enabled only while
    ''' printer output is chosen.
    ''' </summary>
    Private Sub PrintOutput2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintOutput1.CheckedChanged, PrintOutput2.CheckedChanged, optCSV.CheckedChanged
        PrintPreviewButton.Enabled = PrintOutput1.Checked
        PageSetupButton.Enabled = PrintOutput1.Checked
    End Sub

    ''' <summary>
    ''' Picking the second option always means the map; changes made during Load are skipped.
    ''' </summary>
    Private Sub PrintWhatOption2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintWhatOption2.CheckedChanged
        If LoadingPrintSelection = True Then Exit Sub
        PrintSelection = TypeOfPrint.PrintMap
    End Sub

End Class

''' <summary>
''' Dialog that registers the EO.Pdf runtime license when it loads, so it precedes any rendering;
''' the create button builds a one-line PDF and saves it to a fixed path, and cancel closes.
''' </summary>
Public Class PDFReportSelectionForm

    Private Sub PDFReportSelectionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EO.Pdf.Runtime.AddLicense("YOUR-EO-PDF-LICENSE-KEY")
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click

        Me.Close()

    End Sub

    Private Sub CreateReportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateReportButton.Click
        Dim doc As EO.Pdf.PdfDocument = New EO.Pdf.PdfDocument()

        Dim render As EO.Pdf.Acm.AcmRender = New EO.Pdf.Acm.AcmRender(doc)

        Dim text As EO.Pdf.Acm.AcmText = New EO.Pdf.Acm.AcmText("Hello World!")

        ' Render writes the text into doc, so Save must follow it.
        render.Render(text)

        doc.Save("c:\HelloWorld.pdf")


    End Sub

End Class

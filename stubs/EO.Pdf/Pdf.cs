// Stands in for EO.Pdf (namespaces EO.Pdf, EO.Pdf.Acm, EO.Pdf.Contents, EO.Pdf.Drawing), the PDF
// library that StormSummaryCreatorForm and PDFReportSelectionForm use. Written from the program's
// calls: AcmRender lays its blocks (texts, blank paragraphs, page breaks, an image) one below the
// other on US Letter pages with MigraDocCore.Rendering; the contents that BeforeRenderPage handlers
// add to a page are drawn on it with PdfSharpCore when the document is saved.
// AddLicense accepts no key: Save refuses with a LicenseException unless a test's own call has set
// Runtime.Licensed (internal, seen only by the test projects).
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Linq;
using EO.Pdf.Acm;
using EO.Pdf.Contents;
using MigraDocCore.DocumentObjectModel;
using MigraDocCore.Rendering;
using PdfSharpCore.Drawing;

namespace EO.Pdf
{
    public static class Runtime
    {
        internal static bool Licensed { get; set; }

        public static void AddLicense(string license)
        {
            // No key is known to this stand-in, so none grants a licence.
        }
    }

    public class PdfDocument
    {
        internal readonly Document Flow = new Document();
        private readonly List<PdfPage> _pages = new List<PdfPage>();

        public PdfDocument()
        {
            var section = Flow.AddSection();
            section.PageSetup.PageWidth = Unit.FromInch(8.5);
            section.PageSetup.PageHeight = Unit.FromInch(11);
            section.PageSetup.TopMargin = section.PageSetup.BottomMargin = Unit.FromInch(1);
            section.PageSetup.LeftMargin = section.PageSetup.RightMargin = Unit.FromInch(1);
        }

        internal PdfPage Page(int index)
        {
            while (_pages.Count <= index) _pages.Add(new PdfPage(_pages.Count));
            return _pages[index];
        }

        // Lays out every block rendered so far.
        internal PdfSharpCore.Pdf.PdfDocument Layout()
        {
            Fonts.Register();
            var renderer = new PdfDocumentRenderer(true) { Document = Flow.Clone() };
            renderer.RenderDocument();
            return renderer.PdfDocument;
        }

        public void Save(string fileName)
        {
            if (!Runtime.Licensed)
                throw new LicenseException(typeof(PdfDocument), this, "EO.Pdf has no valid licence key; the PDF is not written.");
            var pdf = Layout();
            for (int i = 0; i < pdf.PageCount && i < _pages.Count; i++)
            {
                using (var gfx = XGraphics.FromPdfPage(pdf.Pages[i]))
                    foreach (var layer in _pages[i].Contents.OfType<PdfTextLayer>())
                    {
                        var font = new XFont(layer.Font.Name, layer.Font.Size);
                        var c = layer.NonStrokingColor;
                        var brush = new XSolidBrush(XColor.FromArgb(c.A, c.R, c.G, c.B));
                        foreach (var text in layer.Contents.OfType<PdfTextContent>())
                            gfx.DrawString(text.Text, font, brush, text.Offset.X, text.Offset.Y, XStringFormats.TopLeft);
                    }
            }
            pdf.Save(fileName);
        }
    }

    public class PdfPage
    {
        internal PdfPage(int index) => Index = index;

        // Zero-based.
        public int Index { get; }

        public PdfContentCollection Contents { get; } = new PdfContentCollection();
    }

    // Resolves every family to the DejaVu fonts of Debian's fonts-dejavu-core (a family that has
    // its own files there, e.g. "DejaVu Serif", keeps them; others, such as Arial, get DejaVu Sans).
    internal class Fonts : PdfSharpCore.Fonts.IFontResolver
    {
        private static readonly string[] Folders = { "/usr/share/fonts/truetype/dejavu", "/usr/share/fonts" };

        private static bool _registered;

        internal static void Register()
        {
            if (_registered) return;
            PdfSharpCore.Fonts.GlobalFontSettings.FontResolver = new Fonts();
            _registered = true;
        }

        public string DefaultFontName => "DejaVu Sans";

        public PdfSharpCore.Fonts.FontResolverInfo ResolveTypeface(string familyName, bool isBold, bool isItalic)
        {
            string family = familyName.Replace(" ", "");
            if (Find(family + ".ttf") == null) family = "DejaVuSans";
            string suffix = isBold && isItalic ? "-BoldOblique" : isBold ? "-Bold" : isItalic ? "-Oblique" : "";
            if (Find(family + suffix + ".ttf") == null)
            {
                if (Find(family + (isItalic ? "-Italic" : "") + ".ttf") != null) suffix = isBold ? "-BoldItalic" : "-Italic";
                else suffix = "";
            }
            return new PdfSharpCore.Fonts.FontResolverInfo(family + suffix + ".ttf");
        }

        public byte[] GetFont(string faceName) =>
            System.IO.File.ReadAllBytes(Find(faceName) ?? throw new System.IO.FileNotFoundException("No font file " + faceName + " under /usr/share/fonts (install fonts-dejavu-core)."));

        private static string Find(string file)
        {
            foreach (var folder in Folders)
            {
                if (!System.IO.Directory.Exists(folder)) continue;
                var hit = System.IO.Directory.EnumerateFiles(folder, file, System.IO.SearchOption.AllDirectories).FirstOrDefault();
                if (hit != null) return hit;
            }
            return null;
        }
    }
}

namespace EO.Pdf.Drawing
{
    public class PdfFont
    {
        public PdfFont(string name, float size)
        {
            Name = name;
            Size = size;
        }

        public string Name { get; }
        public float Size { get; }
    }

    public struct PdfPoint
    {
        // In points, from the top-left corner of the page.
        public PdfPoint(float x, float y)
        {
            X = x;
            Y = y;
        }

        public float X { get; }
        public float Y { get; }
    }
}

namespace EO.Pdf.Contents
{
    public abstract class PdfContent
    {
    }

    public class PdfContentCollection : System.Collections.ObjectModel.Collection<PdfContent>
    {
    }

    // Absolute: Offset is measured from the top-left corner of the page.
    public enum PdfTextPositionMode { Absolute = 0 }

    public class PdfTextLayer : PdfContent
    {
        public Drawing.PdfFont Font { get; set; } = new Drawing.PdfFont("Arial", 12);
        public System.Drawing.Color NonStrokingColor { get; set; } = System.Drawing.Color.Black;
        public PdfContentCollection Contents { get; } = new PdfContentCollection();
    }

    public class PdfTextContent : PdfContent
    {
        public PdfTextContent(string text) => Text = text;

        public string Text { get; set; }
        public PdfTextPositionMode PositionMode { get; set; }
        public Drawing.PdfPoint Offset { get; set; }
    }
}

namespace EO.Pdf.Acm
{
    public class AcmStyle
    {
        public string FontName { get; set; }
        // In points.
        public float FontSize { get; set; }
        public System.Drawing.FontStyle FontStyle { get; set; }
        // The least distance between the lines of a text, in inches.
        public float LineSpacing { get; set; }
        // In inches.
        public float Width { get; set; }
        public float Height { get; set; }

        internal void ApplyTo(ParagraphFormat format)
        {
            if (!string.IsNullOrEmpty(FontName)) format.Font.Name = FontName;
            if (FontSize > 0) format.Font.Size = FontSize;
            format.Font.Bold = FontStyle.HasFlag(System.Drawing.FontStyle.Bold);
            format.Font.Italic = FontStyle.HasFlag(System.Drawing.FontStyle.Italic);
            format.Font.Underline = FontStyle.HasFlag(System.Drawing.FontStyle.Underline) ? Underline.Single : Underline.None;
            if (LineSpacing > 0)
            {
                format.LineSpacingRule = LineSpacingRule.AtLeast;
                format.LineSpacing = Unit.FromInch(LineSpacing);
            }
        }
    }

    public abstract class AcmBlock
    {
        public AcmStyle Style { get; } = new AcmStyle();

        // Adds what the block shows, as it is now, to the end of the section.
        internal abstract void AddTo(Section section);
    }

    public class AcmText : AcmBlock
    {
        public AcmText() : this(string.Empty)
        {
        }

        public AcmText(string text) => Text = text;

        public string Text { get; set; }

        // True: runs of white space, line breaks included, become one blank and the ends are
        // trimmed. False: the text keeps its own line breaks and spacing.
        public bool AutoTrim { get; set; } = true;

        internal override void AddTo(Section section)
        {
            string text = Text ?? string.Empty;
            if (AutoTrim) text = System.Text.RegularExpressions.Regex.Replace(text, @"\s+", " ").Trim();
            else text = System.Text.RegularExpressions.Regex.Replace(text, "  +", m => new string('\u00A0', m.Length));
            if (text.Length == 0) return;
            var paragraph = section.AddParagraph();
            Style.ApplyTo(paragraph.Format);
            var lines = text.Replace("\r\n", "\n").Replace('\r', '\n').Split('\n');
            for (int i = 0; i < lines.Length; i++)
            {
                if (i > 0) paragraph.AddLineBreak();
                if (lines[i].Length > 0) paragraph.AddText(lines[i]);
            }
        }
    }

    // An empty paragraph: one blank line.
    public class AcmParagraph : AcmBlock
    {
        internal override void AddTo(Section section) => Style.ApplyTo(section.AddParagraph().Format);
    }

    public class AcmPageBreak : AcmBlock
    {
        internal override void AddTo(Section section) => section.AddPageBreak();
    }

    public class AcmImage : AcmBlock
    {
        private readonly byte[] _png;

        public AcmImage(System.Drawing.Image image)
        {
            using (var stream = new System.IO.MemoryStream())
            {
                image.Save(stream, System.Drawing.Imaging.ImageFormat.Png);
                _png = stream.ToArray();
            }
        }

        internal override void AddTo(Section section)
        {
            if (MigraDocCore.DocumentObjectModel.MigraDoc.DocumentObjectModel.Shapes.ImageSource.ImageSourceImpl == null)
                MigraDocCore.DocumentObjectModel.MigraDoc.DocumentObjectModel.Shapes.ImageSource.ImageSourceImpl =
                    new PdfSharpCore.Utils.ImageSharpImageSource<SixLabors.ImageSharp.PixelFormats.Rgba32>();
            var png = _png;
            var shape = section.AddImage(MigraDocCore.DocumentObjectModel.MigraDoc.DocumentObjectModel.Shapes.ImageSource.FromStream(
                "acmimage" + png.GetHashCode(), () => new System.IO.MemoryStream(png)));
            shape.LockAspectRatio = false;
            if (Style.Width > 0) shape.Width = Unit.FromInch(Style.Width);
            if (Style.Height > 0) shape.Height = Unit.FromInch(Style.Height);
        }
    }

    public class AcmPageEventArgs : EventArgs
    {
        internal AcmPageEventArgs(PdfPage page) => Page = page;

        public PdfPage Page { get; }
    }

    public class AcmRender
    {
        private readonly PdfDocument _document;

        public AcmRender(PdfDocument document) => _document = document;

        // Raised, at each Render call, for every page of the document as it is laid out then.
        public event EventHandler<AcmPageEventArgs> BeforeRenderPage;

        public void Render(AcmBlock block)
        {
            block.AddTo(_document.Flow.LastSection);
            var handler = BeforeRenderPage;
            if (handler == null) return;
            int pages = _document.Layout().PageCount;
            for (int i = 0; i < pages; i++) handler(this, new AcmPageEventArgs(_document.Page(i)));
        }
    }
}

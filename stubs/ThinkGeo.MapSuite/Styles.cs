// Stands in for ThinkGeo Map Suite (ThinkGeo.MapSuite.Core colours, pens, brushes, styles, legends).
// Not the vendor's code: written from the calls that 002_Ellaza/src makes. Styles only hold their
// settings; the stand-in renders nothing.
using System.Collections.ObjectModel;
using System.Drawing;
using System.IO;

namespace ThinkGeo.MapSuite.Core
{
    [System.Flags]
    public enum DrawingFontStyles { Regular = 0, Bold = 1, Italic = 2 }
    public enum DrawingQuality { Default, HighQuality, HighSpeed }
    /// <summary>
    /// Only ForwardDiagonal is defined here; Map Suite's GeoHatchStyle has many more patterns, such
    /// as Horizontal, Vertical and Cross.
    /// </summary>
    public enum GeoHatchStyle { ForwardDiagonal }
    /// <summary>
    /// This stub has only the unlimited rule; Map Suite's LabelDuplicateRule also has
    /// NoDuplicateLabels and OneDuplicateLabelPerQuadrant.
    /// </summary>
    public enum LabelDuplicateRule { UnlimitedDuplicateLabels }
    public enum LabelOverlappingRule { NoOverlapping, AllowOverlapping }
    /// <summary>
    /// Only CenterRight exists here, whereas Map Suite's PointPlacement also has positions such as
    /// Center and UpperLeft.
    /// </summary>
    public enum PointPlacement { CenterRight }
    /// <summary>
    /// Map Suite's PointSymbolType also has shapes such as Triangle, Cross, Diamond and Star, which
    /// this stub leaves out.
    /// </summary>
    public enum PointSymbolType { Circle, Square }
    /// <summary>
    /// This stub's PointType lacks Character, which Map Suite also offers for symbols drawn from a
    /// font glyph.
    /// </summary>
    public enum PointType { Symbol, Bitmap }
    /// <summary>
    /// This stub defines no members, so only the default value exists; Map Suite's RotationMode has
    /// named modes.
    /// </summary>
    public enum RotationMode { }
    public enum LegendImageJustificationMode
    {
        CenterTop, ImageLeftOfText, ImageRightOfText, JustifiedCenter, JustifiedToLeft, LeftJustified, RightJustified
    }

    public struct GeoColor
    {
        /// <summary>
        /// The components are private in this stub, whereas Map Suite's GeoColor exposes them as
        /// AlphaComponent, RedComponent, GreenComponent and BlueComponent.
        /// </summary>
        readonly byte _a, _r, _g, _b;

        public GeoColor(int red, int green, int blue) : this(255, red, green, blue) { }
        public GeoColor(int alpha, GeoColor color) : this(alpha, color._r, color._g, color._b) { }
        /// <summary>
        /// This four-argument constructor is private here, so callers must go through FromArgb; in
        /// Map Suite it is public.
        /// </summary>
        GeoColor(int alpha, int red, int green, int blue) { _a = (byte)alpha; _r = (byte)red; _g = (byte)green; _b = (byte)blue; }

        public static GeoColor FromArgb(int alpha, int red, int green, int blue) => new GeoColor(alpha, red, green, blue);

        internal static GeoColor From(Color c) => new GeoColor(c.A, c.R, c.G, c.B);

        public static SimpleColors SimpleColors { get; } = new SimpleColors();
        public static StandardColors StandardColors { get; } = new StandardColors();

        public static int ToWin32(GeoColor color) => ColorTranslator.ToWin32(Color.FromArgb(color._r, color._g, color._b));

        public static string ToHtml(GeoColor color) => "#" + color._r.ToString("X2") + color._g.ToString("X2") + color._b.ToString("X2");
    }

    // The palettes that GeoColor.SimpleColors and GeoColor.StandardColors hand out.
    public sealed class SimpleColors
    {
        internal SimpleColors() { }
        public GeoColor Black => GeoColor.From(Color.Black);
        public GeoColor Blue => GeoColor.From(Color.Blue);
        public GeoColor DarkBlue => GeoColor.From(Color.DarkBlue);
        public GeoColor DarkRed => GeoColor.From(Color.DarkRed);
        public GeoColor Red => GeoColor.From(Color.Red);
        public GeoColor Transparent => GeoColor.From(Color.Transparent);
        public GeoColor White => GeoColor.From(Color.White);
        public GeoColor Yellow => GeoColor.From(Color.Yellow);
    }

    public sealed class StandardColors
    {
        internal StandardColors() { }
        public GeoColor Black => GeoColor.From(Color.Black);
        public GeoColor Blue => GeoColor.From(Color.Blue);
        public GeoColor DarkBlue => GeoColor.From(Color.DarkBlue);
        public GeoColor DarkGoldenrod => GeoColor.From(Color.DarkGoldenrod);
        public GeoColor DarkGray => GeoColor.From(Color.DarkGray);
        public GeoColor DarkGreen => GeoColor.From(Color.DarkGreen);
        public GeoColor DarkKhaki => GeoColor.From(Color.DarkKhaki);
        public GeoColor DarkRed => GeoColor.From(Color.DarkRed);
        public GeoColor LemonChiffon => GeoColor.From(Color.LemonChiffon);
        public GeoColor LightBlue => GeoColor.From(Color.LightBlue);
        public GeoColor LightPink => GeoColor.From(Color.LightPink);
        public GeoColor Navy => GeoColor.From(Color.Navy);
        public GeoColor Orange => GeoColor.From(Color.Orange);
        public GeoColor Pink => GeoColor.From(Color.Pink);
        public GeoColor Red => GeoColor.From(Color.Red);
        public GeoColor RoyalBlue => GeoColor.From(Color.RoyalBlue);
        public GeoColor Transparent => GeoColor.From(Color.Transparent);
        public GeoColor White => GeoColor.From(Color.White);
        public GeoColor Yellow => GeoColor.From(Color.Yellow);
    }

    public class GeoPen
    {
        public GeoPen() : this(GeoColor.StandardColors.Black) { }
        public GeoPen(GeoColor color, float width = 1) { Color = color; Width = width; }
        public GeoColor Color { get; set; }
        public float Width { get; set; }
    }

    public abstract class GeoBrush { }

    public class GeoSolidBrush : GeoBrush
    {
        public GeoSolidBrush() : this(GeoColor.StandardColors.Transparent) { }
        public GeoSolidBrush(GeoColor color) { Color = color; }
        public GeoColor Color { get; set; }
    }

    public class GeoFont
    {
        public GeoFont(string fontName, float size, DrawingFontStyles style = DrawingFontStyles.Regular)
        {
            FontName = fontName; Size = size; Style = style;
        }
        public string FontName { get; }
        public float Size { get; }
        public DrawingFontStyles Style { get; }
    }

    // An image for a point symbol; it keeps its file path or stream and is not read here.
    public class GeoImage
    {
        public GeoImage(string pathFilename) { PathFilename = pathFilename; }
        public GeoImage(Stream imageStream) { ImageStream = imageStream; }
        public string PathFilename { get; }
        public Stream ImageStream { get; }
    }

    public abstract class Style { }

    public class AreaStyle : Style
    {
        public AreaStyle() : this(new GeoPen(), new GeoSolidBrush()) { }
        public AreaStyle(GeoPen outlinePen, GeoSolidBrush fillSolidBrush) { OutlinePen = outlinePen; FillSolidBrush = fillSolidBrush; }
        public GeoPen OutlinePen { get; set; }
        public GeoSolidBrush FillSolidBrush { get; set; }
        public float XOffsetInPixel { get; set; }
        public float YOffsetInPixel { get; set; }
    }

    public class HatchAreaStyle : AreaStyle
    {
        public HatchAreaStyle(GeoHatchStyle hatchStyle, GeoColor foregroundColor, GeoColor backgroundColor, GeoColor outlineColor)
            : base(new GeoPen(outlineColor), new GeoSolidBrush(backgroundColor))
        {
            HatchStyle = hatchStyle; ForegroundColor = foregroundColor;
        }
        public GeoHatchStyle HatchStyle { get; }
        public GeoColor ForegroundColor { get; }
    }

    public class LineStyle : Style
    {
        public GeoPen OuterPen { get; set; } = new GeoPen();
        public GeoPen CenterPen { get; set; } = new GeoPen(GeoColor.StandardColors.Transparent);
    }

    public class PointStyle : Style
    {
        public PointStyle() { }
        public PointStyle(GeoImage image) { Image = image; PointType = PointType.Bitmap; }
        public GeoImage Image { get; set; }
        public PointType PointType { get; set; }
        public float RotationAngle { get; set; }
        public PointSymbolType SymbolType { get; set; }
        public float SymbolSize { get; set; } = 6;
        public GeoPen SymbolPen { get; set; } = new GeoPen();
        public GeoSolidBrush SymbolSolidBrush { get; set; } = new GeoSolidBrush();
    }

    public class TextStyle : Style
    {
        public TextStyle() : this(null, new GeoFont("Arial", 9), new GeoSolidBrush(GeoColor.StandardColors.Black)) { }
        public TextStyle(string textColumnName, GeoFont font, GeoSolidBrush textSolidBrush)
        {
            TextColumnName = textColumnName; Font = font; TextSolidBrush = textSolidBrush;
        }
        public string TextColumnName { get; set; }
        public GeoFont Font { get; set; }
        public GeoSolidBrush TextSolidBrush { get; set; }
        public bool BestPlacement { get; set; }
        public LabelDuplicateRule DuplicateRule { get; set; }
        public LabelOverlappingRule OverlappingRule { get; set; }
        public PointPlacement PointPlacement { get; set; }
        public GeoPen HaloPen { get; set; } = new GeoPen(GeoColor.StandardColors.Transparent);
        public AreaStyle Mask { get; set; } = new AreaStyle();
        public float MaskMargin { get; set; }
        public float XOffsetInPixel { get; set; }
        public float YOffsetInPixel { get; set; }
    }

    public static class AreaStyles
    {
        public static AreaStyle CreateSimpleAreaStyle(GeoColor fillColor) =>
            new AreaStyle(new GeoPen(GeoColor.StandardColors.Transparent), new GeoSolidBrush(fillColor));

        public static AreaStyle CreateSimpleAreaStyle(GeoColor fillColor, GeoColor outlineColor) =>
            new AreaStyle(new GeoPen(outlineColor), new GeoSolidBrush(fillColor));

        public static AreaStyle CreateHatchStyle(GeoHatchStyle hatchStyle, GeoColor foregroundColor, GeoColor backgroundColor, GeoColor outlineColor) =>
            new HatchAreaStyle(hatchStyle, foregroundColor, backgroundColor, outlineColor);
    }

    // Ready-made label styles that read their text from the given column.
    public static class TextStyles
    {
        public static TextStyle Capital3(string textColumnName) => Make(textColumnName, 9, DrawingFontStyles.Bold, Color.Black);
        public static TextStyle Railway1(string textColumnName) => Make(textColumnName, 8, DrawingFontStyles.Regular, Color.DarkGray);
        public static TextStyle State1(string textColumnName) => Make(textColumnName, 10, DrawingFontStyles.Bold, Color.DimGray);

        static TextStyle Make(string column, float size, DrawingFontStyles style, Color color) =>
            new TextStyle(column, new GeoFont("Arial", size, style), new GeoSolidBrush(GeoColor.From(color)));
    }

    // Ready-made city symbols.
    public static class PointStyles
    {
        public static PointStyle City5 => Make(5);
        public static PointStyle City6 => Make(4);

        static PointStyle Make(float size) => new PointStyle
        {
            SymbolType = PointSymbolType.Circle, SymbolSize = size,
            SymbolSolidBrush = new GeoSolidBrush(GeoColor.StandardColors.Black)
        };
    }

    public class LegendItem
    {
        public TextStyle TextStyle { get; set; }
        public Style ImageStyle { get; set; }
        public LegendImageJustificationMode ImageJustificationMode { get; set; }
        public float Height { get; set; }
        public float ImageWidth { get; set; }
        public float TopPadding { get; set; }
        public float BottomPadding { get; set; }
        public float LeftPadding { get; set; }
        public float TextTopPadding { get; set; }
        public float TextBottomPadding { get; set; }
        public float TextLeftPadding { get; set; }
        public float ImageTopPadding { get; set; }
        public float ImageBottomPadding { get; set; }
        public float ImageLeftPadding { get; set; }
    }
}

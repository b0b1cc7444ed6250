// Stands in for ThinkGeo Map Suite (ThinkGeo.MapSuite.Core shapes). Not the vendor's code:
// written from the calls that 002_Ellaza/src makes. Coordinates are map units (decimal degrees).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Linq;

namespace ThinkGeo.MapSuite.Core
{
    /// <summary>
    /// Only Managed is defined in this stub, whereas Map Suite's GeometryLibrary also offers
    /// Unmanaged.
    /// </summary>
    public enum GeometryLibrary { Managed }

    /// <summary>
    /// Only DecimalDegree exists here; Map Suite's GeographyUnit also has units such as Meter and
    /// Feet.
    /// </summary>
    public enum GeographyUnit { DecimalDegree }

    /// <summary>
    /// Only Mile exists in this stub; Map Suite's DistanceUnit also lists Meter, Feet, Kilometer
    /// and others.
    /// </summary>
    public enum DistanceUnit { Mile }

    public abstract class BaseShape
    {
        public object Tag { get; set; }

        /// <summary>
        /// In this stub, setting this only stores the value and no shape code reads it, whereas Map
        /// Suite uses it to choose the geometry engine.
        /// </summary>
        public static GeometryLibrary GeometryLibrary { get; set; }

        public static BaseShape CreateShapeFromWellKnownData(string wellKnownText) => Wkt.Parse(wellKnownText);

        public RectangleShape GetBoundingBox()
        {
            var pts = Parts().SelectMany(p => p).ToList();
            if (pts.Count == 0) throw new InvalidOperationException("The shape has no points.");
            return new RectangleShape(pts.Min(p => p.X), pts.Max(p => p.Y), pts.Max(p => p.X), pts.Min(p => p.Y));
        }

        // The vertex lists the shape is made of; an area's rings are closed (first point repeated last).
        internal abstract IEnumerable<IList<PointShape>> Parts();

        internal virtual bool IsArea => false;
    }

    public class PointShape : BaseShape
    {
        public PointShape() { }
        public PointShape(double x, double y) { X = x; Y = y; }
        public PointShape(double x, double y, double z) : this(x, y) { Z = z; }

        public virtual double X { get; set; }
        public virtual double Y { get; set; }
        public double Z { get; set; }

        internal override IEnumerable<IList<PointShape>> Parts() { yield return new[] { this }; }
    }

    public class MultipointShape : BaseShape
    {
        public Collection<PointShape> Points { get; } = new Collection<PointShape>();

        internal override IEnumerable<IList<PointShape>> Parts() => Points.Select(p => (IList<PointShape>)new[] { p });
    }

    public class LineShape : BaseShape
    {
        public LineShape() { }

        // Reads a LINESTRING in well-known text.
        public LineShape(string wellKnownText)
        {
            if (!(Wkt.Parse(wellKnownText) is LineShape line)) throw new ArgumentException("Not a LINESTRING: " + wellKnownText);
            foreach (var p in line.Vertices) Vertices.Add(p);
        }

        public Collection<PointShape> Vertices { get; } = new Collection<PointShape>();

        internal override IEnumerable<IList<PointShape>> Parts() { yield return Vertices; }
    }

    public class RingShape : BaseShape
    {
        public Collection<PointShape> Vertices { get; } = new Collection<PointShape>();

        internal override bool IsArea => true;

        internal override IEnumerable<IList<PointShape>> Parts() { yield return Closed(Vertices); }

        internal static IList<PointShape> Closed(IList<PointShape> v)
        {
            if (v.Count == 0 || (v[0].X == v[v.Count - 1].X && v[0].Y == v[v.Count - 1].Y)) return v;
            return v.Concat(new[] { v[0] }).ToList();
        }
    }

    public class PolygonShape : BaseShape
    {
        public RingShape OuterRing { get; set; } = new RingShape();
        public Collection<RingShape> InnerRings { get; } = new Collection<RingShape>();

        internal override bool IsArea => true;

        internal override IEnumerable<IList<PointShape>> Parts() =>
            new[] { OuterRing }.Concat(InnerRings).Select(r => RingShape.Closed(r.Vertices));
    }

    public class EllipseShape : BaseShape
    {
        public EllipseShape(PointShape center, double radius)
        {
            Center = new PointShape(center.X, center.Y);
            Width = Height = 2 * radius;
        }

        public PointShape Center { get; set; }
        public double Width { get; set; }
        public double Height { get; set; }

        internal override bool IsArea => true;

        // The outline as a ring of 36 points, every 10 degrees.
        internal override IEnumerable<IList<PointShape>> Parts()
        {
            var ring = new List<PointShape>();
            for (int i = 0; i <= 36; i++)
            {
                double a = i * Math.PI / 18;
                ring.Add(new PointShape(Center.X + Width / 2 * Math.Cos(a), Center.Y + Height / 2 * Math.Sin(a)));
            }
            yield return ring;
        }
    }

    public class RectangleShape : BaseShape
    {
        internal double MinX, MaxX, MinY, MaxY;
        readonly PointShape _ul, _ur, _ll, _lr;

        public RectangleShape(double upperLeftX, double upperLeftY, double lowerRightX, double lowerRightY)
        {
            MinX = upperLeftX; MaxY = upperLeftY; MaxX = lowerRightX; MinY = lowerRightY;
            _ul = new Corner(this, false, true); _ur = new Corner(this, true, true);
            _ll = new Corner(this, false, false); _lr = new Corner(this, true, false);
        }

        public RectangleShape(PointShape upperLeftPoint, PointShape lowerRightPoint)
            : this(upperLeftPoint.X, upperLeftPoint.Y, lowerRightPoint.X, lowerRightPoint.Y) { }

        // The corners are live: setting a corner's X or Y moves that side of the rectangle.
        public PointShape UpperLeftPoint => _ul;
        public PointShape UpperRightPoint => _ur;
        public PointShape LowerLeftPoint => _ll;
        public PointShape LowerRightPoint => _lr;

        public double Width => MaxX - MinX;
        public double Height => MaxY - MinY;

        internal double CenterX => (MinX + MaxX) / 2;
        internal double CenterY => (MinY + MaxY) / 2;

        internal override bool IsArea => true;

        internal override IEnumerable<IList<PointShape>> Parts()
        {
            yield return new[] { new PointShape(MinX, MaxY), new PointShape(MaxX, MaxY), new PointShape(MaxX, MinY),
                                 new PointShape(MinX, MinY), new PointShape(MinX, MaxY) };
        }

        sealed class Corner : PointShape
        {
            readonly RectangleShape _r; readonly bool _right, _upper;
            public Corner(RectangleShape r, bool right, bool upper) { _r = r; _right = right; _upper = upper; }
            public override double X
            {
                get => _right ? _r.MaxX : _r.MinX;
                set { if (_right) _r.MaxX = value; else _r.MinX = value; }
            }
            public override double Y
            {
                get => _upper ? _r.MaxY : _r.MinY;
                set { if (_upper) _r.MaxY = value; else _r.MinY = value; }
            }
        }
    }

    public struct ScreenPointF
    {
        public ScreenPointF(float x, float y) { X = x; Y = y; }
        public float X { get; set; }
        public float Y { get; set; }
    }

    // Screen pixels <-> map units through an extent shown on a screen of the given size.
    public static class ExtentHelper
    {
        public static PointShape ToWorldCoordinate(RectangleShape worldExtent, ScreenPointF screenPoint, float screenWidth, float screenHeight) =>
            new PointShape(worldExtent.MinX + screenPoint.X * worldExtent.Width / screenWidth,
                           worldExtent.MaxY - screenPoint.Y * worldExtent.Height / screenHeight);

        public static ScreenPointF ToScreenCoordinate(RectangleShape worldExtent, double worldX, double worldY, float screenWidth, float screenHeight) =>
            new ScreenPointF((float)((worldX - worldExtent.MinX) * screenWidth / worldExtent.Width),
                             (float)((worldExtent.MaxY - worldY) * screenHeight / worldExtent.Height));
    }

    // Reads well-known text: POINT, MULTIPOINT, LINESTRING and POLYGON (with holes).
    static class Wkt
    {
        public static BaseShape Parse(string text)
        {
            if (string.IsNullOrWhiteSpace(text)) throw new ArgumentException("Empty well-known text.");
            int open = text.IndexOf('(');
            if (open < 0 || !text.TrimEnd().EndsWith(")")) throw new ArgumentException("Bad well-known text: " + text);
            string kind = text.Substring(0, open).Trim().ToUpperInvariant();
            string body = text.Trim();
            body = body.Substring(open + 1, body.Length - open - 2);
            switch (kind)
            {
                case "POINT":
                    var p = Points(body);
                    if (p.Count != 1) throw new ArgumentException("Bad POINT: " + text);
                    return p[0];
                case "MULTIPOINT":
                    var mp = new MultipointShape();
                    foreach (var q in Points(body.Replace("(", "").Replace(")", ""))) mp.Points.Add(q);
                    return mp;
                case "LINESTRING":
                    var line = new LineShape();
                    foreach (var q in Points(body)) line.Vertices.Add(q);
                    if (line.Vertices.Count < 2) throw new ArgumentException("A LINESTRING needs two points: " + text);
                    return line;
                case "POLYGON":
                    var poly = new PolygonShape();
                    var rings = body.Split(')').Select(r => r.Trim().TrimStart(',').Trim()).Where(r => r.Length > 0).ToList();
                    for (int i = 0; i < rings.Count; i++)
                    {
                        if (!rings[i].StartsWith("(")) throw new ArgumentException("Bad POLYGON: " + text);
                        var ring = new RingShape();
                        foreach (var q in Points(rings[i].Substring(1))) ring.Vertices.Add(q);
                        if (ring.Vertices.Count < 3) throw new ArgumentException("A ring needs three points: " + text);
                        if (i == 0) poly.OuterRing = ring; else poly.InnerRings.Add(ring);
                    }
                    if (rings.Count == 0) throw new ArgumentException("Bad POLYGON: " + text);
                    return poly;
                // MULTILINESTRING, MULTIPOLYGON and other kinds throw here in this stub, whereas
                // Map Suite reads them into its own multiline and multipolygon shapes.
                default:
                    throw new ArgumentException("Unsupported well-known text: " + kind);
            }
        }

        static List<PointShape> Points(string list)
        {
            var result = new List<PointShape>();
            foreach (var pair in list.Split(','))
            {
                var n = pair.Split(new[] { ' ', '\t', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
                if (n.Length == 0) continue;
                if (n.Length < 2) throw new ArgumentException("Bad coordinate: " + pair);
                result.Add(new PointShape(double.Parse(n[0], CultureInfo.InvariantCulture), double.Parse(n[1], CultureInfo.InvariantCulture)));
            }
            return result;
        }
    }
}

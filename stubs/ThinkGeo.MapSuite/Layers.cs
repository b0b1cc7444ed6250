// Stands in for ThinkGeo Map Suite (ThinkGeo.MapSuite.Core collections, features, layers, zoom levels,
// edit and query tools, projections). Not the vendor's code: written from the calls that
// 002_Ellaza/src makes. Layers hold what the program puts in; shapefile layers keep their path only.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.IO;
using System.Linq;

namespace ThinkGeo.MapSuite.Core
{
    public enum AdornmentLocation { UpperLeft, UpperCenter, UpperRight, LowerLeft, LowerCenter, LowerRight }

    public enum ApplyUntilZoomLevel
    {
        None, Level01, Level02, Level03, Level04, Level05, Level06, Level07, Level08, Level09, Level10,
        Level11, Level12, Level13, Level14, Level15, Level16, Level17, Level18, Level19, Level20
    }

    public enum BuildIndexMode { DoNotRebuild, Rebuild }

    public enum MapResizeMode { PreserveScale }

    // An ordered collection whose items are reached by index or by key. An item added without a key
    // is keyed by its Name (overlays and layers) when that name is free, else by a new unique key.
    public class GeoCollection<T> : IEnumerable<T>
    {
        readonly List<string> _keys = new List<string>();
        readonly List<T> _items = new List<T>();

        public int Count => _items.Count;

        public T this[int index]
        {
            get => _items[index];
            set => _items[index] = value;
        }

        public T this[string key]
        {
            get
            {
                int i = _keys.IndexOf(key);
                if (i < 0) throw new KeyNotFoundException("No item with the key '" + key + "'.");
                return _items[i];
            }
        }

        public void Add(T item) => Insert(_items.Count, item);
        public void Add(string key, T item) => Insert(_items.Count, key, item);

        public void Insert(int index, T item)
        {
            string name = (item as Layer)?.Name ?? (item as DesktopEdition.Overlay)?.Name;
            Insert(index, string.IsNullOrEmpty(name) || _keys.Contains(name) ? Guid.NewGuid().ToString() : name, item);
        }

        public void Insert(int index, string key, T item)
        {
            if (key == null) throw new ArgumentNullException(nameof(key));
            if (_keys.Contains(key)) throw new ArgumentException("An item with the key '" + key + "' is already in the collection.");
            _items.Insert(index, item);
            _keys.Insert(index, key);
        }

        public bool Contains(string key) => _keys.Contains(key);

        public bool Remove(string key)
        {
            int i = _keys.IndexOf(key);
            if (i >= 0) RemoveAt(i);
            return i >= 0;
        }

        public bool Remove(T item)
        {
            int i = _items.IndexOf(item);
            if (i >= 0) RemoveAt(i);
            return i >= 0;
        }

        public void RemoveAt(int index)
        {
            _items.RemoveAt(index);
            _keys.RemoveAt(index);
        }

        public void Clear() { _items.Clear(); _keys.Clear(); }

        public void MoveTo(string key, int toIndex) => MoveAt(IndexOfKey(key), toIndex);

        public void MoveTo(T item, int toIndex)
        {
            int i = _items.IndexOf(item);
            if (i < 0) throw new ArgumentException("The item is not in the collection.");
            MoveAt(i, toIndex);
        }

        // The top is the end of the collection: the last item is drawn last, over the others.
        public void MoveToTop(string key) => MoveAt(IndexOfKey(key), _items.Count - 1);

        int IndexOfKey(string key)
        {
            int i = _keys.IndexOf(key);
            if (i < 0) throw new KeyNotFoundException("No item with the key '" + key + "'.");
            return i;
        }

        void MoveAt(int from, int to)
        {
            T item = _items[from]; string key = _keys[from];
            _items.RemoveAt(from); _keys.RemoveAt(from);
            to = Math.Max(0, Math.Min(to, _items.Count));
            _items.Insert(to, item); _keys.Insert(to, key);
        }

        public IEnumerator<T> GetEnumerator() => _items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Feature
    {
        BaseShape _shape;

        public Feature() { }
        public Feature(BaseShape shape) { _shape = shape; }

        public Dictionary<string, string> ColumnValues { get; } = new Dictionary<string, string>();

        public BaseShape GetShape() => _shape;

        public RectangleShape GetBoundingBox()
        {
            if (_shape == null) throw new InvalidOperationException("The feature has no shape.");
            return _shape.GetBoundingBox();
        }
    }

    public class FeatureSourceColumn
    {
        public FeatureSourceColumn(string columnName) { ColumnName = columnName; }
        public string ColumnName { get; }
    }

    // Converts coordinates between a feature source's own projection and the map's.
    // The base class leaves them as they are; a subclass overrides the conversion.
    public class Projection
    {
        public PointShape ConvertToExternalProjection(double x, double y) => ConvertToExternalProjectionCore(x, y);

        protected virtual PointShape ConvertToExternalProjectionCore(double x, double y) => new PointShape(x, y);
    }

    public class FeatureSource
    {
        public Projection Projection { get; set; }
    }

    public class ShapeFileFeatureSource : FeatureSource
    {
        public ShapeFileFeatureSource(string shapePathFilename) { ShapePathFilename = shapePathFilename; }

        public string ShapePathFilename { get; }

        // Checks that the shapefile is there; this stand-in reads no shapefile, so it keeps no index.
        public static void BuildIndexFile(string shapePathFilename, BuildIndexMode buildIndexMode)
        {
            // Map Suite's BuildIndexFile writes the shapefile's spatial index files, and with
            // Rebuild replaces existing ones. This stub only checks that the shapefile exists,
            // ignores buildIndexMode and writes nothing.
            if (!File.Exists(shapePathFilename)) throw new FileNotFoundException("The shapefile is missing.", shapePathFilename);
        }
    }

    public abstract class Layer
    {
        public string Name { get; set; }
        public bool IsVisible { get; set; } = true;
        public bool IsOpen { get; private set; }
        public DrawingQuality DrawingQuality { get; set; }
        public float Transparency { get; set; }
        public double DrawingMarginPercentage { get; set; }

        /// <summary>
        /// Open only sets IsOpen in this stub. In Map Suite, opening a feature layer also opens its
        /// feature source, which for a shapefile reads the files on disk.
        /// </summary>
        public void Open() => IsOpen = true;
        public void Close() => IsOpen = false;

        // Draws the layer onto a canvas that shows worldExtent. The stand-in's layers draw nothing;
        // a subclass that draws overrides DrawCore.
        public void Draw(Graphics canvas, RectangleShape worldExtent, float canvasWidth, float canvasHeight)
        {
            if (IsVisible) DrawCore(canvas, worldExtent, canvasWidth, canvasHeight);
        }

        protected virtual void DrawCore(Graphics canvas, RectangleShape worldExtent, float canvasWidth, float canvasHeight) { }
    }

    public class ZoomLevel
    {
        public ApplyUntilZoomLevel ApplyUntilZoomLevel { get; set; }
        public Collection<Style> CustomStyles { get; } = new Collection<Style>();
        public AreaStyle DefaultAreaStyle { get; set; } = new AreaStyle();
        public LineStyle DefaultLineStyle { get; set; } = new LineStyle();
        public PointStyle DefaultPointStyle { get; set; } = new PointStyle();
        public TextStyle DefaultTextStyle { get; set; } = new TextStyle();
    }

    public class ZoomLevelSet
    {
        readonly ZoomLevel[] _levels = Enumerable.Range(0, 20).Select(i => new ZoomLevel()).ToArray();

        public ZoomLevel ZoomLevel01 => _levels[0];
        public ZoomLevel ZoomLevel02 => _levels[1];
        public ZoomLevel ZoomLevel03 => _levels[2];
        public ZoomLevel ZoomLevel04 => _levels[3];
        public ZoomLevel ZoomLevel05 => _levels[4];
        public ZoomLevel ZoomLevel06 => _levels[5];
        public ZoomLevel ZoomLevel07 => _levels[6];
        public ZoomLevel ZoomLevel08 => _levels[7];
        public ZoomLevel ZoomLevel09 => _levels[8];
        public ZoomLevel ZoomLevel10 => _levels[9];
        public ZoomLevel ZoomLevel11 => _levels[10];
        public ZoomLevel ZoomLevel12 => _levels[11];
        public ZoomLevel ZoomLevel13 => _levels[12];
        public ZoomLevel ZoomLevel14 => _levels[13];
        public ZoomLevel ZoomLevel15 => _levels[14];
        public ZoomLevel ZoomLevel16 => _levels[15];
        public ZoomLevel ZoomLevel17 => _levels[16];
        public ZoomLevel ZoomLevel18 => _levels[17];
        public ZoomLevel ZoomLevel19 => _levels[18];
        public ZoomLevel ZoomLevel20 => _levels[19];
    }

    public abstract class FeatureLayer : Layer
    {
        protected FeatureLayer(FeatureSource featureSource)
        {
            FeatureSource = featureSource;
            EditTools = new EditTools(this);
            QueryTools = new QueryTools(this);
        }

        public FeatureSource FeatureSource { get; }
        public ZoomLevelSet ZoomLevelSet { get; } = new ZoomLevelSet();
        public EditTools EditTools { get; }
        public QueryTools QueryTools { get; }

        // The features the layer holds, or null where the layer keeps none (shapefile layers here).
        internal virtual GeoCollection<Feature> HeldFeatures => null;
    }

    public class InMemoryFeatureLayer : FeatureLayer
    {
        public InMemoryFeatureLayer() : base(new FeatureSource()) { }

        public GeoCollection<Feature> InternalFeatures { get; } = new GeoCollection<Feature>();
        public Collection<FeatureSourceColumn> Columns { get; } = new Collection<FeatureSourceColumn>();

        internal override GeoCollection<Feature> HeldFeatures => InternalFeatures;
    }

    public class ShapeFileFeatureLayer : FeatureLayer
    {
        public ShapeFileFeatureLayer(string shapePathFilename) : base(new ShapeFileFeatureSource(shapePathFilename)) { }

        public string ShapePathFilename => ((ShapeFileFeatureSource)FeatureSource).ShapePathFilename;
        /// <summary>
        /// RequireIndex is only stored here. In Map Suite, a layer that requires an index fails to
        /// open when its index files are missing.
        /// </summary>
        public bool RequireIndex { get; set; } = true;
    }

    // Adds features to a layer. Inside a transaction the additions wait for CommitTransaction.
    public class EditTools
    {
        readonly FeatureLayer _layer;
        List<Feature> _pending;

        internal EditTools(FeatureLayer layer) { _layer = layer; }

        public void BeginTransaction() => _pending = new List<Feature>();

        public void Add(Feature feature)
        {
            if (_pending != null) _pending.Add(feature); else Store().Add(feature);
        }

        public void Add(BaseShape shape) => Add(new Feature(shape));

        public void CommitTransaction()
        {
            if (_pending == null) throw new InvalidOperationException("No transaction has begun.");
            var store = Store();
            foreach (var f in _pending) store.Add(f);
            _pending = null;
        }

        /// <summary>
        /// Map Suite can edit a shapefile layer through its feature source. This stub throws for
        /// any layer that keeps no held features, which here means every shapefile layer.
        /// </summary>
        GeoCollection<Feature> Store() =>
            _layer.HeldFeatures ?? throw new NotSupportedException("This layer's features cannot be edited in the stand-in.");
    }

    // Answers spatial queries from the features the layer holds.
    public class QueryTools
    {
        const double EarthRadiusMiles = 3958.8;
        readonly FeatureLayer _layer;

        internal QueryTools(FeatureLayer layer) { _layer = layer; }

        // Features within the distance of the target point. A multipoint feature answers with each of
        // its points that lies within the distance, as a point feature carrying the feature's columns.
        public Collection<Feature> GetFeaturesWithinDistanceOf(BaseShape targetShape, GeographyUnit unitOfData, DistanceUnit distanceUnit,
                                                              double distance, IEnumerable<string> returningColumnNames)
        {
            // Map Suite measures from any target shape and converts the distance by distanceUnit
            // and unitOfData. This stub accepts a point only, always reads distance as miles and
            // coordinates as degrees, and ignores both units and returningColumnNames, so every
            // column is copied.
            if (!(targetShape is PointShape target)) throw new NotSupportedException("The stand-in measures distances from a point only.");
            var found = new Collection<Feature>();
            // A shapefile layer holds no features here, so its query answers with an empty
            // collection, where Map Suite would search the shapefile.
            foreach (var feature in _layer.HeldFeatures ?? new GeoCollection<Feature>())
            {
                var shape = feature.GetShape();
                if (shape is MultipointShape mp)
                {
                    foreach (var p in mp.Points.Where(p => MilesBetween(target, p) <= distance))
                    {
                        var part = new Feature(p);
                        foreach (var kv in feature.ColumnValues) part.ColumnValues[kv.Key] = kv.Value;
                        found.Add(part);
                    }
                }
                else if (shape != null && MilesBetween(target, shape) <= distance)
                {
                    found.Add(feature);
                }
            }
            return found;
        }

        // Distance in miles from a point to a shape (zero inside an area), measured on a local flat
        // projection around the point, which holds well at the short distances asked for.
        static double MilesBetween(PointShape from, BaseShape shape)
        {
            double k = EarthRadiusMiles * Math.PI / 180, cosLat = Math.Cos(from.Y * Math.PI / 180);
            Func<PointShape, (double x, double y)> local = p =>
            {
                double dx = p.X - from.X;
                dx -= 360 * Math.Round(dx / 360);
                return (dx * cosLat * k, (p.Y - from.Y) * k);
            };
            double best = double.MaxValue;
            bool inside = false;
            foreach (var part in shape.Parts())
            {
                var v = part.Select(local).ToList();
                if (v.Count == 1) best = Math.Min(best, Math.Sqrt(v[0].x * v[0].x + v[0].y * v[0].y));
                for (int i = 0; i + 1 < v.Count; i++)
                {
                    var (ax, ay) = v[i]; var (bx, by) = v[i + 1];
                    double dx = bx - ax, dy = by - ay, len = dx * dx + dy * dy;
                    double t = len == 0 ? 0 : Math.Max(0, Math.Min(1, -(ax * dx + ay * dy) / len));
                    double px = ax + t * dx, py = ay + t * dy;
                    best = Math.Min(best, Math.Sqrt(px * px + py * py));
                    if ((ay > 0) != (by > 0) && ax - ay * dx / dy > 0) inside = !inside;
                }
            }
            return shape.IsArea && inside ? 0 : best;
        }
    }

    public abstract class AdornmentLayer : Layer
    {
        public AdornmentLocation Location { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }
        public float XOffsetInPixel { get; set; }
        public float YOffsetInPixel { get; set; }
    }

    public class LegendAdornmentLayer : AdornmentLayer
    {
        public AreaStyle BackgroundMask { get; set; } = new AreaStyle();
        public GeoCollection<LegendItem> LegendItems { get; } = new GeoCollection<LegendItem>();
    }

    public class GraticuleAdornmentLayer : AdornmentLayer { }
}

// Stands in for ThinkGeo Map Suite (ThinkGeo.MapSuite.DesktopEdition: the WinformsMap control and its
// overlays). Not the vendor's code: written from the calls that 002_Ellaza/src makes. The control holds
// overlays and the current extent, does the extent arithmetic and raises its events; it renders nothing.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Windows.Forms;
using ThinkGeo.MapSuite.Core;

namespace ThinkGeo.MapSuite.DesktopEdition
{
    public enum MapFocusMode { Default }
    public enum MapThreadingMode { Default, MultiThreaded }
    public enum ZoomLevelSnappingMode { None, Default }

    public abstract class Overlay
    {
        public string Name { get; set; }
        public bool IsVisible { get; set; } = true;
    }

    public class LayerOverlay : Overlay
    {
        public GeoCollection<Layer> Layers { get; } = new GeoCollection<Layer>();
    }

    public class AdornmentOverlay : Overlay
    {
        public GeoCollection<AdornmentLayer> Layers { get; } = new GeoCollection<AdornmentLayer>();
    }

    public class BackgroundOverlay : Overlay
    {
        public GeoBrush BackgroundBrush { get; set; } = new GeoSolidBrush(GeoColor.StandardColors.White);
    }

    // What the map tells an interactive overlay about a mouse event.
    public class InteractionArguments
    {
        public RectangleShape CurrentExtent { get; set; }
        public float ScreenX { get; set; }
        public float ScreenY { get; set; }
        public double WorldX { get; set; }
        public double WorldY { get; set; }
        public int MapWidth { get; set; }
        public int MapHeight { get; set; }
        public MouseButtons MouseButton { get; set; }
        public bool ShiftKeyDown { get; set; }
        public int MouseWheelDelta { get; set; }
    }

    // What an interactive overlay hands back; a NewCurrentExtent other than Nothing becomes the map's extent.
    public class InteractiveResult
    {
        public RectangleShape NewCurrentExtent { get; set; }
    }

    // An overlay that answers the map's mouse events. Subclasses override the *Core members.
    public abstract class InteractiveOverlay : Overlay
    {
        internal InteractiveResult MouseDown(InteractionArguments e) => MouseDownCore(e);
        internal InteractiveResult MouseMove(InteractionArguments e) => MouseMoveCore(e);
        internal InteractiveResult MouseUp(InteractionArguments e) => MouseUpCore(e);
        internal InteractiveResult MouseWheel(InteractionArguments e) => MouseWheelCore(e);

        protected virtual InteractiveResult MouseDownCore(InteractionArguments interactionArguments) => new InteractiveResult();
        protected virtual InteractiveResult MouseMoveCore(InteractionArguments interactionArguments) => new InteractiveResult();
        protected virtual InteractiveResult MouseUpCore(InteractionArguments interactionArguments) => new InteractiveResult();
        protected virtual InteractiveResult MouseWheelCore(InteractionArguments interactionArguments) => new InteractiveResult();
    }

    // Moves the extent with the mouse: a left drag pans; with Shift held, a left drag draws a box that
    // the map zooms into on release; the wheel zooms in or out by half around the mouse.
    public class ExtentInteractiveOverlay : InteractiveOverlay
    {
        enum Gesture { None, Pan, Track }
        Gesture _gesture;
        InteractionArguments _start;

        // The box being drawn by a Shift drag, in map units; Nothing when no box is being drawn.
        public RectangleShape TrackShape { get; private set; }

        protected override InteractiveResult MouseDownCore(InteractionArguments interactionArguments)
        {
            _gesture = interactionArguments.MouseButton != MouseButtons.Left ? Gesture.None
                     : interactionArguments.ShiftKeyDown ? Gesture.Track : Gesture.Pan;
            _start = interactionArguments;
            return new InteractiveResult();
        }

        protected override InteractiveResult MouseMoveCore(InteractionArguments interactionArguments)
        {
            var result = new InteractiveResult();
            if (_gesture == Gesture.Pan && interactionArguments.MouseButton == MouseButtons.Left)
            {
                var ext = _start.CurrentExtent;
                double dx = (interactionArguments.ScreenX - _start.ScreenX) * ext.Width / _start.MapWidth;
                double dy = (interactionArguments.ScreenY - _start.ScreenY) * ext.Height / _start.MapHeight;
                result.NewCurrentExtent = new RectangleShape(ext.MinX - dx, ext.MaxY + dy, ext.MaxX - dx, ext.MinY + dy);
            }
            else if (_gesture == Gesture.Track)
            {
                TrackShape = Box(_start.WorldX, _start.WorldY, interactionArguments.WorldX, interactionArguments.WorldY);
            }
            return result;
        }

        protected override InteractiveResult MouseUpCore(InteractionArguments interactionArguments)
        {
            var result = new InteractiveResult();
            if (_gesture == Gesture.Track && Math.Abs(interactionArguments.ScreenX - _start.ScreenX) > 2
                                          && Math.Abs(interactionArguments.ScreenY - _start.ScreenY) > 2)
                result.NewCurrentExtent = Box(_start.WorldX, _start.WorldY, interactionArguments.WorldX, interactionArguments.WorldY);
            _gesture = Gesture.None;
            TrackShape = null;
            return result;
        }

        protected override InteractiveResult MouseWheelCore(InteractionArguments interactionArguments)
        {
            var ext = interactionArguments.CurrentExtent;
            double f = interactionArguments.MouseWheelDelta > 0 ? 0.5 : 2, x = interactionArguments.WorldX, y = interactionArguments.WorldY;
            return new InteractiveResult
            {
                NewCurrentExtent = new RectangleShape(x - (x - ext.MinX) * f, y + (ext.MaxY - y) * f, x + (ext.MaxX - x) * f, y - (y - ext.MinY) * f)
            };
        }

        static RectangleShape Box(double x1, double y1, double x2, double y2) =>
            new RectangleShape(Math.Min(x1, x2), Math.Max(y1, y2), Math.Max(x1, x2), Math.Min(y1, y2));
    }

    public class CurrentExtentChangedWinformsMapEventArgs : EventArgs { }
    public class OverlaysDrawingWinformsMapEventArgs : EventArgs { }
    public class OverlaysDrawnWinformsMapEventArgs : EventArgs { }

    public class MapClickWinformsMapEventArgs : EventArgs
    {
        public MapClickWinformsMapEventArgs(PointShape worldLocation, MouseButtons mouseButton)
        {
            WorldLocation = worldLocation; MouseButton = mouseButton;
        }
        public PointShape WorldLocation { get; }
        public double WorldX => WorldLocation.X;
        public double WorldY => WorldLocation.Y;
        public MouseButtons MouseButton { get; }
    }

    public class WinformsMap : UserControl
    {
        const double MetersPerDegree = 111319.49, MetersPerPixel = 0.0254 / 96;

        RectangleShape _currentExtent = new RectangleShape(-180, 90, 180, -90);
        Point? _downAt;

        public GeoCollection<Overlay> Overlays { get; } = new GeoCollection<Overlay>();
        public AdornmentOverlay AdornmentOverlay { get; } = new AdornmentOverlay();
        public BackgroundOverlay BackgroundOverlay { get; } = new BackgroundOverlay();
        public ExtentInteractiveOverlay ExtentOverlay { get; set; } = new ExtentInteractiveOverlay();

        public CompositingQuality CompositingQuality { get; set; }
        public SmoothingMode SmoothingMode { get; set; }
        public TextRenderingHint TextRenderingHint { get; set; }
        public DrawingQuality DrawingQuality { get; set; }
        public MapFocusMode MapFocusMode { get; set; }
        public MapResizeMode MapResizeMode { get; set; }
        public GeographyUnit MapUnit { get; set; }
        /// <summary>
        /// ThreadingMode, like the other quality and mode settings above, is only stored.
        /// MultiThreaded changes nothing in this stub.
        /// </summary>
        public MapThreadingMode ThreadingMode { get; set; }
        public ZoomLevelSnappingMode ZoomLevelSnapping { get; set; }
        public double MaximumScale { get; set; } = double.MaxValue;
        public double MinimumScale { get; set; }

        public event EventHandler<CurrentExtentChangedWinformsMapEventArgs> CurrentExtentChanged;
        public event EventHandler<MapClickWinformsMapEventArgs> MapClick;
        public event EventHandler<OverlaysDrawingWinformsMapEventArgs> OverlaysDrawing;
        public event EventHandler<OverlaysDrawnWinformsMapEventArgs> OverlaysDrawn;

        // Setting the extent raises CurrentExtentChanged when it moves the map.
        public RectangleShape CurrentExtent
        {
            get => _currentExtent;
            set
            {
                if (value == null) throw new ArgumentNullException(nameof(value));
                var old = _currentExtent;
                _currentExtent = value;
                if (old.MinX != value.MinX || old.MaxX != value.MaxX || old.MinY != value.MinY || old.MaxY != value.MaxY)
                    CurrentExtentChanged?.Invoke(this, new CurrentExtentChangedWinformsMapEventArgs());
            }
        }

        // Map scale 1:N of the current extent across the control's width (96 pixels to the inch).
        public double CurrentScale
        {
            // Reads the extent as decimal degrees whatever MapUnit holds. Map Suite's scale
            // follows MapUnit, so on a map in meters or feet these numbers differ from the
            // library's.
            get => ScaleOf(_currentExtent.Width);
            set => CurrentExtent = Resized(_currentExtent, value / CurrentScale);
        }

        public void CenterAt(PointShape worldPoint)
        {
            var e = _currentExtent;
            double dx = worldPoint.X - e.CenterX, dy = worldPoint.Y - e.CenterY;
            CurrentExtent = new RectangleShape(e.MinX + dx, e.MaxY + dy, e.MaxX + dx, e.MinY + dy);
        }

        // Zooming in by 20 percent leaves 80 percent of the width and height in view; zooming out by
        // the same percentage undoes it. The scale stays within MinimumScale and MaximumScale.
        public void ZoomIn(int percentage) => CurrentExtent = Limited(Resized(_currentExtent, (100 - percentage) / 100.0));

        /// <summary>
        /// Neither zoom snaps the result to a zoom level, whatever ZoomLevelSnapping holds. Map
        /// Suite snaps to its preset scales under the default snapping mode.
        /// </summary>
        public void ZoomOut(int percentage) => CurrentExtent = Limited(Resized(_currentExtent, 100.0 / (100 - percentage)));

        // A bitmap of the given size in the map's background colour; the stand-in's layers draw
        // nothing on it, and a layer subclass that draws does so here.
        public Bitmap GetBitmap(int width, int height)
        {
            var bitmap = new Bitmap(width, height);
            using (var g = Graphics.FromImage(bitmap))
            {
                g.Clear(BackColor);
                foreach (var overlay in Overlays)
                {
                    if (!overlay.IsVisible) continue;
                    if (overlay is LayerOverlay lo) foreach (var l in lo.Layers) l.Draw(g, _currentExtent, width, height);
                    if (overlay is AdornmentOverlay ao) foreach (var l in ao.Layers) l.Draw(g, _currentExtent, width, height);
                }
                foreach (var l in AdornmentOverlay.Layers) l.Draw(g, _currentExtent, width, height);
            }
            return bitmap;
        }

        public override void Refresh()
        {
            OverlaysDrawing?.Invoke(this, new OverlaysDrawingWinformsMapEventArgs());
            // Between the two events this stub repaints only the bare control, where Map Suite
            // draws each visible overlay.
            base.Refresh();
            OverlaysDrawn?.Invoke(this, new OverlaysDrawnWinformsMapEventArgs());
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            _downAt = e.Location;
            Interact(ExtentOverlay?.MouseDown(Arguments(e)));
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            Interact(ExtentOverlay?.MouseMove(Arguments(e)));
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            Interact(ExtentOverlay?.MouseUp(Arguments(e)));
            base.OnMouseUp(e);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            Interact(ExtentOverlay?.MouseWheel(Arguments(e)));
            base.OnMouseWheel(e);
        }

        // A click (the mouse released within 3 pixels of where it went down) raises MapClick with the
        // clicked point in map units.
        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (_downAt.HasValue && (Math.Abs(_downAt.Value.X - e.X) > 3 || Math.Abs(_downAt.Value.Y - e.Y) > 3)) return;
            MapClick?.Invoke(this, new MapClickWinformsMapEventArgs(ToWorld(e.X, e.Y), e.Button));
        }

        InteractionArguments Arguments(MouseEventArgs e)
        {
            var world = ToWorld(e.X, e.Y);
            return new InteractionArguments
            {
                CurrentExtent = _currentExtent, ScreenX = e.X, ScreenY = e.Y, WorldX = world.X, WorldY = world.Y,
                MapWidth = Math.Max(Width, 1), MapHeight = Math.Max(Height, 1), MouseButton = e.Button,
                ShiftKeyDown = (ModifierKeys & Keys.Shift) == Keys.Shift, MouseWheelDelta = e.Delta
            };
        }

        void Interact(InteractiveResult result)
        {
            if (result?.NewCurrentExtent == null) return;
            CurrentExtent = Limited(result.NewCurrentExtent);
            Refresh();
        }

        PointShape ToWorld(int x, int y) =>
            ExtentHelper.ToWorldCoordinate(_currentExtent, new ScreenPointF(x, y), Math.Max(Width, 1), Math.Max(Height, 1));

        double ScaleOf(double extentWidth) => extentWidth * MetersPerDegree / (Math.Max(Width, 1) * MetersPerPixel);

        static RectangleShape Resized(RectangleShape e, double factor)
        {
            double hw = e.Width * factor / 2, hh = e.Height * factor / 2;
            return new RectangleShape(e.CenterX - hw, e.CenterY + hh, e.CenterX + hw, e.CenterY - hh);
        }

        RectangleShape Limited(RectangleShape e)
        {
            double scale = ScaleOf(e.Width);
            if (scale < MinimumScale && scale > 0) return Resized(e, MinimumScale / scale);
            if (scale > MaximumScale) return Resized(e, MaximumScale / scale);
            return e;
        }
    }
}

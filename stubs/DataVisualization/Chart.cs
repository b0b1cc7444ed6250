// A plain stand-in for the chart control (System.Windows.Forms.DataVisualization.Charting), a renderer that Mono
// lacks. Not the vendor's code: written from the calls that 002_Ellaza/src makes. The chart holds its areas, series
// (with their points), legends and titles; it draws nothing, and SaveImage writes the control's own image.
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    /// <summary>
    /// Holds a chart's areas, series with their points, legends and titles in memory so the
    /// program's setup calls can run; this stub draws no chart, unlike the library's control, which
    /// renders its series.
    /// </summary>
    public enum SeriesChartType { Line = 3 }

    public class Chart : Control
    {
        public SeriesCollection Series { get; } = new SeriesCollection();
        public ChartAreaCollection ChartAreas { get; } = new ChartAreaCollection();
        public Collection<Legend> Legends { get; } = new Collection<Legend>();
        public Collection<Title> Titles { get; } = new Collection<Title>();

        // The control as it shows on screen, in the format asked.
        public void SaveImage(Stream imageStream, ImageFormat format)
        {
            using (var bitmap = new Bitmap(Math.Max(1, Width), Math.Max(1, Height)))
            {
                // DrawToBitmap paints only the bare control, so the saved image shows no plotted
                // series, unlike the library's SaveImage, which writes the rendered chart.
                DrawToBitmap(bitmap, new Rectangle(0, 0, bitmap.Width, bitmap.Height));
                bitmap.Save(imageStream, format);
            }
        }
    }

    public class SeriesCollection : Collection<Series>
    {
        public Series this[string name] => this.First(s => s.Name == name);

        public Series Add(string name)
        {
            var series = new Series { Name = name };
            Add(series);
            return series;
        }
    }

    public class ChartAreaCollection : Collection<ChartArea>
    {
        public ChartArea this[string name] => this.First(a => a.Name == name);
    }

    public class ChartArea
    {
        public ChartArea(string name) { Name = name; }
        public string Name { get; set; }
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
    }

    public class Axis
    {
        public string Title { get; set; } = "";
        public bool IsLogarithmic { get; set; }
        public double Interval { get; set; }
        public bool IsStartedFromZero { get; set; } = true;
        public double Maximum { get; set; } = double.NaN;
        public LabelStyle LabelStyle { get; } = new LabelStyle();
    }

    public class LabelStyle
    {
        public int Angle { get; set; }
        public string Format { get; set; } = "";
    }

    public class Series
    {
        public string Name { get; set; }
        public SeriesChartType ChartType { get; set; }
        public string ChartArea { get; set; } = "";
        public Color MarkerColor { get; set; }
        public int BorderWidth { get; set; } = 1;
        public string LegendText { get; set; } = "";
        public DataPointCollection Points { get; } = new DataPointCollection();
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        // The x value labels the point on the category axis.
        public int AddXY(object xValue, params object[] yValue)
        {
            Add(new DataPoint { AxisLabel = Convert.ToString(xValue), YValues = yValue.Select(Convert.ToDouble).ToArray() });
            return Count - 1;
        }
    }

    public class DataPoint
    {
        public double[] YValues { get; set; }
        public string AxisLabel { get; set; } = "";
    }

    public class Legend
    {
        public string Name { get; set; }
        public Color BackColor { get; set; }
        public Color BorderColor { get; set; }
        public ElementPosition Position { get; set; }
    }

    public class ElementPosition
    {
        public ElementPosition(float x, float y, float width, float height) { X = x; Y = y; Width = width; Height = height; }
        public float X { get; }
        public float Y { get; }
        public float Width { get; }
        public float Height { get; }
    }

    public class Title
    {
        public Title(string text) { Text = text; }
        public string Text { get; set; }
    }
}

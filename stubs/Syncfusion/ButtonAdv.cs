// Stands in for Syncfusion Windows Forms (Syncfusion.Windows.Forms: ButtonAdv and the enums the
// designer sets on it and on TreeViewAdv). Not the vendor's code: written from the calls that
// 002_Ellaza/src makes. ButtonAdv is a plain Button; the program marks a tool as "on" with border
// style 4 (Sunken) or Flat, and as "off" with 10 (Raised) or Ridge, so the on styles draw sunken.
using System.Drawing;
using System.Windows.Forms;

namespace Syncfusion.Windows.Forms
{
    public enum ButtonAppearance { Default = 0, Flat = 1, Office12 = 2 }

    public enum ButtonAdvBorderStyle { Default = 0, Flat = 1, Ridge = 2, Sunken = 4, Raised = 10 }

    public enum AccelerateScrollingBehavior { None = 0 }

    public class ButtonAdv : Button
    {
        private ButtonAppearance _appearance;
        private ButtonAdvBorderStyle _borderStyleAdv;

        public ButtonAppearance Appearance
        {
            get { return _appearance; }
            set { _appearance = value; Invalidate(); }
        }

        public ButtonAdvBorderStyle BorderStyleAdv
        {
            get { return _borderStyleAdv; }
            set { _borderStyleAdv = value; Invalidate(); }
        }

        public bool UseVisualStyle { get; set; }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (_borderStyleAdv == ButtonAdvBorderStyle.Sunken || _borderStyleAdv == ButtonAdvBorderStyle.Flat)
                ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, Border3DStyle.Sunken);
        }
    }
}

namespace Syncfusion.Drawing
{
    // A fill described by one colour; the controls here paint with its Color.
    public class BrushInfo
    {
        public BrushInfo(System.Drawing.Color color) { Color = color; }

        public System.Drawing.Color Color { get; }
    }
}

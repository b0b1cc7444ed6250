// Stands in for Syncfusion Windows Forms (Syncfusion.Windows.Forms.Tools.StatusStripLabel). Not the
// vendor's code: written from the calls that 002_Ellaza/src makes. The program hosts it in a
// StatusStrip and colours it, which a ToolStripStatusLabel does as it is.
namespace Syncfusion.Windows.Forms.Tools
{
    public class StatusStripLabel : System.Windows.Forms.ToolStripStatusLabel
    {
    }
}

// Stand-in for MetroFramework's MetroForm (no package to be had here). A plain form in the flat
// style: a thin accent line along its top edge, the rest as a Windows Forms form.
using System.Drawing;
using System.Windows.Forms;

namespace MetroFramework.Forms
{
    public class MetroForm : Form
    {
        private const int AnchoAcento = 5;

        public MetroForm()
        {
            SetStyle(ControlStyles.ResizeRedraw, true);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            using (var pincel = new SolidBrush(SystemColors.Highlight))
                e.Graphics.FillRectangle(pincel, 0, 0, ClientSize.Width, AnchoAcento);
        }
    }
}

// Stand-in for the LaMarvin ColorPicker control (no package to be had). A small swatch of Color;
// a click opens the colour dialog, and a new colour raises ColorChanged. With TextDisplayed the
// colour's name is written on the swatch.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace LaMarvin.Windows.Forms
{
    public class ColorPicker : Control
    {
        private Color color = SystemColors.Control;
        private bool textDisplayed = true;

        public event EventHandler ColorChanged;

        public ColorPicker()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint |
                     ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
        }

        public Color Color
        {
            get { return color; }
            set
            {
                if (color == value) return;
                color = value;
                Invalidate();
                OnColorChanged(EventArgs.Empty);
            }
        }

        public bool TextDisplayed
        {
            get { return textDisplayed; }
            set { textDisplayed = value; Invalidate(); }
        }

        protected virtual void OnColorChanged(EventArgs e)
        {
            ColorChanged?.Invoke(this, e);
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            using (var dialogo = new ColorDialog { Color = color, FullOpen = true })
            {
                if (dialogo.ShowDialog(FindForm()) == DialogResult.OK)
                    Color = dialogo.Color;
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var area = ClientRectangle;
            using (var pincel = new SolidBrush(color))
                e.Graphics.FillRectangle(pincel, area);
            ControlPaint.DrawBorder(e.Graphics, area, SystemColors.ControlDark, ButtonBorderStyle.Solid);
            if (textDisplayed)
                TextRenderer.DrawText(e.Graphics, color.IsNamedColor ? color.Name : ColorTranslator.ToHtml(color),
                    Font, area, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }
    }
}

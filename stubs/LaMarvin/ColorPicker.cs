// A small working replacement for a third-party colour-picker control: a box painted in its
// colour (with its text when TextDisplayed) that opens the colour dialog when clicked.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace LaMarvin.Windows.Forms
{
    public class ColorPicker : Control
    {
        private Color color = Color.Black;
        private bool textDisplayed = true;

        public event EventHandler ColorChanged;

        public ColorPicker()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint, true);
        }

        // The chosen colour. A colour equal to a named one takes its name, so that
        // Color.Name and Color.FromName give it back.
        public Color Color
        {
            get { return color; }
            set
            {
                if (!value.IsNamedColor)
                    foreach (KnownColor k in Enum.GetValues(typeof(KnownColor)))
                    {
                        Color c = Color.FromKnownColor(k);
                        if (!c.IsSystemColor && c.ToArgb() == value.ToArgb()) { value = c; break; }
                    }
                if (value == color) return;
                color = value;
                Invalidate();
                ColorChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        // Whether Text is drawn over the colour.
        public bool TextDisplayed
        {
            get { return textDisplayed; }
            set { textDisplayed = value; Invalidate(); }
        }

        protected override void OnTextChanged(EventArgs e) { Invalidate(); base.OnTextChanged(e); }

        protected override void OnPaint(PaintEventArgs e)
        {
            Rectangle r = ClientRectangle;
            using (Brush b = new SolidBrush(color)) e.Graphics.FillRectangle(b, r);
            if (r.Width > 0 && r.Height > 0) ControlPaint.DrawBorder3D(e.Graphics, r, Border3DStyle.SunkenOuter);
            if (textDisplayed) TextRenderer.DrawText(e.Graphics, Text, Font, r, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            base.OnPaint(e);
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            using (ColorDialog d = new ColorDialog { Color = color, FullOpen = true })
                if (d.ShowDialog(FindForm()) == DialogResult.OK) Color = d.Color;
        }
    }
}

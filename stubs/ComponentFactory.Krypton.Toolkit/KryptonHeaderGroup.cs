// Stand-in for ComponentFactory.Krypton.Toolkit: a panel with a primary heading strip, a secondary strip and a content panel.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    /// <summary>Heading, description and image shown by one strip of a header group.</summary>
    public class HeaderValues
    {
        private readonly Control _strip;
        private string _heading = string.Empty;
        private string _description = string.Empty;
        private Image _image;

        public HeaderValues(Control strip)
        {
            _strip = strip;
        }

        public string Heading
        {
            get { return _heading; }
            set { _heading = value ?? string.Empty; Changed(); }
        }

        public string Description
        {
            get { return _description; }
            set { _description = value ?? string.Empty; Changed(); }
        }

        public Image Image
        {
            get { return _image; }
            set { _image = value; Changed(); }
        }

        private void Changed()
        {
            if (_strip.InvokeRequired)
            {
                _strip.BeginInvoke(new MethodInvoker(_strip.Invalidate));
            }
            else
            {
                _strip.Invalidate();
            }
        }
    }

    /// <summary>One heading strip: image, heading in bold, description after it.</summary>
    public class HeaderStrip : Control
    {
        private readonly bool _primary;

        public HeaderStrip(bool primary)
        {
            _primary = primary;
            Values = new HeaderValues(this);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            Dock = DockStyle.Top;
            Height = primary ? 28 : 22;
        }

        public HeaderValues Values { get; private set; }

        public Color TextColor { get; set; }

        protected override void OnPaint(PaintEventArgs e)
        {
            Rectangle bounds = ClientRectangle;
            using (var back = new System.Drawing.Drawing2D.LinearGradientBrush(bounds, _primary ? SystemColors.GradientActiveCaption : SystemColors.ControlLightLight, SystemColors.Control, 90f))
            {
                e.Graphics.FillRectangle(back, bounds);
            }
            int x = 4;
            if (Values.Image != null)
            {
                int size = Math.Min(Values.Image.Height, Height - 4);
                e.Graphics.DrawImage(Values.Image, x, (Height - size) / 2, size * Values.Image.Width / Math.Max(1, Values.Image.Height), size);
                x += size * Values.Image.Width / Math.Max(1, Values.Image.Height) + 4;
            }
            Color color = TextColor.IsEmpty ? SystemColors.ControlText : TextColor;
            var flags = TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix;
            using (var bold = new Font(Font, _primary ? FontStyle.Bold : FontStyle.Regular))
            {
                var headingBounds = new Rectangle(x, 0, Math.Max(0, Width - x), Height);
                TextRenderer.DrawText(e.Graphics, Values.Heading, bold, headingBounds, color, flags);
                x += TextRenderer.MeasureText(e.Graphics, Values.Heading, bold, headingBounds.Size, flags).Width + 8;
            }
            TextRenderer.DrawText(e.Graphics, Values.Description, Font, new Rectangle(x, 0, Math.Max(0, Width - x - 4), Height), color, flags);
            ControlPaint.DrawBorder(e.Graphics, bounds, SystemColors.ControlDark, ButtonBorderStyle.Solid);
        }
    }

    public class KryptonHeaderGroup : Panel, ISupportInitialize
    {
        private readonly HeaderStrip _primaryStrip = new HeaderStrip(true);
        private readonly HeaderStrip _secondaryStrip = new HeaderStrip(false);
        private readonly KryptonGroupPanel _panel = new KryptonGroupPanel { Dock = DockStyle.Fill, Name = "Panel" };
        private VisualOrientation _secondaryPosition = VisualOrientation.Bottom;

        public KryptonHeaderGroup()
        {
            StateNormal = new PaletteHeaderGroupState(() =>
            {
                _primaryStrip.TextColor = StateNormal.HeaderPrimary.Content.ShortText.Color1;
                _secondaryStrip.TextColor = StateNormal.HeaderSecondary.Content.ShortText.Color1;
                _primaryStrip.Invalidate();
                _secondaryStrip.Invalidate();
            });
            _secondaryStrip.Dock = DockStyle.Bottom;
            BorderStyle = BorderStyle.FixedSingle;
            // Fill first so that the strips claim their edges before the panel takes the rest.
            Controls.Add(_panel);
            Controls.Add(_secondaryStrip);
            Controls.Add(_primaryStrip);
        }

        public KryptonGroupPanel Panel
        {
            get { return _panel; }
        }

        public HeaderValues ValuesPrimary
        {
            get { return _primaryStrip.Values; }
        }

        public HeaderValues ValuesSecondary
        {
            get { return _secondaryStrip.Values; }
        }

        public bool HeaderVisiblePrimary
        {
            get { return _primaryStrip.Visible; }
            set { _primaryStrip.Visible = value; }
        }

        public bool HeaderVisibleSecondary
        {
            get { return _secondaryStrip.Visible; }
            set { _secondaryStrip.Visible = value; }
        }

        /// <summary>
        /// Top docks the secondary strip at the top, and Left and Right both fall back to the
        /// bottom edge in this stub. Krypton can place the secondary header on any of the four
        /// edges.
        /// </summary>
        public VisualOrientation HeaderPositionSecondary
        {
            get { return _secondaryPosition; }
            set
            {
                _secondaryPosition = value;
                _secondaryStrip.Dock = value == VisualOrientation.Top ? DockStyle.Top : DockStyle.Bottom;
                // The primary strip stays the outermost one at the top.
                Controls.SetChildIndex(_primaryStrip, Controls.Count - 1);
            }
        }

        /// <summary>
        /// PaletteMode is only stored and never read here, so it changes nothing about how the
        /// group is drawn. In Krypton it selects the palette that the control paints with.
        /// </summary>
        public PaletteMode PaletteMode { get; set; }

        public PaletteHeaderGroupState StateNormal { get; private set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}

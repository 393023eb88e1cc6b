// Stand-in for ComponentFactory.Krypton.Toolkit: plain WinForms controls with the members the upload client's screens use.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public enum PaletteMode { Global, ProfessionalSystem }

    public enum PaletteImageStyle { Inherit, Stretch, CenterMiddle }

    public enum VisualOrientation { Top, Bottom, Left, Right }

    public enum PaletteBackStyle { Standard }

    /// <summary>The Values.Text of a control: the control's own Text.</summary>
    public class ControlValues
    {
        private readonly Control _owner;

        public ControlValues(Control owner)
        {
            _owner = owner;
        }

        public string Text
        {
            get { return _owner.Text; }
            set { _owner.Text = value; }
        }
    }

    public class PaletteShortText
    {
        private readonly Action _changed;
        private Font _font;
        private Color _color1 = Color.Empty;

        public PaletteShortText(Action changed)
        {
            _changed = changed;
        }

        public Font Font
        {
            get { return _font; }
            set { _font = value; _changed(); }
        }

        public Color Color1
        {
            get { return _color1; }
            set { _color1 = value; _changed(); }
        }
    }

    public class PaletteContent
    {
        public PaletteContent(Action changed)
        {
            ShortText = new PaletteShortText(changed);
        }

        public PaletteShortText ShortText { get; private set; }
    }

    public class PaletteBack
    {
        private readonly Action _changed;
        private Image _image;

        public PaletteBack(Action changed)
        {
            _changed = changed;
        }

        public Image Image
        {
            get { return _image; }
            set { _image = value; _changed(); }
        }

        /// <summary>
        /// ImageStyle is stored but never read, unlike Krypton, where it sets how the back image is
        /// drawn.
        /// </summary>
        public PaletteImageStyle ImageStyle { get; set; }
    }

    public class PaletteState
    {
        public PaletteState(Action changed)
        {
            Back = new PaletteBack(changed);
            ShortText = new PaletteShortText(changed);
        }

        public PaletteBack Back { get; private set; }

        public PaletteShortText ShortText { get; private set; }
    }

    public class PaletteHeaderState
    {
        public PaletteHeaderState(Action changed)
        {
            Content = new PaletteContent(changed);
        }

        public PaletteContent Content { get; private set; }
    }

    public class PaletteHeaderGroupState
    {
        public PaletteHeaderGroupState(Action changed)
        {
            HeaderPrimary = new PaletteHeaderState(changed);
            HeaderSecondary = new PaletteHeaderState(changed);
        }

        public PaletteHeaderState HeaderPrimary { get; private set; }

        public PaletteHeaderState HeaderSecondary { get; private set; }
    }

    public class KryptonLabel : Label
    {
        public KryptonLabel()
        {
            AutoSize = true;
            Values = new ControlValues(this);
            // Only a set ShortText.Font is copied onto the label; a ShortText.Color1 is kept but
            // never applied, unlike Krypton, where it sets the text colour.
            StateNormal = new PaletteState(() =>
            {
                if (StateNormal != null && StateNormal.ShortText.Font != null)
                {
                    Font = StateNormal.ShortText.Font;
                }
            });
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ControlValues Values { get; private set; }

        /// <summary>
        /// Stored but read by nothing, here and on the other controls, so each keeps the plain
        /// WinForms look; in Krypton this chooses the palette the control is drawn with.
        /// </summary>
        public PaletteMode PaletteMode { get; set; }

        public PaletteState StateNormal { get; private set; }
    }

    public class KryptonButton : Button
    {
        public KryptonButton()
        {
            Values = new ControlValues(this);
        }

        public ControlValues Values { get; private set; }

        public PaletteMode PaletteMode { get; set; }
    }

    public class KryptonRadioButton : RadioButton
    {
        public KryptonRadioButton()
        {
            Values = new ControlValues(this);
        }

        public ControlValues Values { get; private set; }

        public PaletteMode PaletteMode { get; set; }
    }

    /// <summary>A check box drawn as a button whose picture follows its checked and hover state.</summary>
    public class KryptonCheckButton : CheckBox
    {
        private bool _tracking;

        public KryptonCheckButton()
        {
            Appearance = Appearance.Button;
            TextImageRelation = TextImageRelation.ImageAboveText;
            Values = new ControlValues(this);
            StateCommon = new PaletteState(ShowStateImage);
            StateNormal = new PaletteState(ShowStateImage);
            StateTracking = new PaletteState(ShowStateImage);
            StateCheckedNormal = new PaletteState(ShowStateImage);
            StateCheckedTracking = new PaletteState(ShowStateImage);
        }

        public ControlValues Values { get; private set; }

        public PaletteMode PaletteMode { get; set; }

        public PaletteState StateCommon { get; private set; }

        public PaletteState StateNormal { get; private set; }

        public PaletteState StateTracking { get; private set; }

        public PaletteState StateCheckedNormal { get; private set; }

        public PaletteState StateCheckedTracking { get; private set; }

        protected override void OnCheckedChanged(EventArgs e)
        {
            ShowStateImage();
            base.OnCheckedChanged(e);
        }

        protected override void OnMouseEnter(EventArgs e)
        {
            _tracking = true;
            ShowStateImage();
            base.OnMouseEnter(e);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            _tracking = false;
            ShowStateImage();
            base.OnMouseLeave(e);
        }

        private void ShowStateImage()
        {
            if (StateCheckedTracking == null)
            {
                return;
            }
            PaletteState state = Checked ? (_tracking ? StateCheckedTracking : StateCheckedNormal) : (_tracking ? StateTracking : StateNormal);
            Image image = state.Back.Image ?? (Checked ? StateCheckedNormal.Back.Image : null) ?? StateNormal.Back.Image ?? StateCommon.Back.Image;
            if (!ReferenceEquals(Image, image))
            {
                Image = image;
            }
            ImageAlign = ContentAlignment.MiddleCenter;
        }
    }

    /// <summary>The content panel of a header group or split container; designers cast it to ISupportInitialize.</summary>
    public class KryptonPanel : Panel, ISupportInitialize
    {
        public PaletteMode PaletteMode { get; set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }

    public class KryptonGroupPanel : KryptonPanel
    {
    }

    public class KryptonSplitterPanel : KryptonPanel
    {
    }

    /// <summary>SplitContainer whose two panels are Krypton panels docked in the real splitter panels.</summary>
    public class KryptonSplitContainer : SplitContainer, ISupportInitialize
    {
        private readonly KryptonSplitterPanel _panel1 = new KryptonSplitterPanel { Dock = DockStyle.Fill, Name = "Panel1" };
        private readonly KryptonSplitterPanel _panel2 = new KryptonSplitterPanel { Dock = DockStyle.Fill, Name = "Panel2" };

        public KryptonSplitContainer()
        {
            base.Panel1.Controls.Add(_panel1);
            base.Panel2.Controls.Add(_panel2);
        }

        public new KryptonSplitterPanel Panel1
        {
            get { return _panel1; }
        }

        public new KryptonSplitterPanel Panel2
        {
            get { return _panel2; }
        }

        /// <summary>
        /// Stored but never read; in Krypton it sets the style the container background is drawn
        /// in.
        /// </summary>
        public PaletteBackStyle ContainerBackStyle { get; set; }

        public PaletteMode PaletteMode { get; set; }

        void ISupportInitialize.BeginInit()
        {
        }

        void ISupportInitialize.EndInit()
        {
        }
    }
}

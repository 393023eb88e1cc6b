// Stand-in for Janus.Windows.Common and Janus.Windows.UI: visual-style settings, colour schemes and super tips over plain WinForms.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Janus.Windows.Common
{
    public enum VisualStyle { Standard, Office2000, Office2003, Office2007, Office2010 }

    /// <summary>Holds the colour schemes the controls name; the plain controls keep the system colours.</summary>
    public class VisualStyleManager : Component
    {
        public VisualStyleManager()
        {
            ColorSchemes = new List<JanusColorScheme>();
        }

        public VisualStyleManager(IContainer container) : this()
        {
            container.Add(this);
        }

        public List<JanusColorScheme> ColorSchemes { get; private set; }

        public string DefaultColorScheme { get; set; }
    }

    public class JanusColorScheme
    {
        public string Name { get; set; }

        public Color HighlightTextColor { get; set; }

        public Color OfficeCustomColor { get; set; }

        public VisualStyle VisualStyle { get; set; }
    }

    public class SuperTipSettings
    {
        public string HeaderText { get; set; }

        public string Text { get; set; }

        public Image HeaderImage { get; set; }

        public object ImageListProvider { get; set; }
    }

    /// <summary>A tool tip that shows a super tip's heading above its text.</summary>
    public class JanusSuperTip : Component
    {
        private readonly ToolTip _toolTip = new ToolTip();

        public JanusSuperTip()
        {
        }

        public JanusSuperTip(IContainer container) : this()
        {
            container.Add(this);
        }

        public int AutoPopDelay
        {
            get { return _toolTip.AutoPopDelay; }
            set { _toolTip.AutoPopDelay = value; }
        }

        public int InitialDelay
        {
            get { return _toolTip.InitialDelay; }
            set { _toolTip.InitialDelay = value; }
        }

        public bool ShowAlways
        {
            get { return _toolTip.ShowAlways; }
            set { _toolTip.ShowAlways = value; }
        }

        public int BodyWidth { get; set; }

        public ImageList ImageList { get; set; }

        public void SetSuperTip(Control control, SuperTipSettings settings)
        {
            string text = settings == null ? null : string.IsNullOrEmpty(settings.HeaderText) ? settings.Text : settings.HeaderText + "\n" + settings.Text;
            _toolTip.SetToolTip(control, text);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                _toolTip.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}

namespace Janus.Windows.UI
{
    public enum VisualStyle { Standard, Office2003, Office2007, Office2010, VS2005, Windows7, Office2010Black }

    public enum InheritableBoolean { Default, True, False }
}

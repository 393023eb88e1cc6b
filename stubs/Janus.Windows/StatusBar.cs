// Stand-in for Janus.Windows.UI.StatusBar: a status bar whose panel texts may be set from any thread.
using System.Drawing;
using System.Windows.Forms;

namespace Janus.Windows.UI.StatusBar
{
    /// <summary>
    /// Wraps the Windows Forms status bar so its panels can be looked up by Key. Setting a panel's
    /// Text from another thread posts the change to the bar's thread with BeginInvoke once the
    /// bar's handle exists; otherwise the text is set directly.
    /// </summary>
    public class UIStatusBarPanel : StatusBarPanel
    {
        public string Key { get; set; }

        public Color BorderColor { get; set; }

        /// <summary>Sets the shown text on the status bar's thread.</summary>
        public new string Text
        {
            get { return base.Text; }
            set
            {
                System.Windows.Forms.StatusBar bar = Parent;
                if (bar != null && bar.IsHandleCreated && bar.InvokeRequired)
                {
                    bar.BeginInvoke(new MethodInvoker(() => base.Text = value));
                }
                else
                {
                    base.Text = value;
                }
            }
        }
    }

    public class UIStatusBarPanelCollection
    {
        private readonly UIStatusBar _owner;

        internal UIStatusBarPanelCollection(UIStatusBar owner)
        {
            _owner = owner;
        }

        public UIStatusBarPanel this[int index]
        {
            get { return (UIStatusBarPanel)_owner.BasePanels[index]; }
        }

        public UIStatusBarPanel this[string key]
        {
            get
            {
                foreach (UIStatusBarPanel panel in _owner.BasePanels)
                {
                    if (panel.Key == key)
                    {
                        return panel;
                    }
                }
                return null;
            }
        }

        public int Count
        {
            get { return _owner.BasePanels.Count; }
        }

        public void Add(UIStatusBarPanel panel)
        {
            _owner.BasePanels.Add(panel);
        }

        public void AddRange(UIStatusBarPanel[] panels)
        {
            _owner.BasePanels.AddRange(panels);
        }
    }

    public class UIStatusBar : System.Windows.Forms.StatusBar
    {
        public UIStatusBar()
        {
            ShowPanels = true;
            Panels = new UIStatusBarPanelCollection(this);
        }

        public new UIStatusBarPanelCollection Panels { get; private set; }

        internal StatusBarPanelCollection BasePanels
        {
            get { return base.Panels; }
        }

        public VisualStyle VisualStyle { get; set; }

        public Janus.Windows.Common.VisualStyleManager VisualStyleManager { get; set; }
    }
}

// Stand-in for Janus.Windows.UI.Dock: a panel manager that docks its panels as the designer's panel info says.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Janus.Windows.UI;

namespace Janus.Windows.UI.Dock
{
    public enum PanelVisualStyle { Standard, Office2003, Office2007, VS2005, Office2010, Windows7, Office2010Blue }

    public enum PanelDockStyle { Left = 1, Right = 2, Top = 3, Fill = 4, Bottom = 5 }

    public enum PanelGroupStyle { Tab = 1, HorizontalTiles = 2, VerticalTiles = 3 }

    public class UIPanelCollection : List<UIPanel>
    {
    }

    public class UIPanelManager : Component, ISupportInitialize
    {
        public UIPanelManager()
        {
            Panels = new UIPanelCollection();
        }

        public UIPanelManager(IContainer container) : this()
        {
            container.Add(this);
        }

        public UIPanelCollection Panels { get; private set; }

        public ContainerControl ContainerControl { get; set; }

        public Color BackColorGradientAutoHideStrip { get; set; }

        public PanelVisualStyle VisualStyle { get; set; }

        public Janus.Windows.Common.VisualStyleManager VisualStyleManager { get; set; }

        public void BeginPanelInfo()
        {
        }

        public void AddDockPanelInfo(Guid panelId, PanelDockStyle dockStyle, Size size, bool autoHide)
        {
            UIPanel panel = Panels.Find(p => p.Id == panelId);
            if (panel == null)
            {
                return;
            }
            panel.Size = size;
            switch (dockStyle)
            {
                case PanelDockStyle.Left: panel.Dock = DockStyle.Left; break;
                case PanelDockStyle.Right: panel.Dock = DockStyle.Right; break;
                case PanelDockStyle.Top: panel.Dock = DockStyle.Top; break;
                case PanelDockStyle.Bottom: panel.Dock = DockStyle.Bottom; break;
                default: panel.Dock = DockStyle.Fill; break;
            }
        }

        /// <summary>Floating positions only apply to panels that are not docked; the screens dock theirs.</summary>
        public void AddFloatingPanelInfo(Guid panelId, PanelGroupStyle groupStyle, bool isSelected, Point location, Size size, bool autoHide)
        {
        }

        public void AddFloatingPanelInfo(Guid panelId, Point location, Size size, bool autoHide)
        {
        }

        public void EndPanelInfo()
        {
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }

    public class UIPanelInnerContainer : Panel
    {
    }

    public class UIPanel : Panel, ISupportInitialize
    {
        private UIPanelInnerContainer _innerContainer = new UIPanelInnerContainer { Dock = DockStyle.Fill };

        public UIPanel()
        {
            Controls.Add(_innerContainer);
        }

        public Guid Id { get; set; }

        public InheritableBoolean CaptionVisible { get; set; }

        /// <summary>The panel's content area, docked to fill it.</summary>
        public UIPanelInnerContainer InnerContainer
        {
            get { return _innerContainer; }
            set
            {
                Controls.Remove(_innerContainer);
                _innerContainer = value;
                value.Dock = DockStyle.Fill;
                Controls.Add(value);
            }
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}

// Stand-in for Janus.Windows.UI.CommandBars: commands, a command manager and context menus that raise CommandClick.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Janus.Windows.UI;

namespace Janus.Windows.UI.CommandBars
{
    public enum CommandStyle { Default, Image, Text, TextImage }

    public enum CommandType { Command, ToggleButton, Separator }

    public class CommandEventArgs : EventArgs
    {
        public CommandEventArgs(UICommand command)
        {
            Command = command;
        }

        public UICommand Command { get; private set; }
    }

    public delegate void CommandEventHandler(object sender, CommandEventArgs e);

    public class UICommandCollection : List<UICommand>
    {
    }

    public class UICommand : Component
    {
        public UICommand()
        {
            Commands = new UICommandCollection();
            Visible = InheritableBoolean.True;
            Enabled = InheritableBoolean.True;
        }

        public UICommand(string key) : this()
        {
            Key = key;
        }

        public string Key { get; set; }

        public string Name { get; set; }

        public string Text { get; set; }

        public Image Image { get; set; }

        public CommandStyle CommandStyle { get; set; }

        public CommandType CommandType { get; set; }

        public InheritableBoolean Visible { get; set; }

        public InheritableBoolean Enabled { get; set; }

        public UICommandCollection Commands { get; private set; }
    }

    public class UIContextMenuCollection : List<UIContextMenu>
    {
    }

    public class UICommandManager : Component, ISupportInitialize
    {
        public UICommandManager()
        {
            Commands = new UICommandCollection();
            ContextMenus = new UIContextMenuCollection();
        }

        public UICommandManager(IContainer container) : this()
        {
            container.Add(this);
        }

        public event CommandEventHandler CommandClick;

        public UICommandCollection Commands { get; private set; }

        public UIContextMenuCollection ContextMenus { get; private set; }

        public UIRebar TopRebar { get; set; }

        public UIRebar BottomRebar { get; set; }

        public UIRebar LeftRebar { get; set; }

        public UIRebar RightRebar { get; set; }

        public Control ContainerControl { get; set; }

        public Guid Id { get; set; }

        /// <summary>
        /// VisualStyle is only stored and never read by this stub, so it does not change how the
        /// menus or bars look. In Janus it sets the visual style that the command controls are
        /// drawn with.
        /// </summary>
        public VisualStyle VisualStyle { get; set; }

        public Janus.Windows.Common.VisualStyleManager VisualStyleManager { get; set; }

        internal void OnCommandClick(UICommand command)
        {
            CommandClick?.Invoke(this, new CommandEventArgs(command));
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }

    /// <summary>A context menu whose items are its commands; clicking one raises the manager's CommandClick.</summary>
    public class UIContextMenu : ContextMenuStrip, ISupportInitialize
    {
        public UIContextMenu()
        {
            Commands = new UICommandCollection();
        }

        public UICommandManager CommandManager { get; set; }

        public UICommandCollection Commands { get; private set; }

        public InheritableBoolean UseThemes { get; set; }

        public VisualStyle VisualStyle { get; set; }

        protected override void OnOpening(CancelEventArgs e)
        {
            Items.Clear();
            foreach (UICommand command in Commands)
            {
                if (command.Visible == InheritableBoolean.False)
                {
                    continue;
                }
                UICommand clicked = command;
                // A menu's copy of a command shares its key with the manager's command, which may carry the text.
                UICommand original = CommandManager == null ? null : CommandManager.Commands.Find(c => c.Key == command.Key && !string.IsNullOrEmpty(c.Text));
                string text = !string.IsNullOrEmpty(command.Text) ? command.Text : original != null ? original.Text : command.Key;
                var item = new ToolStripMenuItem(text, command.Image ?? (original == null ? null : original.Image));
                item.Enabled = command.Enabled != InheritableBoolean.False;
                item.Click += (sender, args) =>
                {
                    if (CommandManager != null)
                    {
                        CommandManager.OnCommandClick(clicked);
                    }
                };
                Items.Add(item);
            }
            // The strip was empty when it was asked to open, so the cancel flag is recomputed.
            e.Cancel = Items.Count == 0;
            base.OnOpening(e);
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }

    public class UICommandBarCollection : List<UICommandBar>
    {
    }

    /// <summary>A menu bar whose top items are its commands and their sub-commands; a click raises CommandClick.</summary>
    public class UICommandBar : MenuStrip
    {
        public UICommandBar()
        {
            Commands = new UICommandCollection();
        }

        public event CommandEventHandler CommandClick;

        public UICommandManager CommandManager { get; set; }

        public UICommandCollection Commands { get; private set; }

        protected override void OnHandleCreated(EventArgs e)
        {
            Items.Clear();
            foreach (UICommand command in Commands)
            {
                ToolStripMenuItem item = NewItem(command);
                item.DropDownOpening += (sender, args) =>
                {
                    // A command hidden in the manager (e.g. at Load) is hidden in the bar too.
                    foreach (ToolStripItem child in item.DropDownItems)
                    {
                        child.Visible = IsVisible((UICommand)child.Tag);
                    }
                };
                foreach (UICommand child in command.Commands)
                {
                    item.DropDownItems.Add(NewItem(child));
                }
                Items.Add(item);
            }
            base.OnHandleCreated(e);
        }

        private ToolStripMenuItem NewItem(UICommand command)
        {
            ToolStripMenuItem item = new ToolStripMenuItem(string.IsNullOrEmpty(command.Text) ? command.Key : command.Text, command.Image) { Tag = command };
            if (command.Commands.Count == 0)
            {
                item.Click += (sender, args) => CommandClick?.Invoke(this, new CommandEventArgs(command));
            }
            return item;
        }

        private bool IsVisible(UICommand command)
        {
            UICommand original = CommandManager == null ? null : CommandManager.Commands.Find(c => c.Key == command.Key);
            return command.Visible != InheritableBoolean.False && (original == null || original.Visible != InheritableBoolean.False);
        }
    }

    /// <summary>A docking area for command bars: empty unless the screen puts a bar in it, then docked at the top.</summary>
    public class UIRebar : Panel, ISupportInitialize
    {
        public UIRebar()
        {
            Size = Size.Empty;
            CommandBars = new UICommandBarCollection();
        }

        public UICommandManager CommandManager { get; set; }

        public UICommandBarCollection CommandBars { get; private set; }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            Dock = DockStyle.Top;
            Height = e.Control.Height;
            base.OnControlAdded(e);
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}

// Stand-in for Janus.Windows.EditControls, Janus.Windows.CalendarCombo and Janus.Windows.GridEX.EditControls: buttons, check boxes, combo boxes, group boxes, a date picker and an edit box over plain WinForms.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Janus.Windows.UI;
using Janus.Windows.UI.CommandBars;

namespace Janus.Windows.EditControls
{
    public enum ComboStyle { Combo, DropDownList }

    public enum BackgroundStyle { Default, Panel, ExplorerBarBackground }

    public enum FrameStyle { Default, None }

    /// <summary>A button; with a drop-down menu, its right edge (or a right click) opens the menu.</summary>
    public class UIButton : Button
    {
        private const int ArrowWidth = 16;
        private bool _pressedOnArrow;

        public VisualStyle VisualStyle { get; set; }

        public Janus.Windows.Common.VisualStyleManager VisualStyleManager { get; set; }

        public UIContextMenu DropDownContextMenu { get; set; }

        protected override void OnMouseDown(MouseEventArgs mevent)
        {
            _pressedOnArrow = DropDownContextMenu != null && (mevent.X >= Width - ArrowWidth || mevent.Button == MouseButtons.Right);
            base.OnMouseDown(mevent);
        }

        protected override void OnMouseUp(MouseEventArgs mevent)
        {
            base.OnMouseUp(mevent);
            if (_pressedOnArrow && mevent.Button == MouseButtons.Right)
            {
                ShowDropDown();
            }
        }

        protected override void OnClick(EventArgs e)
        {
            if (_pressedOnArrow)
            {
                _pressedOnArrow = false;
                ShowDropDown();
                return;
            }
            base.OnClick(e);
        }

        private void ShowDropDown()
        {
            _pressedOnArrow = false;
            DropDownContextMenu.Show(this, new Point(0, Height));
        }

        protected override void OnPaint(PaintEventArgs pevent)
        {
            base.OnPaint(pevent);
            if (DropDownContextMenu != null)
            {
                int x = Width - ArrowWidth;
                int y = Height / 2 - 2;
                pevent.Graphics.DrawLine(SystemPens.ControlDark, x, 4, x, Height - 5);
                pevent.Graphics.FillPolygon(Enabled ? SystemBrushes.ControlText : SystemBrushes.GrayText, new[] { new Point(x + 4, y), new Point(x + 12, y), new Point(x + 8, y + 4) });
            }
        }
    }

    public class UICheckBox : CheckBox
    {
        public VisualStyle VisualStyle { get; set; }

        public Janus.Windows.Common.VisualStyleManager VisualStyleManager { get; set; }
    }

    public class UIComboBoxFormatStyle
    {
        public int Alpha { get; set; }
    }

    public class UIComboBoxItem
    {
        public UIComboBoxItem()
        {
            FormatStyle = new UIComboBoxFormatStyle();
        }

        public UIComboBoxItem(string text, object value) : this()
        {
            Text = text;
            Value = value;
        }

        public string Text { get; set; }

        public object Value { get; set; }

        public bool IsSeparator { get; set; }

        public UIComboBoxFormatStyle FormatStyle { get; private set; }

        public override string ToString()
        {
            return Text ?? string.Empty;
        }
    }

    public class UIComboBoxItemCollection
    {
        private readonly ComboBox.ObjectCollection _items;

        internal UIComboBoxItemCollection(ComboBox.ObjectCollection items)
        {
            _items = items;
        }

        public int Count
        {
            get { return _items.Count; }
        }

        public object this[int index]
        {
            get { return _items[index]; }
        }

        public UIComboBoxItem Add(string text, object value)
        {
            var item = new UIComboBoxItem(text, value);
            _items.Add(item);
            return item;
        }

        public void Add(UIComboBoxItem item)
        {
            _items.Add(item);
        }

        public void AddRange(UIComboBoxItem[] items)
        {
            _items.AddRange(items);
        }

        public void Clear()
        {
            _items.Clear();
        }
    }

    /// <summary>
    /// A combo box that is either bound (DataSource, DisplayMember, ValueMember) or holds UIComboBoxItems
    /// whose Value is the selected value.
    /// </summary>
    public class UIComboBox : ComboBox
    {
        public UIComboBox()
        {
            DropDownStyle = ComboBoxStyle.DropDownList;
            Items = new UIComboBoxItemCollection(base.Items);
        }

        public new UIComboBoxItemCollection Items { get; private set; }

        public ComboStyle ComboStyle
        {
            get { return DropDownStyle == ComboBoxStyle.DropDownList ? ComboStyle.DropDownList : ComboStyle.Combo; }
            set { DropDownStyle = value == ComboStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }

        public VisualStyle VisualStyle { get; set; }

        public Janus.Windows.Common.VisualStyleManager VisualStyleManager { get; set; }

        /// <summary>The selected item's value: its ValueMember property when bound (Nothing if it has none), else the item's Value.</summary>
        public new object SelectedValue
        {
            get { return ValueOf(base.SelectedItem); }
            set
            {
                for (int i = 0; i < base.Items.Count; i++)
                {
                    if (Equals(ValueOf(base.Items[i]), value))
                    {
                        SelectedIndex = i;
                        return;
                    }
                }
                SelectedIndex = -1;
            }
        }

        /// <summary>The selected entry as an item with the shown text and the value.</summary>
        public new UIComboBoxItem SelectedItem
        {
            get
            {
                object selected = base.SelectedItem;
                if (selected == null)
                {
                    return null;
                }
                return selected as UIComboBoxItem ?? new UIComboBoxItem(GetItemText(selected), ValueOf(selected));
            }
        }

        private object ValueOf(object item)
        {
            if (item == null)
            {
                return null;
            }
            var comboItem = item as UIComboBoxItem;
            if (comboItem != null)
            {
                return comboItem.Value;
            }
            if (string.IsNullOrEmpty(ValueMember))
            {
                return item;
            }
            PropertyDescriptor property = TypeDescriptor.GetProperties(item).Find(ValueMember, true);
            return property == null ? null : property.GetValue(item);
        }
    }

    public class UIGroupBox : GroupBox, ISupportInitialize
    {
        private FrameStyle _frameStyle;

        public BackgroundStyle BackgroundStyle { get; set; }

        public FrameStyle FrameStyle
        {
            get { return _frameStyle; }
            set { _frameStyle = value; Invalidate(); }
        }

        public Janus.Windows.UI.Dock.PanelVisualStyle VisualStyle { get; set; }

        public Janus.Windows.Common.VisualStyleManager VisualStyleManager { get; set; }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (_frameStyle != FrameStyle.None)
            {
                base.OnPaint(e);
                return;
            }
            TextRenderer.DrawText(e.Graphics, Text, Font, new Point(0, 0), Enabled ? ForeColor : SystemColors.GrayText);
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}

namespace Janus.Windows.CalendarCombo
{
    public enum VisualStyle { Standard, Office2003, Office2007, Office2010 }

    public class DropDownCalendar
    {
        public VisualStyle VisualStyle { get; set; }

        public DateTime[] BoldedDates { get; set; }
    }

    /// <summary>A date picker; values outside its range (the designer's year 1 default) are clamped.</summary>
    public class CalendarCombo : DateTimePicker
    {
        public CalendarCombo()
        {
            DropDownCalendar = new DropDownCalendar();
        }

        public DropDownCalendar DropDownCalendar { get; private set; }

        public VisualStyle VisualStyle { get; set; }

        public Janus.Windows.Common.VisualStyleManager VisualStyleManager { get; set; }

        public new DateTime Value
        {
            get { return base.Value; }
            set { base.Value = value < MinDate ? MinDate : value > MaxDate ? MaxDate : value; }
        }
    }
}

namespace Janus.Windows.GridEX.EditControls
{
    public class EditBox : TextBox
    {
        public Janus.Windows.GridEX.TextAlignment TextAlignment
        {
            get { return TextAlign == HorizontalAlignment.Center ? Janus.Windows.GridEX.TextAlignment.Center : TextAlign == HorizontalAlignment.Right ? Janus.Windows.GridEX.TextAlignment.Far : Janus.Windows.GridEX.TextAlignment.Near; }
            set { TextAlign = value == Janus.Windows.GridEX.TextAlignment.Center ? HorizontalAlignment.Center : value == Janus.Windows.GridEX.TextAlignment.Far ? HorizontalAlignment.Right : HorizontalAlignment.Left; }
        }

        public Janus.Windows.GridEX.VisualStyle VisualStyle { get; set; }

        public Janus.Windows.Common.VisualStyleManager VisualStyleManager { get; set; }
    }
}

// Stand-in for Janus.Windows.GridEX: the grid's model (layouts, tables, columns, value lists, rows, cells, format styles, event args).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;

namespace Janus.Windows.GridEX
{
    public enum InheritableBoolean { Default, True, False }

    public enum RowType { Record, GroupHeader, GroupFooter, TotalRow, NewRecord }

    public enum RowCheckState { Unchecked, Checked, Indeterminate }

    public enum EditType { NoEdit, TextBox, DropDownList, Combo }

    public enum ColumnCompareTarget { Value, Text, DataBaseValue }

    public enum TextAlignment { Near, Center, Far }

    public enum VisualStyle { Standard, Office2003, Office2007, Office2010 }

    public class GridEXFormatStyle
    {
        public string Key { get; set; }

        public Color BackColor { get; set; }

        public Color ForeColor { get; set; }

        public bool FontBold { get; set; }
    }

    public class GridEXFormatStyleCollection : List<GridEXFormatStyle>
    {
        /// <summary>The style at the index, or Nothing when there is none.</summary>
        public new GridEXFormatStyle this[int index]
        {
            get { return index >= 0 && index < Count ? base[index] : null; }
        }

        public GridEXFormatStyle this[string key]
        {
            get { return Find(s => s.Key == key); }
        }
    }

    public class GridEXValueListItem
    {
        public object Value { get; set; }

        public string Text { get; set; }

        public override string ToString()
        {
            return Text ?? string.Empty;
        }
    }

    public class GridEXValueList : List<GridEXValueListItem>
    {
        private readonly GridEXColumn _column;

        internal GridEXValueList(GridEXColumn column)
        {
            _column = column;
        }

        /// <summary>
        /// Fills the list from any list of items. Items that lack either member (a dictionary's
        /// entries) give their Key as the value and their Value as the text.
        /// </summary>
        public void PopulateValueList(object list, string valueMember, string displayMember)
        {
            Clear();
            foreach (object item in (IEnumerable)list)
            {
                PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(item);
                PropertyDescriptor value = properties.Find(valueMember ?? string.Empty, true);
                PropertyDescriptor display = properties.Find(displayMember ?? string.Empty, true);
                if (value == null || display == null)
                {
                    value = properties.Find("Key", true);
                    display = properties.Find("Value", true);
                }
                Add(new GridEXValueListItem
                {
                    Value = value == null ? item : value.GetValue(item),
                    Text = Convert.ToString(display == null ? item : display.GetValue(item), CultureInfo.CurrentCulture),
                });
            }
            _column.Changed();
        }

        internal GridEXValueListItem FindValue(object value)
        {
            string text = Convert.ToString(value, CultureInfo.InvariantCulture);
            return Find(i => Equals(i.Value, value) || Convert.ToString(i.Value, CultureInfo.InvariantCulture) == text);
        }
    }

    public class GridEXColumn
    {
        private bool _hasValueList;
        private EditType _editType;

        public GridEXColumn(string key)
        {
            Key = key;
            Caption = key;
            ValueList = new GridEXValueList(this);
        }

        public string Key { get; set; }

        public string Caption { get; set; }

        public GridEXTable Table { get; internal set; }

        public GridEXValueList ValueList { get; private set; }

        public ColumnCompareTarget CompareTarget { get; set; }

        public bool HasValueList
        {
            get { return _hasValueList; }
            set { _hasValueList = value; Changed(); }
        }

        public EditType EditType
        {
            get { return _editType; }
            set { _editType = value; Changed(); }
        }

        internal void Changed()
        {
            Table?.Changed();
        }
    }

    public class GridEXColumnCollection : List<GridEXColumn>
    {
        private readonly GridEXTable _table;

        internal GridEXColumnCollection(GridEXTable table)
        {
            _table = table;
        }

        /// <summary>The column with the key; a key the layout lacks adds an unbound-or-bound column of that name.</summary>
        public GridEXColumn this[string key]
        {
            get
            {
                GridEXColumn column = Find(c => c.Key == key);
                if (column == null)
                {
                    column = new GridEXColumn(key);
                    Add(column);
                    _table.Changed();
                }
                return column;
            }
        }

        public new void Add(GridEXColumn column)
        {
            column.Table = _table;
            base.Add(column);
        }
    }

    public class GridEXTable
    {
        public GridEXTable()
        {
            Columns = new GridEXColumnCollection(this);
        }

        public GridEXColumnCollection Columns { get; private set; }

        /// <summary>Whether rows carry a check box.</summary>
        public bool RowCheckBoxes { get; set; }

        internal GridEX Grid { get; set; }

        internal void Changed()
        {
            Grid?.TableChanged(this);
        }
    }

    /// <summary>
    /// A layout: its columns and format styles, and optionally its own data binding.
    /// LayoutString lists entries separated by ';' or line breaks: <c>Key</c> or <c>Key=Caption</c>
    /// for a column (bound to the item property of that name, else unbound), <c>[x]</c> for row
    /// check boxes, <c>#Name=BackColor[,ForeColor[,Bold]]</c> for a format style (colours by name
    /// or #rrggbb). An empty string gives one column per property of the bound items.
    /// </summary>
    public class GridEXLayout
    {
        private string _layoutString = string.Empty;
        private bool _isCurrentLayout;

        public GridEXLayout()
        {
            RootTable = new GridEXTable();
            FormatStyles = new List<GridEXFormatStyle>();
        }

        public string Key { get; set; }

        public object Tag { get; set; }

        public GridEXTable RootTable { get; private set; }

        internal List<GridEXFormatStyle> FormatStyles { get; private set; }

        internal GridEX Grid { get; set; }

        internal bool HasOwnBinding { get; private set; }

        internal string DataMember { get; private set; }

        private object _dataSource;

        public object DataSource
        {
            get { return _dataSource; }
            set
            {
                _dataSource = value;
                DataMember = null;
                HasOwnBinding = true;
                Grid?.LayoutBindingChanged(this);
            }
        }

        public void SetDataBinding(object dataSource, string dataMember)
        {
            _dataSource = dataSource;
            DataMember = dataMember;
            HasOwnBinding = true;
            Grid?.LayoutBindingChanged(this);
        }

        public bool IsCurrentLayout
        {
            get { return Grid == null ? _isCurrentLayout : Grid.CurrentLayout == this; }
            set
            {
                _isCurrentLayout = value;
                if (value && Grid != null)
                {
                    Grid.CurrentLayout = this;
                }
            }
        }

        public string LayoutString
        {
            get { return _layoutString; }
            set
            {
                _layoutString = value ?? string.Empty;
                RootTable.Columns.Clear();
                RootTable.RowCheckBoxes = false;
                FormatStyles.Clear();
                foreach (string part in _layoutString.Split(new[] { ';', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    string entry = part.Trim();
                    int equals = entry.IndexOf('=');
                    if (entry.Length == 0)
                    {
                        continue;
                    }
                    if (entry == "[x]")
                    {
                        RootTable.RowCheckBoxes = true;
                    }
                    else if (entry.StartsWith("#", StringComparison.Ordinal) && equals > 1)
                    {
                        string[] colours = entry.Substring(equals + 1).Split(',');
                        FormatStyles.Add(new GridEXFormatStyle
                        {
                            Key = entry.Substring(1, equals - 1).Trim(),
                            BackColor = ColorTranslator.FromHtml(colours[0].Trim()),
                            ForeColor = colours.Length > 1 ? ColorTranslator.FromHtml(colours[1].Trim()) : Color.Empty,
                            FontBold = colours.Length > 2 && colours[2].Trim().Equals("Bold", StringComparison.OrdinalIgnoreCase),
                        });
                    }
                    else
                    {
                        var column = new GridEXColumn(equals > 0 ? entry.Substring(0, equals).Trim() : entry);
                        if (equals > 0)
                        {
                            column.Caption = entry.Substring(equals + 1).Trim();
                        }
                        RootTable.Columns.Add(column);
                    }
                }
                RootTable.Changed();
            }
        }
    }

    public class GridEXLayoutCollection : List<GridEXLayout>
    {
        private readonly GridEX _grid;

        internal GridEXLayoutCollection(GridEX grid)
        {
            _grid = grid;
        }

        public GridEXLayout this[string key]
        {
            get { return Find(l => l.Key == key); }
        }

        public bool Contains(string key)
        {
            return Exists(l => l.Key == key);
        }

        public new void Add(GridEXLayout layout)
        {
            bool current = layout.IsCurrentLayout;
            base.Add(layout);
            _grid.LayoutAdded(layout, current);
        }

        public new void AddRange(IEnumerable<GridEXLayout> layouts)
        {
            foreach (GridEXLayout layout in layouts)
            {
                Add(layout);
            }
        }
    }

    public class GridEXCell
    {
        internal GridEXCell(GridEXColumn column, object value)
        {
            Column = column;
            Value = value;
            ImageIndex = -1;
        }

        public GridEXColumn Column { get; private set; }

        /// <summary>The bound value.</summary>
        public object Value { get; set; }

        /// <summary>The shown text; setting it overrides the bound value's text only.</summary>
        public string Text { get; set; }

        /// <summary>Index of the image drawn in the cell from the grid's ImageList; -1 for none.</summary>
        public int ImageIndex { get; set; }

        internal string DisplayText
        {
            get
            {
                if (Text != null)
                {
                    return Text;
                }
                if (Column.HasValueList)
                {
                    GridEXValueListItem item = Column.ValueList.FindValue(Value);
                    if (item != null)
                    {
                        return item.Text;
                    }
                }
                return Convert.ToString(Value, CultureInfo.CurrentCulture);
            }
        }
    }

    public class GridEXCellCollection : IEnumerable<GridEXCell>
    {
        private readonly List<GridEXCell> _cells = new List<GridEXCell>();

        /// <summary>The cell of the column with the key, or Nothing if the layout has no such column.</summary>
        public GridEXCell this[string key]
        {
            get { return _cells.Find(c => c.Column.Key == key); }
        }

        public GridEXCell this[int index]
        {
            get { return _cells[index]; }
        }

        public int Count
        {
            get { return _cells.Count; }
        }

        internal void Add(GridEXCell cell)
        {
            _cells.Add(cell);
        }

        public IEnumerator<GridEXCell> GetEnumerator()
        {
            return _cells.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public class GridEXRow
    {
        private readonly GridEX _grid;
        private GridEXFormatStyle _rowStyle;
        private bool _isChecked;

        internal GridEXRow(GridEX grid, object dataRow, int position)
        {
            _grid = grid;
            DataRow = dataRow;
            Position = position;
            RowType = RowType.Record;
            Cells = new GridEXCellCollection();
        }

        public object DataRow { get; private set; }

        public GridEXCellCollection Cells { get; internal set; }

        public RowType RowType { get; private set; }

        public int Position { get; private set; }

        public GridEXFormatStyle RowStyle
        {
            get { return _rowStyle; }
            set { _rowStyle = value; _grid.InvalidateModelRow(this); }
        }

        public bool IsChecked
        {
            get { return _isChecked; }
            set
            {
                _isChecked = value;
                _grid.ShowCheckState(this);
            }
        }

        public RowCheckState CheckState
        {
            get { return _isChecked ? RowCheckState.Checked : RowCheckState.Unchecked; }
            set { IsChecked = value == RowCheckState.Checked; }
        }

        internal void SetCheckedByUser(bool value)
        {
            _isChecked = value;
        }
    }

    public class GridEXSelectedItem
    {
        private readonly GridEXRow _row;

        internal GridEXSelectedItem(GridEXRow row)
        {
            _row = row;
        }

        public int Position
        {
            get { return _row.Position; }
        }

        public GridEXRow GetRow()
        {
            return _row;
        }
    }

    public class GridEXSelectedItemCollection : List<GridEXSelectedItem>
    {
    }

    public class RowActionEventArgs : EventArgs
    {
        public RowActionEventArgs(GridEXRow row)
        {
            Row = row;
        }

        public GridEXRow Row { get; private set; }
    }

    public class RowLoadEventArgs : RowActionEventArgs
    {
        public RowLoadEventArgs(GridEXRow row) : base(row)
        {
        }
    }

    public class RowCheckStateChangeEventArgs : RowActionEventArgs
    {
        public RowCheckStateChangeEventArgs(GridEXRow row) : base(row)
        {
        }
    }

    public delegate void RowLoadEventHandler(object sender, RowLoadEventArgs e);

    public delegate void RowActionEventHandler(object sender, RowActionEventArgs e);

    public delegate void RowCheckStateChangeEventHandler(object sender, RowCheckStateChangeEventArgs e);
}

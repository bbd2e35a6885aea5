// Stand-in for the commercial Infragistics WinForms controls, which can't be had here.
// Infragistics.Win.UltraWinGrid: the layout, bands, columns, rows and cells of UltraGrid (Grid.cs),
// the enums that the forms set and the event arguments that their handlers read. Rows and cells
// read and write the bound list itself; settings that only style are kept and do nothing.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>
    /// Models a bound grid as bands over a list and its child relations, with columns built on
    /// property descriptors and rows and cells created anew on each access, reading and writing the
    /// bound items through those descriptors. Setting a behaviour value on an override, column or
    /// header calls back into the grid (ApplyLayout or ApplyBand) so it can rebuild the shown view.
    /// A row finds its shown line by matching its item, or a DataRowView's DataRow, against the
    /// band's BindingSource list. A cell's Value setter wraps the write in BeginEdit, the grid's
    /// AfterCellUpdate and EndEdit.
    /// </summary>
    public enum CellClickAction { Default, Edit, EditAndSelectText, RowSelect, CellSelect }
    public enum Activation { AllowEdit, ActivateOnly, NoEdit, Disabled }
    public enum ColumnStyle { Default, Edit, CheckBox, Date, Button }
    public enum SelectType { Default, None, Single, Extended }
    public enum HeaderClickAction { Default, Select, SortSingle, SortMulti }
    public enum ScrollBounds { ScrollToLastItem, ScrollToFill }
    public enum ScrollStyle { Deferred, Immediate }
    public enum FixedRowIndicator { Default, None, Button }
    public enum AllowRowSummaries { Default, False, True }
    public enum AllowColSwapping { Default, NotAllowed, WithinBand }
    public enum ViewStyleBand { Vertical, Horizontal, OutlookGroupBy }
    public enum Scrollbars { Default, None, Horizontal, Vertical, Both, Automatic }
    public enum RowSelectorHeaderStyle { Default, None, ExtendFirstColumn, SeparateElement }
    public enum FilterUIType { Default, HeaderIcons, FilterRow }
    public enum UltraGridAction { ExitEditMode }

    public class UltraGridOverride
    {
        private readonly UltraGrid grid;
        private CellClickAction cellClickAction;
        private HeaderClickAction headerClickAction;
        private DefaultableBoolean rowSelectors;
        private SelectType selectTypeRow;
        private DefaultableBoolean allowRowFiltering;
        private FilterUIType filterUIType;

        internal UltraGridOverride(UltraGrid grid)
        {
            this.grid = grid;
            ActiveCellAppearance = new Appearance(); ActiveRowAppearance = new Appearance();
            CardAreaAppearance = new Appearance(); CellAppearance = new Appearance();
            GroupByRowAppearance = new Appearance(); HeaderAppearance = new Appearance();
            RowAppearance = new Appearance(); SelectedCellAppearance = new Appearance();
            TemplateAddRowAppearance = new Appearance();
        }

        public CellClickAction CellClickAction { get { return cellClickAction; } set { cellClickAction = value; grid.ApplyLayout(); } }
        public HeaderClickAction HeaderClickAction { get { return headerClickAction; } set { headerClickAction = value; grid.ApplyLayout(); } }
        public DefaultableBoolean RowSelectors { get { return rowSelectors; } set { rowSelectors = value; grid.ApplyLayout(); } }
        public SelectType SelectTypeRow { get { return selectTypeRow; } set { selectTypeRow = value; grid.ApplyLayout(); } }
        public SelectType SelectTypeCol { get; set; }
        public Appearance ActiveCellAppearance { get; set; }
        public Appearance ActiveRowAppearance { get; set; }
        public Appearance CardAreaAppearance { get; set; }
        public Appearance CellAppearance { get; set; }
        public Appearance GroupByRowAppearance { get; set; }
        public Appearance HeaderAppearance { get; set; }
        public Appearance RowAppearance { get; set; }
        public Appearance SelectedCellAppearance { get; set; }
        public Appearance TemplateAddRowAppearance { get; set; }
        public AllowColSwapping AllowColSwapping { get; set; }
        public DefaultableBoolean AllowRowFiltering { get { return allowRowFiltering; } set { allowRowFiltering = value; grid.ApplyLayout(); } }
        public AllowRowSummaries AllowRowSummaries { get; set; }
        public UIElementBorderStyle BorderStyleCell { get; set; }
        public UIElementBorderStyle BorderStyleRow { get; set; }
        public int CellPadding { get; set; }
        public FixedRowIndicator FixedRowIndicator { get; set; }
        public HeaderStyle HeaderStyle { get; set; }
        public RowSelectorHeaderStyle RowSelectorHeaderStyle { get; set; }
        public FilterUIType FilterUIType { get { return filterUIType; } set { filterUIType = value; grid.ApplyLayout(); } }
    }

    public class GroupByBox
    {
        public GroupByBox() { Appearance = new Appearance(); BandLabelAppearance = new Appearance(); PromptAppearance = new Appearance(); }
        public Appearance Appearance { get; set; }
        public Appearance BandLabelAppearance { get; set; }
        public Appearance PromptAppearance { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public bool Hidden { get; set; }
    }

    public class UltraGridLayout
    {
        internal UltraGridLayout(UltraGrid grid)
        {
            Override = new UltraGridOverride(grid);
            Bands = new BandsCollection();
            Appearance = new Appearance();
            GroupByBox = new GroupByBox();
        }
        public UltraGridOverride Override { get; private set; }
        public BandsCollection Bands { get; private set; }
        public Appearance Appearance { get; set; }
        public GroupByBox GroupByBox { get; private set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public DefaultableBoolean CaptionVisible { get; set; }
        public int MaxColScrollRegions { get; set; }
        public int MaxRowScrollRegions { get; set; }
        public ScrollBounds ScrollBounds { get; set; }
        public ScrollStyle ScrollStyle { get; set; }
        public ViewStyleBand ViewStyleBand { get; set; }
        public Scrollbars Scrollbars { get; set; }
    }

    public class BandsCollection
    {
        internal readonly List<UltraGridBand> List = new List<UltraGridBand>();
        public UltraGridBand this[int index] { get { return List[index]; } }
    }

    /// <summary>One level of the bound data: the top list, or the rows of one relation under it.</summary>
    public class UltraGridBand
    {
        internal readonly UltraGrid Grid;
        internal UltraGridBand ParentBand;
        internal PropertyDescriptor Relation;    // in the parent band's items, the list of this band's rows
        internal BindingSource Source;
        internal DataGridView View;
        internal readonly List<UltraGridBand> ChildBands = new List<UltraGridBand>();

        internal UltraGridBand(UltraGrid grid)
        {
            Grid = grid;
            Columns = new ColumnsCollection();
            Override = new UltraGridOverride(grid);
        }
        public string Key { get; internal set; }
        public ColumnsCollection Columns { get; private set; }
        public UltraGridOverride Override { get; private set; }

        // The DataTable of the band's rows: the bound table, or the child table of the relation.
        internal DataTable Table
        {
            get
            {
                if (ParentBand == null) { var view = Source == null ? null : Source.List as DataView; return view == null ? null : view.Table; }
                var parent = ParentBand.Table;
                var relation = parent == null ? null : parent.ChildRelations[Relation.Name];
                return relation == null ? null : relation.ChildTable;
            }
        }

        internal T Setting<T>(Func<UltraGridOverride, T> get)
        {
            var own = get(Override);
            return Convert.ToInt32(own) != 0 ? own : get(Grid.DisplayLayout.Override);
        }
    }

    public class ColumnsCollection
    {
        internal readonly List<UltraGridColumn> List = new List<UltraGridColumn>();
        public UltraGridColumn this[int index] { get { return List[index]; } }
        public UltraGridColumn this[string key]
        {
            get { return List.Find(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("No column " + key); }
        }
        public int Count { get { return List.Count; } }
    }

    public class ColumnHeader
    {
        private readonly UltraGridColumn column;
        private string caption;
        internal ColumnHeader(UltraGridColumn column) { this.column = column; }

        // Until set, the caption of the bound DataColumn, as the grid shows it.
        public string Caption
        {
            get
            {
                if (caption != null) return caption;
                var table = column.Band.Table;
                var dc = table == null ? null : table.Columns[column.Key];
                return dc != null ? dc.Caption : column.Key;
            }
            set { caption = value; column.Changed(); }
        }
    }

    public class UltraGridColumn
    {
        internal PropertyDescriptor Prop;
        private bool hidden;
        private int width;
        private Activation cellActivation;
        private CellClickAction cellClickAction;
        private ColumnStyle style;

        internal UltraGridColumn(UltraGridBand band, PropertyDescriptor prop)
        {
            Band = band;
            Prop = prop;
            Header = new ColumnHeader(this);
            CellAppearance = new Appearance();
        }
        public string Key { get { return Prop.Name; } }
        public int Index { get { return Band.Columns.List.IndexOf(this); } }
        public UltraGridBand Band { get; private set; }
        public ColumnHeader Header { get; private set; }
        public bool Hidden { get { return hidden; } set { hidden = value; Changed(); } }
        public int Width
        {
            get { var dc = ViewColumn; return dc != null ? dc.Width : width; }
            set { width = value; Changed(); }
        }
        public Activation CellActivation { get { return cellActivation; } set { cellActivation = value; Changed(); } }
        public CellClickAction CellClickAction { get { return cellClickAction; } set { cellClickAction = value; Changed(); } }
        public ColumnStyle Style { get { return style; } set { style = value; Changed(); } }
        public Appearance CellAppearance { get; set; }
        public Control EditorControl { get; set; }
        public string Format { get; set; }
        public string MaskInput { get; set; }
        public UltraWinMaskedEdit.MaskMode MaskDisplayMode { get; set; }

        internal void Changed() { Band.Grid.ApplyBand(Band); }

        public override string ToString() { return Header.Caption; }

        internal DataGridViewColumn ViewColumn
        {
            get { var v = Band.View; int i = Index; return v != null && i < v.Columns.Count ? v.Columns[i] : null; }
        }

        internal int SetWidth { get { return width; } }

        internal CellClickAction ClickAction
        {
            get { return cellClickAction != CellClickAction.Default ? cellClickAction : Band.Setting(o => o.CellClickAction); }
        }

        internal ColumnStyle StyleResolved
        {
            get
            {
                if (style != ColumnStyle.Default) return style;
                var t = Prop.PropertyType;
                return t == typeof(bool) ? ColumnStyle.CheckBox : t == typeof(DateTime) ? ColumnStyle.Date : ColumnStyle.Edit;
            }
        }

        internal Type ViewColumnType
        {
            get
            {
                var s = StyleResolved;
                return s == ColumnStyle.Button ? typeof(DataGridViewButtonColumn)
                    : s == ColumnStyle.CheckBox ? typeof(DataGridViewCheckBoxColumn) : typeof(DataGridViewTextBoxColumn);
            }
        }

        private Font cellFont, cellFontBase;
        internal Font CellFont(Font font)
        {
            if (font != cellFontBase) { cellFontBase = font; cellFont = CellAppearance.FontData.Apply(font); }
            return cellFont;
        }
    }

    public class RowsCollection : IEnumerable<UltraGridRow>, IEnumerable
    {
        private readonly UltraGridBand band;
        private readonly IList list;
        internal RowsCollection(UltraGridBand band, IList list) { this.band = band; this.list = list; }
        public int Count { get { return list == null ? 0 : list.Count; } }
        public UltraGridRow this[int index]
        {
            get
            {
                if (index < 0 || index >= Count) throw new ArgumentOutOfRangeException("index");
                return new UltraGridRow(band, list, index);
            }
        }
        public IEnumerator<UltraGridRow> GetEnumerator() { for (int i = 0; i < Count; i++) yield return this[i]; }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class SelectedRowsCollection
    {
        internal SelectedRowsCollection(int count) { Count = count; }
        public int Count { get; private set; }
    }

    public class Selected
    {
        private readonly UltraGrid grid;
        internal Selected(UltraGrid grid) { this.grid = grid; }

        // The selected rows of the top band.
        public SelectedRowsCollection Rows
        {
            // This gives only a count of the top band's selected lines. In Infragistics, the
            // selected-rows collection holds the selected row objects themselves.
            get { return new SelectedRowsCollection(grid.DisplayLayout.Bands[0].View.SelectedRows.Count); }
        }
    }

    public class UltraGridChildBand
    {
        private readonly UltraGridRow parent;
        private readonly UltraGridBand band;
        internal UltraGridChildBand(UltraGridRow parent, UltraGridBand band) { this.parent = parent; this.band = band; }
        public RowsCollection Rows { get { return new RowsCollection(band, band.Relation.GetValue(parent.ListObject) as IList); } }
    }

    public class ChildBandsCollection
    {
        private readonly List<UltraGridChildBand> bands = new List<UltraGridChildBand>();
        internal ChildBandsCollection(UltraGridRow row)
        {
            foreach (var b in row.Band.ChildBands) bands.Add(new UltraGridChildBand(row, b));
        }
        public UltraGridChildBand this[int index] { get { return bands[index]; } }
    }

    /// <summary>A row of a band: one item of the bound list.</summary>
    public class UltraGridRow
    {
        private readonly IList list;

        internal UltraGridRow(UltraGridBand band, IList list, int index)
        {
            Band = band;
            this.list = list;
            Index = index;
            ListObject = list[index];
            Appearance = new Appearance();
        }
        public UltraGridBand Band { get; private set; }
        public int Index { get; private set; }
        public readonly object ListObject;
        public Appearance Appearance { get; set; }
        public CellsCollection Cells { get { return new CellsCollection(this); } }

        // Null for a row of the last band, as the grid gives it.
        public ChildBandsCollection ChildBands { get { return Band.ChildBands.Count == 0 ? null : new ChildBandsCollection(this); } }

        public bool Selected
        {
            get { var r = ViewRow; return r != null && r.Selected; }
            set { var r = ViewRow; if (r != null) r.Selected = value; }
        }

        /// <summary>Commits the row's pending changes to the bound data.</summary>
        public bool Update()
        {
            var edit = ListObject as IEditableObject;
            if (edit != null) edit.EndEdit();
            return true;
        }

        /// <summary>Removes the row from the bound list; the callers ask the user first.</summary>
        public bool Delete(bool displayPrompt)
        {
            // The displayPrompt argument is ignored and the item is removed at once. In
            // Infragistics, passing true makes the grid ask the user to confirm the deletion
            // first.
            list.RemoveAt(Index);
            return true;
        }

        internal static object ItemKey(object item) { var v = item as DataRowView; return v != null ? v.Row : item; }

        // The grid line that shows this row, when its band's grid shows the list that holds it.
        internal DataGridViewRow ViewRow
        {
            get
            {
                if (Band.View == null || Band.Source == null) return null;
                var shown = Band.Source.List;
                var key = ItemKey(ListObject);
                for (int i = 0; i < shown.Count && i < Band.View.Rows.Count; i++)
                    if (Equals(ItemKey(shown[i]), key)) return Band.View.Rows[i];
                return null;
            }
        }
    }

    public class CellsCollection
    {
        private readonly UltraGridRow row;
        internal CellsCollection(UltraGridRow row) { this.row = row; }
        public UltraGridCell this[int index] { get { return new UltraGridCell(row, row.Band.Columns[index]); } }
        public UltraGridCell this[string key] { get { return new UltraGridCell(row, row.Band.Columns[key]); } }
    }

    public class UltraGridCell
    {
        internal UltraGridCell(UltraGridRow row, UltraGridColumn column) { Row = row; Column = column; }
        public UltraGridRow Row { get; private set; }
        public UltraGridColumn Column { get; private set; }
        public UltraGridBand Band { get { return Row.Band; } }
        public ColumnStyle StyleResolved { get { return Column.StyleResolved; } }

        public object Value
        {
            get { return Column.Prop.GetValue(Row.ListObject); }
            set
            {
                BeginEdit();
                Column.Prop.SetValue(Row.ListObject, value);
                AfterUpdate();
            }
        }

        // A value set from here on stays pending in its row (DataTable.Select doesn't see it yet).
        internal void BeginEdit()
        {
            var edit = Row.ListObject as IEditableObject;
            if (edit != null) edit.BeginEdit();
        }

        // AfterCellUpdate, while the new value is still pending in its row; the row commits it afterwards.
        internal void AfterUpdate()
        {
            Band.Grid.OnAfterCellUpdate(this);
            var edit = Row.ListObject as IEditableObject;
            if (edit != null) edit.EndEdit();
        }

        // The editor's text while the cell is being edited, else the value as the column shows it.
        public string Text
        {
            get
            {
                if (IsInEditMode) return Convert.ToString(Band.View.CurrentCell.EditedFormattedValue);
                var v = Value;
                var f = v as IFormattable;
                return f != null && !string.IsNullOrEmpty(Column.Format) ? f.ToString(Column.Format, null) : Convert.ToString(v);
            }
        }

        // The value the cell held before the edit that its row has not committed yet.
        public object OriginalValue
        {
            get
            {
                var view = Row.ListObject as DataRowView;
                return view != null && view.Row.HasVersion(DataRowVersion.Proposed) ? view.Row[Column.Key, DataRowVersion.Current] : Value;
            }
        }

        public bool IsInEditMode
        {
            get
            {
                var v = Band.View;
                if (v == null || !v.IsCurrentCellInEditMode || v.CurrentCell.ColumnIndex != Column.Index) return false;
                var r = Row.ViewRow;
                return r != null && r.Index == v.CurrentCell.RowIndex;
            }
        }
    }

    public class InitializeLayoutEventArgs : EventArgs
    {
    }

    public class InitializeRowEventArgs : EventArgs
    {
        internal InitializeRowEventArgs(UltraGridRow row) { Row = row; }
        public UltraGridRow Row { get; private set; }
    }

    public class DoubleClickRowEventArgs : EventArgs
    {
        internal DoubleClickRowEventArgs(UltraGridRow row) { Row = row; }
        public UltraGridRow Row { get; private set; }
    }

    public class CellEventArgs : EventArgs
    {
        internal CellEventArgs(UltraGridCell cell) { Cell = cell; }
        public UltraGridCell Cell { get; private set; }
    }

    public class BeforeCellUpdateEventArgs : CancelEventArgs
    {
        internal BeforeCellUpdateEventArgs(UltraGridCell cell) { Cell = cell; }
        public UltraGridCell Cell { get; private set; }
    }

    public class AfterSelectChangeEventArgs : EventArgs
    {
    }

    public delegate void InitializeLayoutEventHandler(object sender, InitializeLayoutEventArgs e);
    public delegate void InitializeRowEventHandler(object sender, InitializeRowEventArgs e);
    public delegate void DoubleClickRowEventHandler(object sender, DoubleClickRowEventArgs e);
    public delegate void CellEventHandler(object sender, CellEventArgs e);
    public delegate void BeforeCellUpdateEventHandler(object sender, BeforeCellUpdateEventArgs e);
    public delegate void AfterSelectChangeEventHandler(object sender, AfterSelectChangeEventArgs e);
}

namespace Infragistics.Win.UltraWinGrid.Resources
{
    /// <summary>Texts of the grid's own interface, replaced by the caller's.</summary>
    public static class Customizer
    {
        private static readonly System.Collections.Generic.Dictionary<string, string> strings =
            new System.Collections.Generic.Dictionary<string, string>();

        public static void SetCustomizedString(string name, string value) { strings[name] = value; }

        internal static string Get(string name, string text) { string s; return strings.TryGetValue(name, out s) ? s : text; }
    }
}

// Stand-in for the commercial Infragistics WinForms controls, which can't be had here.
// UltraGrid: a WinForms DataGridView for each band of the bound data. The top band fills the
// control; a band of related rows (a DataSet relation) shows below it the rows under the top
// band's current row. The grid raises the Infragistics events from the DataGridView's own.
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public class UltraGrid : UserControl, ISupportInitialize
    {
        private object dataSource;
        private UltraGridBand activeBand;
        private UltraGridCell revert;
        private object revertValue;

        public event InitializeLayoutEventHandler InitializeLayout;
        public event InitializeRowEventHandler InitializeRow;
        public event DoubleClickRowEventHandler DoubleClickRow;
        public event CellEventHandler ClickCellButton;
        public event CellEventHandler AfterCellUpdate;
        public event BeforeCellUpdateEventHandler BeforeCellUpdate;
        public event AfterSelectChangeEventHandler AfterSelectChange;

        public UltraGrid()
        {
            DisplayLayout = new UltraGridLayout(this);
            Selected = new Selected(this);
            var top = new UltraGridBand(this) { Key = "" };
            DisplayLayout.Bands.List.Add(top);
            top.View = NewView(top);
            Controls.Add(top.View);
        }

        public UltraGridLayout DisplayLayout { get; private set; }
        public Selected Selected { get; private set; }
        public RowsCollection Rows { get { return TopRows(); } }

        public object DataSource { get { return dataSource; } set { Bind(value); } }

        /// <summary>
        /// ActiveRow has no setter in this stub, whereas Infragistics' UltraGrid also lets code set
        /// the active row.
        /// </summary>
        public UltraGridRow ActiveRow
        {
            get
            {
                var band = activeBand ?? DisplayLayout.Bands[0];
                var v = band.View;
                if (band.Source == null || v.CurrentRow == null || v.CurrentRow.Index >= band.Source.List.Count) return null;
                return new UltraGridRow(band, band.Source.List, v.CurrentRow.Index);
            }
        }

        public UltraGridCell ActiveCell
        {
            get
            {
                var row = ActiveRow;
                var cell = row == null ? null : row.Band.View.CurrentCell;
                return cell == null || cell.ColumnIndex >= row.Band.Columns.Count ? null : row.Cells[cell.ColumnIndex];
            }
        }

        public override ContextMenu ContextMenu
        {
            get { return base.ContextMenu; }
            set
            {
                base.ContextMenu = value;
                foreach (var b in DisplayLayout.Bands.List) b.View.ContextMenu = value;
            }
        }

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>Commits the edit in progress to the bound data.</summary>
        public void UpdateData()
        {
            foreach (var b in DisplayLayout.Bands.List)
            {
                b.View.EndEdit();
                if (b.Source != null) b.Source.EndEdit();
            }
        }

        public bool PerformAction(UltraGridAction action)
        {
            // The action argument is ignored. This stub only ends the edit in the view of the band
            // last entered (or the top band). Infragistics' UltraGrid instead carries out the
            // given action, such as moving to the next row or leaving edit mode.
            var v = (activeBand ?? DisplayLayout.Bands[0]).View;
            return v.EndEdit();
        }

        // Binds the top band to the source; a DataSet shows its first table and that table's relations.
        private void Bind(object source)
        {
            var top = DisplayLayout.Bands[0];
            bool same = top.Source != null && ReferenceEquals(source, dataSource);
            dataSource = source;
            if (!same)
            {
                if (top.Source != null)
                {
                    top.Source.ListChanged -= OnListChanged;
                    if (!string.IsNullOrEmpty(top.Source.Filter)) top.Source.RemoveFilter();
                }
                RemoveChildBands(top);
                top.Columns.List.Clear();
                top.View.DataSource = null;
                top.Source = null;
                activeBand = null;
                if (filterText != null) filterText.Text = "";
                if (source == null) return;
                var ds = source as DataSet;
                var table = ds != null && ds.Tables.Count > 0 ? ds.Tables[0] : source as DataTable;
                top.Source = new BindingSource(source, ds != null && table != null ? table.TableName : "");
                top.Key = table != null ? table.TableName : "";
                top.Source.ListChanged += OnListChanged;
                top.View.DataSource = top.Source;
            }
            SyncBand(top);
            if (same) return;
            if (InitializeLayout != null) InitializeLayout(this, new InitializeLayoutEventArgs());
            if (InitializeRow != null)
                foreach (var row in TopRows()) InitializeRow(this, new InitializeRowEventArgs(row));
        }

        private RowsCollection TopRows()
        {
            var top = DisplayLayout.Bands[0];
            return new RowsCollection(top, top.Source == null ? null : top.Source.List);
        }

        private void OnListChanged(object sender, ListChangedEventArgs e)
        {
            var top = DisplayLayout.Bands[0];
            switch (e.ListChangedType)
            {
                case ListChangedType.PropertyDescriptorAdded:
                case ListChangedType.PropertyDescriptorDeleted:
                case ListChangedType.PropertyDescriptorChanged:
                case ListChangedType.Reset:
                    SyncBand(top);
                    break;
                case ListChangedType.ItemAdded:
                case ListChangedType.ItemChanged:
                    if (InitializeRow != null && e.NewIndex >= 0 && e.NewIndex < top.Source.List.Count)
                        InitializeRow(this, new InitializeRowEventArgs(new UltraGridRow(top, top.Source.List, e.NewIndex)));
                    break;
            }
        }

        // Makes the band's columns and child bands match the properties of its bound list,
        // keeping the settings of the columns that stay.
        private void SyncBand(UltraGridBand band)
        {
            var props = ItemProperties(band);
            var columns = new System.Collections.Generic.List<UltraGridColumn>();
            foreach (PropertyDescriptor p in props)
            {
                if (typeof(IList).IsAssignableFrom(p.PropertyType))
                {
                    var child = band.ChildBands.Find(b => b.Key == p.Name);
                    // Under Mono a BindingSource can't bind a relation of a band with no rows yet.
                    if (child == null && band.Source.GetItemProperties(null)[p.Name] == null) continue;
                    child = child ?? AddChildBand(band, p);
                    child.Relation = p;
                    SyncBand(child);
                    continue;
                }
                var col = band.Columns.List.Find(c => c.Key == p.Name) ?? new UltraGridColumn(band, p);
                col.Prop = p;
                columns.Add(col);
            }
            band.Columns.List.Clear();
            band.Columns.List.AddRange(columns);
            ApplyBand(band);
        }

        // The properties of the band's items, from the schema of the top list and the relations
        // down to the band: the rows under the parent's current row (none when the parent has
        // no rows) don't tell them.
        private static PropertyDescriptorCollection ItemProperties(UltraGridBand band)
        {
            var accessors = new System.Collections.Generic.List<PropertyDescriptor>();
            var top = band;
            for (; top.ParentBand != null; top = top.ParentBand) accessors.Insert(0, top.Relation);
            return top.Source.GetItemProperties(accessors.Count == 0 ? null : accessors.ToArray());
        }

        private UltraGridBand AddChildBand(UltraGridBand parent, PropertyDescriptor relation)
        {
            var band = new UltraGridBand(this) { Key = relation.Name, ParentBand = parent, Relation = relation };
            band.Source = new BindingSource(parent.Source, relation.Name);
            // Mono's BindingSource keeps the rows under the parent's first row: follow the current one, from
            // the first of the old rows, as Mono's grid moves to the old position in the new rows.
            parent.Source.CurrentChanged += (s, e) =>
            {
                band.Source.Position = 0;
                band.Source.DataSource = parent.Source.Current == null ? null : relation.GetValue(parent.Source.Current);
            };
            // Infragistics' UltraGrid nests child rows under each parent row, with an expansion
            // indicator. This stub instead shows a child band as a separate DataGridView docked
            // below the parent, behind a splitter, holding only the rows under the parent band's
            // current row.
            band.View = NewView(band);
            band.View.Dock = DockStyle.Bottom;
            band.View.Height = Height / 3;
            var splitter = new Splitter { Dock = DockStyle.Bottom };
            band.View.Tag = splitter;
            Controls.Add(splitter);
            Controls.Add(band.View);
            parent.ChildBands.Add(band);
            DisplayLayout.Bands.List.Add(band);
            band.View.DataSource = band.Source;
            return band;
        }

        private void RemoveChildBands(UltraGridBand band)
        {
            foreach (var child in band.ChildBands)
            {
                RemoveChildBands(child);
                Controls.Remove((Control)child.View.Tag);
                Controls.Remove(child.View);
                child.View.Dispose();
                DisplayLayout.Bands.List.Remove(child);
            }
            band.ChildBands.Clear();
        }

        internal void ApplyLayout()
        {
            foreach (var b in DisplayLayout.Bands.List) ApplyBand(b);
        }

        // Shows the band's columns with their settings in its DataGridView.
        internal void ApplyBand(UltraGridBand band)
        {
            var v = band.View;
            if (v == null) return;
            var cols = band.Columns.List;
            bool rebuild = v.Columns.Count != cols.Count;
            for (int i = 0; !rebuild && i < cols.Count; i++)
                rebuild = v.Columns[i].DataPropertyName != cols[i].Key || v.Columns[i].GetType() != cols[i].ViewColumnType;
            if (rebuild)
            {
                v.Columns.Clear();
                foreach (var c in cols)
                {
                    var dc = (DataGridViewColumn)Activator.CreateInstance(c.ViewColumnType);
                    dc.DataPropertyName = c.Key;
                    dc.Name = c.Key;
                    v.Columns.Add(dc);
                }
            }
            bool sortable = band.Setting(o => o.HeaderClickAction) == HeaderClickAction.SortMulti
                || band.Setting(o => o.HeaderClickAction) == HeaderClickAction.SortSingle;
            bool rowSelect = false;
            for (int i = 0; i < cols.Count; i++)
            {
                var c = cols[i];
                var dc = v.Columns[i];
                dc.HeaderText = c.Header.Caption;
                dc.Visible = !c.Hidden;
                if (c.SetWidth > 0) dc.Width = c.SetWidth;
                var click = c.ClickAction;
                dc.ReadOnly = c.CellActivation != Activation.AllowEdit || click == CellClickAction.RowSelect || click == CellClickAction.CellSelect;
                dc.SortMode = sortable ? DataGridViewColumnSortMode.Automatic : DataGridViewColumnSortMode.NotSortable;
                if (!c.Hidden && click == CellClickAction.RowSelect) rowSelect = true;
            }
            if (band.ParentBand == null)
                ShowFilterRow(band, band.Setting(o => o.AllowRowFiltering) == DefaultableBoolean.True
                    && band.Setting(o => o.FilterUIType) == FilterUIType.FilterRow);
            v.RowHeadersVisible = band.Setting(o => o.RowSelectors) != DefaultableBoolean.False;
            var select = band.Setting(o => o.SelectTypeRow);
            v.MultiSelect = select != SelectType.None && select != SelectType.Single;
            var mode = rowSelect ? DataGridViewSelectionMode.FullRowSelect : DataGridViewSelectionMode.RowHeaderSelect;
            if (v.SelectionMode != mode) v.SelectionMode = mode;
        }

        private Panel filterRow;
        private ComboBox filterColumn;
        private TextBox filterText;

        // The filter row: shows the top band's rows whose chosen column contains the typed text.
        private void ShowFilterRow(UltraGridBand band, bool show)
        {
            // Infragistics' filter row puts a filter cell above each column of every band. This
            // stub shows one panel above the grid instead, with a column list and a text box. It
            // filters only the top band, with a contains match.
            if (filterRow == null && show)
            {
                filterColumn = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Left, Width = 160 };
                var label = new Label { AutoSize = true, Dock = DockStyle.Left, Padding = new Padding(4, 4, 4, 0) };
                filterText = new TextBox { Dock = DockStyle.Fill };
                filterRow = new Panel { Dock = DockStyle.Top, Height = filterText.PreferredHeight };
                filterRow.Controls.AddRange(new Control[] { filterText, label, filterColumn });
                filterRow.Tag = label;
                filterColumn.SelectedIndexChanged += (s, e) => Filter();
                filterText.TextChanged += (s, e) => Filter();
                Controls.Add(filterRow);
            }
            if (filterRow == null) return;
            filterRow.Visible = show;
            ((Label)filterRow.Tag).Text = Resources.Customizer.Get("RowFilterDropDown_Operator_Contains", "Contains");
            var shown = band.Columns.List.FindAll(c => !c.Hidden).ToArray();
            if (filterColumn.Items.Count != shown.Length || Array.Exists(shown, c => !filterColumn.Items.Contains(c)))
            {
                var chosen = filterColumn.SelectedItem;
                filterColumn.Items.Clear();
                filterColumn.Items.AddRange(shown);
                filterColumn.SelectedItem = chosen;
            }
            if (!show && filterText.Text != "") filterText.Text = "";
        }

        private void Filter()
        {
            var source = DisplayLayout.Bands[0].Source;
            if (source == null || !source.SupportsFiltering) return;
            var column = filterColumn.SelectedItem as UltraGridColumn;
            if (column == null || filterText.Text == "") { source.RemoveFilter(); return; }
            var text = new System.Text.StringBuilder();
            foreach (char ch in filterText.Text)
                text.Append(ch == '\'' ? "''" : "*%[]".IndexOf(ch) >= 0 ? "[" + ch + "]" : ch.ToString());
            source.Filter = string.Format("CONVERT([{0}], 'System.String') LIKE '%{1}%'", column.Key.Replace("]", "\\]"), text);
        }

        private DataGridView NewView(UltraGridBand band)
        {
            var v = new DataGridView
            {
                Dock = DockStyle.Fill,
                AutoGenerateColumns = false,
                AllowUserToAddRows = false,
                AllowUserToDeleteRows = false,
                BackgroundColor = SystemColors.Window,
                RowHeadersWidth = 24,
                ContextMenu = ContextMenu
            };
            v.Enter += (s, e) => activeBand = band;
            v.KeyDown += (s, e) => OnKeyDown(e);
            v.KeyPress += (s, e) => OnKeyPress(e);
            v.MouseDown += (s, e) => OnMouseDown(e);
            v.Click += (s, e) => OnClick(e);
            v.DoubleClick += (s, e) => OnDoubleClick(e);
            v.EditingControlShowing += (s, e) =>
            {
                e.Control.KeyPress -= EditorKeyPress;
                e.Control.KeyPress += EditorKeyPress;
            };
            v.SelectionChanged += (s, e) =>
            {
                if (AfterSelectChange != null) AfterSelectChange(this, new AfterSelectChangeEventArgs());
            };
            v.CellDoubleClick += (s, e) =>
            {
                if (e.RowIndex >= 0 && DoubleClickRow != null && e.RowIndex < band.Source.List.Count)
                    DoubleClickRow(this, new DoubleClickRowEventArgs(new UltraGridRow(band, band.Source.List, e.RowIndex)));
            };
            v.CellContentClick += (s, e) =>
            {
                if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && v.Columns[e.ColumnIndex] is DataGridViewButtonColumn && ClickCellButton != null)
                    ClickCellButton(this, new CellEventArgs(CellAt(band, e.RowIndex, e.ColumnIndex)));
            };
            // A changed value is about to be committed; BeforeCellUpdate may keep the old one. Else the row
            // takes it as a pending edit, so that AfterCellUpdate sees the bound rows as they were.
            v.CellValidating += (s, e) =>
            {
                if (!v.IsCurrentCellInEditMode || e.RowIndex >= band.Source.List.Count) return;
                if (Equals(Convert.ToString(e.FormattedValue), Convert.ToString(v.Rows[e.RowIndex].Cells[e.ColumnIndex].FormattedValue))) return;
                var cell = CellAt(band, e.RowIndex, e.ColumnIndex);
                var args = new BeforeCellUpdateEventArgs(cell);
                if (BeforeCellUpdate != null) BeforeCellUpdate(this, args);
                // Infragistics' UltraGrid keeps the old value when BeforeCellUpdate is cancelled.
                // Here the new value is still committed, and the CellEndEdit handler then writes
                // the saved old value back. CellValueChanged skips AfterCellUpdate while that
                // revert is pending.
                if (args.Cancel) { revert = cell; revertValue = cell.Value; }
                else cell.BeginEdit();
            };
            // A cancelled update puts the old value back once the grid has committed the new one.
            v.CellEndEdit += (s, e) =>
            {
                if (revert == null) return;
                var cell = revert;
                revert = null;
                cell.Column.Prop.SetValue(cell.Row.ListObject, revertValue);
                var edit = cell.Row.ListObject as IEditableObject;
                if (edit != null) edit.EndEdit();
            };
            v.CellValueChanged += (s, e) =>
            {
                if (e.RowIndex < 0 || e.ColumnIndex < 0 || revert != null) return;
                CellAt(band, e.RowIndex, e.ColumnIndex).AfterUpdate();
            };
            v.CellFormatting += (s, e) => FormatCell(band, e);
            return v;
        }

        private void EditorKeyPress(object sender, KeyPressEventArgs e) { OnKeyPress(e); }

        private static UltraGridCell CellAt(UltraGridBand band, int row, int column)
        {
            return new UltraGridRow(band, band.Source.List, row).Cells[column];
        }

        internal void OnAfterCellUpdate(UltraGridCell cell)
        {
            if (AfterCellUpdate != null) AfterCellUpdate(this, new CellEventArgs(cell));
        }

        private static void FormatCell(UltraGridBand band, DataGridViewCellFormattingEventArgs e)
        {
            if (e.ColumnIndex < 0 || e.ColumnIndex >= band.Columns.Count) return;
            var c = band.Columns[e.ColumnIndex];
            var a = c.CellAppearance;
            if (a.TextHAlign != HAlign.Default)
                e.CellStyle.Alignment = a.TextHAlign == HAlign.Right ? DataGridViewContentAlignment.MiddleRight
                    : a.TextHAlign == HAlign.Center ? DataGridViewContentAlignment.MiddleCenter : DataGridViewContentAlignment.MiddleLeft;
            if (!a.ForeColor.IsEmpty) e.CellStyle.ForeColor = a.ForeColor;
            if (!a.BackColor.IsEmpty) e.CellStyle.BackColor = a.BackColor;
            e.CellStyle.Font = c.CellFont(e.CellStyle.Font);
            var f = e.Value as IFormattable;
            var format = c.Format;
            // A numeric input mask such as {double:-10.2} shows the number with that many decimals.
            var mask = c.MaskInput == null ? null : System.Text.RegularExpressions.Regex.Match(c.MaskInput, @"^\{double:-?\d+\.(\d+)\}$");
            // In this stub MaskInput only sets the display format of a {double:...} mask and does
            // nothing else. Infragistics' UltraGrid also applies the mask to input while the cell
            // is being edited.
            if (string.IsNullOrEmpty(format) && mask != null && mask.Success) format = "N" + mask.Groups[1].Value;
            if (f != null && !string.IsNullOrEmpty(format))
            {
                e.Value = f.ToString(format, null);
                e.FormattingApplied = true;
            }
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            DisplayLayout.Bands[0].View.Focus();
        }
    }
}

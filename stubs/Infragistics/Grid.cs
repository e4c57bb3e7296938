// Stand-in for the commercial Infragistics WinForms controls, written from the project's calls:
// Infragistics.Win.UltraWinGrid (a DataGridView bound to DataSource/DataMember, with band columns
// whose header captions reach the grid) and .ExcelExport (writes the grid as SpreadsheetML 2003).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Windows.Forms;
using System.Xml;

namespace Infragistics.Win.UltraWinGrid
{
    public enum AllowAddNew { Default, No, Yes }
    public enum AllowColMoving { Default, NotAllowed, WithinBand }
    public enum AllowColSwapping { Default, NotAllowed, WithinBand }
    public enum AllowRowSummaries { Default, False, True }
    public enum AutoFitStyle { None, ResizeAllColumns }
    public enum CellClickAction { Default, CellSelect, EditAndSelectText }
    public enum FixedRowIndicator { Default, None, Button }
    public enum HeaderClickAction { Default, SortMulti }
    public enum ScrollBounds { Default, ScrollToFill }
    public enum ScrollStyle { Default, Immediate }
    public enum SummaryDisplayAreas { Default, None }
    public enum ViewStyleBand { Default, OutlookGroupBy }

    public class UltraGridColumnHeader
    {
        private string caption;

        internal UltraGridColumn Column { get; set; }

        public string Caption { get { return caption; } set { caption = value; Column.Changed(); } }
        public int VisiblePosition { get; set; }
    }

    public class UltraGridColumn
    {
        private int width;

        public UltraGridColumn(string key)
        {
            Key = key;
            Header = new UltraGridColumnHeader { Column = this };
        }

        internal UltraGridBand Band { get; set; }

        public string Key { get; }
        public UltraGridColumnHeader Header { get; }
        public int Width { get { return width; } set { width = value; Changed(); } }

        internal void Changed()
        {
            if (Band != null && Band.Grid != null) Band.Grid.ApplyColumn(this);
        }
    }

    public class ColumnsCollection : IEnumerable<UltraGridColumn>
    {
        private readonly List<UltraGridColumn> columns = new List<UltraGridColumn>();
        private readonly UltraGridBand band;

        internal ColumnsCollection(UltraGridBand band)
        {
            this.band = band;
        }

        public int Count { get { return columns.Count; } }
        public UltraGridColumn this[int index] { get { return columns[index]; } }
        public UltraGridColumn this[string key] { get { return Find(key); } }

        public void AddRange(object[] range)
        {
            foreach (UltraGridColumn column in range) Add(column);
        }

        internal void Add(UltraGridColumn column)
        {
            column.Band = band;
            columns.Add(column);
        }

        internal UltraGridColumn Find(string key)
        {
            return columns.Find(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
        }

        public IEnumerator<UltraGridColumn> GetEnumerator()
        {
            return ((IEnumerable<UltraGridColumn>)columns.ToArray()).GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public class UltraGridBand
    {
        public UltraGridBand(string key, int parentIndex)
        {
            Key = key;
            Columns = new ColumnsCollection(this);
        }

        internal UltraGrid Grid { get; set; }

        public string Key { get; }
        public ColumnsCollection Columns { get; }
    }

    public class BandsCollection : IEnumerable<UltraGridBand>
    {
        private readonly List<UltraGridBand> bands = new List<UltraGridBand>();
        private readonly UltraGrid grid;

        internal BandsCollection(UltraGrid grid)
        {
            this.grid = grid;
        }

        public int Count { get { return bands.Count; } }

        // Band 0 exists once the grid has columns or a designed band.
        public UltraGridBand this[int index]
        {
            get
            {
                if (index == 0 && bands.Count == 0) Add(new UltraGridBand(grid.DataMember, -1));
                return bands[index];
            }
        }

        public void Add(UltraGridBand band)
        {
            band.Grid = grid;
            bands.Add(band);
        }

        public IEnumerator<UltraGridBand> GetEnumerator()
        {
            return ((IEnumerable<UltraGridBand>)bands.ToArray()).GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public class GroupByBox
    {
        public Appearance Appearance { get; set; }
        public Appearance BandLabelAppearance { get; set; }
        public Appearance PromptAppearance { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
    }

    public class UltraGridOverride
    {
        public Appearance ActiveCellAppearance { get; set; }
        public Appearance ActiveRowAppearance { get; set; }
        public Appearance CardAreaAppearance { get; set; }
        public Appearance CellAppearance { get; set; }
        public Appearance GroupByRowAppearance { get; set; }
        public Appearance HeaderAppearance { get; set; }
        public Appearance RowAppearance { get; set; }
        public Appearance TemplateAddRowAppearance { get; set; }
        public AllowAddNew AllowAddNew { get; set; }
        public AllowColMoving AllowColMoving { get; set; }
        public AllowColSwapping AllowColSwapping { get; set; }
        public DefaultableBoolean AllowDelete { get; set; }
        public DefaultableBoolean AllowRowFiltering { get; set; }
        public AllowRowSummaries AllowRowSummaries { get; set; }
        public DefaultableBoolean AllowUpdate { get; set; }
        public UIElementBorderStyle BorderStyleCell { get; set; }
        public UIElementBorderStyle BorderStyleRow { get; set; }
        public CellClickAction CellClickAction { get; set; }
        public int CellPadding { get; set; }
        public FixedRowIndicator FixedRowIndicator { get; set; }
        public HeaderClickAction HeaderClickAction { get; set; }
        public HeaderStyle HeaderStyle { get; set; }
        public DefaultableBoolean RowSelectors { get; set; }
        public SummaryDisplayAreas SummaryDisplayArea { get; set; }
    }

    public class UltraGridLayout
    {
        internal UltraGridLayout(UltraGrid grid)
        {
            Bands = new BandsCollection(grid);
        }

        public BandsCollection Bands { get; }
        // Designed bands land in Bands.
        public BandsCollection BandsSerializer { get { return Bands; } }
        public UltraGridOverride Override { get; } = new UltraGridOverride();
        public GroupByBox GroupByBox { get; } = new GroupByBox();
        public Appearance Appearance { get; set; }
        public AutoFitStyle AutoFitStyle { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public DefaultableBoolean CaptionVisible { get; set; }
        public int MaxColScrollRegions { get; set; }
        public int MaxRowScrollRegions { get; set; }
        public ScrollBounds ScrollBounds { get; set; }
        public ScrollStyle ScrollStyle { get; set; }
        public ViewStyleBand ViewStyleBand { get; set; }
    }

    // Grid bound through the DataGridView's DataSource/DataMember; band 0 columns match the bound
    // columns by key and give them their captions and widths.
    public class UltraGrid : DataGridView
    {
        public UltraGrid()
        {
            DisplayLayout = new UltraGridLayout(this);
        }

        public UltraGridLayout DisplayLayout { get; }

        internal void ApplyColumn(UltraGridColumn column)
        {
            foreach (DataGridViewColumn c in Columns)
            {
                if (!string.Equals(c.DataPropertyName, column.Key, StringComparison.OrdinalIgnoreCase)) continue;
                if (!string.IsNullOrEmpty(column.Header.Caption)) c.HeaderText = column.Header.Caption;
                if (column.Width > 0) c.Width = column.Width;
            }
        }

        internal string CaptionOf(string key)
        {
            UltraGridColumn column = DisplayLayout.Bands[0].Columns.Find(key);
            return column == null ? null : column.Header.Caption;
        }

        protected override void OnDataBindingComplete(DataGridViewBindingCompleteEventArgs e)
        {
            base.OnDataBindingComplete(e);
            UltraGridOverride o = DisplayLayout.Override;
            AllowUserToAddRows = o.AllowAddNew != AllowAddNew.No;
            AllowUserToDeleteRows = o.AllowDelete != DefaultableBoolean.False;
            ReadOnly = o.AllowUpdate == DefaultableBoolean.False;
            RowHeadersVisible = o.RowSelectors != DefaultableBoolean.False;
            ColumnsCollection band = DisplayLayout.Bands[0].Columns;
            foreach (DataGridViewColumn c in Columns)
            {
                if (string.IsNullOrEmpty(c.DataPropertyName)) continue;
                UltraGridColumn column = band.Find(c.DataPropertyName);
                if (column == null) band.Add(column = new UltraGridColumn(c.DataPropertyName));
                ApplyColumn(column);
            }
        }
    }
}

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    // Writes the rows of a grid's data source to a SpreadsheetML 2003 workbook, which spreadsheet
    // programs open also under an .xls name.
    public class UltraGridExcelExporter : Component
    {
        private const string Ss = "urn:schemas-microsoft-com:office:spreadsheet";

        public UltraGridExcelExporter() { }

        public UltraGridExcelExporter(IContainer container)
        {
            if (container != null) container.Add(this);
        }

        public void Export(UltraGrid grid, string fileName)
        {
            // The grid's own binding gives the rows in the order shown; a grid never shown gets a fresh one.
            IList rows = null;
            PropertyDescriptorCollection all = PropertyDescriptorCollection.Empty;
            if (grid.DataSource != null)
            {
                CurrencyManager cm = (CurrencyManager)(grid.BindingContext ?? new BindingContext())[grid.DataSource, grid.DataMember ?? string.Empty];
                rows = cm.List;
                all = cm.GetItemProperties();
            }
            DataView view = rows as DataView;
            List<PropertyDescriptor> columns = new List<PropertyDescriptor>();
            foreach (PropertyDescriptor p in all)
            {
                if (typeof(IList).IsAssignableFrom(p.PropertyType)) continue; // child relations
                DataGridViewColumn shown = FindColumn(grid, p.Name);
                if (shown == null || shown.Visible) columns.Add(p);
            }

            XmlWriterSettings settings = new XmlWriterSettings { Indent = true };
            using (XmlWriter w = XmlWriter.Create(fileName, settings))
            {
                w.WriteStartDocument();
                w.WriteProcessingInstruction("mso-application", "progid=\"Excel.Sheet\"");
                w.WriteStartElement(string.Empty, "Workbook", Ss);
                w.WriteAttributeString("xmlns", "ss", null, Ss);
                w.WriteStartElement(string.Empty, "Worksheet", Ss);
                w.WriteAttributeString("ss", "Name", Ss, view != null && view.Table != null && view.Table.TableName.Length > 0 ? view.Table.TableName : "Sheet1");
                w.WriteStartElement(string.Empty, "Table", Ss);

                w.WriteStartElement(string.Empty, "Row", Ss);
                foreach (PropertyDescriptor p in columns)
                {
                    string caption = grid.CaptionOf(p.Name);
                    if (string.IsNullOrEmpty(caption) && view != null && view.Table != null && view.Table.Columns.Contains(p.Name)) caption = view.Table.Columns[p.Name].Caption;
                    WriteCell(w, string.IsNullOrEmpty(caption) ? p.DisplayName : caption);
                }
                w.WriteEndElement();

                if (rows != null)
                {
                    foreach (object row in rows)
                    {
                        w.WriteStartElement(string.Empty, "Row", Ss);
                        foreach (PropertyDescriptor p in columns) WriteCell(w, p.GetValue(row));
                        w.WriteEndElement();
                    }
                }

                w.WriteEndElement();
                w.WriteEndElement();
                w.WriteEndElement();
                w.WriteEndDocument();
            }
        }

        private static DataGridViewColumn FindColumn(UltraGrid grid, string name)
        {
            foreach (DataGridViewColumn c in grid.Columns)
                if (string.Equals(c.DataPropertyName, name, StringComparison.OrdinalIgnoreCase)) return c;
            return null;
        }

        private static void WriteCell(XmlWriter w, object value)
        {
            string type = "String";
            string text;
            if (value == null || value is DBNull) text = string.Empty;
            else if (value is bool)
            {
                type = "Boolean";
                text = (bool)value ? "1" : "0";
            }
            else if (value is int || value is long || value is short || value is byte || value is uint || value is double || value is float || value is decimal)
            {
                type = "Number";
                text = Convert.ToString(value, CultureInfo.InvariantCulture);
            }
            else text = Convert.ToString(value, CultureInfo.CurrentCulture);

            w.WriteStartElement(string.Empty, "Cell", Ss);
            w.WriteStartElement(string.Empty, "Data", Ss);
            w.WriteAttributeString("ss", "Type", Ss, type);
            w.WriteString(text);
            w.WriteEndElement();
            w.WriteEndElement();
        }
    }
}

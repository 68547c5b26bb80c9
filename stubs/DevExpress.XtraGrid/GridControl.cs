// Stand-in for the DevExpress.XtraGrid assembly: the grid control. Not served here; written from this program's
// callers. The control shows its MainView, which draws the rows of DataSource on a WinForms DataGridView.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Container;
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid
{
    public partial class ControlNavigator : Control
    {
        public ControlNavigator() { Visible = false; }
    }

    public partial class ViewRepositoryCollection : List<BaseView>
    {
        readonly GridControl grid;
        internal ViewRepositoryCollection(GridControl grid) { this.grid = grid; }
        public new void Add(BaseView view) { if (!Contains(view)) { base.Add(view); view.GridControl = grid; } }
        public void AddRange(BaseView[] views) { foreach (var v in views) Add(v); }
    }

    /// <summary>Shows the rows of DataSource in its MainView (a GridView).</summary>
    public partial class GridControl : EditorContainer, ISearchControlClient
    {
        public const int InvalidRowHandle = int.MinValue;
        public const int NewItemRowHandle = int.MinValue + 1;
        public const int AutoFilterRowHandle = int.MinValue + 2;

        BaseView mainView;
        object dataSource;
        string dataMember = "";

        public GridControl()
        {
            ViewCollection = new ViewRepositoryCollection(this);
            Size = new Size(400, 200);
        }
        public ViewRepositoryCollection ViewCollection { get; }
        public GridLevelTree LevelTree { get; } = new GridLevelTree();
        public ControlNavigator EmbeddedNavigator { get; } = new ControlNavigator();
        public bool UseEmbeddedNavigator { get; set; }
        public bool ShowOnlyPredefinedDetails { get; set; }
        public BaseView DefaultView => mainView;
        public BaseView FocusedView { get => mainView; set { } }
        public List<BaseView> Views => ViewCollection;

        public BaseView MainView
        {
            get => mainView;
            set
            {
                if (mainView == value) return;
                if (mainView != null && mainView.Surface != null) Controls.Remove(mainView.Surface);
                mainView = value;
                if (value == null) return;
                ViewCollection.Add(value);
                value.GridControl = this;
                var s = value.Surface;
                if (s != null) { s.Dock = DockStyle.Fill; Controls.Add(s); }
                value.OnDataSourceChanged();
            }
        }
        public BaseView CreateView(string name) => new Views.Grid.GridView(this) { Name = name };

        [AttributeProvider(typeof(IListSource))]
        public object DataSource
        {
            get => dataSource;
            set { dataSource = value; mainView?.OnDataSourceChanged(); DataSourceChanged?.Invoke(this, EventArgs.Empty); }
        }
        public string DataMember
        {
            get => dataMember;
            set { dataMember = value ?? ""; mainView?.OnDataSourceChanged(); }
        }
        public event EventHandler DataSourceChanged;
        /// <summary>Raised once, when the control is first created on its form.</summary>
        public event EventHandler Load;
        protected override void OnCreateControl() { base.OnCreateControl(); Load?.Invoke(this, EventArgs.Empty); }

        /// <summary>Reads the data source again (rows added, removed or changed outside the grid).</summary>
        public void RefreshDataSource() => mainView?.RefreshData();
        public void ForceInitialize() { }
        public void BeginUpdate() => mainView?.BeginUpdate();
        public void EndUpdate() => mainView?.EndUpdate();
        public override void BeginInit() { }
        public override void EndInit() { mainView?.LayoutChanged(); }
        public bool IsFocused => ContainsFocus;
        public void ApplyFindFilter(string filterText) => (mainView as ColumnView)?.ApplyFindFilter(filterText);
        public void ShowPrintPreview() { }
        public void Print() { }
        public void ExportToXls(string filePath) => (mainView as ColumnView)?.ExportToXls(filePath);
        public void ExportToXls(string filePath, DevExpress.XtraPrinting.XlsExportOptions options) => (mainView as ColumnView)?.ExportToXls(filePath, options);
        public void ExportToXlsx(string filePath) => (mainView as ColumnView)?.ExportToXlsx(filePath);
        public void ExportToCsv(string filePath) => (mainView as ColumnView)?.ExportToCsv(filePath);
        public new ContextMenuStrip ContextMenuStrip
        {
            get => base.ContextMenuStrip;
            set { base.ContextMenuStrip = value; if (mainView?.Surface != null) mainView.Surface.ContextMenuStrip = value; }
        }
        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); if (mainView?.Surface != null) mainView.Surface.Font = Font; }
    }
}

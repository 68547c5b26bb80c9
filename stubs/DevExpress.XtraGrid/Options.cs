// Stand-in for the DevExpress.XtraGrid assembly: the option and appearance groups of the grid views. Not served
// here; written from this program's callers. Options that only style the view are kept and have no effect; those
// that change behaviour (Editable, ReadOnly, MultiSelect, ShowIndicator, ShowColumnHeaders, AllowSort...) are read
// by the view.
using System;
using System.Drawing;
using DevExpress.Utils;
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid.Views.Base
{
    public abstract partial class ViewOptionsBase
    {
        internal Action Changed;
        protected void OnChanged() => Changed?.Invoke();
    }
    public partial class ColumnViewOptionsBehavior : ViewOptionsBase
    {
        bool editable = true, readOnly;
        public bool Editable { get => editable; set { editable = value; OnChanged(); } }
        public bool ReadOnly { get => readOnly; set { readOnly = value; OnChanged(); } }
        public EditorShowMode EditorShowMode { get; set; }
        public bool AllowValidationErrors { get; set; }
        public bool AutoPopulateColumns { get; set; } = true;
        public bool AutoSelectAllInEditor { get; set; } = true;
        public bool ImmediateUpdateRowPosition { get; set; } = true;
        public bool CacheValuesOnRowUpdating { get; set; }
        public bool FocusLeaveOnTab { get; set; }
        public DefaultBoolean AllowDeleteRows { get; set; } = DefaultBoolean.Default;
        public DefaultBoolean AllowAddRows { get; set; } = DefaultBoolean.Default;
        public bool KeepFocusedRowOnUpdate { get; set; } = true;
        public bool SmartVertScrollBar { get; set; } = true;
    }
    public partial class ColumnViewOptionsSelection : ViewOptionsBase
    {
        bool multiSelect;
        public bool MultiSelect { get => multiSelect; set { multiSelect = value; OnChanged(); } }
        DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode mode;
        public DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode MultiSelectMode { get => mode; set { mode = value; OnChanged(); } }
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        public bool EnableAppearanceFocusedRow { get; set; } = true;
        public bool EnableAppearanceHideSelection { get; set; } = true;
        public bool InvertSelection { get; set; }
        public bool UseIndicatorForSelection { get; set; } = true;
    }
    public partial class ColumnViewOptionsView : ViewOptionsBase
    {
        public bool ShowViewCaption { get; set; }
        public ShowFilterPanelMode ShowFilterPanelMode { get; set; }
        public bool ShowButtonMode { get; set; }
    }
    public partial class ColumnViewOptionsFilter : ViewOptionsBase
    {
        public bool AllowFilterEditor { get; set; } = true;
        public bool AllowColumnMRUFilterList { get; set; } = true;
        public bool AllowMRUFilterList { get; set; } = true;
        public bool AllowFilterIncrementalSearch { get; set; } = true;
        public bool AllowAutoFilterConditionChange { get; set; } = true;
        public bool FilterEditorUseMenuForOperandsAndOperators { get; set; } = true;
        public bool ShowAllTableValuesInFilterPopup { get; set; }
        public DefaultBoolean ShowCustomFunctions { get; set; }
    }
    public partial class ColumnViewOptionsFind : ViewOptionsBase
    {
        public bool AllowFindPanel { get; set; } = true;
        public bool AlwaysVisible { get; set; }
        public bool ShowCloseButton { get; set; } = true;
        public bool ShowFindButton { get; set; } = true;
        public bool ShowClearButton { get; set; } = true;
        public int FindDelay { get; set; } = 1000;
        public string FindNullPrompt { get; set; } = "";
    }
    public partial class ViewPrintOptionsBase
    {
        public bool AutoWidth { get; set; } = true;
        public bool PrintGroupFooter { get; set; } = true;
        public bool PrintHeader { get; set; } = true;
        public bool PrintFooter { get; set; } = true;
        public bool PrintHorzLines { get; set; } = true;
        public bool PrintVertLines { get; set; } = true;
        public bool PrintDetails { get; set; }
        public bool ExpandAllDetails { get; set; }
        public bool UsePrintStyles { get; set; } = true;
        public bool EnableAppearanceEvenRow { get; set; }
    }
    public partial class ViewOptionsClipboard
    {
        public DefaultBoolean CopyColumnHeaders { get; set; } = DefaultBoolean.Default;
        public DefaultBoolean AllowCopy { get; set; } = DefaultBoolean.Default;
        public DefaultBoolean PasteMode { get; set; }
    }
    public partial class ColumnViewOptionsMenu
    {
        public bool EnableColumnMenu { get; set; } = true;
        public bool EnableFooterMenu { get; set; } = true;
        public bool EnableGroupPanelMenu { get; set; } = true;
        public bool ShowGroupSortSummaryItems { get; set; } = true;
        public bool ShowAutoFilterRowItem { get; set; } = true;
        public bool ShowAddNewSummaryItem { get; set; }
        public bool ShowDateTimeGroupIntervalItems { get; set; } = true;
        public bool ShowSplitItem { get; set; } = true;
        public bool ShowConditionalFormattingItem { get; set; }
        public bool ShowGroupSummaryEditorItem { get; set; }
    }
    public partial class ColumnViewOptionsHint
    {
        public bool ShowColumnHeaderHints { get; set; } = true;
        public bool ShowCellHints { get; set; } = true;
        public bool ShowBandHeaderHints { get; set; } = true;
        public bool ShowFooterHints { get; set; } = true;
    }
    public partial class ColumnViewOptionsNavigation
    {
        public bool EnterMoveNextColumn { get; set; }
        public bool AutoFocusNewRow { get; set; }
        public bool AutoMoveRowFocus { get; set; } = true;
        public bool UseTabKey { get; set; } = true;
    }
}

namespace DevExpress.XtraGrid.Views.Grid
{
    using DevExpress.XtraGrid.Views.Base;

    public partial class GridOptionsView : ColumnViewOptionsView
    {
        bool showIndicator = true, showColumnHeaders = true, rowAutoHeight, columnAutoWidth = true;
        public bool ShowIndicator { get => showIndicator; set { showIndicator = value; OnChanged(); } }
        public bool ShowColumnHeaders { get => showColumnHeaders; set { showColumnHeaders = value; OnChanged(); } }
        public bool RowAutoHeight { get => rowAutoHeight; set { rowAutoHeight = value; OnChanged(); } }
        public bool ColumnAutoWidth { get => columnAutoWidth; set { columnAutoWidth = value; OnChanged(); } }
        public bool ShowGroupPanel { get; set; } = true;
        public bool ShowGroupPanelColumnsAsSingleRow { get; set; }
        public bool ShowHorizontalLines { get => showHorz != DefaultBoolean.False; set => showHorz = value ? DefaultBoolean.True : DefaultBoolean.False; }
        DefaultBoolean showHorz = DefaultBoolean.Default;
        public DefaultBoolean ShowVerticalLines { get; set; } = DefaultBoolean.Default;
        public bool ShowAutoFilterRow { get; set; }
        public bool ShowFooter { get; set; }
        public bool ShowGroupExpandCollapseButtons { get; set; } = true;
        public bool ShowDetailButtons { get; set; } = true;
        public bool ShowPreview { get; set; }
        public bool ShowPreviewRowLines { get; set; } = true;
        public bool ShowChildrenInGroupPanel { get; set; }
        public bool ColumnHeaderAutoHeight { get => colHeaderAutoHeight != DefaultBoolean.False; set => colHeaderAutoHeight = value ? DefaultBoolean.True : DefaultBoolean.False; }
        DefaultBoolean colHeaderAutoHeight = DefaultBoolean.Default;
        public bool AllowCellMerge { get; set; }
        public bool EnableAppearanceEvenRow { get; set; }
        public bool EnableAppearanceOddRow { get; set; }
        public bool AllowHtmlDrawHeaders { get; set; }
        public bool AllowHtmlDrawGroups { get; set; } = true;
        public NewItemRowPosition NewItemRowPosition { get; set; }
        public bool ShowGroupedColumns { get; set; }
        public bool ShowErrorPanel { get; set; }
        public GridGroupPanelMode GroupPanelMode { get; set; }
        public int GroupFooterShowMode { get; set; }
        public bool BestFitMaxRowCount { get; set; }
    }
    public partial class GridOptionsSelection : ColumnViewOptionsSelection
    {
        public bool ResetSelectionClickOutsideCheckboxSelector { get; set; }
    }
    public partial class GridOptionsBehavior : ColumnViewOptionsBehavior
    {
        public bool AutoExpandAllGroups { get; set; }
        public bool AllowFixedGroups { get; set; }
        public bool AllowPixelScrolling { get; set; }
        public bool CopyToClipboardWithColumnHeaders { get; set; } = true;
        public bool AllowPartialGroups { get; set; }
    }
    public partial class GridOptionsCustomization
    {
        public bool AllowColumnMoving { get; set; } = true;
        public bool AllowColumnResizing { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool AllowSort { get; set; } = true;
        public bool AllowGroup { get; set; } = true;
        public bool AllowQuickHideColumns { get; set; } = true;
        public bool AllowRowSizing { get; set; }
        public bool AllowBandMoving { get; set; } = true;
        public bool AllowBandResizing { get; set; } = true;
        public bool AllowChangeColumnParent { get; set; }
        public bool AllowChangeBandParent { get; set; }
        public bool ShowBandsInCustomizationForm { get; set; } = true;
        public DefaultBoolean AllowMergedGrouping { get; set; } = DefaultBoolean.Default;
        public DefaultBoolean AllowSortAnimation { get; set; } = DefaultBoolean.Default;
    }
    public partial class GridOptionsFilter : ColumnViewOptionsFilter
    {
        public bool AllowMultiSelectInCheckedFilterPopup { get; set; } = true;
        public DefaultBoolean ColumnFilterPopupMode { get; set; }
    }
    public partial class GridOptionsPrint : ViewPrintOptionsBase
    {
        public bool PrintSelectedRowsOnly { get; set; }
        public bool PrintFilterInfo { get; set; }
        public bool PrintPreview { get; set; }
        public bool PrintBandHeader { get; set; } = true;
    }
    public partial class GridOptionsMenu : ColumnViewOptionsMenu { }
    public partial class GridOptionsDetail
    {
        public bool EnableMasterViewMode { get; set; } = true;
        public bool ShowDetailTabs { get; set; } = true;
        public bool AllowExpandEmptyDetails { get; set; }
        public bool SmartDetailExpand { get; set; } = true;
        public bool AllowOnlyOneMasterRowExpanded { get; set; }
    }

    /// <summary>Appearance of the parts of a grid view.</summary>
    public partial class GridViewAppearances
    {
        AppearanceObject a(string n) => new AppearanceObject(n);
        public AppearanceObject Row { get; } = new AppearanceObject("Row");
        public AppearanceObject EvenRow { get; } = new AppearanceObject("EvenRow");
        public AppearanceObject OddRow { get; } = new AppearanceObject("OddRow");
        public AppearanceObject FocusedRow { get; } = new AppearanceObject("FocusedRow");
        public AppearanceObject FocusedCell { get; } = new AppearanceObject("FocusedCell");
        public AppearanceObject SelectedRow { get; } = new AppearanceObject("SelectedRow");
        public AppearanceObject HideSelectionRow { get; } = new AppearanceObject("HideSelectionRow");
        public AppearanceObject HeaderPanel { get; } = new AppearanceObject("HeaderPanel");
        public AppearanceObject ViewCaption { get; } = new AppearanceObject("ViewCaption");
        public AppearanceObject GroupRow { get; } = new AppearanceObject("GroupRow");
        public AppearanceObject GroupPanel { get; } = new AppearanceObject("GroupPanel");
        public AppearanceObject GroupFooter { get; } = new AppearanceObject("GroupFooter");
        public AppearanceObject FooterPanel { get; } = new AppearanceObject("FooterPanel");
        public AppearanceObject Empty { get; } = new AppearanceObject("Empty");
        public AppearanceObject Preview { get; } = new AppearanceObject("Preview");
        public AppearanceObject HorzLine { get; } = new AppearanceObject("HorzLine");
        public AppearanceObject VertLine { get; } = new AppearanceObject("VertLine");
        public AppearanceObject BandPanel { get; } = new AppearanceObject("BandPanel");
        public AppearanceObject HeaderPanelBackground { get; } = new AppearanceObject("HeaderPanelBackground");
        public AppearanceObject TopNewRow { get; } = new AppearanceObject("TopNewRow");
        public AppearanceObject FilterPanel { get; } = new AppearanceObject("FilterPanel");
        public AppearanceObject FixedLine { get; } = new AppearanceObject("FixedLine");
        public AppearanceObject DetailTip { get; } = new AppearanceObject("DetailTip");
        public AppearanceObject CustomizationFormHint { get; } = new AppearanceObject("CustomizationFormHint");
        public AppearanceObject SelectionFrame { get; } = new AppearanceObject("SelectionFrame");
        public AppearanceObject RowSeparator { get; } = new AppearanceObject("RowSeparator");
        public AppearanceObject ColumnFilterButton { get; } = new AppearanceObject("ColumnFilterButton");
        public AppearanceObject ColumnFilterButtonActive { get; } = new AppearanceObject("ColumnFilterButtonActive");
        public AppearanceObject GroupButton { get; } = new AppearanceObject("GroupButton");
        public AppearanceObject FocusedCellSelected { get; } = new AppearanceObject("FocusedCellSelected");
        public AppearanceObject BandPanelBackground { get; } = new AppearanceObject("BandPanelBackground");
    }
    public partial class GridViewPrintAppearances : GridViewAppearances
    {
        public AppearanceObject Lines { get; } = new AppearanceObject("Lines");
    }
}

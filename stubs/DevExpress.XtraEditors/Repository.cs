// Stand-in for the DevExpress.XtraEditors assembly (namespace DevExpress.XtraEditors.Repository): the settings and
// events of an editor, shared by a standalone editor and by the in-place editors of grids and tree lists. Not served
// here; written from this program's callers. Events fire with the editor that raised them as sender.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Mask;

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>How a grid cell shows the value of a repository item.</summary>
    internal enum CellPaintKind { Text, Check, Image, Color, Progress, Memo }

    public partial class RepositoryItem : Component, ISupportInitialize
    {
        int lockCount;
        bool readOnly;
        public RepositoryItem()
        {
            Appearance.Changed += (s, e) => OnPropertiesChanged();
        }
        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject AppearanceFocused { get; } = new AppearanceObject();
        public AppearanceObject AppearanceReadOnly { get; } = new AppearanceObject();
        public AppearanceObject AppearanceDisabled { get; } = new AppearanceObject();
        public bool ReadOnly { get => readOnly; set { readOnly = value; OnPropertiesChanged(); } }
        public bool AutoHeight { get; set; } = true;
        public BorderStyles BorderStyle { get; set; }
        public bool AllowFocused { get; set; } = true;
        public string NullText { get; set; } = "";
        public DefaultBoolean AllowNullInput { get; set; } = DefaultBoolean.Default;
        public EditValueChangedFiringMode EditValueChangedFiringMode { get; set; }
        public int EditValueChangedDelay { get; set; }
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public FormatInfo EditFormat { get; } = new FormatInfo();
        public bool AllowMouseWheel { get; set; } = true;
        public DefaultBoolean AllowHtmlDraw { get; set; } = DefaultBoolean.Default;
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();
        public virtual string EditorTypeName => "BaseEdit";
        public bool IsLoading => lockCount > 0;

        /// <summary>The editor that uses these settings now (the standalone editor, or the in-place editor of a grid).</summary>
        public BaseEdit OwnerEdit { get; internal set; }

        internal event EventHandler PropertiesChanged;
        protected internal void OnPropertiesChanged() { if (lockCount == 0) PropertiesChanged?.Invoke(this, EventArgs.Empty); }

        public void BeginInit() => lockCount++;
        /// <summary>True while EndInit hands the settings made during initialisation to the editor: no change events then.</summary>
        internal bool Initialising { get; private set; }
        public void EndInit() { if (lockCount > 0 && --lockCount == 0) { Initialising = true; try { OnPropertiesChanged(); } finally { Initialising = false; } } }
        public void BeginUpdate() => lockCount++;
        public void EndUpdate() => EndInit();
        public void CancelUpdate() => lockCount--;

        /// <summary>A new editor of this kind that uses this item's settings and events (an in-place editor).</summary>
        public virtual BaseEdit CreateEditor()
        {
            var e = CreateEditorCore();
            e.AttachProperties(this);
            return e;
        }
        internal virtual BaseEdit CreateEditorCore() => new TextEdit();
        internal virtual CellPaintKind PaintKind => CellPaintKind.Text;

        public virtual void Assign(RepositoryItem item)
        {
            if (item == null) return;
            readOnly = item.readOnly; AutoHeight = item.AutoHeight; NullText = item.NullText; Tag = item.Tag;
            Appearance.Assign(item.Appearance);
            DisplayFormat.FormatString = item.DisplayFormat.FormatString; DisplayFormat.FormatType = item.DisplayFormat.FormatType;
        }
        public virtual RepositoryItem Clone() { var r = (RepositoryItem)Activator.CreateInstance(GetType()); r.Assign(this); return r; }

        /// <summary>The text that an editor with these settings shows for a value.</summary>
        public virtual string GetDisplayText(object editValue) => GetDisplayText(DisplayFormat, editValue);
        public virtual string GetDisplayText(FormatInfo format, object editValue)
        {
            string text = editValue == null || editValue is DBNull ? NullText : (format ?? DisplayFormat).GetDisplayText(editValue);
            if (customDisplayText != null)
            {
                var e = new CustomDisplayTextEventArgs(editValue, text);
                customDisplayText(OwnerEdit ?? (object)this, e);
                text = e.DisplayText;
            }
            return text;
        }

        // events: raised by the editors with the editor as sender
        EventHandler editValueChanged, click, doubleClick, enter, leave, mouseEnter, mouseLeave, mouseHover;
        public event EventHandler MouseEnter { add => mouseEnter += value; remove => mouseEnter -= value; }
        public event EventHandler MouseLeave { add => mouseLeave += value; remove => mouseLeave -= value; }
        public event EventHandler MouseHover { add => mouseHover += value; remove => mouseHover -= value; }
        internal void RaiseMouseEnter(object s) => mouseEnter?.Invoke(s, EventArgs.Empty);
        internal void RaiseMouseLeave(object s) => mouseLeave?.Invoke(s, EventArgs.Empty);
        internal void RaiseMouseHover(object s) => mouseHover?.Invoke(s, EventArgs.Empty);
        ChangingEventHandler editValueChanging;
        KeyEventHandler keyDown, keyUp; KeyPressEventHandler keyPress;
        MouseEventHandler mouseDown, mouseUp, mouseMove;
        CancelEventHandler validating;
        ConvertEditValueEventHandler parseEditValue, formatEditValue;
        CustomDisplayTextEventHandler customDisplayText;
        public event EventHandler EditValueChanged { add => editValueChanged += value; remove => editValueChanged -= value; }
        public event ChangingEventHandler EditValueChanging { add => editValueChanging += value; remove => editValueChanging -= value; }
        public event EventHandler Click { add => click += value; remove => click -= value; }
        public event EventHandler DoubleClick { add => doubleClick += value; remove => doubleClick -= value; }
        public event EventHandler Enter { add => enter += value; remove => enter -= value; }
        public event EventHandler Leave { add => leave += value; remove => leave -= value; }
        public event KeyEventHandler KeyDown { add => keyDown += value; remove => keyDown -= value; }
        public event KeyEventHandler KeyUp { add => keyUp += value; remove => keyUp -= value; }
        public event KeyPressEventHandler KeyPress { add => keyPress += value; remove => keyPress -= value; }
        public event MouseEventHandler MouseDown { add => mouseDown += value; remove => mouseDown -= value; }
        public event MouseEventHandler MouseUp { add => mouseUp += value; remove => mouseUp -= value; }
        public event MouseEventHandler MouseMove { add => mouseMove += value; remove => mouseMove -= value; }
        public event CancelEventHandler Validating { add => validating += value; remove => validating -= value; }
        public event ConvertEditValueEventHandler ParseEditValue { add => parseEditValue += value; remove => parseEditValue -= value; }
        public event ConvertEditValueEventHandler FormatEditValue { add => formatEditValue += value; remove => formatEditValue -= value; }
        public event CustomDisplayTextEventHandler CustomDisplayText { add => customDisplayText += value; remove => customDisplayText -= value; }

        internal void RaiseEditValueChanged(object s) => editValueChanged?.Invoke(s, EventArgs.Empty);
        internal void RaiseEditValueChanging(object s, ChangingEventArgs e) => editValueChanging?.Invoke(s, e);
        internal void RaiseClick(object s) => click?.Invoke(s, EventArgs.Empty);
        internal void RaiseDoubleClick(object s) => doubleClick?.Invoke(s, EventArgs.Empty);
        internal void RaiseEnter(object s) => enter?.Invoke(s, EventArgs.Empty);
        internal void RaiseLeave(object s) => leave?.Invoke(s, EventArgs.Empty);
        internal void RaiseKeyDown(object s, KeyEventArgs e) => keyDown?.Invoke(s, e);
        internal void RaiseKeyUp(object s, KeyEventArgs e) => keyUp?.Invoke(s, e);
        internal void RaiseKeyPress(object s, KeyPressEventArgs e) => keyPress?.Invoke(s, e);
        internal void RaiseMouseDown(object s, MouseEventArgs e) => mouseDown?.Invoke(s, e);
        internal void RaiseMouseUp(object s, MouseEventArgs e) => mouseUp?.Invoke(s, e);
        internal void RaiseMouseMove(object s, MouseEventArgs e) => mouseMove?.Invoke(s, e);
        internal void RaiseValidating(object s, CancelEventArgs e) => validating?.Invoke(s, e);
        internal object RaiseParseEditValue(object s, object value)
        {
            if (parseEditValue == null) return value;
            var e = new ConvertEditValueEventArgs(value); parseEditValue(s, e); return e.Value;
        }
        internal object RaiseFormatEditValue(object s, object value)
        {
            if (formatEditValue == null) return value;
            var e = new ConvertEditValueEventArgs(value); formatEditValue(s, e); return e.Value;
        }
    }

    public partial class RepositoryItemCollection : CollectionBase
    {
        public RepositoryItem this[int index] => (RepositoryItem)List[index];
        public RepositoryItem this[string name] { get { foreach (RepositoryItem r in List) if (r.Name == name) return r; return null; } }
        public int Add(RepositoryItem item) => List.Contains(item) ? List.IndexOf(item) : List.Add(item);
        public RepositoryItem Add(string editorTypeName) { var r = new RepositoryItemTextEdit(); Add(r); return r; }
        public void AddRange(RepositoryItem[] items) { foreach (var i in items) Add(i); }
        public void Remove(RepositoryItem item) => List.Remove(item);
        public bool Contains(RepositoryItem item) => List.Contains(item);
        public int IndexOf(RepositoryItem item) => List.IndexOf(item);
    }

    public partial class PersistentRepository : Component
    {
        public PersistentRepository() { }
        public PersistentRepository(IContainer container) { container?.Add(this); }
        public RepositoryItemCollection Items { get; } = new RepositoryItemCollection();
    }

    public partial class RepositoryItemTextEdit : RepositoryItem
    {
        int maxLength; CharacterCasing casing; char passwordChar;
        public RepositoryItemTextEdit() { Mask.Changed += (s, e) => OnPropertiesChanged(); }
        public override string EditorTypeName => "TextEdit";
        internal override BaseEdit CreateEditorCore() => new TextEdit();
        public MaskProperties Mask { get; } = new MaskProperties();
        public int MaxLength { get => maxLength; set { maxLength = value; OnPropertiesChanged(); } }
        public CharacterCasing CharacterCasing { get => casing; set { casing = value; OnPropertiesChanged(); } }
        public char PasswordChar { get => passwordChar; set { passwordChar = value; OnPropertiesChanged(); } }
        public bool UseSystemPasswordChar { get; set; }
        public string NullValuePrompt { get; set; } = "";
        public bool NullValuePromptShowForEmptyValue { get; set; }
        public bool ShowNullValuePromptWhenFocused { get; set; }
        public bool HideSelection { get; set; } = true;
        public bool ValidateOnEnterKey { get; set; }
        public DevExpress.XtraEditors.Mask.AutoCompleteType AutoCompleteMode { get; set; }
        public ContextMenuStrip ContextMenuStrip { get; set; }
        BeforeShowMenuEventHandler beforeShowMenu;
        public event BeforeShowMenuEventHandler BeforeShowMenu { add => beforeShowMenu += value; remove => beforeShowMenu -= value; }
        internal void RaiseBeforeShowMenu(object s, BeforeShowMenuEventArgs e) => beforeShowMenu?.Invoke(s, e);
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            string t = base.GetDisplayText(format, editValue);
            return Mask.FormatDisplay(t);
        }
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemTextEdit t) { Mask.MaskType = t.Mask.MaskType; Mask.EditMask = t.Mask.EditMask; maxLength = t.maxLength; NullValuePrompt = t.NullValuePrompt; }
        }
    }

    public partial class RepositoryItemMemoEdit : RepositoryItemTextEdit
    {
        public override string EditorTypeName => "MemoEdit";
        internal override BaseEdit CreateEditorCore() => new MemoEdit();
        internal override CellPaintKind PaintKind => CellPaintKind.Memo;
        public bool WordWrap { get; set; } = true;
        public ScrollBars ScrollBars { get; set; } = ScrollBars.Vertical;
        public bool AcceptsReturn { get; set; } = true;
        public bool AcceptsTab { get; set; }
        public int LinesCount { get; set; }
    }

    public partial class RepositoryItemButtonEdit : RepositoryItemTextEdit
    {
        TextEditStyles style;
        public RepositoryItemButtonEdit()
        {
            Buttons.CollectionChanged += (s, e) => OnPropertiesChanged();
            AddDefaultButtons();
        }
        internal virtual void AddDefaultButtons() => Buttons.Add(new EditorButton(ButtonPredefines.Ellipsis));
        public override string EditorTypeName => "ButtonEdit";
        internal override BaseEdit CreateEditorCore() => new ButtonEdit();
        public EditorButtonCollection Buttons { get; } = new EditorButtonCollection();
        public TextEditStyles TextEditStyle { get => style; set { style = value; OnPropertiesChanged(); } }
        public BorderStyles ButtonsStyle { get; set; }
        public bool ShowButtons { get; set; } = true;
        ButtonPressedEventHandler buttonClick, buttonPressed;
        public event ButtonPressedEventHandler ButtonClick { add => buttonClick += value; remove => buttonClick -= value; }
        public event ButtonPressedEventHandler ButtonPressed { add => buttonPressed += value; remove => buttonPressed -= value; }
        internal void RaiseButtonPressed(object s, ButtonPressedEventArgs e) => buttonPressed?.Invoke(s, e);
        internal void RaiseButtonClick(object s, ButtonPressedEventArgs e) => buttonClick?.Invoke(s, e);
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemButtonEdit b) { style = b.style; Buttons.Clear(); foreach (EditorButton x in b.Buttons) Buttons.Add(new EditorButton(x.Kind, x.Caption) { Tag = x.Tag, Enabled = x.Enabled, Visible = x.Visible }); }
        }
    }

    public partial class RepositoryItemPopupBase : RepositoryItemButtonEdit
    {
        internal override void AddDefaultButtons() => Buttons.Add(new EditorButton(ButtonPredefines.Combo));
        public int DropDownRows { get; set; } = 7;
        public bool ImmediatePopup { get; set; }
        public ShowDropDown ShowDropDown { get; set; }
        public bool ShowPopupShadow { get; set; } = true;
        public ResizeMode PopupResizeMode { get; set; }
        public Size PopupFormSize { get; set; }
        public Size PopupFormMinSize { get; set; }
        public bool CloseOnOuterMouseClick { get; set; } = true;
        public bool ShowDropDownButton { get => Buttons.Count == 0 || Buttons[0].Visible; set { if (Buttons.Count > 0) Buttons[0].Visible = value; } }
        CancelEventHandler queryPopUp, queryCloseUp; EventHandler popup; ClosedEventHandler closed; CloseUpEventHandler closeUp;
        public event CancelEventHandler QueryPopUp { add => queryPopUp += value; remove => queryPopUp -= value; }
        public event CancelEventHandler QueryCloseUp { add => queryCloseUp += value; remove => queryCloseUp -= value; }
        public event EventHandler Popup { add => popup += value; remove => popup -= value; }
        public event ClosedEventHandler Closed { add => closed += value; remove => closed -= value; }
        public event CloseUpEventHandler CloseUp { add => closeUp += value; remove => closeUp -= value; }
        internal bool RaiseQueryPopUp(object s) { var e = new CancelEventArgs(); queryPopUp?.Invoke(s, e); return !e.Cancel; }
        internal void RaisePopup(object s) => popup?.Invoke(s, EventArgs.Empty);
        internal void RaiseClosed(object s, PopupCloseMode mode) => closed?.Invoke(s, new ClosedEventArgs(mode));
        internal object RaiseCloseUp(object s, object value, bool accept)
        {
            if (closeUp == null) return value;
            var e = new CloseUpEventArgs(value, accept); closeUp(s, e); return e.AcceptValue ? e.Value : null;
        }
    }

    public partial class RepositoryItemComboBox : RepositoryItemPopupBase
    {
        public RepositoryItemComboBox() { Items.CollectionChanged += (s, e) => OnPropertiesChanged(); }
        public override string EditorTypeName => "ComboBoxEdit";
        internal override BaseEdit CreateEditorCore() => new ComboBoxEdit();
        public ComboBoxItemCollection Items { get; } = new ComboBoxItemCollection();
        public bool AutoComplete { get; set; } = true;
        public bool CaseSensitiveSearch { get; set; }
        public bool UseCtrlScroll { get; set; }
        public bool HighlightedItemStyle { get; set; }
        public bool Sorted { get; set; }
        public bool CycleOnDblClick { get; set; } = true;
        EventHandler selectedIndexChanged, selectedValueChanged; CustomItemDisplayTextEventHandler customItemDisplayText;
        public event EventHandler SelectedIndexChanged { add => selectedIndexChanged += value; remove => selectedIndexChanged -= value; }
        public event EventHandler SelectedValueChanged { add => selectedValueChanged += value; remove => selectedValueChanged -= value; }
        public event CustomItemDisplayTextEventHandler CustomItemDisplayText { add => customItemDisplayText += value; remove => customItemDisplayText -= value; }
        internal void RaiseSelectedIndexChanged(object s) => selectedIndexChanged?.Invoke(s, EventArgs.Empty);
        internal void RaiseSelectedValueChanged(object s) => selectedValueChanged?.Invoke(s, EventArgs.Empty);
        /// <summary>The text of an item in the list (CustomItemDisplayText may change it).</summary>
        public string GetItemDisplayText(object item)
        {
            string text = Convert.ToString(item);
            if (customItemDisplayText == null) return text;
            var e = new CustomItemDisplayTextEventArgs(item, text);
            customItemDisplayText(OwnerEdit ?? (object)this, e);
            return e.DisplayText;
        }
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            if (editValue != null && !(editValue is DBNull) && customItemDisplayText != null && Items.IndexOf(editValue) >= 0) return GetItemDisplayText(editValue);
            return base.GetDisplayText(format, editValue);
        }
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemComboBox c) Items.Assign(c.Items);
        }
    }

    public partial class RepositoryItemImageComboBox : RepositoryItemComboBox
    {
        public object SmallImages { get; set; }
        public object LargeImages { get; set; }
        public new ImageComboBoxItemCollection Items { get; } = new ImageComboBoxItemCollection();
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            foreach (ImageComboBoxItem i in Items) if (Equals(i.Value, editValue)) return i.Description;
            return base.GetDisplayText(format, editValue);
        }
    }
    public partial class ImageComboBoxItemCollection : CollectionBase
    {
        public ImageComboBoxItem this[int index] => (ImageComboBoxItem)List[index];
        public int Add(ImageComboBoxItem item) => List.Add(item);
        public void AddRange(ImageComboBoxItem[] items) { foreach (var i in items) List.Add(i); }
    }

    public partial class RepositoryItemCheckedComboBoxEdit : RepositoryItemPopupBase
    {
        public RepositoryItemCheckedComboBoxEdit() { Items.CollectionChanged += (s, e) => OnPropertiesChanged(); }
        public override string EditorTypeName => "CheckedComboBoxEdit";
        internal override BaseEdit CreateEditorCore() => new CheckedComboBoxEdit();
        public CheckedListBoxItemCollection Items { get; } = new CheckedListBoxItemCollection();
        public char SeparatorChar { get; set; } = ',';
        public bool SelectAllItemVisible { get; set; } = true;
        public string SelectAllItemCaption { get; set; } = "(Select All)";
        public bool AllowMultiSelect { get; set; }
        public object DataSource { get; set; }
        public string DisplayMember { get; set; } = "";
        public string ValueMember { get; set; } = "";
        public bool ShowAllItemCaption { get; set; }

        /// <summary>The values of the checked items, joined by the separator ("a, b").</summary>
        public object GetCheckedItems()
        {
            var parts = new System.Collections.Generic.List<string>();
            foreach (CheckedListBoxItem i in Items) if (i.CheckState == CheckState.Checked) parts.Add(Convert.ToString(i.Value));
            return string.Join(SeparatorChar + " ", parts);
        }
        /// <summary>Checks the items whose values the edit value lists.</summary>
        internal void SetCheckedFromValue(object editValue)
        {
            var values = new System.Collections.Generic.HashSet<string>();
            foreach (var p in Convert.ToString(editValue).Split(SeparatorChar)) if (p.Trim().Length > 0) values.Add(p.Trim());
            Items.BeginUpdate();
            foreach (CheckedListBoxItem i in Items) i.CheckState = values.Contains(Convert.ToString(i.Value).Trim()) ? CheckState.Checked : CheckState.Unchecked;
            Items.EndUpdate();
        }
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            var texts = new System.Collections.Generic.List<string>();
            var values = new System.Collections.Generic.HashSet<string>();
            foreach (var p in Convert.ToString(editValue).Split(SeparatorChar)) if (p.Trim().Length > 0) values.Add(p.Trim());
            foreach (CheckedListBoxItem i in Items) if (values.Contains(Convert.ToString(i.Value).Trim())) texts.Add(i.ToString());
            string text = texts.Count > 0 ? string.Join(SeparatorChar + " ", texts) : Convert.ToString(editValue);
            return base.GetDisplayText(format, text);
        }
    }

    public partial class RepositoryItemCheckEdit : RepositoryItem
    {
        string caption = "";
        public override string EditorTypeName => "CheckEdit";
        internal override BaseEdit CreateEditorCore() => new CheckEdit();
        internal override CellPaintKind PaintKind => CellPaintKind.Check;
        public string Caption { get => caption; set { caption = value ?? ""; OnPropertiesChanged(); } }
        public CheckStyles CheckStyle { get; set; }
        public StyleIndeterminate NullStyle { get; set; } = StyleIndeterminate.Grayed;
        public bool AllowGrayed { get; set; }
        public object ValueChecked { get; set; } = true;
        public object ValueUnchecked { get; set; } = false;
        public object ValueGrayed { get; set; }
        public string DisplayValueChecked { get; set; }
        public string DisplayValueUnchecked { get; set; }
        public string DisplayValueGrayed { get; set; }
        public int RadioGroupIndex { get; set; } = -1;
        public HorzAlignment GlyphAlignment { get; set; }
        public bool FullFocusRect { get; set; }
        public object ImageOptions { get; } = new ImageOptions();
        EventHandler checkedChanged, checkStateChanged;
        public event EventHandler CheckedChanged { add => checkedChanged += value; remove => checkedChanged -= value; }
        public event EventHandler CheckStateChanged { add => checkStateChanged += value; remove => checkStateChanged -= value; }
        internal void RaiseCheckedChanged(object s) { checkedChanged?.Invoke(s, EventArgs.Empty); checkStateChanged?.Invoke(s, EventArgs.Empty); }

        /// <summary>The check state that an edit value stands for.</summary>
        public CheckState GetCheckState(object value)
        {
            if (value == null || value is DBNull) return NullStyle == StyleIndeterminate.Checked ? CheckState.Checked : NullStyle == StyleIndeterminate.Unchecked ? CheckState.Unchecked : CheckState.Indeterminate;
            if (ValuesEqual(value, ValueChecked)) return CheckState.Checked;
            if (ValuesEqual(value, ValueUnchecked)) return CheckState.Unchecked;
            if (ValueGrayed != null && ValuesEqual(value, ValueGrayed)) return CheckState.Indeterminate;
            if (value is string s && bool.TryParse(s, out var b)) return b ? CheckState.Checked : CheckState.Unchecked;
            try { return Convert.ToBoolean(value) ? CheckState.Checked : CheckState.Unchecked; } catch { return CheckState.Indeterminate; }
        }
        /// <summary>The edit value of a check state, of the type of the value it replaces where it can.</summary>
        public object GetValue(CheckState state, object oldValue)
        {
            object v = state == CheckState.Checked ? ValueChecked : state == CheckState.Unchecked ? ValueUnchecked : ValueGrayed;
            if (v is bool bv && oldValue != null && !(oldValue is DBNull) && !(oldValue is bool))
            {
                try { return oldValue is string ? (object)(bv ? "True" : "False") : Convert.ChangeType(bv ? 1 : 0, oldValue.GetType()); } catch { }
            }
            return v;
        }
        static bool ValuesEqual(object a, object b)
        {
            if (Equals(a, b)) return true;
            if (a == null || b == null) return false;
            try { return Equals(Convert.ChangeType(a, b.GetType()), b); } catch { return false; }
        }
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            var s = GetCheckState(editValue);
            string t = s == CheckState.Checked ? DisplayValueChecked : s == CheckState.Unchecked ? DisplayValueUnchecked : DisplayValueGrayed;
            return t ?? (s == CheckState.Checked ? "Checked" : s == CheckState.Unchecked ? "Unchecked" : "");
        }
        public DevExpress.XtraEditors.Drawing.BaseEditPainter CreatePainter() => new DevExpress.XtraEditors.Drawing.CheckEditPainter();
        public DevExpress.XtraEditors.ViewInfo.BaseEditViewInfo CreateViewInfo() => new DevExpress.XtraEditors.ViewInfo.CheckEditViewInfo(this);
    }

    public partial class RepositoryItemRadioGroup : RepositoryItem
    {
        public RepositoryItemRadioGroup() { Items.CollectionChanged += (s, e) => OnPropertiesChanged(); }
        public override string EditorTypeName => "RadioGroup";
        internal override BaseEdit CreateEditorCore() => new RadioGroup();
        public RadioGroupItemCollection Items { get; } = new RadioGroupItemCollection();
        public int Columns { get; set; }
        public bool EnableFocusRect { get; set; }
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            int i = Items.GetItemIndexByValue(editValue);
            return i >= 0 ? Items[i].Description : base.GetDisplayText(format, editValue);
        }
    }

    public partial class RepositoryItemPictureEdit : RepositoryItem
    {
        public override string EditorTypeName => "PictureEdit";
        internal override BaseEdit CreateEditorCore() => new PictureEdit();
        internal override CellPaintKind PaintKind => CellPaintKind.Image;
        PictureSizeMode sizeMode;
        public PictureSizeMode SizeMode { get => sizeMode; set { sizeMode = value; OnPropertiesChanged(); } }
        public PictureStoreMode PictureStoreMode { get; set; }
        public bool ShowMenu { get; set; } = true;
        public CameraMenuItemVisibility ShowCameraMenuItem { get; set; }
        public Size SvgImageSize { get; set; }
        public ImageOptions InitialImageOptions { get; } = new ImageOptions();
        public ImageOptions ErrorImageOptions { get; } = new ImageOptions();
        public ContentAlignment PictureAlignment { get; set; } = ContentAlignment.MiddleCenter;
        public bool ShowZoomSubMenu { get; set; }
        public int ZoomPercent { get; set; } = 100;
    }

    public partial class RepositoryItemImageEdit : RepositoryItemPopupBase
    {
        public override string EditorTypeName => "ImageEdit";
        internal override CellPaintKind PaintKind => CellPaintKind.Image;
        public PictureSizeMode SizeMode { get; set; }
        public bool ShowMenu { get; set; } = true;
    }

    public partial class RepositoryItemColorEdit : RepositoryItemPopupBase
    {
        public override string EditorTypeName => "ColorEdit";
        internal override BaseEdit CreateEditorCore() => new ColorEdit();
        internal override CellPaintKind PaintKind => CellPaintKind.Color;
        public bool ShowSystemColors { get; set; } = true;
        public bool ShowWebColors { get; set; } = true;
        public bool ShowCustomColors { get; set; } = true;
        public bool StoreColorAsInteger { get; set; }
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            var c = ColorEdit.ToColor(editValue);
            return c.IsEmpty ? "" : c.IsNamedColor ? c.Name : $"{c.R}, {c.G}, {c.B}";
        }
    }

    public partial class RepositoryItemColorPickEdit : RepositoryItemColorEdit
    {
        public override string EditorTypeName => "ColorPickEdit";
        internal override BaseEdit CreateEditorCore() => new ColorPickEdit();
        public Color AutomaticColor { get; set; } = Color.Black;
        public bool ShowMoreColorsButton { get; set; } = true;
        public bool ShowColorDialog { get; set; } = true;
    }

    public partial class RepositoryItemPopupContainerEdit : RepositoryItemPopupBase
    {
        public override string EditorTypeName => "PopupContainerEdit";
        internal override BaseEdit CreateEditorCore() => new PopupContainerEdit();
        public PopupContainerControl PopupControl { get; set; }
        public bool PopupSizeable { get; set; } = true;
        public bool ShowPopupCloseButton { get; set; } = true;
        QueryResultValueEventHandler queryResultValue; QueryDisplayTextEventHandler queryDisplayText;
        public event QueryResultValueEventHandler QueryResultValue { add => queryResultValue += value; remove => queryResultValue -= value; }
        public event QueryDisplayTextEventHandler QueryDisplayText { add => queryDisplayText += value; remove => queryDisplayText -= value; }
        internal object RaiseQueryResultValue(object s, object value)
        {
            if (queryResultValue == null) return value;
            var e = new QueryResultValueEventArgs { Value = value }; queryResultValue(s, e); return e.Value;
        }
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            string t = base.GetDisplayText(format, editValue);
            if (queryDisplayText == null) return t;
            var e = new QueryDisplayTextEventArgs(editValue, t); queryDisplayText(OwnerEdit ?? (object)this, e); return e.DisplayText;
        }
    }

    public partial class RepositoryItemSpinEdit : RepositoryItemButtonEdit
    {
        internal override void AddDefaultButtons() => Buttons.Add(new EditorButton(ButtonPredefines.SpinUp));
        public decimal MinValue { get; set; }
        public decimal MaxValue { get; set; }
        public decimal Increment { get; set; } = 1;
        public bool IsFloatValue { get; set; } = true;
    }

    public partial class RepositoryItemProgressBar : RepositoryItem
    {
        int min, max = 100;
        public override string EditorTypeName => "ProgressBarControl";
        internal override BaseEdit CreateEditorCore() => new ProgressBarControl();
        internal override CellPaintKind PaintKind => CellPaintKind.Progress;
        public int Minimum { get => min; set { min = value; OnPropertiesChanged(); } }
        public int Maximum { get => max; set { max = value; OnPropertiesChanged(); } }
        public int Step { get; set; } = 10;
        public bool ShowTitle { get; set; }
        public bool PercentView { get; set; } = true;
    }

    public partial class RepositoryItemHyperLinkEdit : RepositoryItemButtonEdit
    {
        internal override void AddDefaultButtons() { }
        public string Caption { get; set; } = "";
        public bool SingleClick { get; set; }
    }

    public partial class RepositoryItemHypertextLabel : RepositoryItem { }

    public partial class RepositoryItemBreadCrumbEdit : RepositoryItemPopupBase { }

    public partial class RepositoryItemRichTextEdit : RepositoryItemMemoEdit
    {
        public override string EditorTypeName => "RichTextEdit";
        internal override BaseEdit CreateEditorCore() => new RichTextEdit();
        internal override CellPaintKind PaintKind => CellPaintKind.Memo;
        public object DocumentFormat { get; set; }
        public DevExpress.XtraRichEdit.RichEditBehaviorOptions OptionsBehavior { get; } = new DevExpress.XtraRichEdit.RichEditBehaviorOptions();
        public bool ShowCaretInReadOnly { get; set; } = true;
    }

    public partial class RepositoryItemLookUpEditBase : RepositoryItemPopupBase
    {
        public object DataSource { get; set; }
        public string DisplayMember { get; set; } = "";
        public string ValueMember { get; set; } = "";
    }

    public partial class RepositoryItemSearchControl : RepositoryItemButtonEdit
    {
        internal override void AddDefaultButtons() { }
        public ComboBoxItemCollection Items { get; } = new ComboBoxItemCollection();
        public bool ShowClearButton { get; set; } = true;
        public bool ShowSearchButton { get; set; } = true;
        public bool ShowMRUButton { get; set; }
        public bool ShowDropDownButton { get; set; }
        public bool AllowRemoveMRUItems { get; set; }
        public int DropDownRows { get; set; } = 7;
        public DevExpress.Data.Filtering.FilterCondition FilterCondition { get; set; }
        public DevExpress.XtraEditors.Controls.ShowDropDown ShowDropDown { get; set; }
        public int FindDelay { get; set; } = 1000;
    }

    /// <summary>The search button of a search control.</summary>
    public partial class SearchButton : EditorButton { public SearchButton() : base(ButtonPredefines.Search) { } }
    /// <summary>The clear button of a search control.</summary>
    public partial class ClearButton : EditorButton { public ClearButton() : base(ButtonPredefines.Clear) { } }
    public partial class MRUButton : EditorButton { public MRUButton() : base(ButtonPredefines.DropDown) { } }
}

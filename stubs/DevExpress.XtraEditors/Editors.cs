// Stand-in for the DevExpress.XtraEditors assembly: the data editors (TextEdit, ButtonEdit, ComboBoxEdit, CheckEdit,
// CheckedComboBoxEdit, MemoEdit, PictureEdit, ColorEdit, PopupContainerEdit, RadioGroup, ProgressBarControl,
// SearchControl). Not served here; written from this program's callers. Each editor is a WinForms control wrapping the
// matching WinForms control (TextBox, ComboBox, CheckBox, PictureBox...), with an EditValue and the events the callers
// handle: a user's edit raises EditValueChanging/EditValueChanged (and the repository item's events) as it happens.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public partial class BaseControl : Control, ISupportInitialize
    {
        public BaseControl() { }
        public virtual string ToolTip { get; set; } = "";
        public virtual SuperToolTip SuperTip { get; set; }
        public ToolTipController ToolTipController { get; set; }
        public ToolTipIconType ToolTipIconType { get; set; }
        public string ToolTipTitle { get; set; } = "";
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();
        public virtual void BeginInit() { }
        public virtual void EndInit() { }
    }
    public enum ToolTipIconType { None, Application, Asterisk, Error, Exclamation, Hand, Information, Question, Warning, WindLogo }

    /// <summary>Base of the data editors: an EditValue shown by a WinForms control inside, and the settings and
    /// events of a repository item (its own, or a grid's when it edits a cell).</summary>
    public partial class BaseEdit : BaseControl
    {
        RepositoryItem props;
        object editValue;
        internal Control Inner;
        internal int Syncing;
        readonly ToolTip tip = new ToolTip();
        string toolTip = "";

        public BaseEdit()
        {
            SetStyle(ControlStyles.Selectable, true);
            AttachProperties(CreateRepositoryItem());
        }
        internal virtual RepositoryItem CreateRepositoryItem() => new RepositoryItem();
        internal void AttachProperties(RepositoryItem item)
        {
            if (props != null) props.PropertiesChanged -= PropsChanged;
            props = item;
            item.OwnerEdit = this;
            item.PropertiesChanged += PropsChanged;
            OnPropertiesChanged();
        }
        void PropsChanged(object s, EventArgs e) => OnPropertiesChanged();
        /// <summary>Settings changed: bring the inner control up to date.</summary>
        internal virtual void OnPropertiesChanged() { UpdateDisplay(); }

        public RepositoryItem Properties => props;
        public virtual string EditorTypeName => props.EditorTypeName;
        public bool IsModified { get; set; }
        public string ErrorText { get; set; } = "";
        public object MenuManager { get; set; }
        public bool IsEditorActive => Inner != null && Inner.Focused;
        public bool InplaceType { get; internal set; }
        public BorderStyles BorderStyle { get => props.BorderStyle; set => props.BorderStyle = value; }
        public bool ReadOnly { get => props.ReadOnly; set => props.ReadOnly = value; }

        public override string ToolTip { get => toolTip; set { toolTip = value ?? ""; tip.SetToolTip(this, toolTip); if (Inner != null) tip.SetToolTip(Inner, toolTip); } }

        /// <summary>The value of the editor. Setting it raises EditValueChanged.</summary>
        [Bindable(true)]
        public virtual object EditValue
        {
            get => editValue;
            set => SetEditValue(value, false);
        }
        /// <summary>Sets the value; a user's change first raises EditValueChanging, which may cancel or replace it.</summary>
        internal bool SetEditValue(object value, bool byUser, bool updateDisplay = true)
        {
            if (ValuesEqual(editValue, value)) { if (updateDisplay) UpdateDisplay(); return true; }
            if (byUser)
            {
                var ce = new ChangingEventArgs(editValue, value);
                OnEditValueChanging(ce);
                if (ce.Cancel) { UpdateDisplay(); return false; }
                value = ce.NewValue;
                if (!IsModified) oldEditValue = editValue;   // OldEditValue (Editors.BridgeModelChange.cs)
                IsModified = true;
            }
            editValue = value;
            if (updateDisplay) UpdateDisplay();
            OnEditValueChanged();
            return true;
        }
        static bool ValuesEqual(object a, object b) => ReferenceEquals(a, b) || (a != null && b != null && a.GetType() == b.GetType() && a.Equals(b));
        internal void SetEditValueSilently(object value) { editValue = value; UpdateDisplay(); }

        public event EventHandler EditValueChanged;
        public event ChangingEventHandler EditValueChanging;
        public event CustomDisplayTextEventHandler CustomDisplayText;
        public event ConvertEditValueEventHandler ParseEditValue;
        public event ConvertEditValueEventHandler FormatEditValue;
        public event InvalidValueExceptionEventHandler InvalidValue;
        protected virtual void OnEditValueChanging(ChangingEventArgs e)
        {
            EditValueChanging?.Invoke(this, e);
            if (!e.Cancel) props.RaiseEditValueChanging(this, e);
        }
        protected virtual void OnEditValueChanged()
        {
            EditValueChanged?.Invoke(this, EventArgs.Empty);
            props.RaiseEditValueChanged(this);
            OnTextChanged(EventArgs.Empty);
        }
        internal object ParseValue(object v) { if (ParseEditValue != null) { var e = new ConvertEditValueEventArgs(v); ParseEditValue(this, e); v = e.Value; } return props.RaiseParseEditValue(this, v); }

        /// <summary>The text shown for the current value.</summary>
        public virtual string DisplayText
        {
            get
            {
                string t = props.GetDisplayText(editValue);
                if (CustomDisplayText != null) { var e = new CustomDisplayTextEventArgs(editValue, t); CustomDisplayText(this, e); t = e.DisplayText; }
                return t;
            }
        }
        public override string Text
        {
            get => DisplayText;
            set => EditValue = value;
        }

        /// <summary>Shows the current value in the inner control.</summary>
        internal virtual void UpdateDisplay() { }

        internal void HookInner(Control c)
        {
            Inner = c;
            c.Click += (s, e) => { OnClick(e); props.RaiseClick(this); };
            c.DoubleClick += (s, e) => { OnDoubleClick(e); props.RaiseDoubleClick(this); };
            c.KeyDown += (s, e) => { OnKeyDown(e); if (!e.Handled) props.RaiseKeyDown(this, e); };
            c.KeyUp += (s, e) => { OnKeyUp(e); if (!e.Handled) props.RaiseKeyUp(this, e); };
            c.KeyPress += (s, e) => { OnKeyPress(e); if (!e.Handled) props.RaiseKeyPress(this, e); };
            c.MouseDown += (s, e) => { OnMouseDown(Translate(c, e)); props.RaiseMouseDown(this, e); };
            c.MouseUp += (s, e) => { OnMouseUp(Translate(c, e)); props.RaiseMouseUp(this, e); };
            c.MouseMove += (s, e) => { OnMouseMove(Translate(c, e)); props.RaiseMouseMove(this, e); };
            c.MouseEnter += (s, e) => { OnMouseEnter(e); props.RaiseMouseEnter(this); };
            c.MouseLeave += (s, e) => { OnMouseLeave(e); props.RaiseMouseLeave(this); };
            c.MouseHover += (s, e) => { OnMouseHover(e); props.RaiseMouseHover(this); };
            c.GotFocus += (s, e) => { OnGotFocus(e); props.RaiseEnter(this); };
            c.LostFocus += (s, e) => { OnLostFocus(e); props.RaiseLeave(this); };
            c.PreviewKeyDown += (s, e) => OnPreviewKeyDown(e);
            Controls.Add(c);
        }
        MouseEventArgs Translate(Control c, MouseEventArgs e)
        {
            var p = PointToClient(c.PointToScreen(e.Location));
            return new MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta);
        }
        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (Inner != null && !Inner.Focused && Inner.CanFocus) Inner.Focus();
        }
        public new bool Focus() => Inner != null && Inner.CanFocus ? Inner.Focus() : base.Focus();
        public override bool Focused => base.Focused || (Inner != null && Inner.ContainsFocus);
        protected override void OnValidating(CancelEventArgs e)
        {
            base.OnValidating(e);
            if (!e.Cancel) props.RaiseValidating(this, e);
        }
        public virtual void SelectAll() { }
        public virtual void Reset() => EditValue = null;
        public bool DoValidate() { var e = new CancelEventArgs(); OnValidating(e); if (!e.Cancel) OnValidated(EventArgs.Empty); return !e.Cancel; }
        public void SendKey(Message msg, KeyEventArgs e) { }
        public virtual void SendMouse(MouseEventArgs e) { }
        public void RefreshEditValue() => UpdateDisplay();
        internal void RaiseInvalidValue(InvalidValueExceptionEventArgs e) => InvalidValue?.Invoke(this, e);
        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); if (Inner != null) Inner.Enabled = Enabled; }
        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); if (Inner != null) Inner.Font = Font; }
        protected override void Dispose(bool disposing) { if (disposing) tip.Dispose(); base.Dispose(disposing); }
    }

    /// <summary>A one-line text editor on a TextBox.</summary>
    public partial class TextEdit : BaseEdit
    {
        internal TextBox Box;
        object lastValid;
        public TextEdit()
        {
            Box = CreateBox();
            Box.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            Box.Dock = DockStyle.Fill;
            Box.TextChanged += (s, e) => { if (Syncing == 0) OnBoxTextChanged(); };
            Box.KeyPress += BoxKeyPress;
            Box.ContextMenu = new ContextMenu();
            Box.MouseUp += (s, e) => { if (e.Button == MouseButtons.Right) ShowTextMenu(e.Location); };
            HookInner(Box);
            Size = new Size(100, 20);
            OnPropertiesChanged();
        }
        internal virtual TextBox CreateBox() => new TextBox();
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemTextEdit();
        // Content: lets Visual Basic callers write "Handles txtX.Properties.KeyPress"
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public new RepositoryItemTextEdit Properties => (RepositoryItemTextEdit)base.Properties;
        protected override Size DefaultSize => new Size(100, 20);

        internal virtual void OnBoxTextChanged()
        {
            object v = ParseValue(Box.Text);
            if (!SetEditValue(v, true, false)) return;
            OnTextChanged(EventArgs.Empty);
        }
        void BoxKeyPress(object sender, KeyPressEventArgs e)
        {
            var p = base.Properties as RepositoryItemTextEdit;
            if (p == null || e.Handled) return;
            if (p.Mask.IsNumeric && !p.Mask.AcceptsNumericChar(e.KeyChar, Box.Text, Box.SelectionStart)) e.Handled = true;
        }
        internal override void OnPropertiesChanged()
        {
            if (Box == null) return;
            var p = base.Properties as RepositoryItemTextEdit;
            Box.ReadOnly = base.Properties.ReadOnly;
            if (p != null)
            {
                Box.MaxLength = p.MaxLength > 0 ? p.MaxLength : 32767;
                Box.CharacterCasing = p.CharacterCasing;
                if (p.PasswordChar != '\0') Box.PasswordChar = p.PasswordChar;
                Box.UseSystemPasswordChar = p.UseSystemPasswordChar;
            }
            var a = base.Properties.Appearance;
            if (a.Options.UseFont && a.Font != null) Box.Font = a.Font;
            if (a.Options.UseForeColor) Box.ForeColor = a.ForeColor;
            if (a.Options.UseBackColor) Box.BackColor = a.BackColor;
            if (a.Options.UseTextOptions) Box.TextAlign = a.TextOptions.HAlignment == HorzAlignment.Center ? HorizontalAlignment.Center : a.TextOptions.HAlignment == HorzAlignment.Far ? HorizontalAlignment.Right : HorizontalAlignment.Left;
            base.OnPropertiesChanged();
        }
        internal override void UpdateDisplay()
        {
            if (Box == null) return;
            string t = EditValue == null || EditValue is DBNull ? "" : Convert.ToString(base.Properties.RaiseFormatEditValue(this, EditValue));
            if (Box.Text != t) { Syncing++; try { Box.Text = t; } finally { Syncing--; } }
        }
        /// <summary>A value that the mask does not take is put back to the last one it took when the editor is left.</summary>
        protected override void OnValidating(CancelEventArgs e)
        {
            var p = base.Properties as RepositoryItemTextEdit;
            if (p != null && !p.Mask.IsMatch(Box.Text))
            {
                var iv = new InvalidValueExceptionEventArgs("Invalid value", Box.Text) { ExceptionMode = ExceptionMode.NoAction };
                RaiseInvalidValue(iv);
                SetEditValue(lastValid, true);
            }
            base.OnValidating(e);
            if (!e.Cancel) lastValid = EditValue;
        }
        protected override void OnEnter(EventArgs e) { lastValid = EditValue; base.OnEnter(e); }

        public override string Text { get => Box.Text; set => EditValue = value; }
        public string SelectedText { get => Box.SelectedText; set => Box.SelectedText = value; }
        public int SelectionStart { get => Box.SelectionStart; set => Box.SelectionStart = value; }
        public int SelectionLength { get => Box.SelectionLength; set => Box.SelectionLength = value; }
        public override void SelectAll() => Box.SelectAll();
        public void Select(int start, int length) => Box.Select(start, length);
        public void DeselectAll() => Box.DeselectAll();
        public void Copy() => Box.Copy();
        public void Paste() => Box.Paste();
        public void Cut() => Box.Cut();
        public void Undo() => Box.Undo();
        public void ScrollToCaret() => Box.ScrollToCaret();
        public int MaskBoxSelectionStart => Box.SelectionStart;
        public event BeforeShowMenuEventHandler BeforeShowMenu;
        /// <summary>The editor's context menu (cut, copy, paste, select all), or Properties.ContextMenuStrip; handlers of
        /// BeforeShowMenu may change it first.</summary>
        void ShowTextMenu(Point p)
        {
            var props = base.Properties as RepositoryItemTextEdit;
            if (props?.ContextMenuStrip != null) { props.ContextMenuStrip.Show(Box, p); return; }
            var menu = new DevExpress.Utils.Menu.DXPopupMenu();
            menu.Items.Add(new DevExpress.Utils.Menu.DXMenuItem("Cut", (s, e) => Cut()) { Enabled = !Box.ReadOnly && Box.SelectionLength > 0 });
            menu.Items.Add(new DevExpress.Utils.Menu.DXMenuItem("Copy", (s, e) => Copy()) { Enabled = Box.SelectionLength > 0 });
            menu.Items.Add(new DevExpress.Utils.Menu.DXMenuItem("Paste", (s, e) => Paste()) { Enabled = !Box.ReadOnly });
            menu.Items.Add(new DevExpress.Utils.Menu.DXMenuItem("Select All", (s, e) => SelectAll()) { BeginGroup = true });
            var args = new BeforeShowMenuEventArgs(menu, p);
            BeforeShowMenu?.Invoke(this, args);
            props?.RaiseBeforeShowMenu(this, args);
            menu.ShowPopup(Box, p);
        }
        public override RightToLeft RightToLeft { get => base.RightToLeft; set { base.RightToLeft = value; Box.RightToLeft = value; } }
    }

    public partial class MemoEdit : TextEdit
    {
        internal override TextBox CreateBox() => new TextBox { Multiline = true, ScrollBars = ScrollBars.Vertical, AcceptsReturn = true, WordWrap = true };
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemMemoEdit();
        public new RepositoryItemMemoEdit Properties => (RepositoryItemMemoEdit)base.Properties;
        public string[] Lines { get => Box.Lines; set => EditValue = string.Join(Environment.NewLine, value); }
        protected override Size DefaultSize => new Size(100, 96);
    }

    /// <summary>A rich text editor: its first child control is the RichEditControl that edits the text.</summary>
    public partial class RichTextEdit : BaseEdit
    {
        internal DevExpress.XtraRichEdit.RichEditControl Rich;
        public RichTextEdit()
        {
            Rich = new DevExpress.XtraRichEdit.RichEditControl { Dock = DockStyle.Fill, BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D };
            Rich.TextChanged += (s, e) => { if (Syncing == 0) SetEditValue(Rich.Text, true, false); };
            HookInner(Rich);
            OnPropertiesChanged();
        }
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemRichTextEdit();
        public new RepositoryItemRichTextEdit Properties => (RepositoryItemRichTextEdit)base.Properties;
        internal override void OnPropertiesChanged()
        {
            if (Rich == null) return;
            Rich.ReadOnly = Properties.ReadOnly;
            Rich.ContextMenuStrip = Properties.ContextMenuStrip;
            base.OnPropertiesChanged();
        }
        internal override void UpdateDisplay()
        {
            if (Rich == null) return;
            string t = EditValue == null || EditValue is DBNull ? "" : Convert.ToString(EditValue);
            if (Rich.Text != t) { Syncing++; try { Rich.Text = t; } finally { Syncing--; } }
        }
        public override string Text { get => Rich.Text; set => EditValue = value; }
        public override void SelectAll() => Rich.SelectAll();
    }

    /// <summary>A text editor with buttons on its right; a click on one raises ButtonClick and ButtonPressed.</summary>
    public partial class ButtonEdit : TextEdit
    {
        internal readonly FlowLayoutPanel ButtonPanel = new FlowLayoutPanel { Dock = DockStyle.Right, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, WrapContents = false, Margin = Padding.Empty, Padding = Padding.Empty };
        public ButtonEdit()
        {
            Controls.Add(ButtonPanel);
            ButtonPanel.SendToBack();
            OnPropertiesChanged();
        }
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemButtonEdit();
        public new RepositoryItemButtonEdit Properties => (RepositoryItemButtonEdit)base.Properties;
        public event ButtonPressedEventHandler ButtonClick;
        public event ButtonPressedEventHandler ButtonPressed;

        /// <summary>Whether a button gets a WinForms button of its own (a combo box keeps its own drop arrow).</summary>
        internal virtual bool ShowsButton(EditorButton b) => b.Visible;
        internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            if (ButtonPanel == null) return;
            var p = base.Properties as RepositoryItemButtonEdit;
            if (p == null) return;
            ButtonPanel.SuspendLayout();
            foreach (Control c in ButtonPanel.Controls) c.Dispose();
            ButtonPanel.Controls.Clear();
            if (p.ShowButtons)
                foreach (EditorButton b in p.Buttons)
                {
                    if (!ShowsButton(b)) continue;
                    var btn = new Button { Text = b.Image == null ? b.DisplayText : "", Image = b.Image, Enabled = b.Enabled && Enabled, Tag = b, Margin = Padding.Empty, FlatStyle = FlatStyle.System, TabStop = false };
                    btn.Size = new Size(b.Width > 0 ? b.Width : Math.Max(20, TextRenderer.MeasureText(btn.Text, Font).Width + 8), 20);
                    btn.Click += (s, e) => PerformClick((EditorButton)((Control)s).Tag);
                    ButtonPanel.Controls.Add(btn);
                }
            ButtonPanel.ResumeLayout();
            if (Box != null)
            {
                Box.Visible = p.TextEditStyle != TextEditStyles.HideTextEditor;
                Box.ReadOnly = p.ReadOnly || p.TextEditStyle == TextEditStyles.DisableTextEditor;
            }
        }
        /// <summary>Presses a button as a click of the user would.</summary>
        public virtual void PerformClick(EditorButton button)
        {
            if (button == null) return;
            var e = new ButtonPressedEventArgs(button);
            ButtonPressed?.Invoke(this, e);
            Properties.RaiseButtonPressed(this, e);
            ButtonClick?.Invoke(this, e);
            Properties.RaiseButtonClick(this, e);
            OnButtonClick(button);
        }
        internal virtual void OnButtonClick(EditorButton button) { }
    }

    public partial class SpinEdit : ButtonEdit
    {
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemSpinEdit();
        public decimal Value { get { decimal.TryParse(Convert.ToString(EditValue), out var d); return d; } set => EditValue = value; }
        internal override void OnButtonClick(EditorButton button)
        {
            var p = (RepositoryItemSpinEdit)base.Properties;
            var v = Value + (button.Kind == ButtonPredefines.SpinDown ? -p.Increment : p.Increment);
            if (p.MaxValue > p.MinValue) v = Math.Max(p.MinValue, Math.Min(p.MaxValue, v));
            SetEditValue(v, true);
        }
    }

    /// <summary>A button editor whose drop button opens a pop-up (ShowPopup/ClosePopup).</summary>
    public partial class PopupBaseEdit : ButtonEdit
    {
        internal ToolStripDropDown Dropdown;
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemPopupBase();
        public new RepositoryItemPopupBase Properties => (RepositoryItemPopupBase)base.Properties;
        public event CancelEventHandler QueryPopUp;
        public event EventHandler Popup;
        public event ClosedEventHandler Closed;
        public event CloseUpEventHandler CloseUp;
        public bool IsPopupOpen => Dropdown != null && Dropdown.Visible;
        internal override void OnButtonClick(EditorButton button)
        {
            if (button.Kind == ButtonPredefines.Combo || button.Kind == ButtonPredefines.DropDown) { if (IsPopupOpen) ClosePopup(); else ShowPopup(); }
        }
        /// <summary>The control the pop-up shows, or Nothing for none.</summary>
        internal virtual Control CreatePopupContent() => null;
        internal virtual void OnPopupClosing(PopupCloseMode mode) { }
        public virtual void ShowPopup()
        {
            var q = new CancelEventArgs();
            QueryPopUp?.Invoke(this, q);
            if (q.Cancel || !Properties.RaiseQueryPopUp(this)) return;
            var content = CreatePopupContent();
            if (content == null) return;
            Dropdown = new ToolStripDropDown { AutoClose = true, Padding = Padding.Empty };
            var host = new ToolStripControlHost(content) { Margin = Padding.Empty, Padding = Padding.Empty, AutoSize = false, Size = content.Size };
            Dropdown.Items.Add(host);
            var dd = Dropdown;
            dd.Closed += (s, e) => { if (dd == Dropdown) FinishPopup(e.CloseReason == ToolStripDropDownCloseReason.Keyboard ? PopupCloseMode.Cancel : PopupCloseMode.Normal); };
            Popup?.Invoke(this, EventArgs.Empty);
            Properties.RaisePopup(this);
            Dropdown.Show(this, new Point(0, Height));
        }
        bool closing;
        void FinishPopup(PopupCloseMode mode)
        {
            if (closing) return;
            closing = true;
            try
            {
                OnPopupClosing(mode);
                var d = Dropdown; Dropdown = null;
                if (d != null && d.Visible) d.Close();
                CloseUp?.Invoke(this, new CloseUpEventArgs(EditValue, mode != PopupCloseMode.Cancel));
                Closed?.Invoke(this, new ClosedEventArgs(mode));
                Properties.RaiseClosed(this, mode);
                d?.Dispose();
            }
            finally { closing = false; }
        }
        public virtual void ClosePopup() { if (Dropdown != null) FinishPopup(PopupCloseMode.Normal); }
        public void CancelPopup() { if (Dropdown != null) FinishPopup(PopupCloseMode.Cancel); }
    }

    /// <summary>A combo box editor on a WinForms ComboBox; its list is Properties.Items.</summary>
    public partial class ComboBoxEdit : PopupBaseEdit
    {
        sealed class Entry
        {
            public object Value; public string Text;
            public override string ToString() => Text;
        }
        internal ComboBox Combo;
        int lastIndex = -1;
        public ComboBoxEdit()
        {
            Combo = new ComboBox { Dock = DockStyle.Fill, DropDownStyle = ComboBoxStyle.DropDown, IntegralHeight = false };
            Combo.SelectedIndexChanged += (s, e) => { if (Syncing == 0 && Combo.SelectedIndex >= 0) SelectFromList(Combo.SelectedIndex); };
            Combo.TextChanged += (s, e) => { if (Syncing == 0 && Combo.SelectedIndex < 0) TypedText(); };
            Combo.KeyPress += (s, e) => { if (Properties.TextEditStyle != TextEditStyles.Standard || Properties.ReadOnly) e.Handled = true; };
            Combo.MouseDown += (s, e) => { if (Properties.TextEditStyle == TextEditStyles.DisableTextEditor && !Properties.ReadOnly) ShowPopup(); };
            Combo.DropDown += (s, e) => { if (Syncing == 0) { Properties.RaisePopup(this); } };
            Combo.DropDownClosed += (s, e) => Properties.RaiseClosed(this, PopupCloseMode.Normal);
            Box.Visible = false;
            Controls.Remove(Box);
            HookInner(Combo);
            Combo.BringToFront();
            OnPropertiesChanged();
        }
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemComboBox();
        public new RepositoryItemComboBox Properties => (RepositoryItemComboBox)base.Properties;
        internal override bool ShowsButton(EditorButton b) => b.Visible && b.Kind != ButtonPredefines.Combo && b.Kind != ButtonPredefines.DropDown;
        public event EventHandler SelectedIndexChanged;
        public event EventHandler SelectedValueChanged;

        internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            if (Combo == null) return;
            var p = Properties;
            Syncing++;
            try
            {
                Combo.BeginUpdate();
                Combo.Items.Clear();
                foreach (var i in p.Items) Combo.Items.Add(new Entry { Value = i, Text = p.GetItemDisplayText(i) });
                Combo.EndUpdate();
                Combo.MaxDropDownItems = Math.Max(1, p.DropDownRows);
                Combo.Visible = p.TextEditStyle != TextEditStyles.HideTextEditor || true;
                var a = p.Appearance;
                if (a.Options.UseFont && a.Font != null) Combo.Font = a.Font;
            }
            finally { Syncing--; }
            UpdateDisplay();
        }
        internal override void UpdateDisplay()
        {
            if (Combo == null) return;
            Syncing++;
            try
            {
                int i = IndexOfValue(EditValue);
                // the list may be refilled after this (OnPropertiesChanged): select only what the inner list holds yet
                if (i >= 0 && i < Combo.Items.Count) { if (Combo.SelectedIndex != i) Combo.SelectedIndex = i; }
                else
                {
                    if (Combo.SelectedIndex != -1) Combo.SelectedIndex = -1;
                    string t = EditValue == null || EditValue is DBNull ? "" : Properties.GetDisplayText(EditValue);
                    if (Combo.Text != t) Combo.Text = t;
                }
            }
            finally { Syncing--; }
            RaiseIndexEvents();
        }
        int IndexOfValue(object v) => v == null || v is DBNull ? -1 : Properties.Items.IndexOf(v);
        void SelectFromList(int index)
        {
            if (index < 0 || index >= Properties.Items.Count) return;
            SetEditValue(Properties.Items[index], true, false);
            RaiseIndexEvents();
        }
        void TypedText()
        {
            string t = Combo.Text;
            int i = -1;
            for (int k = 0; k < Properties.Items.Count; k++) if (Properties.GetItemDisplayText(Properties.Items[k]) == t) { i = k; break; }
            SetEditValue(i >= 0 ? Properties.Items[i] : ParseValue(t), true, false);
            OnTextChanged(EventArgs.Empty);
            RaiseIndexEvents();
        }
        void RaiseIndexEvents()
        {
            int i = IndexOfValue(EditValue);
            if (i == lastIndex) return;
            lastIndex = i;
            if (Properties.Initialising) return;
            OnSelectedIndexChanged(EventArgs.Empty);
        }
        protected virtual void OnSelectedIndexChanged(EventArgs e)
        {
            SelectedIndexChanged?.Invoke(this, e);
            Properties.RaiseSelectedIndexChanged(this);
            SelectedValueChanged?.Invoke(this, e);
            Properties.RaiseSelectedValueChanged(this);
        }
        /// <summary>Index of the current value in Properties.Items (-1 if it is not there); setting it selects that item.</summary>
        public int SelectedIndex
        {
            get => IndexOfValue(EditValue);
            set => EditValue = value >= 0 && value < Properties.Items.Count ? Properties.Items[value] : null;
        }
        public object SelectedItem
        {
            get { int i = SelectedIndex; return i >= 0 ? Properties.Items[i] : null; }
            set => EditValue = value;
        }
        public override string Text { get => Combo.Text; set => EditValue = value; }
        public new string SelectedText { get => Combo.SelectedText; set => Combo.SelectedText = value; }
        public new int SelectionStart { get => Combo.SelectionStart; set => Combo.SelectionStart = value; }
        public new int SelectionLength { get => Combo.SelectionLength; set => Combo.SelectionLength = value; }
        public override void SelectAll() => Combo.SelectAll();
        public override void ShowPopup()
        {
            var q = new CancelEventArgs();
            if (!Properties.RaiseQueryPopUp(this)) return;
            Combo.DroppedDown = true;
        }
        public override void ClosePopup() => Combo.DroppedDown = false;
        public new bool IsPopupOpen => Combo.DroppedDown;
    }

    public partial class ImageComboBoxEdit : ComboBoxEdit { }

    /// <summary>A combo box of check boxes: its value is the checked items' values joined by the separator.</summary>
    public partial class CheckedComboBoxEdit : PopupBaseEdit
    {
        CheckedListBox list;
        public CheckedComboBoxEdit()
        {
            OnPropertiesChanged();
        }
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemCheckedComboBoxEdit();
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public new RepositoryItemCheckedComboBoxEdit Properties => (RepositoryItemCheckedComboBoxEdit)base.Properties;
        internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            if (Box != null) Box.ReadOnly = true;
        }
        internal override void UpdateDisplay()
        {
            if (Box == null) return;
            Syncing++;
            try { Box.Text = EditValue == null || EditValue is DBNull ? "" : Properties.GetDisplayText(EditValue); } finally { Syncing--; }
        }
        public override object EditValue
        {
            get => base.EditValue;
            set { base.EditValue = value; Properties.SetCheckedFromValue(value); }
        }
        internal override Control CreatePopupContent()
        {
            var p = Properties;
            list = new CheckedListBox { CheckOnClick = true, IntegralHeight = false, BorderStyle = System.Windows.Forms.BorderStyle.None };
            if (p.SelectAllItemVisible) list.Items.Add(p.SelectAllItemCaption, AllChecked() ? CheckState.Checked : CheckState.Unchecked);
            foreach (CheckedListBoxItem i in p.Items) list.Items.Add(i, i.CheckState);
            list.ItemCheck += (s, e) =>
            {
                if (p.SelectAllItemVisible && e.Index == 0)
                    list.BeginInvoke((Action)(() => { for (int k = 1; k < list.Items.Count; k++) list.SetItemChecked(k, e.NewValue == CheckState.Checked); }));
            };
            list.Size = new Size(Math.Max(Width, 120), Math.Min(list.ItemHeight * Math.Max(1, p.DropDownRows) + 4, list.ItemHeight * (list.Items.Count + 1)));
            return list;
        }
        bool AllChecked() { foreach (CheckedListBoxItem i in Properties.Items) if (i.CheckState != CheckState.Checked) return false; return Properties.Items.Count > 0; }
        internal override void OnPopupClosing(PopupCloseMode mode)
        {
            if (list == null || mode == PopupCloseMode.Cancel) return;
            var p = Properties;
            int off = p.SelectAllItemVisible ? 1 : 0;
            p.Items.BeginUpdate();
            for (int k = off; k < list.Items.Count; k++) ((CheckedListBoxItem)list.Items[k]).CheckState = list.GetItemCheckState(k);
            p.Items.EndUpdate();
            SetEditValue(p.GetCheckedItems(), true);
            list = null;
        }
        /// <summary>Checks every item.</summary>
        public void CheckAll() { foreach (CheckedListBoxItem i in Properties.Items) i.CheckState = CheckState.Checked; SetEditValue(Properties.GetCheckedItems(), false); }
        public void SetEditValue(object value) => EditValue = value;
        public new void RefreshEditValue() => SetEditValue(Properties.GetCheckedItems(), false);
    }

    /// <summary>A check box editor on a WinForms CheckBox; EditValue follows Properties.ValueChecked/ValueUnchecked.</summary>
    public partial class CheckEdit : BaseEdit
    {
        internal CheckBox Check;
        public CheckEdit()
        {
            Check = new CheckBox { Dock = DockStyle.Fill, AutoSize = false, UseVisualStyleBackColor = true };
            Check.CheckStateChanged += (s, e) => { if (Syncing == 0) UserChanged(); };
            HookInner(Check);
            base.SetEditValueSilently(false);
            Size = new Size(75, 19);
            OnPropertiesChanged();
        }
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemCheckEdit();
        public new RepositoryItemCheckEdit Properties => (RepositoryItemCheckEdit)base.Properties;
        public event EventHandler CheckedChanged;
        public event EventHandler CheckStateChanged;
        protected override Size DefaultSize => new Size(75, 19);

        void UserChanged()
        {
            if (Properties.ReadOnly) { UpdateDisplay(); return; }
            var old = EditValue;
            if (!SetEditValue(Properties.GetValue(Check.CheckState, old), true, false)) return;
            AfterCheckChange();
        }
        void AfterCheckChange()
        {
            if (Check.CheckState == CheckState.Checked && Properties.RadioGroupIndex >= 0 && Parent != null)
                foreach (Control c in Parent.Controls)
                    if (c != this && c is CheckEdit o && o.Properties.RadioGroupIndex == Properties.RadioGroupIndex && o.Checked) o.Checked = false;
            CheckedChanged?.Invoke(this, EventArgs.Empty);
            CheckStateChanged?.Invoke(this, EventArgs.Empty);
            Properties.RaiseCheckedChanged(this);
        }
        internal override void OnPropertiesChanged()
        {
            if (Check == null) return;
            var p = Properties;
            Check.Text = p.Caption;
            Check.ThreeState = p.AllowGrayed;
            Check.AutoCheck = !p.ReadOnly;
            var a = p.Appearance;
            if (a.Options.UseFont && a.Font != null) Check.Font = a.Font;
            if (a.Options.UseForeColor) Check.ForeColor = a.ForeColor;
            if (a.Options.UseBackColor) Check.BackColor = a.BackColor;
            base.OnPropertiesChanged();
        }
        internal override void UpdateDisplay()
        {
            if (Check == null) return;
            var s = Properties.GetCheckState(EditValue);
            if (Check.CheckState != s) { Syncing++; try { Check.CheckState = s; } finally { Syncing--; } }
        }
        public override object EditValue
        {
            get => base.EditValue;
            set
            {
                var before = Properties.GetCheckState(base.EditValue);
                base.EditValue = value;
                if (Properties.GetCheckState(value) != before) AfterCheckChange();
            }
        }
        public bool Checked
        {
            get => CheckState == CheckState.Checked;
            set => CheckState = value ? CheckState.Checked : CheckState.Unchecked;
        }
        public CheckState CheckState
        {
            get => Properties.GetCheckState(EditValue);
            set { if (value != CheckState) EditValue = Properties.GetValue(value, EditValue); }
        }
        public override string Text { get => Properties.Caption; set => Properties.Caption = value; }
        public void Toggle() => Checked = !Checked;
    }

    /// <summary>An image editor on a PictureBox: EditValue is an Image (or the bytes of one).</summary>
    public partial class PictureEdit : BaseEdit
    {
        internal PictureBox Picture;
        public PictureEdit()
        {
            Picture = new PictureBox { Dock = DockStyle.Fill };
            HookInner(Picture);
            Size = new Size(100, 96);
            OnPropertiesChanged();
        }
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemPictureEdit();
        public new RepositoryItemPictureEdit Properties => (RepositoryItemPictureEdit)base.Properties;
        public Image Image { get => ToImage(EditValue); set => EditValue = value; }
        internal static Image ToImage(object v)
        {
            if (v is Image i) return i;
            if (v is byte[] b && b.Length > 0) { try { return Image.FromStream(new System.IO.MemoryStream(b)); } catch (ArgumentException) { return null; } }
            return null;
        }
        internal static PictureBoxSizeMode ToSizeMode(PictureSizeMode m)
        {
            switch (m)
            {
                case PictureSizeMode.Stretch: case PictureSizeMode.StretchHorizontal: case PictureSizeMode.StretchVertical: return PictureBoxSizeMode.StretchImage;
                case PictureSizeMode.Zoom: case PictureSizeMode.Squeeze: return PictureBoxSizeMode.Zoom;
                default: return PictureBoxSizeMode.Normal;
            }
        }
        internal override void OnPropertiesChanged()
        {
            if (Picture == null) return;
            Picture.SizeMode = ToSizeMode(Properties.SizeMode);
            base.OnPropertiesChanged();
        }
        internal override void UpdateDisplay() { if (Picture != null) Picture.Image = ToImage(EditValue) ?? Properties.InitialImageOptions.Image; }
        public void LoadImage() { using (var d = new OpenFileDialog()) if (d.ShowDialog(this) == DialogResult.OK) SetEditValue(Image.FromFile(d.FileName), true); }
        public void CopyImage() { if (Image != null) Clipboard.SetImage(Image); }
        public void PasteImage() { if (Clipboard.ContainsImage()) SetEditValue(Clipboard.GetImage(), true); }
        public void CutImage() { CopyImage(); SetEditValue(null, true); }
    }

    public partial class ImageEdit : PopupBaseEdit
    {
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemImageEdit();
        public Image Image { get => PictureEdit.ToImage(EditValue); set => EditValue = value; }
    }

    /// <summary>A colour editor: the button opens a colour dialog; EditValue is the Color (Color property).</summary>
    public partial class ColorEdit : PopupBaseEdit
    {
        readonly Panel swatch = new Panel { Dock = DockStyle.Left, Width = 18, BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle };
        public ColorEdit()
        {
            Controls.Add(swatch);
            swatch.BringToFront();
            Box.BringToFront();
            base.SetEditValueSilently(Color.Empty);
            OnPropertiesChanged();
        }
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemColorEdit();
        public new RepositoryItemColorEdit Properties => (RepositoryItemColorEdit)base.Properties;
        internal static Color ToColor(object v)
        {
            if (v is Color c) return c;
            if (v is int i) return Color.FromArgb(i);
            if (v is string s && s.Length > 0) { try { return (Color)new ColorConverter().ConvertFromInvariantString(s); } catch { } }
            return Color.Empty;
        }
        public Color Color { get => ToColor(EditValue); set => EditValue = value; }
        internal override void OnPropertiesChanged() { base.OnPropertiesChanged(); if (Box != null) Box.ReadOnly = true; }
        internal override void UpdateDisplay()
        {
            if (Box == null) return;
            var c = Color;
            if (swatch != null) swatch.BackColor = c.IsEmpty ? SystemColors.Window : c;
            Syncing++; try { Box.Text = Properties.GetDisplayText(c); } finally { Syncing--; }
        }
        public override void ShowPopup()
        {
            if (!Properties.RaiseQueryPopUp(this)) return;
            using (var d = new ColorDialog { Color = Color.IsEmpty ? Color.Black : Color, FullOpen = true })
            {
                Properties.RaisePopup(this);
                bool ok = d.ShowDialog(FindForm()) == DialogResult.OK;
                if (ok) SetEditValue(Properties.StoreColorAsInteger ? (object)d.Color.ToArgb() : d.Color, true);
                Properties.RaiseClosed(this, ok ? PopupCloseMode.Normal : PopupCloseMode.Cancel);
            }
        }
    }

    public partial class ColorPickEdit : ColorEdit
    {
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemColorPickEdit();
        public new RepositoryItemColorPickEdit Properties => (RepositoryItemColorPickEdit)base.Properties;
    }

    /// <summary>An editor whose drop button shows Properties.PopupControl under it.</summary>
    public partial class PopupContainerEdit : PopupBaseEdit
    {
        public PopupContainerEdit() { OnPropertiesChanged(); }
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemPopupContainerEdit();
        public new RepositoryItemPopupContainerEdit Properties => (RepositoryItemPopupContainerEdit)base.Properties;
        public event QueryResultValueEventHandler QueryResultValue;
        internal override Control CreatePopupContent()
        {
            var c = Properties.PopupControl;
            if (c == null) return null;
            c.OwnerEdit = this;
            c.Parent?.Controls.Remove(c);
            c.Visible = true;
            return c;
        }
        internal override void OnPopupClosing(PopupCloseMode mode)
        {
            if (mode == PopupCloseMode.Cancel) return;
            var e = new QueryResultValueEventArgs { Value = EditValue };
            QueryResultValue?.Invoke(this, e);
            SetEditValue(Properties.RaiseQueryResultValue(this, e.Value), true);
        }
        internal override void UpdateDisplay()
        {
            if (Box == null) return;
            Syncing++; try { Box.Text = EditValue == null ? "" : Properties.GetDisplayText(EditValue); } finally { Syncing--; }
        }
    }

    /// <summary>The panel that a PopupContainerEdit shows when it drops down.</summary>
    public partial class PopupContainerControl : PanelControl
    {
        public PopupContainerControl() { Visible = false; }
        public PopupContainerEdit OwnerEdit { get; set; }
    }

    /// <summary>A group of radio buttons, one for each item; EditValue is the checked item's value.</summary>
    public partial class RadioGroup : BaseEdit
    {
        readonly TableLayoutPanel panel = new TableLayoutPanel { Dock = DockStyle.Fill };
        int lastIndex = -1;
        public RadioGroup()
        {
            HookInner(panel);
            Size = new Size(100, 96);
            OnPropertiesChanged();
        }
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemRadioGroup();
        public new RepositoryItemRadioGroup Properties => (RepositoryItemRadioGroup)base.Properties;
        public event EventHandler SelectedIndexChanged;
        internal override void OnPropertiesChanged()
        {
            if (panel == null) return;
            var p = Properties;
            panel.SuspendLayout();
            foreach (Control c in panel.Controls) c.Dispose();
            panel.Controls.Clear();
            int cols = p.Columns > 0 ? p.Columns : 1;
            panel.ColumnCount = cols;
            panel.RowCount = Math.Max(1, (p.Items.Count + cols - 1) / cols);
            for (int i = 0; i < p.Items.Count; i++)
            {
                var rb = new RadioButton { Text = p.Items[i].Description, Enabled = p.Items[i].Enabled, Tag = i, AutoSize = true };
                rb.CheckedChanged += (s, e) => { var r = (RadioButton)s; if (Syncing == 0 && r.Checked) SelectIndex((int)r.Tag, true); };
                panel.Controls.Add(rb, i % cols, i / cols);
            }
            panel.ResumeLayout();
            if (p.Appearance.Options.UseBackColor) panel.BackColor = p.Appearance.BackColor;
            base.OnPropertiesChanged();
        }
        void SelectIndex(int i, bool byUser)
        {
            object v = i >= 0 && i < Properties.Items.Count ? Properties.Items[i].Value : null;
            SetEditValue(v, byUser);
        }
        internal override void UpdateDisplay()
        {
            if (panel == null) return;
            int idx = SelectedIndex;
            Syncing++;
            try { foreach (Control c in panel.Controls) if (c is RadioButton r) r.Checked = (int)r.Tag == idx; } finally { Syncing--; }
            if (idx != lastIndex) { lastIndex = idx; SelectedIndexChanged?.Invoke(this, EventArgs.Empty); }
        }
        public int SelectedIndex
        {
            get => Properties.Items.GetItemIndexByValue(EditValue);
            set => SelectIndex(value, false);
        }
    }

    /// <summary>A progress bar: Position (EditValue) between Properties.Minimum and Maximum.</summary>
    public partial class ProgressBarControl : BaseEdit
    {
        readonly ProgressBar bar = new ProgressBar { Dock = DockStyle.Fill };
        public ProgressBarControl()
        {
            HookInner(bar);
            base.SetEditValueSilently(0);
            Size = new Size(100, 18);
            OnPropertiesChanged();
        }
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemProgressBar();
        public new RepositoryItemProgressBar Properties => (RepositoryItemProgressBar)base.Properties;
        public int Position
        {
            get { try { return Convert.ToInt32(EditValue); } catch { return 0; } }
            set => EditValue = Math.Max(Properties.Minimum, Math.Min(Properties.Maximum, value));
        }
        public void PerformStep() => Position += Properties.Step;
        public void Increment(int value) => Position += value;
        public void ResetText() => Position = Properties.Minimum;
        internal override void OnPropertiesChanged()
        {
            if (bar == null) return;
            bar.Minimum = Math.Min(Properties.Minimum, Properties.Maximum);
            bar.Maximum = Math.Max(Properties.Minimum, Properties.Maximum);
            base.OnPropertiesChanged();
        }
        internal override void UpdateDisplay() { if (bar != null) bar.Value = Math.Max(bar.Minimum, Math.Min(bar.Maximum, Position)); }
    }

    public partial class MarqueeProgressBarControl : ProgressBarControl { }

    /// <summary>What a search control filters: a grid or a tree list.</summary>
    public partial interface ISearchControlClient
    {
        void ApplyFindFilter(string filterText);
    }

    /// <summary>A search box: its text filters the rows of its Client (a grid or tree list) as the user types.</summary>
    public partial class SearchControl : TextEdit
    {
        object client;
        public SearchControl() { OnPropertiesChanged(); }
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemSearchControl();
        public new RepositoryItemSearchControl Properties => (RepositoryItemSearchControl)base.Properties;
        public object Client { get => client; set { client = value; ApplyFilter(); } }
        public event EventHandler SelectedValueChanged;
        protected override void OnEditValueChanged()
        {
            base.OnEditValueChanged();
            ApplyFilter();
            SelectedValueChanged?.Invoke(this, EventArgs.Empty);
        }
        void ApplyFilter() => (client as ISearchControlClient)?.ApplyFindFilter(Convert.ToString(EditValue));
        public void ClearFilter() => EditValue = null;
    }

    public partial class HyperLinkEdit : ButtonEdit
    {
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemHyperLinkEdit();
    }

    public partial class LookUpEditBase : PopupBaseEdit { }
}

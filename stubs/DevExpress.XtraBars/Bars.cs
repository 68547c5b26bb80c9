// Stand-in for the DevExpress.XtraBars assembly: bar manager, tool bars, bar items and pop-up menus. Not served here;
// written from this program's callers. A bar is shown as a WinForms ToolStrip in the dock control of its side (or in
// its standalone dock control), a pop-up menu as a ContextMenuStrip; a click on an item raises its ItemClick and the
// manager's ItemClick (ItemClickEventArgs: Item, Link).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraBars
{
    public enum BarItemVisibility { Always, Never, OnlyInCustomizing, OnlyInRuntime }
    public enum BarDockStyle { None, Left, Top, Right, Bottom, Standalone }
    [Flags] public enum BarLinkUserDefines { None = 0, Caption = 1, PaintStyle = 2, Width = 4, KeyTip = 8, Glyph = 16 }
    public enum BarItemPaintStyle { Standard, Caption, CaptionInMenu, CaptionGlyph }
    public enum CheckBoxVisibility { None, BeforeText, AfterText }
    public enum BarButtonStyle { Default, DropDown, Check, CheckDropDown }

    public partial class ItemClickEventArgs : EventArgs
    {
        public ItemClickEventArgs(BarItem item, BarItemLink link) { Item = item; Link = link; }
        public BarItem Item { get; }
        public BarItemLink Link { get; }
    }
    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    public partial class BarShortcut
    {
        public static readonly BarShortcut Empty = new BarShortcut(Keys.None);
        public BarShortcut(Keys key) { Key = key; }
        public BarShortcut(Shortcut shortcut) { Key = (Keys)shortcut; }
        public Keys Key { get; }
        public bool IsExist => Key != Keys.None;
        public override string ToString() => Key == Keys.None ? "" : new KeysConverter().ConvertToString(Key);
    }

    public partial class BarItemImageOptions : ImageOptions { }

    /// <summary>A command of a bar or menu.</summary>
    public partial class BarItem : Component
    {
        string caption = "";
        bool enabled = true;
        BarItemVisibility visibility;
        BarManager manager;
        public BarItem() { ImageOptions.Changed += (s, e) => Changed(); }
        public string Caption { get => caption; set { caption = value ?? ""; Changed(); } }
        public string Name { get; set; } = "";
        public int Id { get; set; } = -1;
        public object Tag { get; set; }
        public string Description { get; set; } = "";
        public string Hint { get; set; } = "";
        public bool Enabled { get => enabled; set { enabled = value; Changed(); } }
        public BarItemVisibility Visibility { get => visibility; set { visibility = value; Changed(); } }
        public BarItemImageOptions ImageOptions { get; } = new BarItemImageOptions();
        public Image Glyph { get => ImageOptions.Image; set => ImageOptions.Image = value; }
        public Image LargeGlyph { get => ImageOptions.LargeImage; set => ImageOptions.LargeImage = value; }
        public int ImageIndex { get => ImageOptions.ImageIndex; set => ImageOptions.ImageIndex = value; }
        public BarShortcut ItemShortcut { get; set; } = BarShortcut.Empty;
        public string ShortcutKeyDisplayString { get; set; } = "";
        public SuperToolTip SuperTip { get; set; }
        public BarItemPaintStyle PaintStyle { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject ItemAppearance => Appearance;
        public BarManager Manager { get => manager; set { manager = value; if (value != null && !value.Items.Contains(this)) value.Items.Add(this); } }
        internal void SetManager(BarManager m) => manager = m;
        /// <summary>The places where the item is shown (links of bars and menus).</summary>
        public BarItemLinkCollection Links { get; } = new BarItemLinkCollection();
        public event ItemClickEventHandler ItemClick;
        public event ItemClickEventHandler ItemPress;
        public event ItemClickEventHandler ItemDoubleClick;
        internal event EventHandler Changed_;
        void Changed() => Changed_?.Invoke(this, EventArgs.Empty);

        /// <summary>Clicks the item as the user would (ItemClick of the item, then of the manager).</summary>
        public void PerformClick() => PerformClick(Links.Count > 0 ? Links[0] : null);
        public void PerformClick(BarItemLink link)
        {
            if (!Enabled) return;
            var e = new ItemClickEventArgs(this, link);
            ItemPress?.Invoke(manager ?? (object)this, e);
            OnClick(link);
            ItemClick?.Invoke(manager ?? (object)this, e);
            manager?.RaiseItemClick(e);
        }
        internal virtual void OnClick(BarItemLink link) { }
        internal virtual ToolStripItem CreateStripItem(BarItemLink link, bool inMenu)
        {
            ToolStripItem t = inMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
            Fill(t, link, inMenu);
            t.Click += (s, e) => PerformClick(link);
            return t;
        }
        internal void Fill(ToolStripItem t, BarItemLink link, bool inMenu)
        {
            t.Text = caption; t.Name = Name; t.Enabled = enabled;
            t.Visible = visibility != BarItemVisibility.Never && visibility != BarItemVisibility.OnlyInCustomizing;
            t.Image = ImageOptions.Image;
            t.ToolTipText = SuperTip?.ToolTipText ?? Hint;
            if (!inMenu) t.DisplayStyle = link?.PaintStyle == BarItemPaintStyle.CaptionGlyph || ImageOptions.Image == null ? ToolStripItemDisplayStyle.ImageAndText : ToolStripItemDisplayStyle.Image;
            if (t is ToolStripMenuItem mi && ItemShortcut.IsExist) { try { mi.ShortcutKeys = ItemShortcut.Key; } catch (InvalidEnumArgumentException) { } if (ShortcutKeyDisplayString.Length > 0) mi.ShortcutKeyDisplayString = ShortcutKeyDisplayString; }
            t.Tag = this;
        }
    }

    public partial class BarButtonItem : BarItem
    {
        public BarButtonItem() { }
        public BarButtonItem(BarManager manager, string caption) { Caption = caption; Manager = manager; }
        public BarButtonStyle ButtonStyle { get; set; }
        public bool Down { get; set; }
        public bool AllowAllUp { get; set; }
        public int GroupIndex { get; set; }
        public bool ActAsDropDown { get; set; }
        public PopupControl DropDownControl { get; set; }
        public bool DropDownEnabled { get; set; } = true;
        internal override void OnClick(BarItemLink link) { if (ButtonStyle == BarButtonStyle.Check) Down = !Down; }
    }

    public partial class PopupControl { }

    public partial class BarCheckItem : BarItem
    {
        bool isChecked;
        public BarCheckItem() { }
        public BarCheckItem(BarManager manager, bool isChecked) { Manager = manager; this.isChecked = isChecked; }
        public CheckBoxVisibility CheckBoxVisibility { get; set; }
        public int GroupIndex { get; set; }
        public bool Checked
        {
            get => isChecked;
            set { if (isChecked == value) return; isChecked = value; CheckedChanged?.Invoke(Manager ?? (object)this, new ItemClickEventArgs(this, Links.Count > 0 ? Links[0] : null)); }
        }
        public event ItemClickEventHandler CheckedChanged;
        internal override void OnClick(BarItemLink link) => Checked = !Checked;
        internal override ToolStripItem CreateStripItem(BarItemLink link, bool inMenu)
        {
            var t = base.CreateStripItem(link, inMenu);
            if (t is ToolStripMenuItem m) m.Checked = isChecked;
            if (t is ToolStripButton b) b.Checked = isChecked;
            return t;
        }
    }

    public partial class BarToggleSwitchItem : BarCheckItem { }

    public partial class BarStaticItem : BarItem
    {
        public StringAlignment TextAlignment { get; set; }
        public bool AutoSize { get; set; } = true;
        internal override ToolStripItem CreateStripItem(BarItemLink link, bool inMenu)
        {
            var t = new ToolStripLabel(); Fill(t, link, inMenu); return t;
        }
    }

    /// <summary>A bar item holding an editor (Edit) whose value is EditValue.</summary>
    public partial class BarEditItem : BarItem
    {
        object editValue;
        public RepositoryItem Edit { get; set; }
        public int EditWidth { get; set; } = 100;
        public int EditHeight { get; set; } = -1;
        public object EditValue { get => editValue; set { editValue = value; EditValueChanged?.Invoke(this, EventArgs.Empty); } }
        public event EventHandler EditValueChanged;
        public event ItemClickEventHandler ShownEditor;
        public event ItemClickEventHandler HiddenEditor;
        internal override ToolStripItem CreateStripItem(BarItemLink link, bool inMenu)
        {
            if (Edit == null) return base.CreateStripItem(link, inMenu);
            var ed = Edit.CreateEditor();
            ed.SetEditValueSilently(editValue);
            ed.Width = EditWidth;
            ed.EditValueChanged += (s, e) => { editValue = ed.EditValue; EditValueChanged?.Invoke(this, EventArgs.Empty); };
            ed.Enter += (s, e) => ShownEditor?.Invoke(Manager ?? (object)this, new ItemClickEventArgs(this, link));
            ed.Leave += (s, e) => HiddenEditor?.Invoke(Manager ?? (object)this, new ItemClickEventArgs(this, link));
            var host = new ToolStripControlHost(ed) { Name = Name, Tag = this, AutoSize = false, Width = EditWidth };
            if (Caption.Length > 0 && !inMenu) { }
            return host;
        }
    }

    public partial class BarSubItem : BarItem
    {
        public LinksInfo LinksPersistInfo { get; } = new LinksInfo();
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
        public BarItemLink AddItem(BarItem item) { var l = new BarItemLink(item); ItemLinks.Add(l); return l; }
        internal override ToolStripItem CreateStripItem(BarItemLink link, bool inMenu)
        {
            var t = inMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            Fill(t, link, inMenu);
            foreach (var l in BarItemLinkCollection.Resolve(LinksPersistInfo, ItemLinks)) { if (l.BeginGroup) t.DropDownItems.Add(new ToolStripSeparator()); t.DropDownItems.Add(l.Item.CreateStripItem(l, true)); }
            return t;
        }
    }

    /// <summary>An item shown in a bar or menu.</summary>
    public partial class BarItemLink
    {
        public BarItemLink(BarItem item) { Item = item; item?.Links.Add(this); }
        public BarItem Item { get; }
        public bool BeginGroup { get; set; }
        public BarItemPaintStyle PaintStyle { get; set; }
        public string Caption { get => Item?.Caption; set { if (Item != null) Item.Caption = value; } }
        public bool Visible { get; set; } = true;
        public object LinkedObject { get; internal set; }
        public string KeyTip { get; set; } = "";
    }

    public partial class BarItemLinkCollection : List<BarItemLink>
    {
        public BarItemLink this[BarItem item] => this.FirstOrDefault(l => l.Item == item);
        internal static IEnumerable<BarItemLink> Resolve(LinksInfo info, BarItemLinkCollection links)
        {
            foreach (var p in info) if (p.Item != null) yield return p.Link ?? (p.Link = new BarItemLink(p.Item) { BeginGroup = p.BeginGroup, PaintStyle = p.PaintStyle });
            foreach (var l in links) yield return l;
        }
    }

    /// <summary>How the designer stores an item of a bar or menu.</summary>
    public partial class LinkPersistInfo
    {
        public LinkPersistInfo() { }
        public LinkPersistInfo(BarItem item) { Item = item; }
        public LinkPersistInfo(BarItem item, bool beginGroup) : this(item) { BeginGroup = beginGroup; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, bool beginGroup, BarItem item, bool visible) : this(item, beginGroup) { UserDefine = userDefine; Visible = visible; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, BarItemPaintStyle paintStyle) : this(item) { UserDefine = userDefine; PaintStyle = paintStyle; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, string keyTip, bool beginGroup, bool visible, bool mostRecentlyUsed, int width, Image glyph, BarItemPaintStyle paintStyle) : this(item, beginGroup) { UserDefine = userDefine; Visible = visible; PaintStyle = paintStyle; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, string keyTip, bool beginGroup, bool visible, bool mostRecentlyUsed, int width, Image glyph, BarItemPaintStyle paintStyle, string keyTip2, string dropDownKeyTip) : this(userDefine, item, keyTip, beginGroup, visible, mostRecentlyUsed, width, glyph, paintStyle) { }
        public BarItem Item { get; set; }
        public bool BeginGroup { get; set; }
        public bool Visible { get; set; } = true;
        public BarLinkUserDefines UserDefine { get; set; }
        public BarItemPaintStyle PaintStyle { get; set; }
        internal BarItemLink Link;
    }
    public partial class LinksInfo : List<LinkPersistInfo>
    {
        public void AddRange(LinkPersistInfo[] infos) => base.AddRange(infos);
    }

    public partial class OptionsBar
    {
        public bool AllowDelete { get; set; } = true;
        public bool AllowQuickCustomization { get; set; } = true;
        public bool DrawDragBorder { get; set; } = true;
        public bool MultiLine { get; set; }
        public bool UseWholeRow { get; set; }
        public bool DisableCustomization { get; set; }
        public bool DisableClose { get; set; }
        public bool DrawSizeGrip { get; set; }
        public bool AllowRename { get; set; } = true;
    }

    /// <summary>A tool bar: its items are shown as a ToolStrip in the dock control of its side.</summary>
    public partial class Bar
    {
        internal BarManager manager;
        internal ToolStrip strip;
        public Bar() { }
        public Bar(BarManager manager) { manager?.Bars.Add(this); }
        public Bar(BarManager manager, string name) : this(manager) { BarName = name; Text = name; }
        public string BarName { get; set; } = "";
        public string Text { get; set; } = "";
        public BarDockStyle DockStyle { get; set; } = BarDockStyle.Top;
        public int DockCol { get; set; }
        public int DockRow { get; set; }
        public Point FloatLocation { get; set; }
        public int Offset { get; set; }
        public bool Visible { get; set; } = true;
        public OptionsBar OptionsBar { get; } = new OptionsBar();
        public StandaloneBarDockControl StandaloneBarDockControl { get; set; }
        public LinksInfo LinksPersistInfo { get; } = new LinksInfo();
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
        public BarManager Manager => manager;
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public BarItemLink AddItem(BarItem item) { var l = new BarItemLink(item); ItemLinks.Add(l); manager?.Rebuild(); return l; }
        public void AddItems(BarItem[] items) { foreach (var i in items) ItemLinks.Add(new BarItemLink(i)); manager?.Rebuild(); }
        internal IEnumerable<BarItemLink> AllLinks => BarItemLinkCollection.Resolve(LinksPersistInfo, ItemLinks);
    }

    public partial class Bars : List<Bar>
    {
        readonly BarManager manager;
        internal Bars(BarManager manager) { this.manager = manager; }
        public new void Add(Bar bar) { base.Add(bar); bar.manager = manager; manager.Rebuild(); }
        public void AddRange(Bar[] bars) { foreach (var b in bars) { base.Add(b); b.manager = manager; } manager.Rebuild(); }
        public Bar this[string name] => this.FirstOrDefault(b => b.BarName == name);
    }

    public partial class BarManagerItems : List<BarItem>
    {
        readonly BarManager manager;
        internal BarManagerItems(BarManager manager) { this.manager = manager; }
        public new void Add(BarItem item) { if (!Contains(item)) base.Add(item); item.SetManager(manager); }
        public void AddRange(BarItem[] items) { foreach (var i in items) Add(i); }
        public BarItem this[string name] => this.FirstOrDefault(i => i.Name == name);
        public BarItem FindById(int id) => this.FirstOrDefault(i => i.Id == id);
    }

    public partial class BarDockControls : List<BarDockControl>
    {
        readonly BarManager manager;
        internal BarDockControls(BarManager manager) { this.manager = manager; }
        public new void Add(BarDockControl c) { if (!Contains(c)) base.Add(c); c.manager = manager; }
        public void AddRange(BarDockControl[] cs) { foreach (var c in cs) Add(c); }
    }

    /// <summary>The strip along a side of the form that holds the bars docked there.</summary>
    public partial class BarDockControl : Panel
    {
        internal BarManager manager;
        public BarDockControl() { AutoSize = true; AutoSizeMode = AutoSizeMode.GrowAndShrink; }
        public BarManager Manager { get => manager; set { manager = value; value?.DockControls.Add(this); } }
        public BarDockStyle DockStyle => Dock == System.Windows.Forms.DockStyle.Top ? BarDockStyle.Top : Dock == System.Windows.Forms.DockStyle.Bottom ? BarDockStyle.Bottom : Dock == System.Windows.Forms.DockStyle.Left ? BarDockStyle.Left : Dock == System.Windows.Forms.DockStyle.Right ? BarDockStyle.Right : BarDockStyle.None;
    }

    public partial class StandaloneBarDockControl : BarDockControl
    {
        public StandaloneBarDockControl() { AutoSize = false; }
        public bool AutoSizeInLayoutControl { get; set; }
        public bool IsVertical { get; set; }
    }

    /// <summary>Holds the bars and items of a form and shows the bars in their dock controls.</summary>
    public partial class BarManager : Component, ISupportInitialize, IDXMenuManager
    {
        int initLock;
        Control form;
        public BarManager() { Bars = new Bars(this); Items = new BarManagerItems(this); DockControls = new BarDockControls(this); }
        public BarManager(IContainer container) : this() { container?.Add(this); }
        public Bars Bars { get; }
        public BarManagerItems Items { get; }
        public BarDockControls DockControls { get; }
        public RepositoryItemCollection RepositoryItems { get; } = new RepositoryItemCollection();
        public Control Form { get => form; set { form = value; Rebuild(); } }
        public Bar MainMenu { get; set; }
        public Bar StatusBar { get; set; }
        public int MaxItemId { get; set; }
        public bool AllowCustomization { get; set; } = true;
        public bool AllowQuickCustomization { get; set; } = true;
        public bool AllowShowToolbarsPopup { get; set; } = true;
        public bool AllowMoveBarOnToolbar { get; set; } = true;
        public bool ShowFullMenus { get; set; }
        public object Images { get; set; }
        public object LargeImages { get; set; }
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();
        public event ItemClickEventHandler ItemClick;
        public event ItemClickEventHandler ItemPress;
        internal void RaiseItemClick(ItemClickEventArgs e) => ItemClick?.Invoke(this, e);
        public void BeginInit() => initLock++;
        public void EndInit() { if (initLock > 0 && --initLock == 0) Rebuild(); }
        public void BeginUpdate() => initLock++;
        public void EndUpdate() => EndInit();

        /// <summary>Shows each bar as a ToolStrip in the dock control of its side (MainMenu as a MenuStrip).</summary>
        internal void Rebuild()
        {
            if (initLock > 0) return;
            foreach (var bar in Bars)
            {
                BarDockControl dock = bar.DockStyle == BarDockStyle.Standalone ? bar.StandaloneBarDockControl : DockControls.FirstOrDefault(d => !(d is StandaloneBarDockControl) && d.DockStyle == bar.DockStyle);
                if (bar.strip != null) { bar.strip.Parent?.Controls.Remove(bar.strip); bar.strip.Dispose(); bar.strip = null; }
                if (dock == null || !bar.Visible) continue;
                var strip = bar == MainMenu ? new MenuStrip() : bar == StatusBar ? (ToolStrip)new StatusStrip() : new ToolStrip();
                strip.Dock = bar.DockStyle == BarDockStyle.Left || bar.DockStyle == BarDockStyle.Right ? System.Windows.Forms.DockStyle.Fill : System.Windows.Forms.DockStyle.Top;
                strip.GripStyle = ToolStripGripStyle.Hidden;
                strip.Text = bar.Text;
                foreach (var l in bar.AllLinks)
                {
                    if (l.BeginGroup && strip.Items.Count > 0) strip.Items.Add(new ToolStripSeparator());
                    strip.Items.Add(l.Item.CreateStripItem(l, bar == MainMenu));
                    l.LinkedObject = bar;
                }
                bar.strip = strip;
                dock.Controls.Add(strip);
                strip.BringToFront();
            }
        }
        /// <summary>Shows a pop-up menu when the control is right-clicked.</summary>
        public void SetPopupContextMenu(Control control, PopupMenuBase menu)
        {
            if (control == null) return;
            control.MouseUp += (s, e) => { if (e.Button == MouseButtons.Right && menu != null) menu.ShowPopup(control.PointToScreen(e.Location)); };
        }
        public PopupMenuBase GetPopupContextMenu(Control control) => null;
        public void ShowPopupMenu(DXPopupMenu menu, Control control, Point pos) => menu.ShowPopup(control, pos);
    }

    /// <summary>A pop-up menu of bar items, shown as a ContextMenuStrip.</summary>
    public partial class PopupMenuBase : Component, IDXDropDownControl
    {
        ContextMenuStrip shown;
        public PopupMenuBase() { }
        public PopupMenuBase(IContainer container) : this() { container?.Add(this); }
        public BarManager Manager { get; set; }
        public string Name { get; set; } = "";
        public LinksInfo LinksPersistInfo { get; } = new LinksInfo();
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
        public BarItemLink AddItem(BarItem item) { var l = new BarItemLink(item); ItemLinks.Add(l); return l; }
        public void AddItems(BarItem[] items) { foreach (var i in items) AddItem(i); }
        public void ClearLinks() { ItemLinks.Clear(); LinksPersistInfo.Clear(); }
        public event CancelEventHandler BeforePopup;
        public event EventHandler Popup;
        public event EventHandler CloseUp;
        public bool Visible => shown != null && shown.Visible;
        /// <summary>Shows the menu at a point of the screen.</summary>
        public void ShowPopup(Point screenPoint)
        {
            var e = new CancelEventArgs();
            BeforePopup?.Invoke(this, e);
            if (e.Cancel) return;
            var m = new ContextMenuStrip();
            foreach (var l in BarItemLinkCollection.Resolve(LinksPersistInfo, ItemLinks))
            {
                if (l.Item.Visibility == BarItemVisibility.Never) continue;
                if (l.BeginGroup && m.Items.Count > 0) m.Items.Add(new ToolStripSeparator());
                m.Items.Add(l.Item.CreateStripItem(l, true));
            }
            shown = m;
            m.Closed += (s, a) => CloseUp?.Invoke(this, EventArgs.Empty);
            Popup?.Invoke(this, EventArgs.Empty);
            m.Show(screenPoint);
        }
        public void ShowPopup(BarManager manager, Point screenPoint) { Manager = manager ?? Manager; ShowPopup(screenPoint); }
        public void HidePopup() { shown?.Close(); }
        void IDXDropDownControl.Show(IDXMenuManager manager, Control control, Point pos) => ShowPopup(control.PointToScreen(pos));
        void IDXDropDownControl.Hide() => HidePopup();
    }
    public partial class PopupMenu : PopupMenuBase
    {
        public PopupMenu() { }
        public PopupMenu(IContainer container) : base(container) { }
        public PopupMenu(BarManager manager) { Manager = manager; }
        public string MenuCaption { get; set; } = "";
        public bool ShowCaption { get; set; }
    }
}


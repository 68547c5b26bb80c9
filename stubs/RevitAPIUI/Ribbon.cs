// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What an add-in's start-up calls: the add-in contract, the application it is handed (UIControlledApplication), and
// the ribbon it builds: tabs, panels, push buttons, pull-down and split buttons, stacked items. The session
// (UIApplication) keeps the ribbon in memory; the host program shows it and runs a button's command class. A tab
// also stands on the host's ribbon control (AdWindows' ComponentManager.Ribbon), where add-ins reorder tabs.
// Images are WPF images, which Mono lacks: they are kept untyped, so that a button without one runs here.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using ImageSource = System.Windows.Media.ImageSource;

namespace Autodesk.Revit.UI
{
    /// <summary>An add-in that the host starts with itself and shuts down with itself.</summary>
    public partial interface IExternalApplication
    {
        Result OnStartup(UIControlledApplication application);
        Result OnShutdown(UIControlledApplication application);
    }

    /// <summary>What an add-in is handed at start-up and shut-down. The host makes one per add-in, in its session.</summary>
    public partial class UIControlledApplication
    {
        private readonly UIApplication _uiApp;

        public UIControlledApplication(UIApplication uiApplication, AddInId activeAddInId)
        {
            _uiApp = uiApplication ?? throw new Autodesk.Revit.Exceptions.ArgumentNullException(nameof(uiApplication));
            ActiveAddInId = activeAddInId;
            ControlledApplication = new ControlledApplication(uiApplication.Application);
        }

        public ControlledApplication ControlledApplication { get; }
        public AddInId ActiveAddInId { get; }

        /// <summary>The session; not public in the host, where add-ins reach it by reflection under this name.</summary>
        private UIApplication getUIApplication() => _uiApp;

        public void CreateRibbonTab(string tabName) => _uiApp.CreateTab(tabName);
        public RibbonPanel CreateRibbonPanel(string tabName, string panelName) => _uiApp.CreatePanel(tabName, panelName);
    }

    public partial class UIApplication
    {
        private sealed class Tab
        {
            internal string Name;
            internal Autodesk.Windows.RibbonTab Control;
            internal readonly List<RibbonPanel> Panels = new List<RibbonPanel>();
        }
        private readonly List<Tab> _tabs = new List<Tab>();

        /// <summary>A tab of the add-ins. A name that is already a tab of theirs is refused.</summary>
        internal void CreateTab(string tabName)
        {
            if (string.IsNullOrEmpty(tabName)) throw new Autodesk.Revit.Exceptions.ArgumentException("The tab name is empty.");
            if (_tabs.Any(t => t.Name == tabName)) throw new Autodesk.Revit.Exceptions.ArgumentException("A tab named \"" + tabName + "\" already exists.");
            var control = new Autodesk.Windows.RibbonTab { Name = tabName };
            Autodesk.Windows.ComponentManager.Ribbon.Tabs.Add(control);
            _tabs.Add(new Tab { Name = tabName, Control = control });
        }

        internal RibbonPanel CreatePanel(string tabName, string panelName)
        {
            var tab = _tabs.FirstOrDefault(t => t.Name == tabName)
                      ?? throw new Autodesk.Revit.Exceptions.ArgumentException("There is no tab named \"" + tabName + "\".");
            if (string.IsNullOrEmpty(panelName)) throw new Autodesk.Revit.Exceptions.ArgumentException("The panel name is empty.");
            if (tab.Panels.Any(p => p.Name == panelName)) throw new Autodesk.Revit.Exceptions.ArgumentException("The tab already has a panel named \"" + panelName + "\".");
            var panel = new RibbonPanel(panelName);
            tab.Panels.Add(panel);
            return panel;
        }

        /// <summary>The add-ins' panels on a tab of the ribbon, in the order made; none on a tab of the host's own.</summary>
        public List<RibbonPanel> GetRibbonPanels(string tabName)
        {
            var tab = _tabs.FirstOrDefault(t => t.Name == tabName);
            if (tab != null) return tab.Panels.ToList();
            if (Autodesk.Windows.ComponentManager.Ribbon.Tabs.Any(t => t.Name == tabName)) return new List<RibbonPanel>();
            throw new Autodesk.Revit.Exceptions.ArgumentException("There is no tab named \"" + tabName + "\".");
        }
    }

    public partial class RibbonPanel
    {
        private readonly List<RibbonItem> _items = new List<RibbonItem>();
        internal RibbonPanel(string name) { Name = name; }

        public string Name { get; }
        public bool Enabled { get; set; } = true;

        /// <summary>The panel's items in the order added (stacked ones too).</summary>
        public IList<RibbonItem> GetItems() => _items.ToList();

        /// <summary>Adds a push button, pull-down button or split button made from the data.</summary>
        public RibbonItem AddItem(RibbonItemData itemData)
        {
            var item = Make(itemData);
            _items.Add(item);
            return item;
        }

        /// <summary>Two or three items stacked in one column; given back in the order given.</summary>
        public IList<RibbonItem> AddStackedItems(RibbonItemData item1, RibbonItemData item2) => Stack(item1, item2);
        public IList<RibbonItem> AddStackedItems(RibbonItemData item1, RibbonItemData item2, RibbonItemData item3) => Stack(item1, item2, item3);

        private IList<RibbonItem> Stack(params RibbonItemData[] data)
        {
            var made = data.Select(Make).ToList();
            if (made.Select(i => i.Name).Distinct().Count() != made.Count) throw new Autodesk.Revit.Exceptions.ArgumentException("Stacked items need names of their own.");
            _items.AddRange(made);
            return made;
        }

        private RibbonItem Make(RibbonItemData data)
        {
            if (data == null) throw new Autodesk.Revit.Exceptions.ArgumentNullException("itemData");
            if (_items.Any(i => i.Name == data.Name)) throw new Autodesk.Revit.Exceptions.ArgumentException("The panel already has an item named \"" + data.Name + "\".");
            RibbonItem item;
            if (data is PushButtonData push) item = new PushButton(push);
            else if (data is SplitButtonData split) item = new SplitButton(split);
            else if (data is PulldownButtonData pulldown) item = new PulldownButton(pulldown);
            else throw new Autodesk.Revit.Exceptions.ArgumentException("This kind of item can't be added to a panel.");
            item.Panel = this;
            return item;
        }
    }

    public enum ContextualHelpType { Url = 1 }

    /// <summary>Where the help for an item is.</summary>
    public partial class ContextualHelp
    {
        internal readonly ContextualHelpType HelpType;
        internal readonly string HelpPath;
        public ContextualHelp(ContextualHelpType helpType, string helpPath) { HelpType = helpType; HelpPath = helpPath; }
    }

    // ---------------------------------------------------------------- what an item is made from
    public abstract partial class RibbonItemData
    {
        internal object ToolTipImageValue;
        internal ContextualHelp Help;
        protected RibbonItemData(string name) { Name = name; }
        public string Name { get; }
        public string ToolTip { get; set; }
        public string LongDescription { get; set; }
        public ImageSource ToolTipImage { get => (ImageSource)ToolTipImageValue; set => ToolTipImageValue = value; }
        public void SetContextualHelp(ContextualHelp contextualHelp) => Help = contextualHelp;
    }

    public abstract partial class ButtonData : RibbonItemData
    {
        internal object ImageValue, LargeImageValue;
        protected ButtonData(string name, string text) : base(name) { Text = text; }
        public string Text { get; set; }
        public ImageSource Image { get => (ImageSource)ImageValue; set => ImageValue = value; }
        public ImageSource LargeImage { get => (ImageSource)LargeImageValue; set => LargeImageValue = value; }
    }

    /// <summary>A button that runs the command class <paramref name="className"/> (full name) of the assembly file
    /// <paramref name="assemblyName"/>.</summary>
    public partial class PushButtonData : ButtonData
    {
        public PushButtonData(string name, string text, string assemblyName, string className) : base(name, text)
        {
            AssemblyName = assemblyName;
            ClassName = className;
        }
        public string AssemblyName { get; }
        public string ClassName { get; }
    }

    public partial class PulldownButtonData : ButtonData
    {
        public PulldownButtonData(string name, string text) : base(name, text) { }
    }

    public partial class SplitButtonData : PulldownButtonData
    {
        public SplitButtonData(string name, string text) : base(name, text) { }
    }

    // ---------------------------------------------------------------- the items on the ribbon
    public abstract partial class RibbonItem
    {
        internal object ToolTipImageValue;
        internal ContextualHelp Help;
        internal RibbonPanel Panel;
        internal RibbonItem(RibbonItemData data)
        {
            Name = data.Name;
            ToolTip = data.ToolTip;
            LongDescription = data.LongDescription;
            ToolTipImageValue = data.ToolTipImageValue;
            Help = data.Help;
        }

        public string Name { get; }
        public string ItemText { get; internal set; }
        public bool Enabled { get; set; } = true;
        public string ToolTip { get; set; }
        public string LongDescription { get; set; }
        public ImageSource ToolTipImage { get => (ImageSource)ToolTipImageValue; set => ToolTipImageValue = value; }
        public void SetContextualHelp(ContextualHelp contextualHelp) => Help = contextualHelp;
    }

    public abstract partial class RibbonButton : RibbonItem
    {
        internal object ImageValue, LargeImageValue;
        internal RibbonButton(ButtonData data) : base(data)
        {
            ItemText = data.Text;
            ImageValue = data.ImageValue;
            LargeImageValue = data.LargeImageValue;
        }
        public ImageSource Image { get => (ImageSource)ImageValue; set => ImageValue = value; }
        public ImageSource LargeImage { get => (ImageSource)LargeImageValue; set => LargeImageValue = value; }
    }

    public partial class PushButton : RibbonButton
    {
        internal PushButton(PushButtonData data) : base(data)
        {
            AssemblyName = data.AssemblyName;
            ClassName = data.ClassName;
        }
        public string AssemblyName { get; }
        public string ClassName { get; }
    }

    /// <summary>A button that drops down a list of push buttons.</summary>
    public partial class PulldownButton : RibbonButton
    {
        private readonly List<PushButton> _buttons = new List<PushButton>();
        internal PulldownButton(PulldownButtonData data) : base(data) { }

        public PushButton AddPushButton(PushButtonData buttonData)
        {
            if (buttonData == null) throw new Autodesk.Revit.Exceptions.ArgumentNullException(nameof(buttonData));
            if (_buttons.Any(b => b.Name == buttonData.Name)) throw new Autodesk.Revit.Exceptions.ArgumentException("The button already has an item named \"" + buttonData.Name + "\".");
            var button = new PushButton(buttonData) { Panel = Panel };
            _buttons.Add(button);
            return button;
        }

        public IList<PushButton> GetItems() => _buttons.ToList();
    }

    /// <summary>A pull-down button whose face runs its current item. When synchronized with the current item (the
    /// default), the item picked last becomes the current one; else the first item stays current.</summary>
    public partial class SplitButton : PulldownButton
    {
        private PushButton _current;
        internal SplitButton(SplitButtonData data) : base(data) { }

        public bool IsSynchronizedWithCurrentItem { get; set; } = true;

        public PushButton CurrentButton
        {
            get => _current != null && GetItems().Contains(_current) ? _current : GetItems().FirstOrDefault();
            set
            {
                if (value == null || !GetItems().Contains(value)) throw new Autodesk.Revit.Exceptions.ArgumentException("The button is not an item of this split button.");
                _current = value;
            }
        }
    }
}

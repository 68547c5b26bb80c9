// The example host's window (a stand-in for the host program's main window): the add-ins' ribbon as plain WinForms
// controls, a tab page per ribbon tab (in the order of the host's ribbon), a group box per panel, a tool-strip button
// per push button, a drop-down button per pull-down button and a split button per split button; disabled items (and
// disabled tabs) stay disabled. A click runs the button's command on the active document and shows a failed command's message. File menu:
// Save, Save As, Close; closing the window shuts the add-ins down.
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.Revit.UI;

namespace RevitHost
{
    public class HostWindow : Form
    {
        private readonly Host _host;

        public HostWindow(Host host)
        {
            _host = host;
            Size = new Size(1000, 240);
            StartPosition = FormStartPosition.CenterScreen;
            var file = new ToolStripMenuItem("&File");
            SaveItem = new ToolStripMenuItem("&Save", null, (s, e) => Save()) { ShortcutKeys = Keys.Control | Keys.S };
            SaveAsItem = new ToolStripMenuItem("Save &As...", null, (s, e) => SaveAsAsked());
            CloseItem = new ToolStripMenuItem("&Close", null, (s, e) => Close());
            file.DropDownItems.AddRange(new ToolStripItem[] { SaveItem, SaveAsItem, new ToolStripSeparator(), CloseItem });
            var menu = new MenuStrip();
            menu.Items.Add(file);
            Ribbon = new TabControl { Dock = DockStyle.Fill };
            Ribbon.SelectedIndexChanged += (s, e) =>
            {
                foreach (var tab in Autodesk.Windows.ComponentManager.Ribbon.Tabs) tab.IsActive = tab.Name == Ribbon.SelectedTab?.Text;
            };
            Controls.Add(Ribbon);
            Controls.Add(menu);
            MainMenuStrip = menu;
            FormClosed += (s, e) =>
            {
                var failures = _host.Shutdown();
                if (failures.Count > 0) MessageBox.Show(string.Join(Environment.NewLine, failures), "Shut-down");
            };
            ShowRibbon();
        }

        /// <summary>The ribbon: a tab page per tab holding the add-ins' panels.</summary>
        public TabControl Ribbon { get; }
        public ToolStripMenuItem SaveItem { get; }
        public ToolStripMenuItem SaveAsItem { get; }
        public ToolStripMenuItem CloseItem { get; }

        /// <summary>Builds the ribbon again from the session (tabs, panels, items and their enabled state) and shows
        /// the active document's name in the title.</summary>
        public void ShowRibbon()
        {
            var doc = _host.ActiveDocument;
            Text = (doc == null ? "(no document)" : string.IsNullOrEmpty(doc.PathName) ? "(new project)" : Path.GetFileName(doc.PathName)) + " - RevitHost";
            var selected = Ribbon.SelectedTab?.Text;
            Ribbon.TabPages.Clear();
            foreach (var tab in Autodesk.Windows.ComponentManager.Ribbon.Tabs.Where(t => t.IsVisible).GroupBy(t => t.Name).Select(g => g.First()))
            {
                var panels = _host.UIApplication.GetRibbonPanels(tab.Name);
                if (panels.Count == 0) continue;
                var page = new TabPage(tab.Name) { Enabled = tab.IsEnabled };
                var flow = new FlowLayoutPanel { Dock = DockStyle.Fill, AutoScroll = true, WrapContents = false };
                foreach (var panel in panels)
                {
                    var strip = new ToolStrip { Dock = DockStyle.None, AutoSize = true, CanOverflow = false, Location = new Point(6, 20),
                        GripStyle = ToolStripGripStyle.Hidden, Enabled = panel.Enabled };
                    foreach (var item in panel.GetItems()) strip.Items.Add(MakeItem(item));
                    var box = new GroupBox { Text = panel.Name, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, MinimumSize = new Size(120, 0) };
                    box.Controls.Add(strip);
                    flow.Controls.Add(box);
                }
                page.Controls.Add(flow);
                Ribbon.TabPages.Add(page);
                if (tab.Name == selected || (selected == null && tab.IsActive)) Ribbon.SelectedTab = page;
            }
        }

        private ToolStripItem MakeItem(RibbonItem item)
        {
            ToolStripItem made;
            if (item is SplitButton split)
            {
                var face = new ToolStripSplitButton(split.CurrentButton?.ItemText ?? split.ItemText);
                face.ButtonClick += (s, e) => { if (split.CurrentButton != null) Run(split.CurrentButton); };
                foreach (var button in split.GetItems())
                    face.DropDownItems.Add(MenuItem(button, () =>
                    {
                        if (split.IsSynchronizedWithCurrentItem) split.CurrentButton = button;
                        Run(button);
                    }));
                made = face;
            }
            else if (item is PulldownButton pulldown)
            {
                var face = new ToolStripDropDownButton(pulldown.ItemText);
                foreach (var button in pulldown.GetItems()) face.DropDownItems.Add(MenuItem(button, () => Run(button)));
                made = face;
            }
            else
            {
                var button = (PushButton)item;
                made = new ToolStripButton(button.ItemText, null, (s, e) => Run(button));
            }
            Describe(made, item);
            return made;
        }

        private static ToolStripMenuItem MenuItem(PushButton button, Action click)
        {
            var made = new ToolStripMenuItem(button.ItemText, null, (s, e) => click());
            Describe(made, button);
            return made;
        }

        private static void Describe(ToolStripItem made, RibbonItem item)
        {
            made.Name = item.Name;
            made.Tag = item;
            made.Enabled = item.Enabled;
            made.ToolTipText = string.Join(Environment.NewLine, new[] { item.ToolTip, item.LongDescription }.Where(t => !string.IsNullOrEmpty(t)));
        }

        /// <summary>Runs the button's command; a failed one's message is shown. The ribbon is shown again afterwards
        /// (a command may enable or disable items, or open another document).</summary>
        public void Run(PushButton button)
        {
            var result = _host.RunCommand(button, out var message);
            if (result == Result.Failed)
                MessageBox.Show(this, string.IsNullOrEmpty(message) ? "The command failed." : message, button.ItemText);
            BeginInvoke((Action)ShowRibbon);
        }

        /// <summary>Saves the active document to its file; a new project is saved as a file chosen first.</summary>
        public void Save()
        {
            var doc = _host.ActiveDocument;
            if (doc == null) return;
            if (string.IsNullOrEmpty(doc.PathName)) { SaveAsAsked(); return; }
            try { doc.Save(); }
            catch (Exception ex) { MessageBox.Show(this, ex.Message, "Save"); }
        }

        private void SaveAsAsked()
        {
            if (_host.ActiveDocument == null) return;
            using (var dialog = new SaveFileDialog { Filter = "Model files (*.xml)|*.xml|All files (*.*)|*.*", FileName = _host.ActiveDocument.PathName })
                if (dialog.ShowDialog(this) == DialogResult.OK) SaveAs(dialog.FileName);
        }

        /// <summary>Saves the active document as the given file, which it then stands in.</summary>
        public void SaveAs(string path)
        {
            var doc = _host.ActiveDocument;
            if (doc == null) return;
            try { doc.SaveAs(path); }
            catch (Exception ex) { MessageBox.Show(this, ex.Message, "Save As"); }
            ShowRibbon();
        }
    }
}

// The example host: a stand-in for the Revit host program's part towards its add-ins, not the host itself. It reads
// an add-in manifest, loads and starts the add-ins (IExternalApplication.OnStartup with a UIControlledApplication of
// the API stand-in), raises ApplicationInitialized, opens a model file or makes a new project (the API stand-in raises
// DocumentOpened / DocumentCreated), runs a ribbon button's command class on the open document (and then the host's
// command that it posted), and at the end closes the documents and shuts the add-ins down (OnShutdown). Where the
// runtime lacks WPF, it supplies the WPF image types that add-ins give its ribbon.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using RevitApplication = Autodesk.Revit.ApplicationServices.Application;

namespace RevitHost
{
    /// <summary>One application add-in of a manifest.</summary>
    public sealed class AddInEntry
    {
        public AddInEntry(string assemblyPath, string fullClassName, Guid addInId)
        {
            AssemblyPath = assemblyPath; FullClassName = fullClassName; AddInId = addInId;
        }
        public string AssemblyPath { get; }
        public string FullClassName { get; }
        public Guid AddInId { get; }
    }

    public class Host
    {
        /// <summary>The tabs of the host's own ribbon, which stand before the add-ins' tabs.</summary>
        public static readonly string[] OwnTabs =
        {
            "Architecture", "Structure", "Steel", "Systems", "Insert", "Annotate", "Analyze", "Massing & Site",
            "Collaborate", "View", "Manage", "Add-Ins", "Modify"
        };

        /// <summary>The host runs on WPF, whose image types add-ins hand to its ribbon; where the runtime has no WPF
        /// (Mono) it supplies them itself (wpf/PresentationCore.dll beside it).</summary>
        static Host()
        {
            AppDomain.CurrentDomain.AssemblyResolve += (s, e) =>
            {
                if (new AssemblyName(e.Name).Name != "PresentationCore") return null;
                var path = Path.Combine(Path.GetDirectoryName(typeof(Host).Assembly.Location), "wpf", "PresentationCore.dll");
                return File.Exists(path) ? Assembly.LoadFrom(path) : null;
            };
        }

        private readonly List<KeyValuePair<IExternalApplication, UIControlledApplication>> _started =
            new List<KeyValuePair<IExternalApplication, UIControlledApplication>>();
        private readonly List<string> _addInFolders = new List<string>();

        /// <summary>A session of the given version ("2019"): the host's own tabs go onto the ribbon.</summary>
        public Host(string versionNumber)
        {
            var tabs = Autodesk.Windows.ComponentManager.Ribbon.Tabs;
            foreach (var name in OwnTabs.Where(n => tabs.All(t => t.Name != n)))
                tabs.Add(new Autodesk.Windows.RibbonTab { Name = name });
            Application = new RevitApplication(versionNumber);
            UIApplication = new UIApplication(Application);
        }

        public RevitApplication Application { get; }
        public UIApplication UIApplication { get; }

        /// <summary>The active document; null when none is open.</summary>
        public Document ActiveDocument => UIApplication.ActiveUIDocument?.Document;

        /// <summary>The application add-ins of a manifest (<c>&lt;AddIn Type="Application"&gt;</c> with
        /// <c>&lt;Assembly&gt;</c>, <c>&lt;FullClassName&gt;</c> and <c>&lt;AddInId&gt;</c> or <c>&lt;ClientId&gt;</c>);
        /// assembly paths are resolved against the manifest's folder.</summary>
        public static List<AddInEntry> ReadManifest(string manifestPath)
        {
            var folder = Path.GetDirectoryName(Path.GetFullPath(manifestPath));
            var list = new List<AddInEntry>();
            foreach (var addIn in XDocument.Load(manifestPath).Root.Elements("AddIn"))
            {
                if (!string.Equals(((string)addIn.Attribute("Type"))?.Trim(), "Application", StringComparison.OrdinalIgnoreCase)) continue;
                var id = ((string)addIn.Element("AddInId") ?? (string)addIn.Element("ClientId") ?? "").Trim();
                list.Add(new AddInEntry(ResolvePath(((string)addIn.Element("Assembly") ?? "").Trim(), folder),
                    ((string)addIn.Element("FullClassName") ?? "").Trim(), Guid.TryParse(id, out var g) ? g : Guid.Empty));
            }
            return list;
        }

        /// <summary>A file path as written on Windows, found here: as it stands, with '/' for '\', against the base
        /// folders if relative, and last by its file name in the base folders. Unfound, it is given back with '/'.</summary>
        public static string ResolvePath(string path, params string[] baseFolders)
        {
            if (string.IsNullOrEmpty(path)) return path;
            var unix = path.Replace('\\', '/');
            if (File.Exists(unix)) return unix;
            if (File.Exists(path)) return path;
            var relative = !Path.IsPathRooted(unix) && !(unix.Length > 1 && unix[1] == ':');
            foreach (var folder in baseFolders)
            {
                if (relative && File.Exists(Path.Combine(folder, unix))) return Path.GetFullPath(Path.Combine(folder, unix));
                var byName = Path.Combine(folder, unix.Substring(unix.LastIndexOf('/') + 1));
                if (File.Exists(byName)) return byName;
            }
            return unix;
        }

        /// <summary>Loads the add-in and calls its OnStartup. Gives back null when it started, else why not (it is
        /// then not shut down either).</summary>
        public string StartAddIn(AddInEntry addIn)
        {
            IExternalApplication app;
            try
            {
                var type = Assembly.LoadFrom(addIn.AssemblyPath).GetType(addIn.FullClassName);
                if (type == null) return "The class " + addIn.FullClassName + " is not in " + addIn.AssemblyPath + ".";
                app = Activator.CreateInstance(type) as IExternalApplication;
                if (app == null) return addIn.FullClassName + " is not an external application.";
            }
            catch (Exception ex) { return "The add-in " + addIn.AssemblyPath + " can't be loaded: " + ex.Message; }
            _addInFolders.Add(Path.GetDirectoryName(Path.GetFullPath(addIn.AssemblyPath)));
            var ui = new UIControlledApplication(UIApplication, new AddInId(addIn.AddInId));
            try
            {
                var result = app.OnStartup(ui);
                if (result != Result.Succeeded) return addIn.FullClassName + ".OnStartup gave back " + result + ".";
            }
            catch (Exception ex) { return addIn.FullClassName + ".OnStartup failed: " + (ex.InnerException ?? ex); }
            _started.Add(new KeyValuePair<IExternalApplication, UIControlledApplication>(app, ui));
            return null;
        }

        /// <summary>Raised once every add-in has started.</summary>
        public void RaiseApplicationInitialized() => Application.RaiseApplicationInitialized();

        /// <summary>Opens the model file (DocumentOpened), or with none makes a new project (DocumentCreated).</summary>
        public Document Open(string modelPath) =>
            string.IsNullOrEmpty(modelPath) ? Application.NewProjectDocument(UnitSystem.Metric) : Application.OpenDocumentFile(Path.GetFullPath(modelPath));

        /// <summary>Runs the button's command class on the active document, after raising the ribbon's
        /// PreviewExecute. A command that throws has failed, with the exception as its message, but for the user's
        /// cancel (OperationCanceledException), which is cancelled. Once it has returned, the host takes the command
        /// that it posted (RunPostedCommand), so that the next command can post one.</summary>
        public Result RunCommand(PushButton button, out string message)
        {
            message = "";
            IExternalCommand command;
            try
            {
                var path = ResolvePath(button.AssemblyName, _addInFolders.ToArray());
                var type = Assembly.LoadFrom(path).GetType(button.ClassName);
                if (type == null) { message = "The class " + button.ClassName + " is not in " + path + "."; return Result.Failed; }
                command = Activator.CreateInstance(type) as IExternalCommand;
                if (command == null) { message = button.ClassName + " is not an external command."; return Result.Failed; }
            }
            catch (Exception ex) { message = "The command's assembly " + button.AssemblyName + " can't be loaded: " + ex.Message; return Result.Failed; }
            Result result;
            try
            {
                Autodesk.Windows.ComponentManager.RaisePreviewExecute(button);
                result = command.Execute(new ExternalCommandData(UIApplication), ref message, new ElementSet());
            }
            catch (Autodesk.Revit.Exceptions.OperationCanceledException) { result = Result.Cancelled; }
            catch (Exception ex) { message = ex.ToString(); result = Result.Failed; }
            UIApplication.RunPostedCommand();
            return result;
        }

        /// <summary>Closes the open documents (unsaved changes are dropped) and calls each started add-in's
        /// OnShutdown, in the order started. Gives back the failures.</summary>
        public List<string> Shutdown()
        {
            var failures = new List<string>();
            Document doc;
            while ((doc = ActiveDocument) != null)
            {
                try { doc.Close(false); }
                catch (Exception ex) { failures.Add("The document " + doc.PathName + " can't be closed: " + ex.Message); break; }
            }
            foreach (var started in _started)
            {
                try
                {
                    var result = started.Key.OnShutdown(started.Value);
                    if (result != Result.Succeeded) failures.Add(started.Key.GetType().FullName + ".OnShutdown gave back " + result + ".");
                }
                catch (Exception ex) { failures.Add(started.Key.GetType().FullName + ".OnShutdown failed: " + ex.Message); }
            }
            _started.Clear();
            // the session ends: so do the updaters and command bindings that its add-ins registered
            UpdaterRegistry.EndSession();
            UIApplication.EndSession();
            return failures;
        }
    }
}

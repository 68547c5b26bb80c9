// The example host's start (a stand-in for the host program):
//   mono RevitHost.exe <manifest.addin | assembly.dll FullClassName> [model.xml]
// It plays the version of the Addins\<version> folder that holds the manifest, else 2019. It starts the add-ins,
// raises ApplicationInitialized, opens the model file (or makes a new project) and shows its window until closed.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace RevitHost
{
    public static class Program
    {
        [STAThread]
        public static int Main(string[] args)
        {
            var manifest = args.Length > 0 && args[0].EndsWith(".addin", StringComparison.OrdinalIgnoreCase);
            if (args.Length == 0 || (!manifest && args.Length < 2))
            {
                Console.Error.WriteLine("usage: RevitHost.exe <manifest.addin | assembly.dll FullClassName> [model.xml]");
                return 2;
            }
            List<AddInEntry> addIns;
            string model, version = "2019";
            if (manifest)
            {
                addIns = Host.ReadManifest(args[0]);
                model = args.Length > 1 ? args[1] : null;
                var folder = Path.GetFileName(Path.GetDirectoryName(Path.GetFullPath(args[0])));
                if (Regex.IsMatch(folder, @"^\d{4}$")) version = folder;
            }
            else
            {
                addIns = new List<AddInEntry> { new AddInEntry(Path.GetFullPath(args[0]), args[1], Guid.Empty) };
                model = args.Length > 2 ? args[2] : null;
            }

            Application.EnableVisualStyles();
            var host = new Host(version);
            foreach (var addIn in addIns)
            {
                var failure = host.StartAddIn(addIn);
                if (failure != null) MessageBox.Show(failure, "Add-in start-up");
            }
            host.RaiseApplicationInitialized();
            try { host.Open(model); }
            catch (Exception ex) { MessageBox.Show(ex.Message, "Open " + model); }
            Application.Run(new HostWindow(host));
            return 0;
        }
    }
}

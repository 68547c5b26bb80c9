using System.Diagnostics;
using System.IO;
using Microsoft.Win32;
using NUnit.Framework;

namespace CsTests
{
    /// <summary>S3: CopyApp.exe registers the add-in for the Revit versions given on its command line.</summary>
    [TestFixture]
    public class CopyAppTests
    {
        private string root;

        [SetUp]
        public void MakeMachine()
        {
            root = Path.Combine(Path.GetTempPath(), "copyapp-" + Path.GetRandomFileName());
            Directory.CreateDirectory(root);
        }

        [TearDown]
        public void RemoveMachine()
        {
            Registry.LocalMachine.DeleteSubKeyTree(@"SOFTWARE\Autodesk", false);
            Directory.Delete(root, true);
        }

        private static void SetMachineValue(string key, string name, string value)
        {
            using (var k = Registry.LocalMachine.CreateSubKey(key))
            {
                k.SetValue(name, value);
                k.Flush();
            }
        }

        private static int RunCopyApp(string appDir, string home, string args)
        {
            var start = new ProcessStartInfo("mono", "CopyApp.exe " + args) { WorkingDirectory = appDir, UseShellExecute = false };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            start.EnvironmentVariables["HOME"] = home;
            using (var p = Process.Start(start))
            {
                p.WaitForExit();
                return p.ExitCode;
            }
        }

        [Test]
        public void WritesTheManifestTemplateAndConfigForEachVersion()
        {
            // the machine: Common AppData with Revit's add-in folders, and an installed Revit 2019
            string appData = Path.Combine(root, "ProgramData"), revit2019 = Path.Combine(root, "Revit 2019");
            string addins = Path.Combine(appData, "Autodesk", "Revit", "Addins");
            Directory.CreateDirectory(Path.Combine(addins, "2019"));
            Directory.CreateDirectory(Path.Combine(addins, "2020"));
            File.WriteAllText(Path.Combine(addins, "2019", "RevitWELSAVIO(Ixrevik).addin"), "old");
            Directory.CreateDirectory(revit2019);
            string shellFolders = @"SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders";
            SetMachineValue(shellFolders, "Common AppData", appData);
            SetMachineValue(@"SOFTWARE\Autodesk\Revit\2019\REVIT-05:0804", "InstallationLocation", revit2019);
            // the files beside the exe
            string app = Path.Combine(root, "app");
            Directory.CreateDirectory(Path.Combine(app, "Revit2019"));
            foreach (var f in new[] { "CopyApp.exe", "libshell32.so" })
                File.Copy(Path.Combine(TestContext.CurrentContext.TestDirectory, f), Path.Combine(app, f));
            File.WriteAllText(Path.Combine(app, "Revit2019", "星源样板.rte"), "template");
            File.WriteAllText(Path.Combine(app, "e4ncli.ini"), "[cli]");

            try
            {
                Assert.AreEqual(0, RunCopyApp(app, root, "Revit2019,Revit2020"));
            }
            finally
            {
                Registry.LocalMachine.DeleteSubKeyTree(shellFolders, false);
            }

            foreach (var version in new[] { "2019", "2020" })
            {
                string manifest = File.ReadAllText(Path.Combine(addins, version, "Ixrevik.addin"));
                StringAssert.Contains("<Assembly>" + app + "\\UIClassIxrevik.dll</Assembly>", manifest);
                StringAssert.Contains("<FullClassName>UIClassIxrevik.RibbonAddClass</FullClassName>", manifest);
            }
            Assert.IsFalse(File.Exists(Path.Combine(addins, "2019", "RevitWELSAVIO(Ixrevik).addin")));
            Assert.AreEqual("template", File.ReadAllText(Path.Combine(appData, "Autodesk", "RVT 2019", "Templates", "China", "星源样板.rte")));
            Assert.IsTrue(Directory.Exists(Path.Combine(appData, "Autodesk", "RVT 2020", "Templates", "China")));
            Assert.AreEqual("[cli]", File.ReadAllText(Path.Combine(revit2019, "e4ncli.ini")));
        }
    }
}

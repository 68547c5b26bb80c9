/*
 * Installs a Revit add-in from the folder holding this executable. Main reads a comma-separated
 * list of versions from the first command-line argument. For each version it copies a project
 * template into Common AppData. When the registry gives that version's install location, it also
 * copies an ini file there. It then sets the DefaultIcon for .cxt files under HKEY_CURRENT_USER
 * and writes an Ixrevik.addin manifest into every subfolder of the Revit Addins folder, pointing
 * at UIClassIxrevik.dll in the executable's folder.
 */
#pragma warning disable
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32;

namespace CopyApp
{
    /// <summary>
    /// Marked as a Visual Basic standard module: a sealed class whose members are all static and
    /// are called through Module1.
    /// </summary>
    [StandardModule]
    internal sealed class Module1
    {
        /// <summary>
        /// Both item arguments are declared as int, and RegICO passes zero for them and for the
        /// flags.
        /// </summary>
        [DllImport("shell32.dll", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern void SHChangeNotify(int wEventId, int uFlags, int dwItem1, int dwItem2);

        [STAThread]
        public static void Main()
        {
            // Starts empty, so with no arguments the per-version loop does nothing, but the icon
            // and add-in steps still run.
            List<string> versions = new List<string>();
            if (My.MyProject.Application.CommandLineArgs.Count > 0)
            {
                // Example: the argument "Revit2019,2020" gives ["Revit2019", "2020"]; the helpers
                // strip "Revit" from each entry, so both forms name version 2019 or 2020.
                versions = My.MyProject.Application.CommandLineArgs[0].ToString().Split(new char[]
                {
                    ','
                }).ToList<string>();
                versions.Distinct<string>();
            }
            // Every source file (template, ini, DLL path, icon) is resolved against the folder of
            // this executable, not against the working directory.
            string directoryName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            IEnumerator<string> enumerator = versions.GetEnumerator();
            while (enumerator.MoveNext())
            {
                string version = enumerator.Current;
                // The template copy runs even when the version is not installed; it only needs the
                // source template to exist.
                Module1.copyRevitModle(version, directoryName);
                string startupPath = Module1.GetStartupPath(version);
                // An empty startup path means the version is not found in the registry, so the
                // ini copy is skipped for it.
                if (!string.IsNullOrEmpty(startupPath))
                {
                    Module1.copyclicfg(startupPath, directoryName);
                }
            }
            Module1.RegICO(directoryName);
            // Revit's add-in folders sit under Common AppData (C:\ProgramData on Windows); GetDirectories
            // throws if the folder is absent, so the add-in step then never runs.
            string[] directories = Directory.GetDirectories(Module1.GetAppData() + "\\Autodesk\\Revit\\Addins\\");
            for (int i = 0; i < directories.Length; i++)
            {
                string dirpath = directories[i];
                Module1.CopyAddin(dirpath);
            }
        }

        /// <summary>
        /// Deletes any RevitWELSAVIO(Ixrevik).addin in the folder, then writes Ixrevik.addin. Its
        /// Assembly element holds the absolute path of UIClassIxrevik.dll next to this executable,
        /// so the DLL must stay in that folder after install. dirpath is joined with Visual Basic's
        /// object concatenation and then converted to a string.
        /// </summary>
        private static void CopyAddin(object dirpath)
        {
            string directoryName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            if (File.Exists(Conversions.ToString(Operators.ConcatenateObject(dirpath, "\\RevitWELSAVIO(Ixrevik).addin"))))
            {
                File.Delete(Conversions.ToString(Operators.ConcatenateObject(dirpath, "\\RevitWELSAVIO(Ixrevik).addin")));
            }
            // FullClassName must name a class inside UIClassIxrevik.dll, and the AddInId GUID
            // identifies this add-in in the manifest.
            string[] contents = new string[]
            {
                "<?xml version='1.0' encoding='utf-8'?>",
                "<RevitAddIns>",
                "<AddIn Type = 'Application' >",
                "<Name>External Tool</Name>",
                "<Assembly>" + directoryName + "\\UIClassIxrevik.dll</Assembly>",
                " <AddInId>e0a2d7a5-030b-4d4e-8689-8406903ea988</AddInId>",
                "<FullClassName>UIClassIxrevik.RibbonAddClass</FullClassName>",
                "<VendorId>ADSK</VendorId>",
                "<VendorDescription>Autodesk, www.autodesk.com</VendorDescription>",
                "</AddIn>",
                "</RevitAddIns>"
            };
            string path = Conversions.ToString(Operators.ConcatenateObject(dirpath, "\\Ixrevik.addin"));
            // WriteAllLines overwrites any existing Ixrevik.addin, so reruns leave one manifest
            // per folder.
            File.WriteAllLines(path, contents);
        }

        private static void Writeaddin(string dirpath, string dirfilename, string srcfilename, string Assemblyvalue)
        {
        }

        /// <summary>
        /// Creates a desktop shortcut to Welcome.exe through the Windows Script Host COM object.
        /// </summary>
        private static void CreateLNK()
        {
            // Location ends with the executable's file name, so appending "\\.." steps up to its
            // folder when Windows resolves the path.
            string appFolder = Assembly.GetExecutingAssembly().Location + "\\..";
            // Creates the COM object registered under this CLSID and casts it to WshShell.
            IWshRuntimeLibrary.WshShell shell = (IWshRuntimeLibrary.WshShell)Activator.CreateInstance(Marshal.GetTypeFromCLSID(new Guid("72C24DD5-D70A-438B-8A42-98424B88AFB8")));
            IWshRuntimeLibrary.IWshShortcut shortcut = (IWshRuntimeLibrary.IWshShortcut)shell.CreateShortcut(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) + "//星源BIM算量.lnk");
            shortcut.TargetPath = appFolder + "\\Welcome.exe";
            // The working directory is this process's current directory at run time, not the
            // folder of Welcome.exe.
            shortcut.WorkingDirectory = Environment.CurrentDirectory;
            // 1 is the normal, focused window style described on IWshShortcut.WindowStyle.
            shortcut.WindowStyle = 1;
            shortcut.Description = "星源BIM算量";
            shortcut.IconLocation = appFolder + "\\Welcome.exe";
            shortcut.Save();
        }

/// <summary>
/// 拷贝三控件
/// </summary>
        private static void CopyThreeControl()
        {
            // The result is only a drive prefix such as "C:", so PelviNia lands at the drive root;
            // an empty result makes CreateDirectory throw.
            string porgramFiles = Module1.GetPorgramFiles();
            if (!Directory.Exists(porgramFiles))
            {
                Directory.CreateDirectory(porgramFiles);
            }
            // PelviNia is relative, so it is read from the working directory; isover false keeps
            // files already present at the target.
            Module1.CopyDireFiles(porgramFiles, "PelviNia", false);
            string text = porgramFiles + "\\PelviNia\\MXCadLib\\MxDrawX.ocx";
            // /s keeps regsvr32 silent and /i also calls the control's install entry point; the
            // quotes keep a path with spaces intact.
            text = "regsvr32 /i /s \"" + text + "\"";
            Module1.cmd(text);
        }

        /// <summary>
        /// 注册DLL
        /// </summary>
        /// <param name="path"></param>
        private static void Reg(string path)
        {
            // Only writes a one-line batch file in the current working directory; the command in
            // it is not run here.
            string batchFile = "注册梦想CAD.bat";
            if (!File.Exists(batchFile))
            {
                File.CreateText(batchFile).Dispose();
            }
            File.WriteAllLines(batchFile, new string[]
            {
                "regsvr32 " + path
            });
        }

        /// <summary>
        /// CMD命令
        /// </summary>
        /// <param name="cmdstr"></param>
        private static void cmd(string cmdstr)
        {
            // Runs one command line by writing it to cmd.exe's standard input, then writes "exit"
            // so the shell ends and WaitForExit returns.
            Process process = new Process();
            process.StartInfo.FileName = "cmd.exe";
            process.StartInfo.UseShellExecute = false;
            process.StartInfo.RedirectStandardInput = true;
            process.StartInfo.RedirectStandardOutput = true;
            process.StartInfo.RedirectStandardError = true;
            process.StartInfo.CreateNoWindow = true;
            process.Start();
            process.StandardInput.WriteLine(cmdstr);
            // Setting AutoFlush to true also flushes the first line, so both lines reach cmd.exe
            // before the wait.
            process.StandardInput.AutoFlush = true;
            process.StandardInput.WriteLine("exit");
            process.WaitForExit();
            process.Close();
        }

        /// <summary>
        /// Recurses through the source tree, keeping dirpath fixed as the target root while dire
        /// walks down through each subdirectory.
        /// </summary>
        private static void CopyDireFiles(string dirpath, string dire, bool isover)
        {
            // Files are copied to dirpath joined with the source path as given, so a relative
            // source such as "PelviNia\Sub" maps to "dirpath\PelviNia\Sub".
            Module1.CopyFiles(dirpath + "\\" + dire, dire, isover);
            // Subdirectory paths come back prefixed with dire, e.g. "PelviNia\MXCadLib", so the
            // recursive call targets dirpath\PelviNia\MXCadLib.
            string[] directories = Directory.GetDirectories(dire);
            if (directories != null)
            {
                // With no subdirectories lastIndex is -1 and the loop body never runs.
                int lastIndex = unchecked(directories.Length - 1);
                for (int i = 0; i <= lastIndex; i = checked(i + 1))
                {
                    Module1.CopyDireFiles(dirpath, directories[i], isover);
                }
            }
        }
        /// <summary>
        /// 拷贝文件
        /// </summary>
        /// <param name="dirpath"></param>
        /// <param name="dire"></param>
        /// <param name="isover"></param>
        private static void CopyFiles(string dirpath, string dire, bool isover)
        {
            if (!Directory.Exists(dirpath))
            {
                Directory.CreateDirectory(dirpath);
            }
            string[] files = Directory.GetFiles(dire);
            if (files != null)
            {
                int lastIndex = unchecked(files.Length - 1);
                int index = 0;
                while (index <= lastIndex)
                {
                    // Keeps the text after the last backslash; a path with no backslash gives
                    // index -1+1=0, which is the whole string.
                    string fileName = files[index].Substring(checked(files[index].LastIndexOf("\\") + 1));
                    // When isover is true, existing target files are overwritten; when false, only
                    // files missing from the target are copied.
                    if (isover)
                    {
                        File.Copy(files[index], dirpath + "\\" + fileName, isover);
                    }
                    else
                    {
                        if (!File.Exists(dirpath + "\\" + fileName))
                        {
                            File.Copy(files[index], dirpath + "\\" + fileName, isover);
                        }
                    }
                    index = checked(index + 1);
                }
            }
        }
        /// <summary>
        /// 注册图标
        /// </summary>
        /// <param name="path"></param>
        private static void RegICO(string path)
        {
            // The ",0" suffix picks the first icon in the file; e.g. "D:\App" becomes
            // "D:\App\welcomePc\cxt.ico,0".
            path += "\\welcomePc\\cxt.ico,0";
            // The key sits under the current user's Classes, so other users are unaffected; the
            // empty value name sets the key's default value.
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\\Software\\Classes\\.cxt\\DefaultIcon", "", path);
            // Called only after the registry write, so the shell is notified once the new
            // DefaultIcon is in place.
            Module1.SHChangeNotify(134217728, 0, 0, 0);
        }
        /// <summary>
        /// 获取AppData的目录
        /// </summary>
        /// <returns></returns>
        private static string GetAppData()
        {
            // Reads the machine-wide Common AppData folder from Explorer's Shell Folders key; a
            // missing key leaves registryKey null, and the GetValue call then throws.
            string name = "SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Explorer\\Shell Folders";
            RegistryKey registryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(name, false);
            string result = Conversions.ToString(RuntimeHelpers.GetObjectValue(registryKey.GetValue("Common AppData")));
            registryKey.Close();
            return result;
        }
        /// <summary>
        /// 获取計算機盤符
        /// </summary>
        /// <returns></returns>
        private static string GetPorgramFiles()
        {
            string name = "SOFTWARE\\Microsoft\\Windows\\CurrentVersion";
            RegistryKey registryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(name, false);
            string result;
            if (registryKey == null)
            {
                result = "";
            }
            else
            {
                // A missing value makes ToString throw; otherwise only the first two characters
                // are kept, e.g. "C:\Program Files (x86)" gives "C:".
                string programFilesDir = registryKey.GetValue("ProgramFilesDir (x86)").ToString();
                registryKey.Close();
                result = programFilesDir.Substring(0, 2);
            }
            return result;
        }

        /// <summary>
        /// 拷贝样板
        /// </summary>
        /// <param name="revitbb"></param>
        private static void copyRevitModle(string revitbb, string path)
        {
            // For "Revit2020" the source is <exe folder>\Revit2020\<template>.rte and the target
            // is <Common AppData>\Autodesk\RVT 2020\Templates\China.
            string version = revitbb.Replace("Revit", "");
            string sourceTemplate = path + "\\Revit" + version + "\\星源样板.rte";
            string appData = Module1.GetAppData();
            string templateFolder = appData + "\\Autodesk\\RVT " + version + "\\Templates\\China";
            // The target folder is created even when there is no source template to copy.
            if (!Directory.Exists(templateFolder))
            {
                Directory.CreateDirectory(templateFolder);
            }
            string targetTemplate = templateFolder + "\\星源样板.rte";
            if (File.Exists(sourceTemplate))
            {
                File.Copy(sourceTemplate, targetTemplate, true);
            }
        }
        /// <summary>
        /// 获取Revit安装路径
        /// </summary>
        /// <param name="revitbb"></param>
        /// <returns></returns>

        private static string GetStartupPath(string revitbb)
        {
            // For "Revit2020" this opens SOFTWARE\Autodesk\Revit\2020\REVIT-05:0804 under HKLM and
            // returns its InstallationLocation, or "" when the key or the value is missing.
            string version = revitbb.Replace("Revit", "");
            string name = "SOFTWARE\\Autodesk\\Revit\\" + version + "\\REVIT-05:0804";
            RegistryKey registryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(name, false);
            string result;
            if (registryKey == null)
            {
                result = "";
            }
            else
            {
                if (registryKey.GetValue("InstallationLocation") == null)
                {
                    result = "";
                }
                else
                {
                    string installationLocation = registryKey.GetValue("InstallationLocation").ToString();
                    registryKey.Close();
                    result = installationLocation;
                }
            }
            return result;
        }
        /// <summary>
        /// 拷贝e4ncli.ini配置
        /// </summary>
        /// <param name="revitpath"></param>
        /// <param name="path"></param>
        private static void copyclicfg(string revitpath, string path)
        {
            // Overwrites any ini already in the install location; if the source ini is missing,
            // nothing is copied.
            string sourceIni = path + "\\e4ncli.ini";
            string targetIni = revitpath + "\\e4ncli.ini";
            if (File.Exists(sourceIni))
            {
                File.Copy(sourceIni, targetIni, true);
            }
        }

        /// <summary>
        /// Copies each file of one folder into a data folder under the current working directory
        /// chosen by its extension; a missing folder returns at once.
        /// </summary>
        private static void copyQYFile(string direpath)
        {
            if (!Directory.Exists(direpath))
            {
                return;
            }
            string[] files = Directory.GetFiles(direpath);
            if (files == null)
            {
                return;
            }
            int lastIndex = unchecked(files.Length - 1);
            for (int i = 0; i <= lastIndex; i = checked(i + 1))
            {
                string file = files[i];
                // The extension is taken from the last dot anywhere in the full path; a path with
                // no dot gives -1, and Substring then throws.
                string extension = file.Substring(file.LastIndexOf("."));
                // Cuts at the first backslash, so "D:\Lib\a.qdk" gives "Lib\a.qdk", and that
                // subpath is appended to the target folder.
                string fileName = file.Substring(checked(file.IndexOf('\\') + 1));
                // CompareString with false compares binary, so ".QDK" does not match ".qdk".
                if (Operators.CompareString(extension, ".qdk", false) == 0)
                {
                    File.Copy(files[i], ".\\Data\\清单库\\" + fileName, true);
                }
                if (Operators.CompareString(extension, ".cxt", false) == 0)
                {
                    File.Copy(files[i], ".\\Data\\CSPDB\\" + fileName, true);
                }
                // Each test is a separate if, so a .cr path holding both markers is copied to both
                // folders, and one holding neither is skipped.
                if (Operators.CompareString(extension, ".cr", false) == 0 && file.Contains("计算规则"))
                {
                    File.Copy(files[i], ".\\CCalcRule\\" + fileName, true);
                }
                if (Operators.CompareString(extension, ".cr", false) == 0 && file.Contains("企业清单"))
                {
                    File.Copy(files[i], ".\\QDCalcRule\\" + fileName, true);
                }
                if (Operators.CompareString(extension, ".xml", false) == 0)
                {
                    File.Copy(files[i], ".\\PropertyConfig\\" + fileName, true);
                }
                if (Operators.CompareString(extension, ".sdf", false) == 0)
                {
                    File.Copy(files[i], ".\\Data\\Default\\" + fileName, true);
                }
            }
        }
    }
}

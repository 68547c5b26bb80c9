// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 066 CxFmRevitBase calls: a task dialog that asks with common buttons (shown as a message box).
using System;

namespace Autodesk.Revit.UI
{
    [Flags]
    public enum TaskDialogCommonButtons { None = 0, Ok = 1, Yes = 2, No = 4, Cancel = 8, Retry = 16, Close = 32 }

    public partial class TaskDialog
    {
        /// <summary>Asks in a message box with the buttons given (Yes/No, OK/Cancel, …) and gives the one pressed.</summary>
        public static TaskDialogResult Show(string title, string mainInstruction, TaskDialogCommonButtons buttons)
        {
            bool yes = (buttons & TaskDialogCommonButtons.Yes) != 0, no = (buttons & TaskDialogCommonButtons.No) != 0;
            bool ok = (buttons & TaskDialogCommonButtons.Ok) != 0, cancel = (buttons & TaskDialogCommonButtons.Cancel) != 0;
            var kind = yes && no && cancel ? System.Windows.Forms.MessageBoxButtons.YesNoCancel
                : yes && no ? System.Windows.Forms.MessageBoxButtons.YesNo
                : ok && cancel ? System.Windows.Forms.MessageBoxButtons.OKCancel
                : System.Windows.Forms.MessageBoxButtons.OK;
            switch (System.Windows.Forms.MessageBox.Show(mainInstruction, title, kind))
            {
                case System.Windows.Forms.DialogResult.Yes: return TaskDialogResult.Yes;
                case System.Windows.Forms.DialogResult.No: return TaskDialogResult.No;
                case System.Windows.Forms.DialogResult.Cancel: return TaskDialogResult.Cancel;
                case System.Windows.Forms.DialogResult.OK: return ok ? TaskDialogResult.Ok : TaskDialogResult.Close;
                default: return TaskDialogResult.Close;
            }
        }
    }
}

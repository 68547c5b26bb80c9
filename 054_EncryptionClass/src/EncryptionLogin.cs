/*
 * Runs as a Revit external command that opens a window for the active document unless a form with
 * the same name is already open. Execute creates the form and asks IsOpen to scan the
 * application's open forms. On a match, the existing window is raised and nothing new is shown.
 * Otherwise, the form is filled from the document through InitData and shown modelessly.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;

using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;


namespace EncryptionClass
{
    /// <summary>
    /// Manual transaction mode means Revit opens no transaction for this command, so any document
    /// change must start its own.
    /// </summary>
    [Autodesk.Revit.Attributes.TransactionAttribute(Autodesk.Revit.Attributes.TransactionMode.Manual)]
    [Autodesk.Revit.Attributes.RegenerationAttribute(Autodesk.Revit.Attributes.RegenerationOption.Manual)]
    [Autodesk.Revit.Attributes.JournalingAttribute(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)]
    class EncryptionLogin : IExternalCommand
    {
        public Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
        {
            UIDocument uIDocument = commandData.Application.ActiveUIDocument;
            Document document = uIDocument.Document;

            IntPtr pHandle = Process.GetCurrentProcess().MainWindowHandle;
            System.Windows.Forms.IWin32Window win = System.Windows.Forms.Control.FromHandle(pHandle);


            EncryptionForm classification = new EncryptionForm();
            if (IsOpen(classification))
                return Result.Succeeded;

            classification.InitData(document);
            classification.Show(win);

            return Result.Succeeded;
        }

        /// <summary>
        /// 判断窗体是否打开
        /// </summary>
        /// <param name="form"></param>
        /// <returns></returns>
        public bool IsOpen(System.Windows.Forms.Form form)
        {
            bool isOpen = false;
            foreach (System.Windows.Forms.Form openForm in System.Windows.Forms.Application.OpenForms)
            {
                // Matching is by Name alone: the first open form with that name is set TopMost and
                // the loop stops.
                if (openForm.Name == form.Name)
                {
                    openForm.TopMost = true;
                    isOpen = true;
                    break;
                }
            }
            return isOpen;
        }

    }
}

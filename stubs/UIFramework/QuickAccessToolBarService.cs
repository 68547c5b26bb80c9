// Stand-in for the Revit host's UI framework (UIFrameworkServices), written from the calls this program makes; not the
// maker's code. The quick access toolbar's undo button: the undo list of the session's active document (the committed
// transactions that the Revit API stand-in records), read and undone. The stand-in keeps no redo list.
using System.Collections.ObjectModel;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace UIFrameworkServices
{
    public static class QuickAccessToolBarService
    {
        private static Document Active => UIApplication.Session?.ActiveUIDocument?.Document;

        /// <summary>The names of the undo list's entries (isUndo), oldest first, so the last one is what the undo
        /// button undoes next; of the redo list (not isUndo), which the stand-in doesn't keep: empty.</summary>
        public static ObservableCollection<string> collectUndoRedoItems(bool isUndo)
        {
            var items = new ObservableCollection<string>();
            var doc = Active;
            if (isUndo && doc != null)
                foreach (var name in doc.UndoNames()) items.Add(name);
            return items;
        }

        /// <summary>Undoes (isUndo) the latest <paramref name="count"/> entries of the active document's undo list.
        /// Redo isn't kept here: asking for it fails.</summary>
        public static void performMultipleUndoRedoOperations(bool isUndo, int count)
        {
            if (!isUndo) throw new Autodesk.Revit.Exceptions.InvalidOperationException("There is nothing to redo.");
            var doc = Active;
            if (doc == null) throw new Autodesk.Revit.Exceptions.InvalidOperationException("No document is open.");
            doc.UndoLatest(count);
        }
    }
}

// Stand-in for the Revit API UI (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 015 GarsaFen calls: binding a handler to one of the host's own commands, so that the add-in runs just before the
// host's command (015 lets the user sketch detail lines, then reads them). The host here has no commands of its own;
// a posted command is kept (PostedCommands) and RunPostedCommand lets the host (or a test) run it, which raises the
// binding's BeforeExecuted first.
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI.Events;

namespace Autodesk.Revit.UI
{
    /// <summary>The add-in's handlers bound to one command of the host.</summary>
    public partial class AddInCommandBinding
    {
        internal AddInCommandBinding(RevitCommandId commandId) { RevitCommandId = commandId; }
        public RevitCommandId RevitCommandId { get; }
        public event EventHandler<BeforeExecutedEventArgs> BeforeExecuted;
        internal bool RaiseBeforeExecuted(UIApplication app, Document doc)
        {
            var args = new BeforeExecutedEventArgs(RevitCommandId, doc);
            BeforeExecuted?.Invoke(app, args);
            return args.Cancel;
        }
    }

    public partial class RevitCommandId
    {
        /// <summary>Whether an add-in has bound handlers to the command.</summary>
        public bool HasBinding => UIApplication.Bindings.ContainsKey(Id);
    }

    public partial class UIApplication
    {
        internal static readonly Dictionary<int, AddInCommandBinding> Bindings = new Dictionary<int, AddInCommandBinding>();

        public AddInCommandBinding CreateAddInCommandBinding(RevitCommandId commandId)
        {
            if (commandId == null) throw new Autodesk.Revit.Exceptions.ArgumentNullException(nameof(commandId));
            if (Bindings.ContainsKey(commandId.Id))
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("The command is already bound.");
            var b = new AddInCommandBinding(commandId);
            Bindings[commandId.Id] = b;
            return b;
        }

        public void RemoveAddInCommandBinding(RevitCommandId commandId)
        {
            if (commandId == null) throw new Autodesk.Revit.Exceptions.ArgumentNullException(nameof(commandId));
            Bindings.Remove(commandId.Id);
        }

        /// <summary>Not in the host's API: for the host or a test, runs the first posted command; an add-in's binding
        /// to it runs before (BeforeExecuted). Returns false when none is posted or a handler cancelled it.</summary>
        public bool RunPostedCommand()
        {
            if (PostedCommands.Count == 0) return false;
            var id = PostedCommands[0];
            PostedCommands.RemoveAt(0);
            if (Bindings.TryGetValue(id.Id, out var b))
                return !b.RaiseBeforeExecuted(this, ActiveUIDocument?.Document);
            return true;
        }
    }
}

namespace Autodesk.Revit.UI.Events
{
    /// <summary>What an add-in learns before a bound command of the host runs; Cancel stops the command.</summary>
    public partial class BeforeExecutedEventArgs : EventArgs
    {
        public BeforeExecutedEventArgs(RevitCommandId commandId, Document document)
        {
            CommandId = commandId;
            ActiveDocument = document;
        }
        public RevitCommandId CommandId { get; }
        public Document ActiveDocument { get; }
        public bool Cancel { get; set; }
    }
}

namespace Autodesk.Revit.UI
{
    // What 015 GarsaFen sets on a task dialog before showing it (its message box shows the title as given).
    public partial class TaskDialog
    {
        public TaskDialogCommonButtons CommonButtons { get; set; }
        public bool TitleAutoPrefix { get; set; } = true;
    }
}

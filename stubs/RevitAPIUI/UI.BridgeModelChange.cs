// Stand-in for the Revit API UI (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 036 BridgeModelChange calls: posting one of the host's own commands to run after the current command ends
// (this host has no commands of its own to run, so a posted command is only kept, PostedCommands, until the host takes
// it); picks answered one after another, then cancelled (QueuePicks, for the host or a test as the user).
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI
{
    /// <summary>A command of the host that can be posted, by its number.</summary>
    public enum PostableCommand
    {
        // 068
        AlignedDimension = 1, LinearDimension = 2, AngularDimension = 3, RadialDimension = 4, DiameterDimension = 5,
        ArcLengthDimension = 6, SpotElevation = 7, SpotSlope = 8, SpotCoordinate = 9, CreateSectionType = 10,
        // 015
        DetailLine = 11, ModelLine = 12,
        // 038
        UnjoinElement = 13,
        // 069
        ImportCAD = 14, LoadFamily = 15,
        // 015
        ManageLinks = 16, ReferencePlane = 17, TypeProperties = 18,
        // 012
        Pipe = 19,
        // 055
        Line = 20, SheetManager = 21
    }

    /// <summary>The id of a command of the host.</summary>
    public partial class RevitCommandId
    {
        private RevitCommandId(int id) { Id = id; }
        public int Id { get; }
        public static RevitCommandId LookupPostableCommandId(PostableCommand postableCommand) => new RevitCommandId((int)postableCommand);
    }

    public partial class UIApplication
    {
        /// <summary>The commands posted and not yet taken by the host (RunPostedCommand), in order.</summary>
        public IList<RevitCommandId> PostedCommands { get; } = new List<RevitCommandId>();

        public bool CanPostCommand(RevitCommandId commandId) => commandId != null;

        /// <summary>Posts the command to run once the current command has ended (only one at a time).</summary>
        public void PostCommand(RevitCommandId commandId)
        {
            if (commandId == null) throw new Autodesk.Revit.Exceptions.ArgumentNullException(nameof(commandId));
            if (PostedCommands.Count > 0) throw new Autodesk.Revit.Exceptions.InvalidOperationException("A command is already posted.");
            PostedCommands.Add(commandId);
        }
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public partial class Selection
    {
        private Queue<ElementId> _picks;

        /// <summary>Not in the host's API: for the host or a test, standing in for the user's clicks (036 picks lines of a
        /// drawing one after another until the user presses Esc). The next picks take these elements one per pick; the
        /// pick after them is cancelled, as when the user presses Esc, and later picks take the selection again. With
        /// none queued a pick takes the current selection.</summary>
        public void QueuePicks(params ElementId[] elementIds) => _picks = new Queue<ElementId>(elementIds);

        /// <summary>A pick that nothing answers: the host keeps its windows live while it waits for the user (a modeless
        /// window may close, or its handler end the pick), so their pending messages run; then it ends as the user's Esc.</summary>
        internal static Exception Cancelled(string message)
        {
            System.Windows.Forms.Application.DoEvents();
            return new Autodesk.Revit.Exceptions.OperationCanceledException(message);
        }

        /// <summary>The element a pick takes (null: cancelled).</summary>
        internal Element NextPick(ISelectionFilter filter)
        {
            if (_picks == null)
                return GetElementIds().Select(_doc.GetElement).FirstOrDefault(x => filter == null || filter.AllowElement(x));
            while (_picks.Count > 0)
            {
                var e = _doc.GetElement(_picks.Dequeue());
                if (e != null && (filter == null || filter.AllowElement(e))) return e;
            }
            _picks = null;
            return null;
        }
    }
}

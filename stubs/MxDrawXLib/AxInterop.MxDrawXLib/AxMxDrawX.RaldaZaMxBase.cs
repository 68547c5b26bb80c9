// Stand-in for the MxDraw CAD control (AxMxDrawXLib.AxMxDrawX): what the drawing window of 065 (RaldaZa.MxBase:
// MxCadDraw, its command runner, MxCustomMethod, MxCadSystemVar, UndoDataClass) asks of the control — running one
// command at a time (Esc or a right click while it runs stops it and is told back as its exit state), an undo history
// of the drawing's entities (a mark keeps them as they are; undo and redo put them back, with their ids), the previous
// input point, the grid and the on/off system variables.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using MxDrawXLib;

namespace AxMxDrawXLib
{
    /// <summary>How the last command or interactive request ended.</summary>
    public enum MxDrawExitState
    {
        None = 0,
        Esc = 1,
        MouseRight = 2,
    }

    public partial class AxMxDrawX
    {
        private readonly Stack<List<MxDrawEntity>> undoStates = new Stack<List<MxDrawEntity>>();
        private readonly Stack<List<MxDrawEntity>> redoStates = new Stack<List<MxDrawEntity>>();
        private readonly Dictionary<string, bool> boolVars = new Dictionary<string, bool>(StringComparer.OrdinalIgnoreCase);
        private string runningCommand;
        private bool stopRequested;

        List<long> IMxDrawView.SelectedIds { get { return selected; } }

        // ------------------------------------------------------------ commands
        /// <summary>Runs the body as the control's command of that name; a command still running is stopped first.</summary>
        public void RunCommand(string commandName, Action body)
        {
            if (runningCommand != null) StopAllCommand();
            runningCommand = commandName ?? "";
            stopRequested = false;
            ExitState = MxDrawExitState.None;
            try { body(); }
            finally { runningCommand = null; }
        }

        private bool IsRunning(string commandName)
        {
            return runningCommand != null && (string.IsNullOrEmpty(commandName) || string.Equals(commandName, runningCommand, StringComparison.OrdinalIgnoreCase));
        }

        private void StopRunning()
        {
            if (runningCommand == null) return;
            stopRequested = true;
            if (ExitState == MxDrawExitState.None) ExitState = MxDrawExitState.Esc;
        }

        /// <summary>Whether the running command was asked to stop (Esc, a right click, StopAllCommand).</summary>
        public bool IsStopRequested { get { return runningCommand != null && stopRequested; } }

        /// <summary>How the last command ended: by Esc, by a right click, or not by the user.</summary>
        public MxDrawExitState ExitState { get; set; }

        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            if (keyData == Keys.Escape && runningCommand != null) { ExitState = MxDrawExitState.Esc; StopRunning(); }
            return base.ProcessCmdKey(ref msg, keyData);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button == MouseButtons.Right && runningCommand != null) { ExitState = MxDrawExitState.MouseRight; StopRunning(); }
        }

        // ------------------------------------------------------------ undo
        /// <summary>Keeps the drawing's entities as they are now as the state an undo goes back to; the redo states go.</summary>
        public void UndoMark()
        {
            undoStates.Push(Snapshot());
            redoStates.Clear();
        }

        public bool CanUndo() { return undoStates.Count > 0; }

        public bool CanRedo() { return redoStates.Count > 0; }

        /// <summary>Puts the drawing back as it was at the last mark; False when there is none.</summary>
        public bool Undo()
        {
            if (undoStates.Count == 0) return false;
            redoStates.Push(Snapshot());
            Restore(undoStates.Pop());
            return true;
        }

        /// <summary>Puts back what the last undo took away; False when there is nothing to redo.</summary>
        public bool Redo()
        {
            if (redoStates.Count == 0) return false;
            undoStates.Push(Snapshot());
            Restore(redoStates.Pop());
            return true;
        }

        private void ClearUndoStates()
        {
            undoStates.Clear();
            redoStates.Clear();
        }

        /// <summary>Copies of model space's entities, each keeping its id.</summary>
        private List<MxDrawEntity> Snapshot()
        {
            var list = new List<MxDrawEntity>();
            foreach (var e in db.ModelSpace.Entities)
            {
                if (e.Erased) continue;
                var copy = e.Clone();
                copy.Id = e.Id;
                list.Add(copy);
            }
            return list;
        }

        private void Restore(List<MxDrawEntity> state)
        {
            foreach (var e in db.ModelSpace.Entities) e.Erased = true;
            db.ModelSpace.Entities.Clear();
            foreach (var s in state)
            {
                var e = s.Clone();
                e.Id = s.Id;
                db.ModelSpace.Append(e);
            }
            selected.RemoveAll(id => db.ObjectIdToObject(id) == null);
            Invalidate();
        }

        // ------------------------------------------------------------ input point, grid, system variables
        /// <summary>The point that the next interactive request measures from; Nothing when there is none.</summary>
        public MxDrawPoint PreviousInputPoint { get; private set; }

        public void SetPreviousInputPoint(MxDrawPoint point) { PreviousInputPoint = point; }

        /// <summary>Whether the grid is shown (the stand-in draws no grid).</summary>
        public bool GridMode { get; set; }

        /// <summary>An on/off system variable (False until set).</summary>
        public bool GetBoolSysVar(string name)
        {
            bool v;
            return boolVars.TryGetValue(name ?? "", out v) && v;
        }

        public void SetBoolSysVar(string name, bool value) { boolVars[name ?? ""] = value; }
    }
}

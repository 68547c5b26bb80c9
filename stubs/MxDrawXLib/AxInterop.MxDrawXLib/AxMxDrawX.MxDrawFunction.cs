// Stand-in for the MxDraw CAD control (AxMxDrawXLib.AxMxDrawX): what the control does for the interactive requests of
// 009's commands (MxDrawXLib.MxDrawUiPrPoint, MxDrawUiPrEntity) — the cursor moving to a picked point runs the dynamic
// drawing there, and Esc during a request stops the running command and is told back as its exit state.
using MxDrawXLib;

namespace AxMxDrawXLib
{
    public partial class AxMxDrawX
    {
        void IMxDrawView.RequestStarted() { ExitState = MxDrawExitState.None; }

        void IMxDrawView.CursorMovedTo(MxDrawPoint pt)
        {
            var handler = DynWorldDraw;
            if (handler == null) return;
            var draw = new MxDrawWorldDraw();
            handler(this, new _DMxDrawXEvents_DynWorldDrawEvent(pt.x, pt.y, draw));
            preview = draw;
            Invalidate();
        }

        void IMxDrawView.UserCancelled()
        {
            ExitState = MxDrawExitState.Esc;
            StopRunning();
        }
    }
}

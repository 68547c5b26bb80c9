// Stand-in for the MxDraw CAD control's COM interop assembly (Interop.MxDrawXLib): the control's interactive requests
// that the picks of 065 (RaldaZa.MxBase.PickPoint, PickObject) make for 009's commands — a point (MxDrawUiPrPoint) and
// an entity (MxDrawUiPrEntity) picked in the current control. The stand-in has no user: each request takes the next
// answer queued in MxDrawUserInput. A point answer first moves the cursor there (the control's dynamic drawing runs at
// that point, as it does while the user moves the mouse), then ends the request with that point. An empty queue or a
// queued cancel ends it as cancelled, as the Esc key does (the control's running command is told to stop).
namespace MxDrawXLib
{
    internal partial interface IMxDrawView
    {
        /// <summary>An interactive request starts: how the last one ended is forgotten.</summary>
        void RequestStarted();

        /// <summary>The cursor has moved to the point: the control draws its dynamic preview there.</summary>
        void CursorMovedTo(MxDrawPoint pt);

        /// <summary>The user has pressed Esc during an interactive request.</summary>
        void UserCancelled();
    }

    /// <summary>Asks for a point in the current control.</summary>
    public partial class MxDrawUiPrPoint
    {
        private MxDrawPoint picked;

        /// <summary>The prompt shown while the point is asked for.</summary>
        public string message { get; set; } = "";

        public MCAD_McUiPrStatus go()
        {
            picked = null;
            object answer;
            var view = MxDrawApplication.CurrentView;
            if (view != null) view.RequestStarted();
            if (MxDrawUserInput.TryTake(out answer) && answer is MxDrawPoint)
            {
                picked = ((MxDrawPoint)answer).Copy();
                if (view != null) view.CursorMovedTo(picked.Copy());
                return MCAD_McUiPrStatus.mcOk;
            }
            if (view != null) view.UserCancelled();
            return MCAD_McUiPrStatus.mcCancel;
        }

        /// <summary>The point picked by the last go; Nothing when it was cancelled.</summary>
        public MxDrawPoint value() { return picked == null ? null : picked.Copy(); }
    }

    /// <summary>Asks for an entity of the current control's drawing.</summary>
    public partial class MxDrawUiPrEntity
    {
        private MxDrawEntity picked;

        public string message { get; set; } = "";

        /// <summary>mcOk with the entity picked (Nothing when the answer names no entity of the drawing, or one of a layer that is off or locked); mcCancel on Esc.</summary>
        public MCAD_McUiPrStatus go()
        {
            picked = null;
            object answer;
            var view = MxDrawApplication.CurrentView;
            if (view != null) view.RequestStarted();
            if (MxDrawUserInput.TryTake(out answer) && !(answer is string))
            {
                var db = MxDrawApplication.CurrentDatabase;
                if (answer is long && db != null) picked = db.ObjectIdToObject((long)answer) as MxDrawEntity;
                // the user can't click an entity of a layer that is off or locked
                var rec = picked == null ? null : db.Layers.Find(picked.layer);
                if (rec != null && (rec.LayerOff || rec.IsLocked)) picked = null;
                return MCAD_McUiPrStatus.mcOk;
            }
            if (view != null) view.UserCancelled();
            return MCAD_McUiPrStatus.mcCancel;
        }

        public MxDrawEntity Entity() { return picked; }
    }
}

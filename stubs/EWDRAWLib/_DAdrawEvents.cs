// Stand-in for the EWDraw control's event interface and its event delegates, from its COM interop assembly
// (Interop.EWDRAWLib). Written from their callers: 016's AxEWdrawEventMulticaster implements _DAdrawEvents,
// and 060's _DAdrawEvents_SinkHelper implements it and holds one delegate per event. Only the absent
// control would raise these events.
namespace EWDRAWLib
{
    public interface _DAdrawEvents
    {
        void Click();
        void DblClick();
        void MouseMove(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
        void MouseDown(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
        void MouseUp(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
        void KeyDown(short keyCode, short nRep, short shift);
        void KeyUp(short keyCode, short nRep, short shift);
        void GetProcInfo(string info, bool isGetPoint, bool isGetAngle, bool isGetValue, bool isGetEnt);
        void ViewMouseMove(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
        void ViewMouseDown(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
        void ViewMouseUp(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
        void AfterInit();
        void ViewKeyUp(uint keyCode, uint nRep, uint nFlags);
        void ViewKeyDown(uint keyCode, uint nRep, uint nFlags);
        void MouseDownOver(short iType, short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
    }

    public delegate void _DAdrawEvents_ClickEventHandler();
    public delegate void _DAdrawEvents_DblClickEventHandler();
    public delegate void _DAdrawEvents_MouseMoveEventHandler(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
    public delegate void _DAdrawEvents_MouseDownEventHandler(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
    public delegate void _DAdrawEvents_MouseUpEventHandler(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
    public delegate void _DAdrawEvents_KeyDownEventHandler(short keyCode, short nRep, short shift);
    public delegate void _DAdrawEvents_KeyUpEventHandler(short keyCode, short nRep, short shift);
    public delegate void _DAdrawEvents_GetProcInfoEventHandler(string info, bool isGetPoint, bool isGetAngle, bool isGetValue, bool isGetEnt);
    public delegate void _DAdrawEvents_ViewMouseMoveEventHandler(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
    public delegate void _DAdrawEvents_ViewMouseDownEventHandler(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
    public delegate void _DAdrawEvents_ViewMouseUpEventHandler(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
    public delegate void _DAdrawEvents_AfterInitEventHandler();
    public delegate void _DAdrawEvents_ViewKeyUpEventHandler(uint keyCode, uint nRep, uint nFlags);
    public delegate void _DAdrawEvents_ViewKeyDownEventHandler(uint keyCode, uint nRep, uint nFlags);
    public delegate void _DAdrawEvents_MouseDownOverEventHandler(short iType, short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate);
}

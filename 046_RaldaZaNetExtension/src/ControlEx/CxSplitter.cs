/*
 * Declares three splitter enums, numbered implicitly from 0: four directions, an opened or closed
 * state, and four hot-zone styles starting with None.
 */
namespace RaldaZa.NetExtension.ControlEx
{
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
#pragma warning disable IDE0079

    #region Enums

    public enum CxSplitterDirection
    {
        cxsdLeftToRight,
        cxsdRightToLeft,
        cxsdTopToBottom,
        cxsdBottomToTop
    }

    public enum CxSplitterState
    {
        ssOpened,
        ssClosed
    }

    public enum CxSplitterHotZoneStyle
    {
        None,
        XPTaskBar,
        Simple,
        MediaPlayer8
    }

    #endregion
}

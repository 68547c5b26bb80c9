/*
 * Eight display modes for a toolbar color picker, numbered 0 to 7 explicitly so stored values stay
 * fixed if members move.
 */
namespace RaldaZa.NetExtension.ControlEx
{
    /// <summary>
    /// 工具栏颜色选择器的显示方式
    /// </summary>
    public enum ToolStripColorPickerDisplayType
    {
        NormalImage = 0,
        NormalImageAndText = 1,
        UnderLineAndImage = 2,
        UnderLineAndText = 3,
        UnderLineTextAndImage = 4,
        UnderLineOnly = 5,
        None = 6,
        Text = 7
    }
}

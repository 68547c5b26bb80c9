/*
 * Offers many ready-made ways to show one shared custom tip dialog, plus a standard message box
 * that closes itself after a delay. Every ShowDialog overload does the same thing. It closes the
 * shared TipDialogForm if it is still visible, passes its arguments unchanged to the form's
 * matching ShowDialog, and returns that call's TipDialogResult. ShowMessageBox works differently.
 * It stores the caption, starts a WinForms timer and then blocks in MessageBox.Show. When the
 * timer ticks, it stops itself, finds a top-level window by that caption and posts WM_CLOSE to it.
 * The static form and the caption field are shared by all callers.
 */
using System;
using System.Windows.Forms;

namespace RaldaZa.NetExtension
{
    public static class TipDialog
    {
        /// <summary>
        /// One form instance is built when the class is first used and reused by every overload, so
        /// whatever state the form keeps carries over between calls.
        /// </summary>
        private static TipDialogForm frmTipMsg = new TipDialogForm();//自定义提示框

        /// <summary>
        /// Holds the caption from the latest ShowMessageBox call, and the tick handler reads it. If
        /// a second call comes before the first timer ticks, this value is overwritten, and both
        /// timers then look for the newer caption.
        /// </summary>
        private static string WindowCaption;

        /// <summary>
        /// When a null class name is passed, only the window title is matched. The call returns
        /// IntPtr.Zero if no top-level window has that title.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("User32.dll", EntryPoint = "FindWindow", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
        private static extern IntPtr FindWindow(string lpClassName, string lpWindowName);

        /// <summary>
        /// Queues the message in the target window's queue and returns at once, without waiting for
        /// the window to handle it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("User32.dll", EntryPoint = "PostMessage", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
        private static extern int PostMessage(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam);

        /// <summary>
        /// 0x0010 is the standard Windows close message, the same one sent when a window's close
        /// box is clicked. The constant keeps its spelling as WM_ClOSE.
        /// </summary>
        private const int WM_ClOSE = 0X0010;

        #region 外部调用接口(对话框)

        /// <summary>
        /// 显示简要提示对话框
        /// </summary>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(String summarizeText, Boolean showHelpButton = false)
        {
            // WinForms refuses to show a form modally while it is already visible. Closing it
            // first lets the single shared instance be shown again, for example when this is
            // called again from an event raised while the dialog is open.
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            // The form's overload of the same shape builds the layout. This call returns only
            // after the modal dialog ends, giving the button result.
            return frmTipMsg.ShowDialog(summarizeText, showHelpButton);
        }

        /// <summary>
        /// 显示简要提示对话框
        /// </summary>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="buttons">按钮</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(String summarizeText, TipMessageButtons buttons, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            // The buttons choice is passed through unchanged, and the form works out which buttons
            // to show from it.
            return frmTipMsg.ShowDialog(summarizeText, buttons, showHelpButton);
        }

        /// <summary>
        /// 显示简要提示对话框
        /// </summary>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="buttons">按钮</param>
        /// <param name="icon">图标</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(String summarizeText, TipMessageButtons buttons, TipMessageIcon icon, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            // Icon and buttons together give the fullest short-text variant without an owner.
            return frmTipMsg.ShowDialog(summarizeText, buttons, icon, showHelpButton);
        }

        /// <summary>
        /// 显示详细提示对话框
        /// </summary>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="description">详细描述</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(String summarizeText, String description, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            // A second string is treated as the detailed description. This is why the description
            // overloads are told apart from the button and icon overloads by parameter types
            // alone.
            return frmTipMsg.ShowDialog(summarizeText, description, showHelpButton);
        }

        /// <summary>
        /// 显示详细提示对话框
        /// </summary>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="description">详细描述</param>
        /// <param name="icon">图标</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(String summarizeText, String description, TipMessageIcon icon, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            return frmTipMsg.ShowDialog(summarizeText, description, icon, showHelpButton);
        }

        /// <summary>
        /// 显示详细提示对话框
        /// </summary>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="description">详细描述</param>
        /// <param name="buttons">按钮</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(String summarizeText, String description, TipMessageButtons buttons, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            // The description and buttons are forwarded in this order, which matches the form's
            // own parameter order.
            return frmTipMsg.ShowDialog(summarizeText, description, buttons, showHelpButton);
        }

        /// <summary>
        /// 显示详细提示对话框
        /// </summary>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="description">详细描述</param>
        /// <param name="buttons">按钮</param>
        /// <param name="icon">图标</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(String summarizeText, String description, TipMessageButtons buttons, TipMessageIcon icon, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            // The fullest variant without an owner. The overloads above it are this call with some
            // arguments left out.
            return frmTipMsg.ShowDialog(summarizeText, description, buttons, icon, showHelpButton);
        }

        /// <summary>
        /// 显示简要提示对话框
        /// </summary>
        /// <param name="owner">父窗口</param>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(IWin32Window owner, String summarizeText, Boolean showHelpButton = false)
        {
            // From here on, the overloads take an owner window and pass it on to the form, so the
            // dialog can be shown as owned by that window instead of the active one.
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            return frmTipMsg.ShowDialog(owner, summarizeText, showHelpButton);
        }
        /// <summary>
        /// 显示简要提示对话框
        /// </summary>
        /// <param name="owner">父窗口</param>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="icon">图标</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(IWin32Window owner, String summarizeText, TipMessageIcon icon, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            return frmTipMsg.ShowDialog(owner, summarizeText, icon, showHelpButton);
        }

        /// <summary>
        /// 显示详细提示对话框
        /// </summary>
        /// <param name="owner">父窗口</param>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="description">详细描述</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(IWin32Window owner, String summarizeText, String description, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            // Same check-then-show sequence as the other overloads, so calling from any overload
            // leaves at most one visible instance.
            return frmTipMsg.ShowDialog(owner, summarizeText, description, showHelpButton);
        }


        /// <summary>
        /// 显示简要提示对话框
        /// </summary>
        /// <param name="owner">父窗口</param>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="buttons">按钮</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(IWin32Window owner, String summarizeText, TipMessageButtons buttons, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            return frmTipMsg.ShowDialog(owner, summarizeText, buttons, showHelpButton);
        }

        /// <summary>
        /// 显示简要提示对话框
        /// </summary>
        /// <param name="owner">父窗口</param>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="buttons">按钮</param>
        /// <param name="icon">图标</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(IWin32Window owner, String summarizeText, TipMessageButtons buttons, TipMessageIcon icon, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            return frmTipMsg.ShowDialog(owner, summarizeText, buttons, icon, showHelpButton);
        }

        /// <summary>
        /// 显示详细提示对话框
        /// </summary>
        /// <param name="owner">父窗口</param>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="description">详细描述</param>
        /// <param name="buttons">按钮</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(IWin32Window owner, String summarizeText, String description, TipMessageButtons buttons, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            return frmTipMsg.ShowDialog(owner, summarizeText, description, buttons, showHelpButton);
        }

        /// <summary>
        /// 显示详细提示对话框
        /// </summary>
        /// <param name="owner">父窗口</param>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="description">详细描述</param>
        /// <param name="icon">图标</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(IWin32Window owner, String summarizeText, String description, TipMessageIcon icon, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            return frmTipMsg.ShowDialog(owner, summarizeText, description, icon, showHelpButton);
        }

        /// <summary>
        /// 显示详细提示对话框
        /// </summary>
        /// <param name="owner">父窗口</param>
        /// <param name="summarizeText">简要提示信息</param>
        /// <param name="description">详细描述</param>
        /// <param name="buttons">按钮</param>
        /// <param name="icon">图标</param>
        /// <param name="showHelpButton">是否显示帮助按钮,默认不显示</param>
        /// <returns>对话框返回值</returns>
        public static TipDialogResult ShowDialog(IWin32Window owner, String summarizeText, String description, TipMessageButtons buttons, TipMessageIcon icon, Boolean showHelpButton = false)
        {
            if (frmTipMsg.Visible)
            {
                frmTipMsg.Close();
            }

            // Takes every option at once: owner, summary, description, buttons, icon and the
            // help-button flag.
            return frmTipMsg.ShowDialog(owner, summarizeText, description, buttons, icon, showHelpButton);
        }

        /// <summary>
        /// 显示自己定一个的dialogbox
        /// </summary>
        public static void ShowMessageBox(int timeOut, string caption, string content)
        {
            // The caption must be stored before the box appears, because the tick handler finds
            // the box only by this title.
            WindowCaption = caption;
            // The timer starts before the box is shown, because MessageBox.Show blocks until the
            // box closes. The modal loop still handles the timer's ticks, so timeOut 3000 closes
            // the box after about three seconds. A timeOut below 1 is rejected by Timer.Interval
            // with an ArgumentOutOfRangeException before the box appears.
            StartTime(timeOut);
            // Returns either when the user presses OK or when the posted close message arrives.
            // The result is thrown away in both cases.
            MessageBox.Show(content, caption, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// Closes whatever top-level window currently has the given title. If no such window
        /// exists, it does nothing.
        /// </summary>
        private static void KillMessage(string windowCaption)
        {
            // If the user has already closed the box, the search finds nothing. If another window
            // shares the title, that window may be the one returned.
            IntPtr ptrWnd = FindWindow(null, windowCaption);
            if (ptrWnd != IntPtr.Zero)
            {
                // Posting instead of sending lets the box close through its own message loop.
                // MessageBox.Show then returns normally.
                PostMessage(ptrWnd, WM_ClOSE, IntPtr.Zero, IntPtr.Zero);
            }
        }

        /// <summary>
        /// Every call creates a new timer, so several boxes can each have their own countdown.
        /// </summary>
        private static void StartTime(int timeOut)
        {
            Timer tmrTemp = new Timer();
            tmrTemp.Interval = timeOut;
            tmrTemp.Enabled = true;
            // Attaching the handler after enabling is fine, because the first tick can only arrive
            // later through the message loop.
            tmrTemp.Tick += new EventHandler(tmrTemp_Tick);
        }

        /// <summary>
        /// Turning the timer off first makes it fire once. Without that, it would fire again every
        /// Interval and close any later window that has the stored caption.
        /// </summary>
        private static void tmrTemp_Tick(object sender, EventArgs e)
        {
            ((Timer)sender).Enabled = false;
            // Reads the shared field when the tick fires rather than when the timer was started,
            // so it uses whatever caption was stored last.
            KillMessage(WindowCaption);
        }
        #endregion
    }
}

using System;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using System.Diagnostics;
using System.Drawing;




namespace RaldaZa.NetExtension
{
    public partial class TipDialogForm : Form
    {
        /// <summary> 是否绘制线条 </summary>
        private bool isDrawLine;

        /// <summary> X偏移位置 </summary>
        private const int XLeft = 177;

        /// <summary> X偏移位置 </summary>
        private const int XMiddle = 243;

        /// <summary> X偏移位置 </summary>
        private const int XRight = 309;

        /// <summary> Y偏移量 </summary>
        private const int YOffsetValue = 55;


        /// <summary> 对话框返回值 </summary>
        public TipDialogResult DialogResult { get; set; }



        #region << 构造方法 >>
        /// <summary> 构造新实例(默认) </summary>
        internal TipDialogForm()
        {
            // Builds the controls from the designer part; it must run before anything touches
            // btnOK, imgTip or the other control fields, which stay null until then.
            this.InitializeComponent();
            // Starts with no result; every ShowDialog overload resets it to None again, so a value
            // other than None only comes from a button click, and closing through the title bar
            // returns None.
            this.DialogResult = TipDialogResult.None;
        }
        #endregion << 构造方法 >>



        #region << 绘图 >>
        /// <summary> 绘图 </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            // isDrawLine is set true only by the overloads that take a description, so the
            // separator appears only in the 250-high detailed layout.
            if (this.isDrawLine)
            {
                // y 85 falls between the bottom of lblSummarize (top 4 plus height 80 = 84) and
                // the top of rtxDescription at 94; x runs from 3 to 370 of the 374-wide client
                // area.
                e.Graphics.DrawLine(Pens.Black, 3, 85, 370, 85);
                return;
            }
        }
        #endregion << 绘图 >>



        #region << BTN按键控制 >>
        /// <summary> 中断 </summary>
        private void btnAbort_Click(object sender, EventArgs e)
        {
            // Stores into this form's own TipDialogResult-typed DialogResult property, which hides
            // Form.DialogResult; the ShowDialog overloads return this property, not the base one.
            this.DialogResult = TipDialogResult.Abort;
            // Close ends the modal base ShowDialog call, which lets the calling overload continue
            // and return the value just stored.
            this.Close();
        }

        /// <summary> 取消 </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = TipDialogResult.Cancel;
            this.Close();
        }

        /// <summary> 继续 </summary>
        private void btnContinue_Click(object sender, EventArgs e)
        {
            // btnContinue is made visible only by the ContinueCancel and ContinueAbort sets, so
            // this result can only come from those.
            this.DialogResult = TipDialogResult.Continue;
            this.Close();
        }

        /// <summary> 忽略 </summary>
        private void btnIgnore_Click(object sender, EventArgs e)
        {
            // btnIgnore is shown only by the AbortRetryIgnore set.
            this.DialogResult = TipDialogResult.Ignore;
            this.Close();
        }

        /// <summary> 是 </summary>
        private void btnYes_Click(object sender, EventArgs e)
        {
            // btnYes appears in the YesNo and YesNoCancel sets.
            this.DialogResult = TipDialogResult.Yes;
            this.Close();
        }

        /// <summary> 否 </summary>
        private void btnNo_Click(object sender, EventArgs e)
        {
            this.DialogResult = TipDialogResult.No;
            this.Close();
        }

        /// <summary> 重试 </summary>
        private void btnRetry_Click(object sender, EventArgs e)
        {
            // btnRetry appears in the AbortRetryIgnore and RetryCancel sets.
            this.DialogResult = TipDialogResult.Retry;
            this.Close();
        }

        /// <summary> 确认 </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            // Unlike the other result buttons, btnOK has no DialogResult assigned in the designer,
            // so its result comes from this handler alone.
            this.DialogResult = TipDialogResult.OK;
            this.Close();
        }

        /// <summary> 帮助 </summary>
        private void btnHelp_Click(object sender, EventArgs e)
        {
            // Help also closes the dialog, so a caller that passes showHelpButton true can receive
            // Help instead of a choice from the button set.
            this.DialogResult = TipDialogResult.Help;
            this.Close();
        }
        #endregion << BTN按键控制 >>



        #region << 设置按键类型 >>

        /// <summary> 设置按键类型 </summary>
        private void SetButtonType(TipMessageButtons buttons)
        {
            // Reads the form's current height, so callers must set Size first: the compact height
            // 150 puts the buttons at y 95 and the detailed height 250 at y 195.
            int buttonsLocationY = this.Size.Height - TipDialogForm.YOffsetValue;


            // Each case sets Visible on all eight result buttons, so buttons from an earlier set
            // never linger; a value matching no case changes nothing and leaves the previous
            // layout. btnHelp is not touched here.
            switch (buttons)
            {
                case TipMessageButtons.OK:
                    this.btnOK.Visible = true;
                    this.btnNo.Visible = false;
                    this.btnYes.Visible = false;
                    this.btnRetry.Visible = false;
                    this.btnCancel.Visible = false;
                    this.btnAbort.Visible = false;
                    this.btnIgnore.Visible = false;
                    this.btnContinue.Visible = false;

                    // A single button takes the XRight slot (309); with width 60 it ends at x 369,
                    // inside the 374-wide client area.
                    this.btnOK.Location = new Point(TipDialogForm.XRight, buttonsLocationY);
                    break;


                case TipMessageButtons.OKCancel:
                    this.btnOK.Visible = true;
                    this.btnNo.Visible = false;
                    this.btnYes.Visible = false;
                    this.btnRetry.Visible = false;
                    this.btnCancel.Visible = true;
                    this.btnAbort.Visible = false;
                    this.btnIgnore.Visible = false;
                    this.btnContinue.Visible = false;

                    // Two-button sets fill XMiddle and XRight, keeping the group against the right
                    // edge; slots are 66 apart, a 60-wide button plus a 6-pixel gap.
                    this.btnCancel.Location = new Point(TipDialogForm.XMiddle, buttonsLocationY);
                    this.btnOK.Location = new Point(TipDialogForm.XRight, buttonsLocationY);
                    break;


                case TipMessageButtons.AbortRetryIgnore:
                    this.btnOK.Visible = false;
                    this.btnNo.Visible = false;
                    this.btnYes.Visible = false;
                    this.btnRetry.Visible = true;
                    this.btnCancel.Visible = false;
                    this.btnAbort.Visible = true;
                    this.btnIgnore.Visible = true;
                    this.btnContinue.Visible = false;

                    // Three-button sets use all three slots, 177, 243 and 309, from left to right.
                    this.btnAbort.Location = new Point(TipDialogForm.XLeft, buttonsLocationY);
                    this.btnRetry.Location = new Point(TipDialogForm.XMiddle, buttonsLocationY);
                    this.btnIgnore.Location = new Point(TipDialogForm.XRight, buttonsLocationY);
                    break;


                case TipMessageButtons.YesNoCancel:
                    this.btnOK.Visible = false;
                    this.btnNo.Visible = true;
                    this.btnYes.Visible = true;
                    this.btnRetry.Visible = false;
                    this.btnCancel.Visible = true;
                    this.btnAbort.Visible = false;
                    this.btnIgnore.Visible = false;
                    this.btnContinue.Visible = false;

                    // Left to right the order is Yes, No, Cancel.
                    this.btnYes.Location = new Point(TipDialogForm.XLeft, buttonsLocationY);
                    this.btnNo.Location = new Point(TipDialogForm.XMiddle, buttonsLocationY);
                    this.btnCancel.Location = new Point(TipDialogForm.XRight, buttonsLocationY);
                    break;


                case TipMessageButtons.YesNo:
                    this.btnOK.Visible = false;
                    this.btnNo.Visible = true;
                    this.btnYes.Visible = true;
                    this.btnRetry.Visible = false;
                    this.btnCancel.Visible = false;
                    this.btnAbort.Visible = false;
                    this.btnIgnore.Visible = false;
                    this.btnContinue.Visible = false;

                    // Without Cancel, Yes shifts to the middle slot so No stays at the right edge.
                    this.btnYes.Location = new Point(TipDialogForm.XMiddle, buttonsLocationY);
                    this.btnNo.Location = new Point(TipDialogForm.XRight, buttonsLocationY);
                    break;


                case TipMessageButtons.RetryCancel:
                    this.btnOK.Visible = false;
                    this.btnNo.Visible = false;
                    this.btnYes.Visible = false;
                    this.btnRetry.Visible = true;
                    this.btnCancel.Visible = true;
                    this.btnAbort.Visible = false;
                    this.btnIgnore.Visible = false;
                    this.btnContinue.Visible = false;

                    this.btnRetry.Location = new Point(TipDialogForm.XMiddle, buttonsLocationY);
                    this.btnCancel.Location = new Point(TipDialogForm.XRight, buttonsLocationY);
                    break;


                case TipMessageButtons.ContinueCancel:
                    this.btnOK.Visible = false;
                    this.btnNo.Visible = false;
                    this.btnYes.Visible = false;
                    this.btnRetry.Visible = false;
                    this.btnCancel.Visible = true;
                    this.btnAbort.Visible = false;
                    this.btnIgnore.Visible = false;
                    this.btnContinue.Visible = true;

                    // Continue sits left of Cancel, in the same two slots OKCancel uses.
                    this.btnContinue.Location = new Point(TipDialogForm.XMiddle, buttonsLocationY);
                    this.btnCancel.Location = new Point(TipDialogForm.XRight, buttonsLocationY);
                    break;


                case TipMessageButtons.ContinueAbort:
                    this.btnOK.Visible = false;
                    this.btnNo.Visible = false;
                    this.btnYes.Visible = false;
                    this.btnRetry.Visible = false;
                    this.btnCancel.Visible = false;
                    this.btnAbort.Visible = true;
                    this.btnIgnore.Visible = false;
                    this.btnContinue.Visible = true;

                    // Here Abort takes the right slot, whereas in AbortRetryIgnore it is leftmost.
                    this.btnContinue.Location = new Point(TipDialogForm.XMiddle, buttonsLocationY);
                    this.btnAbort.Location = new Point(TipDialogForm.XRight, buttonsLocationY);
                    break;
            }
        }
        #endregion << 设置按键类型 >>



        #region << 显示对话框 >>
        /// <summary> 显示消息框 </summary>
        internal TipDialogResult ShowDialog(string summarizeText, bool showHelpButton = false)
        {
            // The help button's visibility is set on every call, apart from the button set, since
            // SetButtonType never changes it.
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            // Clears any description left from an earlier call on the same instance; compact
            // layouts show none.
            this.rtxDescription.Text = "";
            // Compact layout: OnPaint draws no separator.
            this.isDrawLine = false;


            // Keeps the width; height 150 gives buttons at 150 - 55 = 95 in SetButtonType, which
            // is why the size is set before that call.
            this.Size = new Size(this.Size.Width, 150);
            // With no buttons argument the dialog offers OK alone.
            this.SetButtonType(TipMessageButtons.OK);
            // The reset only has to happen before the modal call below, since no click can arrive
            // earlier.
            this.DialogResult = TipDialogResult.None;
            // With no icon argument, index 8 of imgTip is used, the image keyed Lightbulb32x32.png
            // in the designer.
            this.picTip.Image = this.imgTip.Images[8];
            // Resolves to the parameterless Form.ShowDialog, which blocks until the form closes;
            // its own return value is discarded.
            this.ShowDialog();

            // Returns the value a click handler stored, or None if the form closed any other way.
            return this.DialogResult;
        }



        /// <summary> 显示消息框 </summary>
        internal TipDialogResult ShowDialog(string summarizeText, TipMessageButtons buttons, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            this.rtxDescription.Text = "";
            this.isDrawLine = false;


            this.Size = new Size(this.Size.Width, 150);
            this.DialogResult = TipDialogResult.None;
            // Size was set just above, so SetButtonType sees the 150 height.
            this.SetButtonType(buttons);
            this.picTip.Image = this.imgTip.Images[8];
            this.ShowDialog();

            return this.DialogResult;
        }



        /// <summary> 显示消息框 </summary>
        internal TipDialogResult ShowDialog(string summarizeText, TipMessageButtons buttons, TipMessageIcon icon, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            this.rtxDescription.Text = "";
            this.isDrawLine = false;


            this.Size = new Size(this.Size.Width, 150);
            this.DialogResult = TipDialogResult.None;
            this.SetButtonType(buttons);
            // The icon enum is cast straight to an ImageList index, so its values must fall within
            // 0 to 8, the nine images keyed in the designer.
            this.picTip.Image = this.imgTip.Images[(int)icon];
            this.ShowDialog();

            return this.DialogResult;
        }
        #endregion << 显示对话框 >>



        #region << 显示对话框[详细] >>
        /// <summary> 显示消息框[详细] </summary>
        internal TipDialogResult ShowDialog(string summarizeText, string description, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            // Detailed layouts put the description in the read-only rich text box below the
            // separator.
            this.rtxDescription.Text = description;
            // Tells OnPaint to draw the separator at y 85.
            this.isDrawLine = true;


            // Height 250 places the buttons at 250 - 55 = 195, just below the description box that
            // spans y 94 to 194.
            this.Size = new Size(this.Size.Width, 250);
            this.DialogResult = TipDialogResult.None;
            // Description without a buttons argument still offers only OK.
            this.SetButtonType(TipMessageButtons.OK);
            this.picTip.Image = this.imgTip.Images[8];
            this.ShowDialog();

            return this.DialogResult;
        }



        /// <summary> 显示消息框[详细] </summary>
        internal TipDialogResult ShowDialog(string summarizeText, string description, TipMessageIcon icon, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            this.rtxDescription.Text = description;
            this.isDrawLine = true;


            this.Size = new Size(this.Size.Width, 250);
            this.DialogResult = TipDialogResult.None;
            this.SetButtonType(TipMessageButtons.OK);
            this.picTip.Image = this.imgTip.Images[(int)icon];
            this.ShowDialog();

            return this.DialogResult;
        }




        /// <summary> 显示消息框[详细] </summary>
        internal TipDialogResult ShowDialog(string summarizeText, string description, TipMessageButtons buttons, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            this.rtxDescription.Text = description;
            this.isDrawLine = true;


            this.Size = new Size(this.Size.Width, 250);
            this.DialogResult = TipDialogResult.None;
            // The caller's button set is laid out at y 195 because the height was changed first.
            this.SetButtonType(buttons);
            this.picTip.Image = this.imgTip.Images[8];
            this.ShowDialog();

            return this.DialogResult;
        }




        /// <summary> 显示消息框[详细] </summary>
        internal TipDialogResult ShowDialog(string summarizeText, string description, TipMessageButtons buttons, TipMessageIcon icon, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            this.rtxDescription.Text = description;
            this.isDrawLine = true;


            this.Size = new Size(this.Size.Width, 250);
            this.DialogResult = TipDialogResult.None;
            this.SetButtonType(buttons);
            // Same icon rule as the compact overloads: the enum value is the ImageList index.
            this.picTip.Image = this.imgTip.Images[(int)icon];
            this.ShowDialog();

            return this.DialogResult;
        }
        #endregion << 显示对话框[详细] >>



        #region << 显示对话框(有所有者) >>
        /// <summary> 显示消息框 </summary>
        internal TipDialogResult ShowDialog(IWin32Window owner, string summarizeText, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            this.rtxDescription.Text = "";
            this.isDrawLine = false;


            this.Size = new Size(this.Size.Width, 150);
            this.DialogResult = TipDialogResult.None;
            this.SetButtonType(TipMessageButtons.OK);
            this.picTip.Image = this.imgTip.Images[8];
            // Passing owner makes the dialog modal to that window; otherwise this matches the
            // ownerless compact overload.
            this.ShowDialog(owner);

            return this.DialogResult;
        }



        /// <summary> 显示消息框 </summary>
        internal TipDialogResult ShowDialog(IWin32Window owner, string summarizeText, TipMessageIcon icon, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            this.rtxDescription.Text = "";
            this.isDrawLine = false;


            this.Size = new Size(this.Size.Width, 150);
            this.DialogResult = TipDialogResult.None;
            this.SetButtonType(TipMessageButtons.OK);
            // An icon but no buttons argument leaves OK as the only choice.
            this.picTip.Image = this.imgTip.Images[(int)icon];
            this.ShowDialog(owner);

            return this.DialogResult;
        }



        /// <summary> 显示消息框[详细] </summary>
        internal TipDialogResult ShowDialog(IWin32Window owner, string summarizeText, string description, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            this.rtxDescription.Text = description;
            this.isDrawLine = true;


            this.Size = new Size(this.Size.Width, 250);
            this.DialogResult = TipDialogResult.None;
            this.SetButtonType(TipMessageButtons.OK);
            this.picTip.Image = this.imgTip.Images[8];
            // Owner form of the detailed OK-only overload.
            this.ShowDialog(owner);

            return this.DialogResult;
        }



        /// <summary> 显示消息框 </summary>
        internal TipDialogResult ShowDialog(IWin32Window owner, string summarizeText, TipMessageButtons buttons, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            // Buttons without a description: compact layout, empty description box, no separator.
            this.rtxDescription.Text = "";
            this.isDrawLine = false;


            this.Size = new Size(this.Size.Width, 150);
            this.DialogResult = TipDialogResult.None;
            this.SetButtonType(buttons);
            this.picTip.Image = this.imgTip.Images[8];
            this.ShowDialog(owner);

            return this.DialogResult;
        }



        /// <summary> 显示消息框 </summary>
        internal TipDialogResult ShowDialog(IWin32Window owner, string summarizeText, TipMessageButtons buttons, TipMessageIcon icon, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            this.rtxDescription.Text = "";
            this.isDrawLine = false;


            this.Size = new Size(this.Size.Width, 150);
            this.DialogResult = TipDialogResult.None;
            this.SetButtonType(buttons);
            this.picTip.Image = this.imgTip.Images[(int)icon];
            this.ShowDialog(owner);

            return this.DialogResult;
        }



        /// <summary> 显示消息框[详细] </summary>
        internal TipDialogResult ShowDialog(IWin32Window owner, string summarizeText, string description, TipMessageButtons buttons, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            this.rtxDescription.Text = description;
            this.isDrawLine = true;


            // Detailed height is set before SetButtonType so the chosen buttons land at y 195.
            this.Size = new Size(this.Size.Width, 250);
            this.DialogResult = TipDialogResult.None;
            this.SetButtonType(buttons);
            this.picTip.Image = this.imgTip.Images[8];
            this.ShowDialog(owner);

            return this.DialogResult;
        }



        /// <summary> 显示消息框[详细] </summary>
        internal TipDialogResult ShowDialog(IWin32Window owner, string summarizeText, string description, TipMessageIcon icon, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            this.rtxDescription.Text = description;
            this.isDrawLine = true;


            this.Size = new Size(this.Size.Width, 250);
            this.DialogResult = TipDialogResult.None;
            // Icon and description but no buttons argument, so OK alone.
            this.SetButtonType(TipMessageButtons.OK);
            this.picTip.Image = this.imgTip.Images[(int)icon];
            this.ShowDialog(owner);

            return this.DialogResult;
        }



        /// <summary> 显示消息框[详细] </summary>
        internal TipDialogResult ShowDialog(IWin32Window owner, string summarizeText, string description, TipMessageButtons buttons, TipMessageIcon icon, bool showHelpButton = false)
        {
            this.btnHelp.Visible = showHelpButton;
            this.lblSummarize.Text = summarizeText;
            this.rtxDescription.Text = description;
            this.isDrawLine = true;


            this.Size = new Size(this.Size.Width, 250);
            this.DialogResult = TipDialogResult.None;
            this.SetButtonType(buttons);
            this.picTip.Image = this.imgTip.Images[(int)icon];
            // Most complete overload: owner, description, buttons and icon, all applied before the
            // blocking call.
            this.ShowDialog(owner);

            return this.DialogResult;
        }
        #endregion << 显示对话框(有所有者) >>



        #region << 超链接控制 >>
        /// <summary> 超链接控制 </summary>
        private void rtxDescription_LinkClicked(object sender, LinkClickedEventArgs e)
        {
            // 匹配Http超链接
            if (Regex.IsMatch(e.LinkText, @"^[a-zA-z]+://[^\s]*$"))
                Process.Start(e.LinkText);
        }
        #endregion << 超链接控制 >>



        /// <summary> 复制 </summary>
        private void tsrCopyDescription_Click(object sender, EventArgs e)
        {
            // Copies only what the user has selected in the description box, not the whole text.
            this.rtxDescription.Copy();
        }


    }
}

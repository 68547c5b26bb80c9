using System;
using System.Windows.Forms;
using System.Drawing;




namespace RaldaZa.NetExtension
{
    partial class TipDialogForm
    {
        #region << 窗体原设计器 >>
        internal System.Windows.Forms.ImageList imgTip;
        internal System.Windows.Forms.Button btnAbort;
        internal System.Windows.Forms.Button btnIgnore;
        internal System.Windows.Forms.Button btnContinue;
        internal System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.Button btnOK;
        internal System.Windows.Forms.Button btnRetry;
        internal System.Windows.Forms.Button btnNo;
        internal System.Windows.Forms.Button btnYes;
        internal System.Windows.Forms.Label lblSummarize;
        internal System.Windows.Forms.PictureBox picTip;
        internal System.Windows.Forms.Button btnHelp;
        internal System.Windows.Forms.RichTextBox rtxDescription;
        private System.Windows.Forms.ToolStripMenuItem tsrCopyDescription;
        private ContextMenuStrip cmsDescription;

        /// <summary> 设计器变量(默认) </summary>
        private System.ComponentModel.IContainer components = null;



        /// <summary> 清理所有正在使用的资源(默认) </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }



        /// <summary> 设计器支持所需的方法 - 不要修改
        /// 使用代码编辑器修改此方法的内容。</summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TipDialogForm));
            this.imgTip = new System.Windows.Forms.ImageList(this.components);
            this.btnAbort = new System.Windows.Forms.Button();
            this.btnIgnore = new System.Windows.Forms.Button();
            this.btnContinue = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnRetry = new System.Windows.Forms.Button();
            this.btnNo = new System.Windows.Forms.Button();
            this.btnYes = new System.Windows.Forms.Button();
            this.lblSummarize = new System.Windows.Forms.Label();
            this.picTip = new System.Windows.Forms.PictureBox();
            this.btnHelp = new System.Windows.Forms.Button();
            this.rtxDescription = new System.Windows.Forms.RichTextBox();
            this.cmsDescription = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsrCopyDescription = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.picTip)).BeginInit();
            this.cmsDescription.SuspendLayout();
            this.SuspendLayout();
            // 
            // imgTip
            // 
            this.imgTip.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgTip.ImageStream")));
            this.imgTip.TransparentColor = System.Drawing.Color.Transparent;
            this.imgTip.Images.SetKeyName(0, "Annotations32x32.png");
            this.imgTip.Images.SetKeyName(1, "Help32x32.png");
            this.imgTip.Images.SetKeyName(2, "Question32x32.png");
            this.imgTip.Images.SetKeyName(3, "Exclamation32x32.png");
            this.imgTip.Images.SetKeyName(4, "Stop.png");
            this.imgTip.Images.SetKeyName(5, "Error32x32.png");
            this.imgTip.Images.SetKeyName(6, "Warming32x32.png");
            this.imgTip.Images.SetKeyName(7, "Information32x32.png");
            this.imgTip.Images.SetKeyName(8, "Lightbulb32x32.png");
            // 
            // btnAbort
            // 
            this.btnAbort.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAbort.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnAbort.Location = new System.Drawing.Point(244, 143);
            this.btnAbort.Name = "btnAbort";
            this.btnAbort.Size = new System.Drawing.Size(60, 21);
            this.btnAbort.TabIndex = 22;
            this.btnAbort.Text = "终止";
            this.btnAbort.Click += new System.EventHandler(this.btnAbort_Click);
            // 
            // btnIgnore
            // 
            this.btnIgnore.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnIgnore.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnIgnore.Location = new System.Drawing.Point(178, 144);
            this.btnIgnore.Name = "btnIgnore";
            this.btnIgnore.Size = new System.Drawing.Size(60, 21);
            this.btnIgnore.TabIndex = 21;
            this.btnIgnore.Text = "忽略";
            this.btnIgnore.Click += new System.EventHandler(this.btnIgnore_Click);
            // 
            // btnContinue
            // 
            this.btnContinue.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnContinue.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnContinue.Location = new System.Drawing.Point(310, 170);
            this.btnContinue.Name = "btnContinue";
            this.btnContinue.Size = new System.Drawing.Size(60, 21);
            this.btnContinue.TabIndex = 20;
            this.btnContinue.Text = "继续";
            this.btnContinue.Click += new System.EventHandler(this.btnContinue_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(244, 170);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(60, 21);
            this.btnCancel.TabIndex = 13;
            this.btnCancel.Text = "取消";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.Location = new System.Drawing.Point(178, 172);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(60, 21);
            this.btnOK.TabIndex = 12;
            this.btnOK.Text = "确定";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnRetry
            // 
            this.btnRetry.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnRetry.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnRetry.Location = new System.Drawing.Point(310, 198);
            this.btnRetry.Name = "btnRetry";
            this.btnRetry.Size = new System.Drawing.Size(60, 21);
            this.btnRetry.TabIndex = 17;
            this.btnRetry.Text = "重试";
            this.btnRetry.Click += new System.EventHandler(this.btnRetry_Click);
            // 
            // btnNo
            // 
            this.btnNo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnNo.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnNo.Location = new System.Drawing.Point(244, 198);
            this.btnNo.Name = "btnNo";
            this.btnNo.Size = new System.Drawing.Size(60, 21);
            this.btnNo.TabIndex = 16;
            this.btnNo.Text = "否";
            this.btnNo.Click += new System.EventHandler(this.btnNo_Click);
            // 
            // btnYes
            // 
            this.btnYes.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnYes.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnYes.Location = new System.Drawing.Point(178, 198);
            this.btnYes.Name = "btnYes";
            this.btnYes.Size = new System.Drawing.Size(60, 21);
            this.btnYes.TabIndex = 14;
            this.btnYes.Text = "是";
            this.btnYes.Click += new System.EventHandler(this.btnYes_Click);
            // 
            // lblSummarize
            // 
            this.lblSummarize.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblSummarize.Font = new System.Drawing.Font("微软雅黑", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.lblSummarize.Location = new System.Drawing.Point(60, 4);
            this.lblSummarize.Name = "lblSummarize";
            this.lblSummarize.Size = new System.Drawing.Size(307, 80);
            this.lblSummarize.TabIndex = 19;
            this.lblSummarize.Text = "概述信息";
            this.lblSummarize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // picTip
            // 
            this.picTip.Location = new System.Drawing.Point(4, 15);
            this.picTip.Name = "picTip";
            this.picTip.Size = new System.Drawing.Size(50, 50);
            this.picTip.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.picTip.TabIndex = 18;
            this.picTip.TabStop = false;
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnHelp.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnHelp.Location = new System.Drawing.Point(7, 198);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(64, 21);
            this.btnHelp.TabIndex = 15;
            this.btnHelp.Text = "联系客服";
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // rtxDescription
            // 
            this.rtxDescription.BackColor = System.Drawing.SystemColors.Control;
            this.rtxDescription.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.rtxDescription.ContextMenuStrip = this.cmsDescription;
            this.rtxDescription.Font = new System.Drawing.Font("楷体", 10.5F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.rtxDescription.Location = new System.Drawing.Point(11, 94);
            this.rtxDescription.Name = "rtxDescription";
            this.rtxDescription.ReadOnly = true;
            this.rtxDescription.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical;
            this.rtxDescription.Size = new System.Drawing.Size(354, 100);
            this.rtxDescription.TabIndex = 23;
            this.rtxDescription.Text = "详细描述";
            this.rtxDescription.LinkClicked += new System.Windows.Forms.LinkClickedEventHandler(this.rtxDescription_LinkClicked);
            // 
            // cmsDescription
            // 
            this.cmsDescription.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsrCopyDescription});
            this.cmsDescription.Name = "cmsDescription";
            this.cmsDescription.Size = new System.Drawing.Size(101, 26);
            // 
            // tsrCopyDescription
            // 
            this.tsrCopyDescription.Name = "tsrCopyDescription";
            this.tsrCopyDescription.Size = new System.Drawing.Size(180, 22);
            this.tsrCopyDescription.Text = "复制";
            this.tsrCopyDescription.Click += new System.EventHandler(this.tsrCopyDescription_Click);
            // 
            // TipDialogForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(374, 222);
            this.Controls.Add(this.btnAbort);
            this.Controls.Add(this.btnIgnore);
            this.Controls.Add(this.btnContinue);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnRetry);
            this.Controls.Add(this.btnNo);
            this.Controls.Add(this.btnYes);
            this.Controls.Add(this.lblSummarize);
            this.Controls.Add(this.picTip);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.rtxDescription);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "TipDialogForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "提示";
            ((System.ComponentModel.ISupportInitialize)(this.picTip)).EndInit();
            this.cmsDescription.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion << 窗体原设计器 >>
    }
}

/*
 * Shows a GIF in a borderless-looking tool window by sending an embedded browser control, which
 * fills the whole client area, to the given path. Each Show overload loads the file and sets the
 * window title from the file name before it displays the form. The second overload also parents
 * the window to an owner.
 */
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.IO;

namespace RaldaZa.NetExtension
{
    public class GifBrowseForm : Form
    {
        internal WebBrowser wbGif;
        private IContainer components = null;
        
        public GifBrowseForm()
        {
            InitializeComponent();
        }
        /// <summary>
        /// 播放GIF动画对话框Show方法重载1
        /// </summary>
        /// <param name="gifFilePath">GIF动画路径</param>
        internal void Show(string gifFilePath)
        {
            wbGif.Navigate(gifFilePath);
            // GetFileNameWithoutExtension drops the directory and the extension, so
            // "C:\demo\cut.gif" puts "cut" inside the title's square brackets.
            this.Text = "功能演示-[" + Path.GetFileNameWithoutExtension(gifFilePath) + "]";
            base.Show();
        }
        /// <summary>
        /// 播放GIF动画对话框Show方法重载2
        /// </summary>
        /// <param name="owner"></param>
        /// <param name="gifFilePath">GIF动画路径</param>
        internal void Show(IWin32Window owner, string gifFilePath)
        {
            wbGif.Navigate(gifFilePath);
            this.Text = "功能演示-[" + Path.GetFileNameWithoutExtension(gifFilePath) + "]";
            base.Show(owner);
        }

        /// <summary>
        /// InitializeComponent never assigns components, so here only the base form disposal runs;
        /// the browser control goes away with the form's Controls collection.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.wbGif = new WebBrowser();
            this.SuspendLayout();
            // 
            // wbGif
            // 
            this.wbGif.Dock = DockStyle.Fill;
            this.wbGif.Location = new Point(0, 0);
            this.wbGif.MinimumSize = new Size(20, 20);
            this.wbGif.Name = "wbGif";
            this.wbGif.ScrollBarsEnabled = false;
            this.wbGif.Size = new Size(1170, 718);
            this.wbGif.TabIndex = 1;
            // 
            // GifBrowseForm
            // 
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(1170, 718);
            this.Controls.Add(this.wbGif);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "GifBrowseForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "GIF播放";
            this.ResumeLayout(false);
        }
    }
}

using System;
using System.Windows.Forms;

namespace FENLALIO
{
    /// <summary>
    /// 网页窗口: shows a page of the account server (the pay page for the member version) in a
    /// browser, with a link to the account's orders (OrderUrl).
    /// </summary>
    public class WebBrowserFrm : Form
    {
        private readonly string _url;
        private readonly WebBrowser webBrowser = new WebBrowser();
        private readonly LinkLabel lnkOrder = new LinkLabel();

        public WebBrowserFrm(string url, string title)
        {
            _url = url;
            Text = title;
            StartPosition = FormStartPosition.CenterScreen;
            Width = 1000;
            Height = 700;
            webBrowser.Dock = DockStyle.Fill;
            lnkOrder.Text = "我的订单";
            lnkOrder.Dock = DockStyle.Top;
            lnkOrder.Visible = false;
            lnkOrder.LinkClicked += (s, e) => webBrowser.Navigate(OrderUrl);
            Controls.Add(webBrowser);
            Controls.Add(lnkOrder);
        }

        public bool ScriptErrorsSuppressed
        {
            get { return webBrowser.ScriptErrorsSuppressed; }
            set { webBrowser.ScriptErrorsSuppressed = value; }
        }

        private string _orderUrl;
        /// <summary>The page of the account's orders; the link shows when there is one.</summary>
        public string OrderUrl
        {
            get { return _orderUrl; }
            set
            {
                _orderUrl = value;
                lnkOrder.Visible = !string.IsNullOrEmpty(value);
            }
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            if (!string.IsNullOrEmpty(_url))
                webBrowser.Navigate(_url);
        }
    }
}

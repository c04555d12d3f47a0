// Stand-in for the EO.WebBrowser package (a Chromium browser control: Windows-only, served by no
// registry here). EO.WinForm.WebControl hosts a WebView; with no renderer it shows the page's text
// and offers the page's own actions to a person: navigate, send a request, open a window.
using System;
using System.Text;
using System.Windows.Forms;
using EO.WebBrowser;

namespace EO.WinForm
{
    public class WebControl : Control
    {
        private readonly TextBox _page = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, Dock = DockStyle.Fill };
        private readonly TextBox _url = new TextBox { Width = 360 };
        private readonly ComboBox _method = new ComboBox { Width = 70, Items = { "GET", "POST" }, Text = "POST" };
        private readonly TextBox _postData = new TextBox { Width = 300 };
        private WebView _webView;

        public WebControl()
        {
            var actions = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 64 };
            actions.Controls.AddRange(new Control[] { _url, _method, _postData,
                Action("Navigate", () => _webView.LoadUrl(_url.Text)),
                Action("Send request", () => ShowPage(_webView.SendRequest(_url.Text, _method.Text, _method.Text == "GET" ? null : Encoding.UTF8.GetBytes(_postData.Text)).ReadBody())),
                Action("Open window", () => _webView.OpenNewWindow(_url.Text)) });
            Controls.Add(_page);
            Controls.Add(actions);
        }

        public WebView WebView
        {
            get { return _webView; }
            set
            {
                _webView = value;
                _webView.LoadCompleted += (sender, e) => { _url.Text = e.Url; ShowPage(_webView.PageText); };
                ShowPage(_webView.PageText);
            }
        }

        private Button Action(string text, Action action)
        {
            var button = new Button { Text = text, AutoSize = true };
            button.Click += (sender, e) => action();
            return button;
        }

        private void ShowPage(string text)
        {
            _page.Text = (text ?? "").Replace("\r\n", "\n").Replace("\n", Environment.NewLine);
        }
    }
}

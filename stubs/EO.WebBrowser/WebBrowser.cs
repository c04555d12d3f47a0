// Stand-in for the EO.WebBrowser package (a Chromium browser control: Windows-only, served by no
// registry here). It has no renderer and no script engine; it does the browser's plain work for
// real: navigation with BeforeNavigate (Cancel honoured), requests through BeforeRequestLoad, the
// first registered ResourceHandler that matches or a real fetch (http, https, file; through the
// configured proxy), AfterReceiveHeaders with a readable body, LoadCompleted and IsReady. What the
// page itself would do is entered through SendRequest and OpenNewWindow. AddLicense takes the key
// and checks nothing.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;

namespace EO.WebBrowser
{
    public static class Runtime
    {
        public static EngineOptions DefaultEngineOptions { get; } = new EngineOptions();

        public static void AddLicense(string key)
        {
        }

        public static void AllowProprietaryMediaFormats()
        {
        }
    }

    public class EngineOptions
    {
        public string CachePath { get; set; }
        public EO.Base.ProxyInfo Proxy { get; set; }
    }

    public class PostDataItem
    {
        public PostDataItem(byte[] data)
        {
            Data = data;
        }

        public byte[] Data { get; }
        public int DataLength => Data.Length;
    }

    public class Request
    {
        public Request(string url, string method, PostDataItem[] postData)
        {
            Url = url;
            Method = method;
            PostData = postData;
        }

        public string Url { get; }
        public string Method { get; }
        public PostDataItem[] PostData { get; }
    }

    public class Response
    {
        public int StatusCode { get; set; } = 200;
        public string ContentType { get; set; }
        public NameValueCollection Headers { get; } = new NameValueCollection();
        public Stream OutputStream { get; } = new MemoryStream();

        public string ReadBody()
        {
            OutputStream.Position = 0;
            var body = new StreamReader(OutputStream, Encoding.UTF8).ReadToEnd();
            OutputStream.Position = 0;
            return body;
        }
    }

    public abstract class ResourceHandler
    {
        protected ResourceHandler()
        {
        }

        protected ResourceHandler(int order, int bufferSize)
        {
        }

        public abstract bool Match(Request request);

        public abstract void ProcessRequest(Request request, Response response);
    }

    public class JSObject
    {
        public JSObject(string name)
        {
            Name = name;
        }

        public string Name { get; }
    }

    /// <summary>With no script engine, a call is written to standard output.</summary>
    public class JSFunction : JSObject
    {
        public JSFunction(string name) : base(name)
        {
        }

        public object Invoke(JSObject thisObject, object[] args)
        {
            Console.WriteLine(Name + "(" + string.Join(", ", args) + ")");
            return null;
        }
    }

    public class BeforeNavigateEventArgs : EventArgs
    {
        public BeforeNavigateEventArgs(string newUrl)
        {
            NewUrl = newUrl;
        }

        public string NewUrl { get; }
        public bool Cancel { get; set; }
    }

    public class BeforeRequestLoadEventArgs : EventArgs
    {
        public BeforeRequestLoadEventArgs(Request request)
        {
            Request = request;
        }

        public Request Request { get; }
    }

    public class LoadCompletedEventArgs : EventArgs
    {
        public LoadCompletedEventArgs(string url)
        {
            Url = url;
        }

        public string Url { get; }
    }

    public class ResponseEventArgs : EventArgs
    {
        public ResponseEventArgs(Request request, Response response)
        {
            Request = request;
            Response = response;
        }

        public Request Request { get; }
        public Response Response { get; }
    }

    public class CertificateErrorEventArgs : EventArgs
    {
        public CertificateErrorEventArgs(string url)
        {
            Url = url;
        }

        public string Url { get; }
        internal bool Continued { get; private set; }

        public void Continue()
        {
            Continued = true;
        }
    }

    public class NewWindowEventArgs : EventArgs
    {
        public NewWindowEventArgs(string targetUrl, WebView webView)
        {
            TargetUrl = targetUrl;
            WebView = webView;
        }

        public string TargetUrl { get; }
        public WebView WebView { get; }
        public bool Accepted { get; set; }
    }

    public delegate void BeforeNavigateHandler(object sender, BeforeNavigateEventArgs e);
    public delegate void BeforeRequestLoadHandler(object sender, BeforeRequestLoadEventArgs e);
    public delegate void LoadCompletedEventHandler(object sender, LoadCompletedEventArgs e);
    public delegate void ResponseEventHandler(object sender, ResponseEventArgs e);
    public delegate void CertificateErrorHandler(object sender, CertificateErrorEventArgs e);
    public delegate void NewWindowHandler(object sender, NewWindowEventArgs e);

    public class WebView
    {
        private readonly List<ResourceHandler> _resourceHandlers = new List<ResourceHandler>();
        private string _url = "";

        public event BeforeNavigateHandler BeforeNavigate;
        public event BeforeRequestLoadHandler BeforeRequestLoad;
        public event LoadCompletedEventHandler LoadCompleted;
        public event ResponseEventHandler AfterReceiveHeaders;
        public event CertificateErrorHandler CertificateError;
        public event NewWindowHandler NewWindow;
        public event EventHandler IsReadyChanged;
        public event EventHandler Closed;

        public bool AllowDropLoad { get; set; }
        public string JSInitCode { get; set; }
        public object ObjectForScripting { get; set; }
        public bool IsReady { get; private set; }
        public bool CanEvalScript => IsReady;

        /// <summary>The text of the page last loaded (there is no renderer).</summary>
        public string PageText { get; private set; } = "";

        public string Url
        {
            get { return _url; }
            set { LoadUrl(value); }
        }

        public void LoadUrl(string url)
        {
            if (string.IsNullOrEmpty(url))
            {
                return;
            }
            var navigating = new BeforeNavigateEventArgs(url);
            BeforeNavigate?.Invoke(this, navigating);
            if (navigating.Cancel)
            {
                return;
            }
            var response = SendRequest(url, "GET", null);
            _url = url;
            PageText = response.ReadBody();
            if (!IsReady)
            {
                IsReady = true;
                IsReadyChanged?.Invoke(this, EventArgs.Empty);
            }
            LoadCompleted?.Invoke(this, new LoadCompletedEventArgs(url));
        }

        public void Reload()
        {
            Reload(false);
        }

        public void Reload(bool ignoreCache)
        {
            LoadUrl(_url);
        }

        /// <summary>Developer tools need the real browser; the stand-in has none to show.</summary>
        public void ShowDevTools(IntPtr parentHandle)
        {
        }

        public void RegisterResourceHandler(ResourceHandler handler)
        {
            _resourceHandlers.Add(handler);
        }

        public JSObject GetDOMWindow()
        {
            return new JSObject("window");
        }

        /// <summary>
        /// A function's name gives a JSFunction; any other script is written to standard output.
        /// </summary>
        public object EvalScript(string script)
        {
            if (Regex.IsMatch(script, @"^[\w$.]+$"))
            {
                return new JSFunction(script);
            }
            Console.WriteLine("script: " + script);
            return null;
        }

        /// <summary>A request that the page sends.</summary>
        public Response SendRequest(string url, string method, byte[] postData)
        {
            var request = new Request(url, method, postData == null ? null : new[] { new PostDataItem(postData) });
            BeforeRequestLoad?.Invoke(this, new BeforeRequestLoadEventArgs(request));
            var response = new Response();
            var handler = _resourceHandlers.FirstOrDefault(x => x.Match(request));
            if (handler != null)
            {
                handler.ProcessRequest(request, response);
            }
            else
            {
                Fetch(request, response);
            }
            response.OutputStream.Position = 0;
            AfterReceiveHeaders?.Invoke(this, new ResponseEventArgs(request, response));
            response.OutputStream.Position = 0;
            return response;
        }

        /// <summary>A window that the page opens; loaded when a NewWindow handler accepts it.</summary>
        public WebView OpenNewWindow(string targetUrl)
        {
            var opened = new NewWindowEventArgs(targetUrl, new WebView());
            NewWindow?.Invoke(this, opened);
            if (!opened.Accepted)
            {
                return null;
            }
            opened.WebView.LoadUrl(targetUrl);
            return opened.WebView;
        }

        /// <summary>The page closes its own window.</summary>
        public void Close()
        {
            Closed?.Invoke(this, EventArgs.Empty);
        }

        private void Fetch(Request request, Response response)
        {
            var uri = new Uri(request.Url);
            if (uri.IsFile)
            {
                var bytes = File.ReadAllBytes(uri.LocalPath);
                response.OutputStream.Write(bytes, 0, bytes.Length);
                return;
            }
            var web = (HttpWebRequest)WebRequest.Create(uri);
            web.Method = request.Method;
            var proxy = Runtime.DefaultEngineOptions.Proxy;
            if (proxy != null)
            {
                var scheme = proxy.Type == EO.Base.ProxyType.HTTPS ? "https" : "http";
                web.Proxy = new WebProxy(new Uri(scheme + "://" + proxy.HostName + ":" + proxy.Port));
                if (proxy.UserName != null)
                {
                    web.Proxy.Credentials = new NetworkCredential(proxy.UserName, proxy.Password);
                }
            }
            web.ServerCertificateValidationCallback = (sender, certificate, chain, errors) =>
            {
                if (errors == System.Net.Security.SslPolicyErrors.None)
                {
                    return true;
                }
                var certificateError = new CertificateErrorEventArgs(request.Url);
                CertificateError?.Invoke(this, certificateError);
                return certificateError.Continued;
            };
            if (request.PostData != null)
            {
                using (var body = web.GetRequestStream())
                {
                    foreach (var item in request.PostData)
                    {
                        body.Write(item.Data, 0, item.DataLength);
                    }
                }
            }
            HttpWebResponse answer;
            try
            {
                answer = (HttpWebResponse)web.GetResponse();
            }
            catch (WebException e) when (e.Response != null)
            {
                answer = (HttpWebResponse)e.Response;
            }
            catch (WebException e)
            {
                response.StatusCode = 0;
                var message = Encoding.UTF8.GetBytes(e.Message);
                response.OutputStream.Write(message, 0, message.Length);
                return;
            }
            using (answer)
            {
                response.StatusCode = (int)answer.StatusCode;
                response.ContentType = answer.ContentType;
                response.Headers.Add(answer.Headers);
                answer.GetResponseStream().CopyTo(response.OutputStream);
            }
        }
    }
}

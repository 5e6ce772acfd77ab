// Stands in for a browser engine of Mono's WinForms WebBrowser, which has none here: selected by
// MONO_BROWSER_ENGINE=webkit with this assembly beside the program. It fetches each page it is
// sent to over HTTP (through the default proxy), takes its title and address, and raises the
// load events, so the WebBrowser's DocumentTitle, Url and DocumentCompleted work. It draws
// nothing and runs no script.
using System;
using System.IO;
using System.Net;
using System.Reflection;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using System.Text.RegularExpressions;
using System.Web;
using Mono.WebBrowser;
using Mono.WebBrowser.DOM;
using Forms = System.Windows.Forms;

namespace Mono.WebKit
{
    public class WebBrowser : IWebBrowser
    {
        IntPtr handle = IntPtr.Zero;
        string title = "";
        string url = "about:blank";
        bool pending;
        readonly IDocument document;
        readonly INavigation navigation;

        public WebBrowser()
        {
            document = (IDocument)new Part(typeof(IDocument), this).GetTransparentProxy();
            navigation = (INavigation)new Part(typeof(INavigation), this).GetTransparentProxy();
        }

        // Fetches the page at address and shows it.
        internal void Go(string address)
        {
            string html = "";
            if (!address.StartsWith("about:")) {
                try {
                    var req = (HttpWebRequest)WebRequest.Create(address);
                    using (var resp = req.GetResponse())
                    using (var r = new StreamReader(resp.GetResponseStream())) {
                        html = r.ReadToEnd();
                        address = resp.ResponseUri.AbsoluteUri;
                    }
                } catch (WebException ex) when (ex.Response != null) {
                    using (var r = new StreamReader(ex.Response.GetResponseStream()))
                        html = r.ReadToEnd();
                } catch (WebException ex) {
                    html = "<html><head><title>" + HttpUtility.HtmlEncode(ex.Message) + "</title></head></html>";
                }
            }
            Show(html, address);
        }

        void Show(string html, string address)
        {
            var m = Regex.Match(html, "<title>(.*?)</title>", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            title = m.Success ? HttpUtility.HtmlDecode(m.Groups[1].Value.Trim()) : "";
            url = address;
            pending = true;
            if (handle != IntPtr.Zero)
                Forms.Control.FromHandle(handle).BeginInvoke(new Action(Loaded));
        }

        // Raises the load events of the page shown. The WebBrowser reads its title from a document
        // it makes only when asked for it, so once it has had the page it is asked for its document
        // and told again that the page has loaded.
        void Loaded()
        {
            if (!pending) return;
            pending = false;
            LoadStarted?.Invoke(this, new LoadStartedEventArgs(url, ""));
            LoadCommited?.Invoke(this, new LoadCommitedEventArgs(url));
            LoadFinished?.Invoke(this, new LoadFinishedEventArgs(url));
            var ctl = Forms.Control.FromHandle(handle) as Forms.WebBrowser;
            if (ctl != null && ctl.Document != null)
                LoadFinished?.Invoke(this, new LoadFinishedEventArgs(url));
        }

        // The document and navigation parts: a document answers its title and address, the
        // navigation goes to an address; every other member gives its type's default.
        class Part : RealProxy
        {
            readonly WebBrowser owner;

            public Part(Type t, WebBrowser owner) : base(t) { this.owner = owner; }

            public override IMessage Invoke(IMessage msg)
            {
                var c = (IMethodCallMessage)msg;
                object rv = null;
                switch (c.MethodName) {
                case "get_Title": rv = owner.title; break;
                case "get_Url": rv = owner.url; break;
                case "Go": if (c.ArgCount > 0 && c.Args[0] is string s) owner.Go(s); break;
                case "Equals": rv = c.Args[0] != null && RemotingServices.IsTransparentProxy(c.Args[0]) && RemotingServices.GetRealProxy(c.Args[0]) == this; break;
                case "GetHashCode": rv = owner.GetHashCode(); break;
                default:
                    var rt = ((MethodInfo)c.MethodBase).ReturnType;
                    if (rt.IsValueType && rt != typeof(void)) rv = Activator.CreateInstance(rt);
                    break;
                }
                return new ReturnMessage(rv, null, 0, c.LogicalCallContext, c);
            }
        }

        public bool Load(IntPtr handle, int width, int height)
        {
            this.handle = handle;
            if (pending) Forms.Control.FromHandle(handle).BeginInvoke(new Action(Loaded));
            return true;
        }

        public void Render(string html) { Show(html, "about:blank"); }
        public void Render(string html, string uri, string contentType) { Show(html, uri); }
        public void Render(byte[] data) { Show(System.Text.Encoding.UTF8.GetString(data), "about:blank"); }
        public void Shutdown() { handle = IntPtr.Zero; }
        public void FocusIn(FocusOption focus) { }
        public void FocusOut() { }
        public void Activate() { }
        public void Deactivate() { }
        public void Resize(int width, int height) { }
        public void ExecuteScript(string script) { }
        public bool Initialized => handle != IntPtr.Zero;
        public IWindow Window => null;
        public IDocument Document => document;
        public bool Offline { get; set; }
        public INavigation Navigation => navigation;

        public event NodeEventHandler KeyDown, KeyPress, KeyUp, MouseClick, MouseDoubleClick, MouseDown, MouseEnter, MouseLeave, MouseMove, MouseUp;
        public event EventHandler Focus;
        public event CreateNewWindowEventHandler CreateNewWindow;
        public event AlertEventHandler Alert;
        public event LoadStartedEventHandler LoadStarted;
        public event LoadCommitedEventHandler LoadCommited;
        public event ProgressChangedEventHandler ProgressChanged;
        public event LoadFinishedEventHandler LoadFinished;
        public event StatusChangedEventHandler StatusChanged;
        public event SecurityChangedEventHandler SecurityChanged;
        public event ContextMenuEventHandler ContextMenuShown;
        public event NavigationRequestedEventHandler NavigationRequested;
    }
}

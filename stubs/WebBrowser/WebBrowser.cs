// Stand-in for System.Windows.Forms.WebBrowser, HtmlElement and the DocumentCompleted types, used by
// 006_GaldeTor: WinForms' WebBrowser has no engine under Mono here. It renders nothing; it loads pages
// over HTTP, parses them with HtmlAgilityPack and raises DocumentCompleted on the UI thread.
// Only the members GaldeTor.cs calls.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;

namespace WebBrowserStandIn
{
    public delegate void WebBrowserDocumentCompletedEventHandler(object sender, WebBrowserDocumentCompletedEventArgs e);

    public class WebBrowserDocumentCompletedEventArgs : EventArgs
    {
        public WebBrowserDocumentCompletedEventArgs(Uri url)
        {
            Url = url;
        }

        public Uri Url { get; private set; }
    }

    public class WebBrowser : Control
    {
        private readonly CookieContainer cookies = new CookieContainer();
        private Uri url;
        private byte[] pendingPostData;
        private string pendingHeaders;
        private bool pending;
        private int navigation;

        public event WebBrowserDocumentCompletedEventHandler DocumentCompleted;

        public HtmlDocument Document { get; private set; }

        /// <summary>
        /// The setter is private here, while the WinForms DocumentText setter is public and loads
        /// the given HTML as the document. Here the text changes only when a navigation completes.
        /// </summary>
        public string DocumentText { get; private set; } = "";

        public Uri Url
        {
            get { return url; }
            set { Navigate(value, null, null); }
        }

        /// <summary>
        /// targetFrameName is ignored, whereas WinForms loads the page into the named frame or
        /// window. Every navigation replaces the one current document.
        /// </summary>
        public void Navigate(string urlString, string targetFrameName, byte[] postData, string additionalHeaders)
        {
            Navigate(new Uri(urlString), postData, additionalHeaders);
        }

        private void Navigate(Uri target, byte[] postData, string additionalHeaders)
        {
            url = target;
            pendingPostData = postData;
            pendingHeaders = additionalHeaders;
            pending = true;
            if (IsHandleCreated)
                StartLoad();
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            if (pending)
                StartLoad();
        }

        private void StartLoad()
        {
            pending = false;
            int current = ++navigation;
            Uri target = url;
            byte[] postData = pendingPostData;
            string headers = pendingHeaders;
            ThreadPool.QueueUserWorkItem(delegate
            {
                Uri loaded = target;
                string html;
                try
                {
                    html = Load(target, postData, headers, out loaded);
                }
                catch (Exception ex)
                {
                    html = "<html><body>" + WebUtility.HtmlEncode(ex.Message) + "</body></html>";
                }
                try
                {
                    BeginInvoke((MethodInvoker)delegate { Complete(current, loaded, html); });
                }
                catch (InvalidOperationException)
                {
                    // the form was closed meanwhile
                }
            });
        }

        private string Load(Uri target, byte[] postData, string headers, out Uri loaded)
        {
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(target);
            request.UseDefaultCredentials = true;
            request.CookieContainer = cookies;
            if (!string.IsNullOrEmpty(headers))
                foreach (string line in headers.Split(new[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries))
                    request.Headers.Add(line);
            if (postData != null)
            {
                request.Method = "POST";
                request.ContentType = "application/x-www-form-urlencoded";
                request.ContentLength = postData.Length;
                using (Stream body = request.GetRequestStream())
                    body.Write(postData, 0, postData.Length);
            }

            HttpWebResponse response;
            try
            {
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (WebException ex) when (ex.Response != null)
            {
                response = (HttpWebResponse)ex.Response; // error pages are documents too
            }
            using (response)
            {
                loaded = response.ResponseUri;
                Match charset = Regex.Match(response.ContentType ?? "", "charset=\"?([^\";]+)", RegexOptions.IgnoreCase);
                Encoding encoding = charset.Success ? Encoding.GetEncoding(charset.Groups[1].Value.Trim()) : Encoding.UTF8;
                using (StreamReader reader = new StreamReader(response.GetResponseStream(), encoding))
                    return reader.ReadToEnd();
            }
        }

        private void Complete(int current, Uri loaded, string html)
        {
            if (current != navigation || IsDisposed)
                return;
            url = loaded;
            DocumentText = html;
            Document = new HtmlDocument(html);
            DocumentCompleted?.Invoke(this, new WebBrowserDocumentCompletedEventArgs(loaded));
        }
    }

    public class HtmlDocument
    {
        private readonly HtmlAgilityPack.HtmlDocument document = new HtmlAgilityPack.HtmlDocument();

        internal HtmlDocument(string html)
        {
            document.LoadHtml(html);
        }

        public HtmlElement GetElementById(string id)
        {
            HtmlAgilityPack.HtmlNode node = document.GetElementbyId(id);
            return node == null ? null : new HtmlElement(node);
        }
    }

    public class HtmlElement
    {
        private readonly HtmlAgilityPack.HtmlNode node;

        internal HtmlElement(HtmlAgilityPack.HtmlNode node)
        {
            this.node = node;
        }

        public string InnerText
        {
            get { return HtmlAgilityPack.HtmlEntity.DeEntitize(node.InnerText).Trim(); }
        }

        public string GetAttribute(string attributeName)
        {
            return HtmlAgilityPack.HtmlEntity.DeEntitize(node.GetAttributeValue(attributeName, ""));
        }
    }
}

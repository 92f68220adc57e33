// Stand-in for the ASP.NET web server (IIS, or xsp4, which does not start on Mono 6.8): serves a physical
// folder on a port of this machine through System.Web.Hosting.ApplicationHost and HttpListener.
// Start: mono WebHost.exe <physical folder> <port>; or from a test: var host = Server.Start(folder, port); ... host.Stop();
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Threading;
using System.Web;
using System.Web.Hosting;

namespace WebHost
{
    public class Server : MarshalByRefObject
    {
        HttpListener listener;

        static void Main(string[] args)
        {
            if (args.Length != 2)
            {
                Console.Error.WriteLine("usage: WebHost.exe <physical folder> <port>");
                Environment.Exit(2);
            }
            Start(args[0], int.Parse(args[1]));
            Console.WriteLine("Listening on http://127.0.0.1:{0}/", args[1]);
            Thread.Sleep(Timeout.Infinite);
        }

        // The application domain loads this class from the site's bin folder, so the host puts itself there.
        public static Server Start(string physicalDir, int port)
        {
            physicalDir = Path.GetFullPath(physicalDir);
            string self = typeof(Server).Assembly.Location;
            string bin = Path.Combine(physicalDir, "bin");
            Directory.CreateDirectory(bin);
            string copy = Path.Combine(bin, Path.GetFileName(self));
            if (!File.Exists(copy) || File.GetLastWriteTimeUtc(copy) != File.GetLastWriteTimeUtc(self))
            {
                File.Copy(self, copy, true);
                File.SetLastWriteTimeUtc(copy, File.GetLastWriteTimeUtc(self));
            }
            var server = (Server)ApplicationHost.CreateApplicationHost(typeof(Server), "/", physicalDir);
            server.Listen(port);
            return server;
        }

        public override object InitializeLifetimeService() { return null; }

        public void Listen(int port)
        {
            listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Prefixes.Add("http://localhost:" + port + "/");
            listener.Start();
            listener.BeginGetContext(OnContext, null);
        }

        public void Stop()
        {
            listener.Close();
            HttpRuntime.UnloadAppDomain();
        }

        void OnContext(IAsyncResult ar)
        {
            HttpListenerContext ctx;
            try { ctx = listener.EndGetContext(ar); }
            catch (ObjectDisposedException) { return; }
            catch (HttpListenerException) { return; }
            listener.BeginGetContext(OnContext, null);
            HttpRuntime.ProcessRequest(new ListenerWorkerRequest(ctx));
        }
    }

    // Hands one HttpListener request to ASP.NET and sends its answer back: verb, URL, headers, body (POST),
    // status, response headers (cookies, redirects) and content.
    class ListenerWorkerRequest : SimpleWorkerRequest
    {
        readonly HttpListenerContext ctx;
        readonly byte[] body;
        readonly MemoryStream output = new MemoryStream();

        public ListenerWorkerRequest(HttpListenerContext ctx)
            : base(ctx.Request.Url.AbsolutePath.TrimStart('/'), ctx.Request.Url.Query.TrimStart('?'), TextWriter.Null)
        {
            this.ctx = ctx;
            var ms = new MemoryStream();
            if (ctx.Request.HasEntityBody) ctx.Request.InputStream.CopyTo(ms);
            body = ms.ToArray();
        }

        public override string GetHttpVerbName() { return ctx.Request.HttpMethod; }
        public override string GetHttpVersion() { return "HTTP/" + ctx.Request.ProtocolVersion; }
        public override string GetRawUrl() { return ctx.Request.RawUrl; }
        public override string GetUriPath() { return Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath); }
        public override string GetFilePath() { return GetUriPath(); }
        /// <summary>
        /// Path info is always empty here, so the whole URL path becomes the file path, whereas IIS
        /// hands ASP.NET the part after the handler's file (as in /Default.aspx/extra) as PathInfo.
        /// </summary>
        public override string GetPathInfo() { return ""; }
        public override string GetQueryString() { return ctx.Request.Url.Query.TrimStart('?'); }
        public override byte[] GetQueryStringRawBytes() { return System.Text.Encoding.ASCII.GetBytes(GetQueryString()); }
        public override string GetLocalAddress() { return ctx.Request.LocalEndPoint.Address.ToString(); }
        public override int GetLocalPort() { return ctx.Request.LocalEndPoint.Port; }
        public override string GetRemoteAddress() { return ctx.Request.RemoteEndPoint.Address.ToString(); }
        public override int GetRemotePort() { return ctx.Request.RemoteEndPoint.Port; }
        public override string GetServerName() { return ctx.Request.Url.Host; }
        public override string GetProtocol() { return "http"; }

        public override string GetKnownRequestHeader(int index)
        {
            return ctx.Request.Headers[GetKnownRequestHeaderName(index)];
        }

        public override string GetUnknownRequestHeader(string name) { return ctx.Request.Headers[name]; }

        public override string[][] GetUnknownRequestHeaders()
        {
            var list = new List<string[]>();
            foreach (string name in ctx.Request.Headers.AllKeys)
                if (GetKnownRequestHeaderIndex(name) < 0) list.Add(new[] { name, ctx.Request.Headers[name] });
            return list.ToArray();
        }

        public override byte[] GetPreloadedEntityBody() { return body; }
        public override int GetPreloadedEntityBodyLength() { return body.Length; }
        public override int GetTotalEntityBodyLength() { return body.Length; }
        public override bool IsEntireEntityBodyIsPreloaded() { return true; }
        public override int ReadEntityBody(byte[] buffer, int size) { return 0; }

        public override void SendStatus(int statusCode, string statusDescription)
        {
            ctx.Response.StatusCode = statusCode;
            ctx.Response.StatusDescription = statusDescription;
        }

        public override void SendKnownResponseHeader(int index, string value)
        {
            SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value);
        }

        public override void SendUnknownResponseHeader(string name, string value)
        {
            switch (name.ToLowerInvariant())
            {
                case "content-length": case "transfer-encoding": case "connection": case "keep-alive": return;
                case "content-type": ctx.Response.ContentType = value; return;
                case "location": ctx.Response.RedirectLocation = value; return;
                default: ctx.Response.Headers.Add(name, value); return;
            }
        }

        public override void SendResponseFromMemory(byte[] data, int length) { output.Write(data, 0, length); }

        public override void SendResponseFromFile(string filename, long offset, long length)
        {
            using (var f = File.OpenRead(filename)) SendResponseFromFile(f, offset, length);
        }

        public override void SendResponseFromFile(IntPtr handle, long offset, long length)
        {
            throw new NotSupportedException();
        }

        void SendResponseFromFile(Stream f, long offset, long length)
        {
            if (length < 0) length = f.Length - offset;
            f.Seek(offset, SeekOrigin.Begin);
            var buffer = new byte[length];
            int read = 0, n;
            while (read < length && (n = f.Read(buffer, read, (int)(length - read))) > 0) read += n;
            output.Write(buffer, 0, read);
        }

        /// <summary>
        /// Flushing does nothing here: all output stays in memory until EndOfRequest sends it in
        /// one piece with its Content-Length, whereas IIS sends flushed output to the client while
        /// the page is still running.
        /// </summary>
        public override void FlushResponse(bool finalFlush) { }

        public override void EndOfRequest()
        {
            try
            {
                ctx.Response.ContentLength64 = output.Length;
                if (ctx.Request.HttpMethod != "HEAD") output.WriteTo(ctx.Response.OutputStream);
                ctx.Response.Close();
            }
            catch (HttpListenerException) { }
            catch (IOException) { }
        }
    }
}

// Stand-in web server for the vendor service's stand-in (the .asmx beside this folder): the xsp4
// of this machine's Mono does not start, so this hosts the site in ASP.NET itself and serves it
// over HttpListener. Usage: ServiceHost.exe http://127.0.0.1:8095/ SITE_FOLDER
using System;
using System.IO;
using System.Net;
using System.Web;
using System.Web.Hosting;

public class ServiceHost : MarshalByRefObject
{
    public static void Main(string[] args)
    {
        var host = (ServiceHost)ApplicationHost.CreateApplicationHost(typeof(ServiceHost), "/", Path.GetFullPath(args[1]));
        host.Serve(args[0]);
    }

    public override object InitializeLifetimeService() { return null; }

    public void Serve(string prefix)
    {
        var listener = new HttpListener();
        listener.Prefixes.Add(prefix);
        listener.Start();
        Console.WriteLine("Listening on " + prefix);
        while (true)
        {
            var context = listener.GetContext();
            HttpRuntime.ProcessRequest(new ListenerWorkerRequest(context));
        }
    }

    private sealed class ListenerWorkerRequest : SimpleWorkerRequest
    {
        private readonly HttpListenerContext context;
        private readonly byte[] body;

        public ListenerWorkerRequest(HttpListenerContext context)
            : base(context.Request.Url.AbsolutePath.TrimStart('/'), context.Request.Url.Query.TrimStart('?'), TextWriter.Null)
        {
            this.context = context;
            var ms = new MemoryStream();
            context.Request.InputStream.CopyTo(ms);
            body = ms.ToArray();
        }

        public override string GetHttpVerbName() { return context.Request.HttpMethod; }
        public override string GetRemoteAddress() { return context.Request.RemoteEndPoint.Address.ToString(); }
        public override string GetKnownRequestHeader(int index) { return context.Request.Headers[GetKnownRequestHeaderName(index)]; }
        public override string GetUnknownRequestHeader(string name) { return context.Request.Headers[name]; }
        public override byte[] GetPreloadedEntityBody() { return body; }
        public override bool IsEntireEntityBodyIsPreloaded() { return true; }
        /// <summary>
        /// The status description is dropped, so HttpListener falls back to its own default text
        /// for the status code rather than the text ASP.NET chose.
        /// </summary>
        public override void SendStatus(int statusCode, string statusDescription) { context.Response.StatusCode = statusCode; }
        public override void SendKnownResponseHeader(int index, string value) { SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value); }

        public override void SendUnknownResponseHeader(string name, string value)
        {
            if (name == "Content-Type") context.Response.ContentType = value;
            else if (name != "Content-Length" && name != "Transfer-Encoding" && name != "Connection") context.Response.Headers[name] = value;
        }

        public override void SendResponseFromMemory(byte[] data, int length) { context.Response.OutputStream.Write(data, 0, length); }
        public override void EndOfRequest() { context.Response.Close(); }
    }
}

// Stand-in for the map web services the map-import window calls (static map images, elevation paths, the key
// test): an HTTP listener on this machine. It keeps each request's path and query and answers every request with
// the status and body it is given. GoogleMapsImage.ServiceAddress = Address points the plug-in at it.
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace StandIn
{
    public sealed class MapService : IDisposable
    {
        private readonly HttpListener listener = new HttpListener();

        public MapService(int status, string body)
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Address = "http://localhost:" + port;
            Status = status;
            Body = body;
            listener.Prefixes.Add(Address + "/");
            listener.Start();
            listener.BeginGetContext(Answer, null);
        }

        public string Address { get; }
        public int Status { get; set; }
        public string Body { get; set; }
        public List<string> Requests { get; } = new List<string>();

        private void Answer(IAsyncResult ar)
        {
            HttpListenerContext context;
            try { context = listener.EndGetContext(ar); } catch (Exception) { return; }
            listener.BeginGetContext(Answer, null);
            lock (Requests) Requests.Add(context.Request.RawUrl);
            var bytes = Encoding.UTF8.GetBytes(Body);
            context.Response.StatusCode = Status;
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }

        public void Dispose() => listener.Close();
    }
}

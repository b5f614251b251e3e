// Stand-in for the transcription cluster that the 005 library (TransWrapper, its managers, the update agent)
// talks to, which is not to be had here: the cluster manager, the update server and the SOAP nodes, in one
// program that listens on 127.0.0.1 only.
//   mono TranscriptionServer.exe [--port N]... [--data FILE]
// Each --port is one node (default 8189); the first one also answers as cluster manager and update server.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;
using MDT2TestAutomation.SoapReferences.TranscriptionEndpoint;

namespace TranscriptionServer
{
    public class Node
    {
        public int Port;
        public bool Online = true;
    }

    public class Server
    {
        public Store Store;
        /// <summary>Sessions by the id kept in the client's JSESSIONID cookie; all nodes share them.</summary>
        public readonly Dictionary<string, User> Sessions = new Dictionary<string, User>();
        public readonly List<Node> Nodes = new List<Node>();
        readonly SoapDispatcher soap = new SoapDispatcher(typeof(TranscriptionEndpoint), typeof(TranscriptionService));

        public static int Main(string[] args)
        {
            Server server = new Server();
            string data = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.xml");
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                if (args[i] == "--port") server.Nodes.Add(new Node { Port = int.Parse(args[i + 1]) });
                else if (args[i] == "--data") data = args[i + 1];
                else { Console.Error.WriteLine("usage: TranscriptionServer.exe [--port N]... [--data FILE]"); return 2; }
            }
            if (server.Nodes.Count == 0) server.Nodes.Add(new Node { Port = 8189 });
            server.Store = Store.Load(data);

            HttpListener listener = new HttpListener();
            foreach (Node n in server.Nodes) listener.Prefixes.Add("http://127.0.0.1:" + n.Port + "/");
            listener.Start();
            Console.WriteLine("Transcription server stand-in: data " + data + ", " + server.soap.Count + " SOAP operations answered");
            Console.WriteLine("  cluster manager and update server: http://127.0.0.1:" + server.Nodes[0].Port + "/cluster/cluster.jsp");
            foreach (Node n in server.Nodes) Console.WriteLine("  node: http://127.0.0.1:" + n.Port + "/transcription-1.3/hello");
            while (true)
            {
                HttpListenerContext ctx = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => server.Handle(ctx));
            }
        }

        void Handle(HttpListenerContext ctx)
        {
            string path = ctx.Request.Url.AbsolutePath;
            Node node = Nodes.First(n => n.Port == ctx.Request.LocalEndPoint.Port);
            try
            {
                if (path.EndsWith("/cluster.jsp") && node == Nodes[0]) Cluster(ctx);
                else if (path.EndsWith("/nodeStatus.jsp")) NodeStatus(ctx, node);
                else if (path.EndsWith("/hello") && ctx.Request.HttpMethod == "POST") Soap(ctx, node);
                else ctx.Response.StatusCode = 404;
            }
            catch (Exception e)
            {
                Console.WriteLine(path + ": " + e);
                ctx.Response.StatusCode = 500;
            }
            finally
            {
                ctx.Response.Close();
            }
        }

        static void Write(HttpListenerContext ctx, string text)
        {
            byte[] bytes = Encoding.ASCII.GetBytes(text);
            ctx.Response.ContentType = "text/plain";
            ctx.Response.ContentLength64 = bytes.Length;
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
        }

        /// <summary>
        /// cluster.jsp?current.service=S names an online node in the header service.url (none when no node is online);
        /// cluster.jsp?appComponent=updateAgent&amp;file=App.txt gives the versions held for App, one a line, with the header valid.
        /// </summary>
        void Cluster(HttpListenerContext ctx)
        {
            string file = ctx.Request.QueryString["file"];
            if (ctx.Request.QueryString["appComponent"] == "updateAgent" && file != null)
            {
                UpdateFile update;
                lock (Store)
                    update = Store.Updates.FirstOrDefault(u => string.Equals(u.app + ".txt", file, StringComparison.OrdinalIgnoreCase));
                if (update == null) { ctx.Response.StatusCode = 404; return; }
                ctx.Response.AddHeader("valid", "true");
                Write(ctx, string.Concat(update.Versions.Select(v => v + "\r\n")));
                return;
            }
            string service = ctx.Request.QueryString["current.service"] ?? "transcription-1.3";
            Node online = Nodes.FirstOrDefault(n => n.Online);
            if (online == null) { Write(ctx, "No node online for " + service); return; }
            string url = "http://" + ctx.Request.Url.Host + ":" + online.Port + "/" + service + "/hello";
            ctx.Response.AddHeader("service.url", url);
            Write(ctx, url);
        }

        /// <summary>nodeStatus.jsp?newStatus=online|disabled sets the status of the node asked; the page shows it.</summary>
        void NodeStatus(HttpListenerContext ctx, Node node)
        {
            string status = ctx.Request.QueryString["newStatus"];
            if (status != null) node.Online = status == "online";
            Write(ctx, node.Online ? "online" : "disabled");
        }

        void Soap(HttpListenerContext ctx, Node node)
        {
            Cookie cookie = ctx.Request.Cookies["JSESSIONID"];
            TranscriptionService service = new TranscriptionService(this, cookie == null ? null : cookie.Value);
            MemoryStream output = new MemoryStream();
            string name = "?";
            try
            {
                if (!node.Online) throw new SoapFault(0, "Node " + node.Port + " is disabled");
                lock (Store)
                {
                    object[] args;
                    SoapDispatcher.Operation op = soap.ReadRequest(ctx.Request.InputStream, out args);
                    name = op.Name;
                    if (service.User == null && !TranscriptionService.OpenOperations.Contains(op.Name))
                        throw new SoapFault(TranscriptionService.Unauthenticated, "Not authenticated");
                    object result;
                    try { result = op.Target.Invoke(service, args); }
                    catch (TargetInvocationException e) { throw e.InnerException; }
                    soap.WriteResponse(op, result, output);
                }
            }
            catch (Exception e)
            {
                SoapFault fault = e as SoapFault ?? new SoapFault("Server", e.Message);
                if (fault.Code == "Server") Console.WriteLine(name + ": " + e);
                output = new MemoryStream();
                SoapDispatcher.WriteFault(fault, output);
                ctx.Response.StatusCode = 500;
            }
            if (service.NewSession) ctx.Response.AppendHeader("Set-Cookie", "JSESSIONID=" + service.SessionId + "; Path=/");
            // One connection per call: under Mono a request sent on a kept-alive connection now and then got no
            // answer, and the client waited out its whole timeout (15 minutes).
            ctx.Response.KeepAlive = false;
            ctx.Response.ContentType = "text/xml; charset=utf-8";
            ctx.Response.ContentLength64 = output.Length;
            output.WriteTo(ctx.Response.OutputStream);
        }
    }
}

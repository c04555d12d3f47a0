using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;

namespace DesktopTests
{
    /// <summary>
    /// Serves stubs/CatalogueServer on localhost:8765, where the settings point; a test may answer a
    /// path with other text, or with 404 (null). It answers any host name, so it also serves as a
    /// proxy, whose requests are recorded in their proxy form (the whole address).
    /// </summary>
    public sealed class CatalogueServer
    {
        public static readonly CatalogueServer Instance = new CatalogueServer();
        public const string Address = "http://localhost:8765/";

        private readonly string _root = Path.Combine(SetupToolsTests.Root, "stubs/CatalogueServer");
        public readonly ConcurrentDictionary<string, string> Overrides = new ConcurrentDictionary<string, string>();
        public readonly ConcurrentQueue<string> Requested = new ConcurrentQueue<string>();

        private CatalogueServer()
        {
            var listener = new HttpListener();
            listener.Prefixes.Add(Address.Replace("localhost", "*"));
            listener.Start();
            new Thread(() =>
            {
                while (true)
                {
                    var context = listener.GetContext();
                    var path = context.Request.Url.AbsolutePath.TrimStart('/');
                    Requested.Enqueue(context.Request.HttpMethod + " " + context.Request.RawUrl.TrimStart('/'));
                    string body;
                    if (!Overrides.TryGetValue(path, out body) && File.Exists(Path.Combine(_root, path)))
                    {
                        body = File.ReadAllText(Path.Combine(_root, path));
                    }
                    var bytes = Encoding.UTF8.GetBytes(body ?? "not found");
                    context.Response.StatusCode = body == null ? 404 : 200;
                    context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                    context.Response.Close();
                }
            }) { IsBackground = true }.Start();
        }
    }
}

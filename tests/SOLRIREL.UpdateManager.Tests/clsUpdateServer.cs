/*
 * This is a small HTTP server on HttpListener. A background thread accepts requests and queues
 * each one to the thread pool. There Answer logs it, looks its path up in the file table and
 * writes the bytes, starting from a "bytes=N-" Range unless IgnoreRange is set. Files must be
 * added before they are requested. The tests assert on Requests and change Hold and IgnoreRange
 * while the server runs, and each request reads those two afresh.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SOLRIREL.UpdateManager.Tests
{
    /// <summary>
    /// The update server of the tests, on 127.0.0.1: serves the .pwupd files and the package made
    /// for them, answers HEAD and Range requests (Range with the whole file while IgnoreRange is
    /// set) and, while Hold is set, stops a whole-file download of the package after its first half.
    /// </summary>
    internal sealed class clsUpdateServer : IDisposable
    {
        private readonly HttpListener m_Listener = new HttpListener();
        /// <summary>
        /// Keys are request paths without the leading slash, such as "quanevel/demo.zip".
        /// </summary>
        private readonly Dictionary<string, byte[]> m_Files = new Dictionary<string, byte[]>();
        internal readonly string BaseUrl;
        /// <summary>
        /// Pool threads add entries under a lock on this list, in the order the requests arrive.
        /// </summary>
        internal readonly List<string> Requests = new List<string>();
        internal ManualResetEventSlim Hold;
        internal bool IgnoreRange;

        internal clsUpdateServer()
        {
            // Binding to port 0 lets the OS choose a free port; the probe is stopped so that the
            // listener can take the port.
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            BaseUrl = "http://127.0.0.1:" + port + "/";
            m_Listener.Prefixes.Add(BaseUrl);
            m_Listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        /// <summary>
        /// Adding a name that already exists replaces its content.
        /// </summary>
        internal void Add(string name, string text) { m_Files[name] = Encoding.UTF8.GetBytes(text); }

        internal void Add(string name, byte[] data) { m_Files[name] = data; }

        /// <summary>
        /// A package as the installer takes it: a zip with the stub script and some filler.
        /// </summary>
        internal static byte[] MakePackage()
        {
            // The filler is seeded, so every run builds the same package, and it is stored without
            // compression, so the zip is at least 300000 bytes and the halfway stop falls well
            // inside it.
            byte[] filler = new byte[300000];
            new Random(1).NextBytes(filler);
            using (MemoryStream ms = new MemoryStream())
            {
                // The archive leaves ms open and writes its directory when it is disposed, so
                // ToArray must come after this inner using.
                using (ZipArchive zip = new ZipArchive(ms, ZipArchiveMode.Create, true))
                {
                    using (StreamWriter w = new StreamWriter(zip.CreateEntry("setup/install.sh").Open()))
                    {
                        // The script writes its own path ($0) into the file named by its first
                        // argument ($1).
                        w.Write("#!/bin/sh\necho \"$0\" > \"$1\"\n");
                    }
                    using (Stream s = zip.CreateEntry("setup/data.bin", CompressionLevel.NoCompression).Open())
                    {
                        s.Write(filler, 0, filler.Length);
                    }
                }
                return ms.ToArray();
            }
        }

        private void Serve()
        {
            // The loop ends when Dispose closes the listener and GetContext throws.
            while (m_Listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = m_Listener.GetContext(); }
                catch (Exception) { return; }
                // ctx is declared inside the loop, so each queued work item keeps its own context.
                ThreadPool.QueueUserWorkItem(_ => Answer(ctx));
            }
        }

        private void Answer(HttpListenerContext ctx)
        {
            try
            {
                // Trimming the slash makes the path match the keys given to Add.
                string name = ctx.Request.Url.AbsolutePath.TrimStart('/');
                string range = ctx.Request.Headers["Range"];
                // The entry is, for example, "GET quanevel/demo.zip bytes=150000-", which is the
                // form the tests look for.
                lock (Requests) { Requests.Add(ctx.Request.HttpMethod + " " + name + (range == null ? "" : " " + range)); }
                byte[] data;
                if (!m_Files.TryGetValue(name, out data))
                {
                    ctx.Response.StatusCode = 404;
                    ctx.Response.Close();
                    return;
                }
                int from = 0;
                if (range != null && !IgnoreRange)
                {
                    // This expects the open-ended form; "bytes=150000-" gives from = 150000.
                    from = int.Parse(range.Substring("bytes=".Length).TrimEnd('-'));
                    ctx.Response.StatusCode = 206;
                    // For a 300500-byte file from 150000, the header reads "bytes
                    // 150000-300499/300500".
                    ctx.Response.AddHeader("Content-Range", "bytes " + from + "-" + (data.Length - 1) + "/" + data.Length);
                }
                // The length is also set for HEAD, which lets a client learn the size without a
                // body.
                ctx.Response.ContentLength64 = data.Length - from;
                if (ctx.Request.HttpMethod != "HEAD")
                {
                    Stream output = ctx.Response.OutputStream;
                    // Hold is read once, so a test that clears the field mid-request does not
                    // change this answer.
                    ManualResetEventSlim hold = Hold;
                    // Only whole-file requests are held; resumes, which carry a Range, pass
                    // straight through.
                    if (hold != null && range == null)
                    {
                        output.Write(data, 0, data.Length / 2);
                        output.Flush();
                        // If nothing pauses the client within 30 s, the rest follows. For a
                        // 300500-byte file that is 150250 bytes, then the remaining 150250.
                        hold.Wait(TimeSpan.FromSeconds(30));
                        from = data.Length / 2;
                    }
                    // With IgnoreRange set, from stays 0, so a range request gets the whole file
                    // with the default 200 status.
                    output.Write(data, from, data.Length - from);
                }
                ctx.Response.Close();
            }
            catch (Exception)
            {
                // The client went away, e.g. a paused download.
            }
        }

        public void Dispose()
        {
            // Closing the listener makes the pending GetContext throw, which ends the Serve
            // thread.
            m_Listener.Close();
        }
    }
}

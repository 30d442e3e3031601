// Stand-in for the StrategyRunner server, which can't be had: hosts StrategyRunner's own contract
// (IStrategyRunnerServer with its callback) over net.tcp on 127.0.0.1, and takes the strategy
// uploads over HTTP on 127.0.0.1. It keeps its users, strategies, published orders and positions,
// sessions and subscriptions in memory; every answer is computed from what the clients sent.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.ServiceModel;
using System.Threading;
using StrategyRunner;

namespace StrategyRunnerServer
{
    /// <summary>One published order or position, with how it was published.</summary>
    public class Published<T>
    {
        public T Item;
        public bool Historical;
        public DateTime Time;
        public bool Closed;
    }

    public class ServerStrategy
    {
        public StrategyInfo Info;
        public string Owner;
        public Dictionary<string, Published<PublisherOrder>> Orders = new Dictionary<string, Published<PublisherOrder>>();
        public Dictionary<string, Published<PublisherPosition>> Positions = new Dictionary<string, Published<PublisherPosition>>();
    }

    public class StrategyRunnerHost : UserDirectory, IDisposable
    {
        public readonly List<StrategyRunnerService> Sessions = new List<StrategyRunnerService>();
        /// <summary>The entry names of the last zip that each customer uploaded.</summary>
        public readonly Dictionary<int, List<string>> Uploads = new Dictionary<int, List<string>>();

        private ServiceHost moHost;
        private HttpListener moHttp;
        private Timer moHeartBeat;

        public static StrategyRunnerHost Current { get; private set; }

        public string Address { get; private set; }
        public string UploadURL { get; private set; }

        /// <summary>
        /// Listens on net.tcp://127.0.0.1:nTcpPort/StrategyRunner/tcp and takes uploads at
        /// http://127.0.0.1:nHttpPort/UploadStrategy/. Sends every session a heartbeat every 30 s.
        /// </summary>
        public void Start(int nTcpPort, int nHttpPort)
        {
            Current = this;
            Address = string.Format("net.tcp://127.0.0.1:{0}/StrategyRunner/tcp", nTcpPort);
            moHost = OpenService(typeof(StrategyRunnerService), typeof(IStrategyRunnerServer), Address);

            UploadURL = string.Format("http://127.0.0.1:{0}/UploadStrategy/", nHttpPort);
            moHttp = new HttpListener();
            moHttp.Prefixes.Add(UploadURL);
            moHttp.Start();
            moHttp.BeginGetContext(OnUpload, null);

            moHeartBeat = new Timer(delegate { foreach (StrategyRunnerService session in SessionsCopy()) session.Push(cb => cb.HeartBeat()); }, null, 30000, 30000);
        }

        /// <summary>Tells every session that the server goes down, then closes.</summary>
        public void Dispose()
        {
            if (moHeartBeat != null) moHeartBeat.Dispose();
            foreach (StrategyRunnerService session in SessionsCopy())
                session.Push(cb => cb.Disconnected("The server is shutting down.", false));
            Thread.Sleep(200);
            foreach (StrategyRunnerService session in SessionsCopy())
                session.Channel.Abort();
            lock (Lock)
                Sessions.Clear();
            if (moHttp != null) moHttp.Close();
            if (moHost != null) moHost.Abort();
            moHost = null;
            moHttp = null;
        }

        public List<StrategyRunnerService> SessionsCopy()
        {
            lock (Lock)
                return new List<StrategyRunnerService>(Sessions);
        }

        /// <summary>Takes the user's strategy away (as an administrator would) and tells its sessions.</summary>
        public void RemoveStrategy(int nStrategyId)
        {
            lock (Lock)
            {
                Strategies.Remove(nStrategyId);
                foreach (ServerUser user in Users.Values)
                    foreach (AccountInfo account in user.Accounts)
                        account.Strategies.RemoveAll(s => s.Id == nStrategyId);
            }
            foreach (StrategyRunnerService session in SessionsCopy())
                session.Push(cb => cb.StrategyRemoved(nStrategyId));
        }

        /// <summary>
        /// A strategy's upload: a multipart POST (WebClient.UploadFile) of a zip, with the customer
        /// number as UserId in the query. Answers 200 with the number of entries, or 400.
        /// </summary>
        private void OnUpload(IAsyncResult ar)
        {
            HttpListenerContext context;
            try
            {
                context = moHttp.EndGetContext(ar);
                moHttp.BeginGetContext(OnUpload, null);
            }
            catch (Exception)
            {
                return;
            }

            int nStatus = 400;
            string sAnswer;
            try
            {
                int nCustNum = int.Parse(context.Request.QueryString["UserId"]);
                byte[] aoBody;
                using (MemoryStream oBody = new MemoryStream())
                {
                    context.Request.InputStream.CopyTo(oBody);
                    aoBody = oBody.ToArray();
                }
                List<string> entries = new List<string>();
                using (MemoryStream oZip = new MemoryStream(MultipartFile(aoBody, context.Request.ContentType)))
                using (ICSharpCode.SharpZipLib.Zip.ZipFile zip = new ICSharpCode.SharpZipLib.Zip.ZipFile(oZip))
                {
                    foreach (ICSharpCode.SharpZipLib.Zip.ZipEntry entry in zip)
                        entries.Add(entry.Name.Replace('\\', '/'));
                }
                lock (Lock)
                    Uploads[nCustNum] = entries;
                nStatus = 200;
                sAnswer = entries.Count.ToString();
            }
            catch (Exception ex)
            {
                sAnswer = ex.Message;
            }
            byte[] aoAnswer = System.Text.Encoding.ASCII.GetBytes(sAnswer);
            context.Response.StatusCode = nStatus;
            context.Response.OutputStream.Write(aoAnswer, 0, aoAnswer.Length);
            context.Response.Close();
        }

        /// <summary>The file part of a multipart/form-data body.</summary>
        private static byte[] MultipartFile(byte[] aoBody, string sContentType)
        {
            string sBoundary = "--" + sContentType.Substring(sContentType.IndexOf("boundary=", StringComparison.Ordinal) + 9).Trim('"');
            System.Text.Encoding latin1 = System.Text.Encoding.GetEncoding(28591);
            string sBody = latin1.GetString(aoBody);
            int nStart = sBody.IndexOf(sBoundary, StringComparison.Ordinal);
            nStart = sBody.IndexOf("\r\n\r\n", nStart, StringComparison.Ordinal) + 4;
            int nEnd = sBody.IndexOf("\r\n" + sBoundary, nStart, StringComparison.Ordinal);
            return latin1.GetBytes(sBody.Substring(nStart, nEnd - nStart));
        }
    }
}

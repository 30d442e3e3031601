// Stand-in for the StrategyRunner server, which can't be had: hosts 035's own contract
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
using System.Xml;
using StrategyRunner;

namespace StrategyRunnerServer
{
    public class ServerUser
    {
        public string Name;
        public string Password;
        public int CustNum;
        public List<AccountInfo> Accounts = new List<AccountInfo>();
    }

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

    public class StrategyRunnerHost : IDisposable
    {
        public readonly object Lock = new object();
        public readonly Dictionary<string, ServerUser> Users = new Dictionary<string, ServerUser>(StringComparer.OrdinalIgnoreCase);
        public readonly Dictionary<int, ServerStrategy> Strategies = new Dictionary<int, ServerStrategy>();
        public readonly List<StrategyRunnerService> Sessions = new List<StrategyRunnerService>();
        /// <summary>The entry names of the last zip that each customer uploaded.</summary>
        public readonly Dictionary<int, List<string>> Uploads = new Dictionary<int, List<string>>();
        /// <summary>The last price seen for each symbol key.</summary>
        public readonly Dictionary<string, decimal> LastPrices = new Dictionary<string, decimal>();

        private ServiceHost moHost;
        private HttpListener moHttp;
        private Timer moHeartBeat;

        public static StrategyRunnerHost Current { get; private set; }

        public string Address { get; private set; }
        public string UploadURL { get; private set; }

        /// <summary>Reads the users and strategies (see StrategyRunnerServer.xml).</summary>
        public void Load(string sXml)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(sXml);
            lock (Lock)
            {
                foreach (XmlElement xStrategy in xDoc.SelectNodes("/StrategyRunnerServer/Strategy"))
                {
                    StrategyInfo info = new StrategyInfo(int.Parse(xStrategy.GetAttribute("Id")), xStrategy.GetAttribute("Name"), xStrategy.GetAttribute("ShortName"));
                    Strategies[info.Id] = new ServerStrategy { Info = info, Owner = xStrategy.GetAttribute("Owner") };
                }
                foreach (XmlElement xUser in xDoc.SelectNodes("/StrategyRunnerServer/User"))
                {
                    ServerUser user = new ServerUser { Name = xUser.GetAttribute("Name"), Password = xUser.GetAttribute("Password"), CustNum = int.Parse(xUser.GetAttribute("CustNum")) };
                    foreach (XmlElement xAccount in xUser.SelectNodes("Account"))
                    {
                        AccountInfo account = new AccountInfo(int.Parse(xAccount.GetAttribute("Id")), xAccount.GetAttribute("Name"), double.Parse(xAccount.GetAttribute("MaxBPPercent"), System.Globalization.CultureInfo.InvariantCulture));
                        foreach (string sId in xAccount.GetAttribute("Strategies").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
                            account.Strategies.Add(Strategies[int.Parse(sId)].Info);
                        user.Accounts.Add(account);
                    }
                    Users[user.Name] = user;
                }
            }
        }

        /// <summary>
        /// Listens on net.tcp://127.0.0.1:nTcpPort/StrategyRunner/tcp and takes uploads at
        /// http://127.0.0.1:nHttpPort/UploadStrategy/. Sends every session a heartbeat every 30 s.
        /// </summary>
        public void Start(int nTcpPort, int nHttpPort)
        {
            Current = this;
            Address = string.Format("net.tcp://127.0.0.1:{0}/StrategyRunner/tcp", nTcpPort);
            NetTcpBinding binding = new NetTcpBinding(SecurityMode.None);
            binding.MaxReceivedMessageSize = 16 * 1024 * 1024;
            binding.ReaderQuotas.MaxArrayLength = 16 * 1024 * 1024;
            binding.ReaderQuotas.MaxStringContentLength = 16 * 1024 * 1024;
            moHost = new ServiceHost(typeof(StrategyRunnerService));
            moHost.AddServiceEndpoint(typeof(IStrategyRunnerServer), binding, Address);
            moHost.Open();
            // Mono's ServiceHost.Open leaves an ambient transaction on the calling thread, which
            // the caller's database connections would then enlist in.
            System.Transactions.Transaction.Current = null;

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

// Stand-in for the ETWebService SOAP server (see ETWebServiceHost.cs): the console program.
using System;
using System.IO;

namespace ETWebServiceServer
{
	public static class Program
	{
		/// <summary>
		/// ETWebServiceServer.exe [httpPort=8735 [users.xml]]: serves until Enter, or until it is ended where it
		/// has no input. The users come from ETWebServiceServer.xml beside it.
		/// </summary>
		public static int Main(string[] args)
		{
			int nPort = args.Length > 0 ? int.Parse(args[0]) : 8735;
			string sUsers = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ETWebServiceServer.xml");
			using (ETWebServiceHost host = new ETWebServiceHost())
			{
				host.Load(File.ReadAllText(sUsers));
				host.Start(nPort);
				Console.WriteLine("ETWebService server at " + host.Address);
				if (Console.ReadLine() == null) System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
			}
			return 0;
		}
	}
}

// Stand-in for the SWLive Elite broker server (see SWLiveEliteBrokerHost.cs): the console program.
using System;

namespace SWLiveServer
{
	public static class Program
	{
		/// <summary>SWLiveServer.exe [tcpPort=8741]: serves until Enter, or until it is ended where it has no input.</summary>
		public static int Main(string[] args)
		{
			int nPort = args.Length > 0 ? int.Parse(args[0]) : 8741;
			using (SWLiveEliteBrokerHost host = new SWLiveEliteBrokerHost())
			{
				host.Start(nPort);
				Console.WriteLine("SWLive Elite broker server at " + host.Address);
				if (Console.ReadLine() == null) System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
			}
			return 0;
		}
	}
}

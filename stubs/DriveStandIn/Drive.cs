// Stand-in drive: a plain stand-in for the motor drives, not part of the product.
// It answers DrvMiEth: one UDP datagram back for each discovery datagram on ip:30704, and the
// XON framed or console protocol on TCP ip:10001, from the modules given on its command line.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace DriveStandIn
{
	public sealed class Drive : IDisposable
	{
		const byte STX = 0x02, ETX = 0x03, ACK = 0x06, NAK = 0x15, XOFF = 0x13, XON = 0x1A, XERR = 0x17, CR = 0x0D;

		readonly IPAddress ip;
		readonly List<Module> modules = new List<Module>();
		readonly List<TcpClient> clients = new List<TcpClient>();
		UdpClient udp;
		TcpListener listener;
		volatile bool running;

		// modules: address/type pairs, e.g. "1", "BMAC", "2", "DMAC34"
		public Drive(string ip, params string[] modules)
		{
			this.ip = IPAddress.Parse(ip);
			for (int i = 0; i + 1 < modules.Length; i += 2)
				this.modules.Add(Module.Create(int.Parse(modules[i]), modules[i + 1]));
		}

		public void Start()
		{
			udp = new UdpClient(new IPEndPoint(ip, 30704));
			listener = new TcpListener(ip, 10001);
			listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
			listener.Start();
			running = true;
			Background(Discovery);
			Background(Accept);
		}

		public void Dispose()
		{
			running = false;
			if (udp != null) udp.Close();
			if (listener != null) listener.Stop();
			lock (clients)
			{
				foreach (TcpClient c in clients) c.Close();
				clients.Clear();
			}
		}

		static void Background(ThreadStart run)
		{
			Thread t = new Thread(run);
			t.IsBackground = true;
			t.Start();
		}

		void Discovery()
		{
			try
			{
				while (running)
				{
					IPEndPoint from = new IPEndPoint(IPAddress.Any, 0);
					byte[] data = udp.Receive(ref from);
					udp.Send(data, data.Length, from);
				}
			}
			catch { }
		}

		void Accept()
		{
			try
			{
				while (running)
				{
					TcpClient c = listener.AcceptTcpClient();
					lock (clients) clients.Add(c);
					Background(() => Serve(c));
				}
			}
			catch { }
		}

		// the first byte tells the protocol MiCom opened the link with: STX framing or console text
		void Serve(TcpClient c)
		{
			try
			{
				NetworkStream ns = c.GetStream();
				StringBuilder line = new StringBuilder();
				int b;
				while (running && (b = ns.ReadByte()) >= 0)
				{
					if (b == STX) Frame(ns);
					else if (b == CR)
					{
						string reply = Ask(line.ToString().Trim(), true);
						line.Length = 0;
						if (reply == Module.Refused) Send(ns, ":!");
						else if (reply != null) Send(ns, " " + reply + "\r\n>");
					}
					else if (b >= 0x20 && b < 0x7F) line.Append((char)b);
				}
			}
			catch { }
			lock (clients) clients.Remove(c);
			c.Close();
		}

		// STX, 3-digit length, data, 2-hex checksum, ETX
		void Frame(NetworkStream ns)
		{
			StringBuilder frame = new StringBuilder();
			int b;
			while ((b = ns.ReadByte()) >= 0 && b != ETX) frame.Append((char)b);
			string s = frame.ToString();
			int length, sum = 0;
			if (s.Length < 5 || !int.TryParse(s.Substring(0, 3), out length) || length != s.Length - 5)
			{
				Send(ns, (char)NAK + "" + (char)XOFF + (char)XON);
				return;
			}
			string command = s.Substring(3, length);
			foreach (char ch in command) sum += ch;
			if (s.Substring(3 + length) != (sum & 0xFF).ToString("X2"))
			{
				Send(ns, (char)NAK + "" + (char)XOFF + (char)XON);
				return;
			}
			string reply = Ask(command, false);
			if (reply == null) return;	// no module there: no answer at all
			if (reply == Module.Refused) { Send(ns, (char)ACK + "" + (char)XOFF + (char)XERR); return; }
			if (reply == "") { Send(ns, (char)ACK + "" + (char)XOFF + (char)XON); return; }
			sum = 0;
			foreach (char ch in reply) sum += ch;
			Send(ns, (char)ACK + "" + (char)XOFF + (char)STX + reply.Length.ToString("D3", CultureInfo.InvariantCulture)
				+ reply + (sum & 0xFF).ToString("X2") + (char)ETX + (char)XON);
		}

		// every module is asked; a reply with data wins over an empty one (a command to all) or a refusal
		string Ask(string command, bool console)
		{
			string reply = null;
			lock (modules)
				foreach (Module m in modules)
				{
					string r = m.Answer(command.ToUpperInvariant(), console);
					if (r != null && (reply == null || reply == "" || reply == Module.Refused)) reply = r;
				}
			return reply;
		}

		static void Send(NetworkStream ns, string s)
		{
			byte[] bytes = Encoding.GetEncoding("ISO-8859-1").GetBytes(s);
			ns.Write(bytes, 0, bytes.Length);
		}

		static void Main(string[] args)
		{
			string ip = Environment.GetEnvironmentVariable("DALDETIA_ETH_DISCOVERY") ?? "127.0.0.1";
			using (Drive drive = new Drive(ip, args))
			{
				drive.Start();
				Console.WriteLine("DriveStandIn on " + ip + " (UDP 30704, TCP 10001): " + string.Join(" ", args));
				Console.WriteLine("Ctrl+C to stop.");
				Thread.Sleep(Timeout.Infinite);
			}
		}
	}
}

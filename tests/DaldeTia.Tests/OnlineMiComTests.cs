using System;
using System.IO;
using System.Windows.Forms;
using DaldeTia.Com;
using DriveStandIn;
using Xunit;

// the tests share the stand-in drive's fixed ports
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DaldeTia.Tests
{
	/// <summary>
	/// Starts the stand-in drive on this machine's discovery address and builds MiCom set for
	/// its Ethernet link.
	/// </summary>
	static class Online
	{
		/// <summary>
		/// Falls back to the loopback address when the variable is unset, and is read once, so
		/// every test uses the same address.
		/// </summary>
		public static readonly string Ip = Environment.GetEnvironmentVariable("DALDETIA_ETH_DISCOVERY") ?? "127.0.0.1";

		public static Drive Start(params string[] modules)
		{
			// Writes the resolved address back, so the variable holds the address the drive
			// listens on even when the fallback was taken.
			Environment.SetEnvironmentVariable("DALDETIA_ETH_DISCOVERY", Ip);
			// Modules come as address and type pairs: ("1","BMAC","2","DMAC34") gives BMAC at 1
			// and DMAC34 at 2, as the modulesInstalled assertion shows.
			var drive = new Drive(Ip, modules);
			drive.Start();
			return drive;
		}

		// online, the given modules configured on the Ethernet link
		public static MiCom Com(params int[] addresses)
		{
			var com = new MiCom();
			// The port lists are set before SetModule and SetOnLine, so that configuring and going
			// online both use the ETH link.
			com.portsDisabled = new string[0];
			com.portsEnabled = new[] { "ETH" };
			// Every address must be accepted with 0, including addresses with no module on the
			// drive, as address 3 in the first test shows.
			foreach (int a in addresses) Assert.Equal(0, com.SetModule(a, "ETH"));
			Assert.Equal(0, com.SetOnLine());
			return com;
		}
	}

	public class OnlineMiComTests
	{
		[Fact]
		public void SetOnLine_finds_the_modules_over_ethernet()
		{
			using (Online.Start("1", "BMAC", "2", "DMAC34"))
			{
				MiCom com = Online.Com(1, 2, 3);
				// Only the two addresses the drive serves are listed, each as address, port,
				// baudrate, protocol and type; the configured but absent address 3 is left out.
				Assert.Equal(new[] { "1 ETH 38400 XON BMAC", "2 ETH 38400 XON DMAC34" }, com.modulesInstalled);
				string rep = "";
				Assert.Equal(0, com.GetModuleInstalled(2, ref rep));
				Assert.Equal("ETH 38400 XON DMAC34", rep);
				// The lookup of the absent address 3 returns 1003 instead of 0.
				Assert.Equal(1003, com.GetModuleInstalled(3, ref rep, false));
				com.SetOffLine();
			}
		}

		[Fact]
		public void DialogueModule_reaches_one_module_and_DialogueAllModules_all()
		{
			using (Online.Start("1", "BMAC", "2", "DMAC34"))
			{
				MiCom com = Online.Com(1, 2);
				string rep = "";
				// The address can be written inside the command, as in 2#HSP; the reads that
				// follow confirm that only module 2 took the value, while module 1 keeps +60000.
				Assert.Equal(0, com.DialogueModule("2#HSP := +123", ref rep));
				Assert.Equal(0, com.DialogueModule(2, "REA #HSP", ref rep));
				Assert.Equal("HSP=+123", rep);
				Assert.Equal(0, com.DialogueModule(1, "REA #HSP", ref rep));
				Assert.Equal("HSP=+60000", rep);

				// Broadcasts to every configured module, and each one then reports the same STA
				// value.
				Assert.Equal(0, com.DialogueAllModules("POW ON"));
				foreach (int a in new[] { 1, 2 })
				{
					Assert.Equal(0, com.DialogueModule(a, "REA #STA", ref rep));
					Assert.Equal("STA=16777216", rep);
				}

				// a module moved to a new address answers there, with its new baudrate kept
				Assert.Equal(0, com.DialogueModule(2, "sad 7", ref rep));
				// After sad 7 moves module 2, address 7 must be registered before MiCom can
				// dialogue with it there.
				Assert.Equal(0, com.SetModule(7, "ETH"));
				Assert.Equal(0, com.DialogueModule(7, "sba 115200", ref rep));
				Assert.Equal(0, com.DialogueModule(7, "RV", ref rep));
				// The RV reply prefix shows that address 7 is the DMAC34 module, which still
				// answers after its baudrate change.
				Assert.StartsWith("EV_DMAC34_", rep);
				com.SetOffLine();

				// the console protocol on the same link
				var con = new MiCom();
				con.portsDisabled = new string[0];
				con.portsEnabled = new[] { "ETH" };
				// This is a second MiCom restricted to the CON protocol, and SetModule's second
				// argument names the protocol as well.
				con.protocolesEnabled = new[] { "CON" };
				Assert.Equal(0, con.SetModule(1, "ETH CON"));
				Assert.Equal(0, con.SetOnLine());
				Assert.Equal(0, con.DialogueModule(1, "REA #STA", ref rep));
				Assert.Equal("STA=16777216", rep);
				// An unknown command gives 212 on this protocol too.
				Assert.Equal(212, con.DialogueModule(1, "FOO", ref rep, false));
				con.SetOffLine();
			}
		}

		[Fact]
		public void UploadFile_sends_each_line_and_stops_at_the_failing_one()
		{
			string file = Path.GetTempFileName();
			// The lines are a comment, a blank line, a command with a trailing comment, 2 POW ON,
			// the failing 2 FOO, and then 1 POW ON, which is never sent.
			File.WriteAllLines(file, new[] { "; réglages", "", "1 #HSP := +5000   // vitesse", "2 POW ON", "2 FOO", "1 POW ON" });
			try
			{
				using (Online.Start("1", "BMAC", "2", "DMAC34"))
				{
					MiCom com = Online.Com(1, 2);
					Assert.Equal(212, com.UploadFile(file));
					string[] info = com.GetLastErrorInfos();
					// Index 3 holds the failing line's number, counted from 1 over every line
					// including the comment and the blank one; index 4 holds its text.
					Assert.Equal("5", info[3]);
					Assert.Equal("2 FOO", info[4]);
					string rep = "";
					// Lines before the failure took effect (HSP set, module 2 powered), while
					// module 1 stays at STA=0 because its POW ON came after the failing line.
					com.DialogueModule(1, "REA #HSP", ref rep);
					Assert.Equal("HSP=+5000", rep);
					com.DialogueModule(2, "REA #STA", ref rep);
					Assert.Equal("STA=16777216", rep);
					com.DialogueModule(1, "REA #STA", ref rep);
					Assert.Equal("STA=0", rep);
					com.SetOffLine();
				}
			}
			finally { File.Delete(file); }
		}

		[Fact]
		public void Visual_components_refresh_calls_its_delegate()
		{
			using (Online.Start("1", "BMAC"))
			{
				MiCom com = Online.Com(1);
				int calls = 0;
				string rep = "";
				// The shortest period is used so that two calls easily fit within the five-second
				// wait.
				com.visualComponentsRefreshPeriod = 1;
				com.AddVisualComponentsRefresh(() => { if (com.DialogueModule(1, "REA #POS", ref rep) == 0) calls++; });
				// StartVisualComponentsRefresh returns 1 here, not the 0 the other calls return.
				Assert.Equal(1, com.StartVisualComponentsRefresh());
				DateTime end = DateTime.Now.AddSeconds(5);
				while (calls < 2 && DateTime.Now < end) Application.DoEvents();
				com.StopVisualComponentsRefresh();
				Assert.True(calls >= 2);
				Assert.Equal("POS=+0", rep);
				com.SetOffLine();
			}
		}

		[Fact]
		public void Dialogue_with_no_answer_or_a_refusal_gives_its_error_code()
		{
			using (Online.Start("1", "BMAC"))
			{
				var com = new MiCom();
				// The port string is the drive's IP with .10001 appended; a positive handle means
				// the channel opened.
				int h = com.Open(Online.Ip + ".10001", "38400", "XON", "");
				Assert.True(h > 0);
				string rep = "";
				int status = 0;
				// Raw Dialogue takes a two-digit address before the command; no module sits at 09,
				// so the result is 201, whose text GetErrorString returns.
				Assert.Equal(201, com.Dialogue(h, "09RV", ref rep, ref status));
				Assert.Equal("Délai d'attente acquitement dépassé", com.GetErrorString(201));
				Assert.Equal(212, com.Dialogue(h, "01FOO", ref rep, ref status));
				Assert.Equal(0, com.Dialogue(h, "01RV", ref rep, ref status));
				// Raw replies keep the address prefix, which the DialogueModule replies above do
				// not have.
				Assert.Equal("01EV_BMAC_STANDIN_1.00_0_01", rep);
				com.Close(h);
			}
		}

		[Fact]
		public void Logging_writes_the_exchanges_to_DaldeTia_Com_log()
		{
			// Removes any earlier log from the working directory, so the assertions only see this
			// run's exchanges.
			File.Delete("DaldeTia.Com.log");
			using (Online.Start("1", "BMAC"))
			{
				MiCom com = Online.Com(1);
				// With OnAllCommunication, both the request and the reply are logged, each with
				// its 01 prefix.
				com.loggingEnable = "OnAllCommunication";
				string rep = "";
				Assert.Equal(0, com.DialogueModule(1, "REA #LSP", ref rep));
				com.SetOffLine();
			}
			try
			{
				// The log is read only after SetOffLine and after the drive has been disposed.
				string log = File.ReadAllText("DaldeTia.Com.log");
				Assert.Contains("01REA #LSP", log);
				Assert.Contains("01LSP=+6000", log);
			}
			finally { File.Delete("DaldeTia.Com.log"); }
		}
	}
}

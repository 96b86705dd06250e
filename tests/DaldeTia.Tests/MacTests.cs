using System;
using DaldeTia.Com;
using DriveStandIn;
using Xunit;

namespace DaldeTia.Tests
{
	/// <summary>
	/// MiCom's MAC23 / MAC34 translation and its F30xx console reads, against the stand-in drive.
	/// </summary>
	public class MacTests : IDisposable
	{
		const int F30xxAddress = 0x30001;	// in MiCom's F30xx band

		/// <summary>
		/// xUnit builds a new instance of the class for each test, so each test starts its own
		/// drive here and Dispose stops it. The arguments are address/type pairs, and the F30xx
		/// address is passed as its decimal text, 196609.
		/// </summary>
		readonly Drive drive = Online.Start("1", "BMAC", "5", "MAC23", "6", "MAC34", F30xxAddress.ToString(), "F3005");

		public void Dispose()
		{
			drive.Dispose();
		}

		// a MiCom on line on the drive's Ethernet link with MAC types enabled, the modules given set
		static MiCom OnLine(params int[] addresses)
		{
			var m = new MiCom();
			// An empty list leaves no port disabled, so the ETH link can be used.
			m.portsDisabled = new string[0];
			m.typesModuleEnabled = new[] { "BMAC", "MAC23", "MAC34" };
			// Each module must be accepted before SetOnLine, because it probes only the modules
			// that have been set.
			foreach (int a in addresses) Assert.Equal(0, m.SetModule(a, "ETH"));
			Assert.Equal(0, m.SetOnLine());
			return m;
		}

		static string Say(MiCom m, int address, string cmd)
		{
			string rep = "";
			// A non-zero return code fails the test at once, so callers see only the reply text.
			Assert.Equal(0, m.DialogueModule(address, cmd, ref rep));
			return rep;
		}

		[Fact]
		public void SetOnLineFindsMac23AndMac34BesideAnXMac()
		{
			using (MiCom m = OnLine(1, 5, 6))
			{
				// Each line holds the address, port, baud rate, protocol and the type that the
				// probe found.
				Assert.Equal(new[] { "1 ETH 38400 XON BMAC", "5 ETH 38400 XON MAC23", "6 ETH 38400 XON MAC34" }, m.modulesInstalled);
				string rv = Say(m, 6, "RV");	// on MAC34 both EEPROM blocks, 64 characters each
				Assert.StartsWith("EV 00000000 STANDIN_MAC34_1.00_0_0_06", rv);
				// The 12 is the prefix "EV 00000000 ", followed by two 64-character blocks and one
				// separator between them.
				Assert.Equal(12 + 64 + 1 + 64, rv.Length);
			}
		}

		[Fact]
		public void SpeedsWrittenAreReadBackThroughTheTranslation()
		{
			using (MiCom m = OnLine(5))
			{
				Assert.Equal("", Say(m, 5, "WL 20"));
				Assert.Equal("", Say(m, 5, "WH 2000"));
				Assert.Equal("EL WL:20 WH:2000 WT:0 GI:0 DG:0 MD:N MN", Say(m, 5, "RL"));
			}
		}

		[Fact]
		public void LongFormsMoveReadAndStop()
		{
			using (MiCom m = OnLine(6))
			{
				Assert.Equal("", Say(m, 6, "MOVE_TO -2500"));
				Assert.Equal("#POS=-2500", Say(m, 6, "READ #POS"));
				Assert.Equal("", Say(m, 6, "MOVE_TO B1010"));
				Assert.Equal("#POS=10", Say(m, 6, "READ #POS"));
				Assert.Equal("", Say(m, 6, "HALT"));
				Assert.Equal("", Say(m, 6, "STOP"));
			}
		}

		[Fact]
		public void F30xxIsFoundInItsBandAndRead()
		{
			using (MiCom m = OnLine(F30xxAddress))
			{
				string rep = "";
				Assert.Equal(0, m.GetModuleInstalled(F30xxAddress, ref rep));
				Assert.Equal("ETH 38400 CON F30xx", rep);
				Assert.Equal("00001000", Say(m, F30xxAddress, "R00"));
			}
		}

		[Fact]
		public void BadMacCommandIsASyntaxError()
		{
			using (MiCom m = OnLine(5))
			{
				string rep = "";
				// An unknown command gives a code rather than 0 and sends nothing that the module
				// could refuse.
				Assert.Equal(Defaut.MESSAGE_SYNTAXE, m.DialogueModule(5, "ZZ 12", ref rep));
			}
		}
	}
}

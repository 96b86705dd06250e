/*
 * Checks, without any drive, MiCom's error texts, its property checks and error events, its module
 * configuration lines and the saving and loading of its configuration file. Also checks the value
 * checks and the culture-dependent descriptions of the axis components. InCulture runs a piece of
 * code under a chosen culture and restores the previous one, so each assertion can fix the
 * language it expects. Tests that need a file write a temporary one and delete it in a finally
 * block, even when an assertion fails.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Threading;
using DaldeTia.Axe;
using DaldeTia.Com;
using Xunit;

namespace DaldeTia.Tests
{
	/// <summary>
	/// Offline tests of the two libraries: texts, configuration and value checks, no drive.
	/// </summary>
	public class OfflineLibraryTests
	{
		/// <summary>
		/// Sets both the formatting and the UI culture, since texts and descriptions may follow
		/// either one. The finally block restores both even when f throws, so a failing assertion
		/// does not change the culture seen by other tests.
		/// </summary>
		static T InCulture<T>(string name, Func<T> f)
		{
			Thread t = Thread.CurrentThread;
			CultureInfo c = t.CurrentCulture, u = t.CurrentUICulture;
			t.CurrentCulture = t.CurrentUICulture = new CultureInfo(name);
			try { return f(); }
			finally { t.CurrentCulture = c; t.CurrentUICulture = u; }
		}

		static string Description(Type type, string member)
		{
			// Takes the first member with that name and its first DescriptionAttribute, not
			// inherited. It throws if either is missing, and the attribute is read under the
			// culture that is in force at the call.
			return ((DescriptionAttribute)type.GetMember(member)[0].GetCustomAttributes(typeof(DescriptionAttribute), false)[0]).Description;
		}

		[Fact]
		public void ErrorStringsComeFromBothTables()
		{
			using (var m = new MiCom())
			{
				foreach (string lang in new[] { "en-US", "fr-FR" })
				{
					// Both cultures give the same French texts, so these error strings do not
					// follow the culture.
					Assert.Equal("Réception année : {0}", InCulture(lang, () => m.GetErrorString(Defaut.ON_REC_3)));
					Assert.Equal("Appareil déconnecté", InCulture(lang, () => m.GetErrorString(Defaut.VCP_DISCONNECTED)));
					Assert.Equal("<Pas d'installation>", InCulture(lang, () => m.GetErrorString(0)));
				}
			}
		}

		[Fact]
		public void RejectedPropertyValueIsReportedInTheCultureLanguage()
		{
			using (var m = new MiCom())
			{
				OnErrorOnWritePropertyNotificationArgs e = null;
				m.OnErrorOnWriteProperty += (s, a) => e = a;
				// The value 0 is refused: the event carries the property id in Ev4 and an English
				// message in Ev2, and the property keeps 10.
				InCulture("en-US", () => m.visualComponentsRefreshPeriod = 0);
				Assert.Equal(DefautProperties.N_visualComponentsRefreshPeriod, e.Ev4);
				Assert.Equal("Refresh period not valid: 0", e.Ev2);
				Assert.Equal(10, m.visualComponentsRefreshPeriod);
				// Under fr-FR the message is French, and Ev3 lists the protocols that are
				// accepted.
				InCulture("fr-FR", () => m.protocolesEnabled = new[] { "XON", "MODBUS" });
				Assert.Equal("Protocole non valide : MODBUS", e.Ev2);
				Assert.Equal("Protocoles valides : 'XON' 'CONSOLE'", e.Ev3);
				Assert.Equal(new[] { "XON" }, m.protocolesEnabled);
			}
		}

		[Fact]
		public void ModuleConfigurationLinesAreParsedReplacedAndRejected()
		{
			using (var m = new MiCom())
			{
				string rep = null;
				Assert.Equal(0, m.SetModule(5, "com03 38400 con f3010"));
				Assert.Equal(0, m.GetModule(5, ref rep));
				// The port name is stored upper case and without its leading zero, and the rest of
				// the line is upper case too.
				Assert.Equal("COM3 38400 CON F3010", rep);
				// Offline, a dialogue re-registers the module from its whole stored line.
				m.DialogueModule(5, "VER", ref rep, false);
				Assert.Equal(new[] { "5 COM3 38400 CON F3010" }, m.configModules);
				Assert.Equal(0, m.SetModule(2, "BMAC"));
				// A new line for address 5 replaces the old one, and module 2 is listed before 5
				// although it was set after it.
				Assert.Equal(0, m.SetModule(5, "USB"));
				Assert.Equal(new[] { "2 BMAC", "5 USB" }, m.configModules);

				// A baud rate of 1234 is refused, so nothing is stored for address 6 and the read
				// that follows fails.
				Assert.Equal(Defaut.CONFIG_MODULE_UNEXPECTED, m.SetModule(6, "COM3 1234"));
				Assert.Equal(Defaut.MODULE_IS_NOT_CONFIGURATED, m.GetModule(6, ref rep));
				// The fields are the error code, its text, the method, the address and an empty
				// last field.
				Assert.Equal(new[] { "1001", "Module non configuré", "GetModule()", "6", "" }, m.GetLastErrorInfos());
			}
		}

		[Fact]
		public void SavedConfigurationLoadsBackIntoAnotherMiCom()
		{
			string file = Path.GetTempFileName();
			try
			{
				using (var a = new MiCom())
				using (var b = new MiCom())
				{
					// Sets modules and properties on one MiCom, saves them and loads them into a
					// second MiCom, which must end with the same values.
					Assert.Equal(0, a.SetModule(3, "COM2 9600 XON DMAC34"));
					Assert.Equal(0, a.SetModule(7, "ETH BMAC"));
					a.groupAddress = 0x20;
					a.baudratesEnabled = new[] { "9600", "38400" };
					a.portsDisabled = new[] { "CAN" };
					a.configSaveFileName = file;
					Assert.Equal(0, a.SaveConfig());

					b.configFileName = file;
					Assert.Equal(0, b.LoadConfig());
					Assert.Equal(new[] { "3 COM2 9600 XON DMAC34", "7 ETH BMAC" }, b.configModules);
					Assert.Equal(0x20, b.groupAddress);
					Assert.Equal(new[] { "9600", "38400" }, b.baudratesEnabled);
					Assert.Equal(new[] { "CAN" }, b.portsDisabled);
				}
			}
			finally { File.Delete(file); }
		}

		[Fact]
		public void BadConfigurationLineStopsTheLoadAndNamesItsSection()
		{
			string file = Path.GetTempFileName();
			try
			{
				// Lines starting with ':' open sections; loading stops at 1234, so 16 and 9600 are
				// applied and 38400 after them is not.
				File.WriteAllLines(file, new[] { ":adresse de groupe", "16", ":liste des baudrates", "9600", "1234", "38400" });
				using (var m = new MiCom())
				{
					OnErrorOnWritePropertyNotificationArgs e = null;
					m.OnErrorOnWriteProperty += (s, a) => e = a;
					m.configFileName = file;
					Assert.Equal(Defaut.CONFIG_FILE_IS_ON_ERROR, m.LoadConfig());
					Assert.Equal(4, m.configFileReport);
					Assert.Equal(16, m.groupAddress);
					Assert.Equal(new[] { "9600" }, m.baudratesEnabled);

					// Setting the property loads the file again, and its error event names the
					// same section in English.
					InCulture("en-US", () => m.loadConfigFromConfigFile = true);
					Assert.Equal("Check section 4 of the configuration file", e.Ev3);
				}
			}
			finally { File.Delete(file); }
		}

		[Fact]
		public void AxisKeepsGoodValuesOfflineAndRejectsBadOnes()
		{
			using (var bmac = new BMac())
			using (var umac = new uMac())
			{
				bmac.Accel_Time = "0";
				Assert.Equal("0", bmac.Accel_Time);
				// A refused value throws with the argument name in the message and leaves the
				// earlier value in place, as the assertions that follow show.
				var ex = Assert.Throws<ArgumentException>(() => bmac.Accel_Time = "12001");
				Assert.Equal("'12001' is not a valid ACCEL_TIME argument", ex.Message);
				Assert.Throws<ArgumentException>(() => bmac.Low_Speed = "fast");
				Assert.Equal("0", bmac.Accel_Time);

				// µMac ramping time starts at 1, unlike the xMac times.
				Assert.Throws<ArgumentException>(() => umac.Ramping_Time = "0");
				umac.Ramping_Time = "1";
				Assert.Equal("1", umac.Ramping_Time);
			}
		}

		[Fact]
		public void DescriptionsAndCategoriesFollowTheLanguage()
		{
			// The same member has a different description under each culture.
			Assert.Equal("ACCELTIME", InCulture("en-US", () => Description(typeof(BMac), "Accel_Time")));
			Assert.Equal("TEMPSACCEL", InCulture("fr-FR", () => Description(typeof(BMac), "Accel_Time")));
			Assert.Equal("BRAKE", InCulture("en-US", () => Description(typeof(DMac34), "Brake")));
			Assert.Equal("FREIN", InCulture("fr-FR", () => Description(typeof(DMac34), "Brake")));

			// Under en-US the text is still French, only longer than the fr-FR one.
			Assert.Equal("Définie l'adresse du groupe qui est associé à tous les modules au sein d'un même Btree.",
				InCulture("en-US", () => Description(typeof(MiCom), "groupAddress")));
			Assert.Equal("Adresse de groupe communes à tous les modules",
				InCulture("fr-FR", () => Description(typeof(MiCom), "groupAddress")));
			// Reads the category of the event each time the function is called, so each call
			// reflects the culture in force.
			Func<string> category = () => ((CategoryAttribute)typeof(MiCom).GetEvent("OnErrorOnUseMethod").GetCustomAttributes(typeof(CategoryAttribute), false)[0]).Category;
			Assert.Equal("Réception d'erreurs", InCulture("en-US", category));
			Assert.Equal("Erreurs", InCulture("fr-FR", category));
		}
	}
}

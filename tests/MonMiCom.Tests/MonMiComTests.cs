using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DaldeTia.Com;
using MonMiCom;
using Xunit;

namespace MonMiCom.Tests
{
	public class MonMiComTests
	{
		/// <summary>
		/// Enables ETH both for normal use and for the configuration search; tests append their own
		/// keys after it.
		/// </summary>
		const string Eth = ".PORTS:|ETH|.CONFIG_SEARCH_PORTS:|ETH|";

		[Fact]
		public void Context_saved_is_the_context_loaded_back()
		{
			Mon.Run(() =>
			{
				// There are two .AXE sections, and the keys after each .AXE apply to that axis.
				// The assertions show what happens on load: XMAC becomes xMAC, 250000 is dropped
				// from the baudrates, and only the first logging value reaches MiCom.
				MonMenu m = Mon.Open(".PORTS:|ETH|.TYPES:|XMAC|MAC|.BAUDRATES:|19200|250000|38400|.SUIVI:|20|.AFFICHE_PARAMETRES:|30 40|"
					+ ".OPTION_TYPES_MODULES_ENABLED:|TRUE|.OPTION_LOGGING_ENABLED:|OnUsingComponent|OnCommunicationError|"
					+ ".TOPOLOGIE_ADR_FIRST:|2|.TOPOLOGIE_ADR_LAST:|7|.TELECHARGE_FILENAME:|/tmp/cmd.txt|.AFFICHE_TELECHARGE_FICHIER:|200 200|"
					+ ".AXE:|3|.COMMANDE:|REA #HSP|.PANELS:|TRUE TRUE|.POSITION:|10 20|.CHOIX_VAR5:|#temperature|.SUIVI_ENABLE:|FALSE|"
					+ ".AXE:|M12|.PANELS:|FALSE TRUE|.SUIVI_ENABLE:|FALSE|");
				MiCom com = MonMenu.MiCom;
				Assert.Equal(new[] { "ETH" }, com.portsEnabled);
				Assert.Equal(new[] { "xMAC", "MAC" }, com.typesModuleEnabled);
				Assert.Equal(new[] { "19200", "38400" }, com.baudratesEnabled);
				Assert.Equal(20, com.visualComponentsRefreshPeriod);
				Assert.Equal("OnUsingComponent", com.loggingEnable);
				// OPTION_TYPES_MODULES_ENABLED TRUE enables the types group box of the parameters
				// window.
				Assert.True(Parametres.typesModulesGroupBox.Enabled);
				// With AFFICHE_TELECHARGE_FICHIER in the context, the download window exists after
				// loading.
				Assert.NotNull(Telecharge.form);
				Assert.Equal(new[] { "3", "M12" }, Axe.listAxes.Cast<Axe>().Select(a => a.strAdresse));
				// SaveConfig is private, so it is called by reflection; it writes the context to
				// MonMiCom.cf.
				Mon.Call(m, "SaveConfig");
				string saved = File.ReadAllText(Mon.Cf);
				Mon.Close(m);

				// Round trip: loading the saved text and saving again must produce an identical
				// file.
				m = Mon.Open(saved);
				Mon.Call(m, "SaveConfig");
				Assert.Equal(saved, File.ReadAllText(Mon.Cf));
				Mon.Close(m);
				// Carriage returns are removed before the fragments are looked for, so the check
				// does not depend on the line-ending style.
				foreach (string part in new[] { "ETH\n", "19200\n38400\n", "\n20\n", ".AFFICHE_PARAMETRES:", "\nTRUE\n", "OnUsingComponent\nOnCommunicationError\n",
					"\n2\n", "\n7\n", "/tmp/cmd.txt", "200 200", ".AXE:\n3\n.COMMANDE:\nREA #HSP", "#temperature", ".AXE:\nM12", "FALSE TRUE" })
					Assert.Contains(part, saved.Replace("\r", ""));
			});
		}

		[Fact]
		public void Parameters_window_choices_reach_MiCom()
		{
			Mon.Run(() =>
			{
				// AFFICHE_PARAMETRES opens the parameters window, so Parametres.form is set.
				MonMenu m = Mon.Open(".PORTS:|ETH|.AFFICHE_PARAMETRES:|0 0|");
				Parametres p = Parametres.form;
				((CheckBox)Mon.Get(p, "checkBoxUsb")).Checked = true;
				// Setting Checked by code does not raise Click, so each change is followed by the
				// Click handler the designer wired.
				Mon.Click(p, "checkBoxUsb_Click");
				((CheckBox)Mon.Get(p, "checkBoxMac")).Checked = true;
				Mon.Click(p, "checkBoxMac_Click");
				((TextBox)Mon.Get(p, "textBoxListBaud")).Text = "9600\r\n115200";
				// The baudrate list is applied through the KeyDown and Leave handlers, and the new
				// text replaces the earlier list.
				Mon.Call(p, "textBoxListBaud_KeyDown", null, new KeyEventArgs(Keys.D9));
				Mon.Call(p, "textBoxListBaud_Leave", null, EventArgs.Empty);
				((NumericUpDown)Mon.Get(p, "numericUpDownSuivi")).Value = 25;
				// USB is placed before the ETH that was already enabled; setting the
				// NumericUpDown's Value alone was enough to change the refresh period.
				Assert.Equal(new[] { "USB", "ETH" }, MonMenu.MiCom.portsEnabled);
				Assert.Equal(new[] { "xMAC", "MAC" }, MonMenu.MiCom.typesModuleEnabled);
				Assert.Equal(new[] { "9600", "115200" }, MonMenu.MiCom.baudratesEnabled);
				Assert.Equal(25, MonMenu.MiCom.visualComponentsRefreshPeriod);
				Mon.Close(m);
			});
		}

		[Fact]
		public void Axis_window_sends_a_command_and_follows_its_module()
		{
			using (Mon.Drive("1", "BMAC"))
				Mon.Run(() =>
				{
					// Axis 1 opens with POW ON in its command box and with following enabled.
					MonMenu m = Mon.Open(Eth + ".AXE:|1|.COMMANDE:|POW ON|.SUIVI_ENABLE:|TRUE|");
					Axe axe = (Axe)Axe.listAxes[0];
					// This first click sends POW ON, which the STATUS value checked below
					// reflects.
					Mon.Click(axe, "buttonEnvoi_Click");
					((TextBox)Mon.Get(axe, "textBoxCde")).Text = "REA #HSP";
					Mon.Click(axe, "buttonEnvoi_Click");
					// The reply is already shown when the click handler returns.
					Assert.Equal("HSP=+60000", ((TextBox)Mon.Get(axe, "textBoxRep")).Text);
					TextBox[] values = (TextBox[])Mon.Get(axe, "textBoxVal");
					// Following fills textBoxVal outside the click, so messages are pumped until
					// the first and third fields show the expected values.
					Assert.True(Mon.Until(() => values[0].Text == "STATUS=16777216" && values[2].Text == "SUPPLY_VOLTAGE=+24"));
					axe.Close();
					// Closing the window removes the axis from the static listAxes.
					Assert.Empty(Axe.listAxes);
					Mon.Close(m);
				});
		}

		[Fact]
		public void Configuration_gives_the_module_found_a_new_address_and_baudrate()
		{
			using (Mon.Drive("2", "DMAC34"))
				Mon.Run(() =>
				{
					// 19200 is the baudrate given to the configured module, which the REA #SBA
					// check afterwards confirms.
					MonMenu m = Mon.Open(Eth + ".CONFIG_MODULE_BAUDRATE:|19200|");
					Mon.Click(m, "configurationModuleToolStripMenuItem_Click");
					Configuration c = Configuration.form;
					((TextBox)Mon.Get(c, "textBoxAdr")).Text = "7";
					Mon.Click(c, "buttonConfig_Click");
					// The reply is awaited because textBoxRep is filled outside the click; the
					// reply carries the new address 07.
					Assert.True(Mon.Until(() => ((TextBox)Mon.Get(c, "textBoxRep")).Text != ""));
					Assert.Equal("EV_DMAC34_STANDIN_1.00_0_07", ((TextBox)Mon.Get(c, "textBoxRep")).Text);
					c.Close();
					string rep = "";
					Assert.Equal(0, MonMenu.MiCom.DialogueModule(7, "REA #SBA", ref rep));
					Assert.Equal("SBA=19200", rep);
					Mon.Close(m);
				});
		}

		[Fact]
		public void Topology_lists_the_modules_and_opens_their_windows()
		{
			using (Mon.Drive("1", "BMAC", "2", "DMAC34"))
				Mon.Run(() =>
				{
					MonMenu m = Mon.Open(".PORTS:|ETH|.TOPOLOGIE_ADR_FIRST:|1|.TOPOLOGIE_ADR_LAST:|3|.AFFICHE_TOPOLOGIE:|1 1|");
					Topologie t = Topologie.form;
					// Node index 2 of the tree is used as the Ethernet node.
					TreeNode eth = ((TreeView)Mon.Get(t, "treeView")).Nodes[2];
					Mon.Click(t, "buttonTopologie_Click");
					// The search is done once the button turns lime and the Ethernet node has its
					// single port child.
					Assert.True(Mon.Until(() => ((Button)Mon.Get(t, "buttonTopologie")).BackColor == System.Drawing.Color.Lime && eth.Nodes.Count == 1));
					TreeNode port = eth.Nodes[0];
					Assert.Equal(new[] { "(Xon 38400 bauds) 01EV_BMAC_STANDIN_1.00_0_01", "(Xon 38400 bauds) 02EV_DMAC34_STANDIN_1.00_0_02" },
						port.Nodes.Cast<TreeNode>().Select(n => n.Text));
					((TreeView)Mon.Get(t, "treeView")).SelectedNode = port.Nodes[1];
					// With the second module selected, adding an axis opens one for address 2.
					Mon.Click(t, "toolStripMenuAjoutAxe_Click");
					Assert.Equal("2", ((Axe)Axe.listAxes[0]).strAdresse);
					Mon.Click(t, "toolStripMenuItemConfigurerAxe_Click");
					// The configure item fills Configuration's static fields from the selected
					// node: the original address, the Ethernet port text and the Ethernet flag.
					Assert.Equal("2", Configuration.adrOrigine);
					Assert.Equal(port.Text, Configuration.ethSelection);
					Assert.True(Configuration.f_eth && !Configuration.f_com);
					Mon.Close(m);
				});
		}

		[Fact]
		public void Download_sends_the_file_and_shows_the_failing_line()
		{
			string file = Path.GetTempFileName();
			// Every line carries a two-digit address; the fourth line, 01BAD, fails, so the LSP
			// setting after it is not sent and LSP keeps +6000.
			File.WriteAllText(file, "; essai\n01POW ON\n01#HSP := 50000\n01BAD\n01#LSP := 700\n");
			using (Mon.Drive("1", "BMAC"))
				Mon.Run(() =>
				{
					MonMenu m = Mon.Open(Eth + ".TELECHARGE_FILENAME:|" + file + "|.AFFICHE_TELECHARGE_FICHIER:|200 200|");
					TextBox result = (TextBox)Mon.Get(Telecharge.form, "textBoxResultat");
					Mon.Click(Telecharge.form, "buttonEnvoi_Click");
					Assert.True(Mon.Until(() => result.Text != ""));
					// The line number counts from 1 and includes the leading comment line.
					Assert.StartsWith("error line 4 : 01BAD", result.Text);
					string rep = "";
					Assert.Equal(0, MonMenu.MiCom.DialogueModule(1, "REA #HSP", ref rep));
					Assert.Equal("HSP=50000", rep);
					Assert.Equal(0, MonMenu.MiCom.DialogueModule(1, "REA #LSP", ref rep));
					Assert.Equal("LSP=+6000", rep);
					Mon.Close(m);
				});
			File.Delete(file);
		}

		[Fact]
		public void Options_reach_MiCom_and_the_types_boxes()
		{
			Mon.Run(() =>
			{
				MonMenu m = Mon.Open(".AFFICHE_PARAMETRES:|0 0|.OPTION_LOGGING_ENABLED:|OnCommunicationError|");
				Assert.False(Parametres.typesModulesGroupBox.Enabled);
				// Options opens modally, so the click runs inside Until, and the answer callback
				// fills the dialog from the timer: types checked, logging set to all, then OK.
				Mon.Until(() => { Mon.Click(m, "optionAvancéesToolStripMenuItem_Click"); return true; }, box =>
				{
					((CheckBox)Mon.Get(box, "checkBoxTypes")).Checked = true;
					((RadioButton)Mon.Get(box, "radioButtonAll")).Checked = true;
					((Button)Mon.Get(box, "buttonOK")).PerformClick();
				});
				// Options.form is null again once the dialog has closed.
				Assert.Null(Options.form);
				Assert.True(Parametres.typesModulesGroupBox.Enabled);
				Assert.Equal("OnAllCommunication", MonMenu.MiCom.loggingEnable);
				Mon.Close(m);
			});
		}

		[Fact]
		public void Language_file_chooses_French_at_the_next_start()
		{
			Mon.Run(() =>
			{
				MonMenu m = Mon.Open(null);
				// SaveLanguage writes MonMiCom.lg; Mon.Open sets f_english back to true, so the
				// French at the next start comes from that file.
				Mon.Call(m, "SaveLanguage", "FR");
				Mon.Close(m);
				m = Mon.Open(null);
				Assert.False(MonMenu.f_english);
				Assert.StartsWith("Moniteur d'axes", m.Text);
				Assert.Equal("Visualisation de la topologie du réseau", Topologie.form.Text);
				Mon.Close(m);
				// f_english is static, so English is restored for the tests that follow.
				MonMenu.f_english = true;
			});
		}
	}
}

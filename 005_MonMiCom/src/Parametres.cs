/*
 * A settings window that edits static communication settings and pushes them into the shared
 * static `miCom` object: which port kinds are enabled, which module types are enabled, the list of
 * allowed baudrates and the refresh period. The static fields keep these values between openings
 * of the form. The constructor copies them into the controls, and the click and leave handlers
 * copy edits back and forward them to `miCom`. `Initialise` applies defaults and pushes every
 * setting to `miCom`, so `miCom` must be assigned first. On close, `Finalise` commits any pending
 * edits and saves the window position as text in `strPos`, which `SetFormPos` parses back.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DaldeTia.Com;
using System.Collections;
using MonMiCom;

namespace MonMiCom
{
	/// <summary>
	/// description résumée de parametres.
	/// </summary>
	public class Parametres : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.GroupBox groupBoxParamCom;
		private System.Windows.Forms.GroupBox groupBoxPortsSelection;
		private System.Windows.Forms.CheckBox checkBoxEth;
		private System.Windows.Forms.CheckBox checkBoxUsb;
		private System.Windows.Forms.CheckBox checkBoxCom;
		private System.Windows.Forms.GroupBox groupBoxRefreshPeriod;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.NumericUpDown numericUpDownSuivi;
		private System.Windows.Forms.GroupBox groupBoxSuivi;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.TextBox textBoxListBaud;
		private System.Windows.Forms.Label labelPeriodRange;
		private System.Windows.Forms.GroupBox groupBoxTypesModulesEnabled;
		private System.Windows.Forms.CheckBox checkBoxMac;
		private System.Windows.Forms.CheckBox checkBoxXMac;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Panel panel3;
		/// <summary>
		/// The one open instance, or null when no window is open; the static helpers below do
		/// nothing while it is null.
		/// </summary>
		public static Parametres form = null;
		/// <summary>
		/// Every handler and static setter dereferences this, so it must be assigned before
		/// `Initialise` or before the form is shown.
		/// </summary>
		public static MiCom miCom;
		public static bool f_com;
		public static bool f_usb = false;
		public static bool f_eth = false;
		public static bool f_xMac;
		public static bool f_Mac = false;
		public static bool f_F30xx = false;
		/// <summary>
		/// Holds baudrates as strings, in the order typed; only values from 300 to 115200 get in
		/// through the text box.
		/// </summary>
		public static ArrayList listBaudrates = new ArrayList();
		/// <summary>
		/// Copied into the up-down control in the constructor, so it must lie within the control's
		/// Minimum..Maximum range or that assignment throws.
		/// </summary>
		public static int periodeSuivi;
		/// <summary>
		/// Stored as "X Y", for example "120 45", written by `Finalise` and read by `SetFormPos`.
		/// </summary>
		public static string strPos = null;
		/// <summary>
		/// Exposes the module-types group so other code can reach it after the form is built.
		/// </summary>
		public static GroupBox typesModulesGroupBox = null;
		/// <summary>
		/// Nettoyage des ressources utilisées.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if ( disposing && (components != null) )
			{
				components.Dispose();
			}
			base.Dispose( disposing ); 
		}
		#region Code généré par le Concepteur Windows Form
		/// <summary>
		/// Méthode requise pour la prise en charge du concepteur - ne modifiez pas
		/// le contenu de cette méthode avec l'éditeur de code.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Parametres));
			this.groupBoxParamCom = new System.Windows.Forms.GroupBox();
			this.groupBoxTypesModulesEnabled = new System.Windows.Forms.GroupBox();
			this.checkBoxMac = new System.Windows.Forms.CheckBox();
			this.checkBoxXMac = new System.Windows.Forms.CheckBox();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.textBoxListBaud = new System.Windows.Forms.TextBox();
			this.groupBoxPortsSelection = new System.Windows.Forms.GroupBox();
			this.checkBoxEth = new System.Windows.Forms.CheckBox();
			this.checkBoxUsb = new System.Windows.Forms.CheckBox();
			this.checkBoxCom = new System.Windows.Forms.CheckBox();
			this.groupBoxRefreshPeriod = new System.Windows.Forms.GroupBox();
			this.labelPeriodRange = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.numericUpDownSuivi = new System.Windows.Forms.NumericUpDown();
			this.groupBoxSuivi = new System.Windows.Forms.GroupBox();
			this.panel1 = new System.Windows.Forms.Panel();
			this.panel2 = new System.Windows.Forms.Panel();
			this.panel3 = new System.Windows.Forms.Panel();
			this.groupBoxParamCom.SuspendLayout();
			this.groupBoxTypesModulesEnabled.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.groupBoxPortsSelection.SuspendLayout();
			this.groupBoxRefreshPeriod.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownSuivi)).BeginInit();
			this.groupBoxSuivi.SuspendLayout();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.SuspendLayout();
			// 
			// groupBoxParamCom
			// 
			this.groupBoxParamCom.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.groupBoxParamCom.Controls.Add(this.groupBoxTypesModulesEnabled);
			this.groupBoxParamCom.Controls.Add(this.groupBox2);
			this.groupBoxParamCom.Controls.Add(this.groupBoxPortsSelection);
			this.groupBoxParamCom.Location = new System.Drawing.Point(10, 6);
			this.groupBoxParamCom.Name = "groupBoxParamCom";
			this.groupBoxParamCom.Size = new System.Drawing.Size(315, 115);
			this.groupBoxParamCom.TabIndex = 2;
			this.groupBoxParamCom.TabStop = false;
			this.groupBoxParamCom.Text = "paramètres de communication";
			// 
			// groupBoxTypesModulesEnabled
			// 
			this.groupBoxTypesModulesEnabled.Controls.Add(this.checkBoxMac);
			this.groupBoxTypesModulesEnabled.Controls.Add(this.checkBoxXMac);
			this.groupBoxTypesModulesEnabled.Location = new System.Drawing.Point(202, 17);
			this.groupBoxTypesModulesEnabled.Name = "groupBoxTypesModulesEnabled";
			this.groupBoxTypesModulesEnabled.Size = new System.Drawing.Size(103, 90);
			this.groupBoxTypesModulesEnabled.TabIndex = 17;
			this.groupBoxTypesModulesEnabled.TabStop = false;
			this.groupBoxTypesModulesEnabled.Text = "types de modules";
			// 
			// checkBoxMac
			// 
			this.checkBoxMac.AutoSize = true;
			this.checkBoxMac.Location = new System.Drawing.Point(22, 45);
			this.checkBoxMac.Name = "checkBoxMac";
			this.checkBoxMac.Size = new System.Drawing.Size(47, 17);
			this.checkBoxMac.TabIndex = 1;
			this.checkBoxMac.Text = "Mac";
			this.checkBoxMac.UseVisualStyleBackColor = true;
			this.checkBoxMac.Click += new System.EventHandler(this.checkBoxMac_Click);
			// 
			// checkBoxXMac
			// 
			this.checkBoxXMac.AutoSize = true;
			this.checkBoxXMac.Location = new System.Drawing.Point(22, 22);
			this.checkBoxXMac.Name = "checkBoxXMac";
			this.checkBoxXMac.Size = new System.Drawing.Size(52, 17);
			this.checkBoxXMac.TabIndex = 0;
			this.checkBoxXMac.Text = "xMac";
			this.checkBoxXMac.UseVisualStyleBackColor = true;
			this.checkBoxXMac.Click += new System.EventHandler(this.checkBoxXMac_Click);
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.textBoxListBaud);
			this.groupBox2.Location = new System.Drawing.Point(126, 17);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(69, 90);
			this.groupBox2.TabIndex = 16;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "baudrates";
			// 
			// textBoxListBaud
			// 
			this.textBoxListBaud.Location = new System.Drawing.Point(13, 20);
			this.textBoxListBaud.Multiline = true;
			this.textBoxListBaud.Name = "textBoxListBaud";
			this.textBoxListBaud.Size = new System.Drawing.Size(45, 61);
			this.textBoxListBaud.TabIndex = 11;
			this.textBoxListBaud.Enter += new System.EventHandler(this.textBoxListBaud_Enter);
			this.textBoxListBaud.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxListBaud_KeyDown);
			this.textBoxListBaud.Leave += new System.EventHandler(this.textBoxListBaud_Leave);
			// 
			// groupBoxPortsSelection
			// 
			this.groupBoxPortsSelection.Controls.Add(this.checkBoxEth);
			this.groupBoxPortsSelection.Controls.Add(this.checkBoxUsb);
			this.groupBoxPortsSelection.Controls.Add(this.checkBoxCom);
			this.groupBoxPortsSelection.Location = new System.Drawing.Point(10, 17);
			this.groupBoxPortsSelection.Name = "groupBoxPortsSelection";
			this.groupBoxPortsSelection.Size = new System.Drawing.Size(109, 90);
			this.groupBoxPortsSelection.TabIndex = 9;
			this.groupBoxPortsSelection.TabStop = false;
			this.groupBoxPortsSelection.Text = "sélection des ports";
			this.groupBoxPortsSelection.UseCompatibleTextRendering = true;
			// 
			// checkBoxEth
			// 
			this.checkBoxEth.AutoSize = true;
			this.checkBoxEth.Location = new System.Drawing.Point(18, 68);
			this.checkBoxEth.Name = "checkBoxEth";
			this.checkBoxEth.Size = new System.Drawing.Size(65, 17);
			this.checkBoxEth.TabIndex = 10;
			this.checkBoxEth.Text = "éthernet";
			this.checkBoxEth.UseVisualStyleBackColor = true;
			this.checkBoxEth.Click += new System.EventHandler(this.checkBoxEth_Click);
			// 
			// checkBoxUsb
			// 
			this.checkBoxUsb.AutoSize = true;
			this.checkBoxUsb.Location = new System.Drawing.Point(18, 45);
			this.checkBoxUsb.Name = "checkBoxUsb";
			this.checkBoxUsb.Size = new System.Drawing.Size(45, 17);
			this.checkBoxUsb.TabIndex = 1;
			this.checkBoxUsb.Text = "Usb";
			this.checkBoxUsb.UseVisualStyleBackColor = true;
			this.checkBoxUsb.Click += new System.EventHandler(this.checkBoxUsb_Click);
			// 
			// checkBoxCom
			// 
			this.checkBoxCom.AutoSize = true;
			this.checkBoxCom.Location = new System.Drawing.Point(18, 22);
			this.checkBoxCom.Name = "checkBoxCom";
			this.checkBoxCom.Size = new System.Drawing.Size(81, 17);
			this.checkBoxCom.TabIndex = 0;
			this.checkBoxCom.Text = "Com et Vpc";
			this.checkBoxCom.UseVisualStyleBackColor = true;
			this.checkBoxCom.Click += new System.EventHandler(this.checkBoxCom_Click);
			// 
			// groupBoxRefreshPeriod
			// 
			this.groupBoxRefreshPeriod.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.groupBoxRefreshPeriod.Controls.Add(this.labelPeriodRange);
			this.groupBoxRefreshPeriod.Controls.Add(this.label3);
			this.groupBoxRefreshPeriod.Controls.Add(this.numericUpDownSuivi);
			this.groupBoxRefreshPeriod.Location = new System.Drawing.Point(10, 17);
			this.groupBoxRefreshPeriod.Name = "groupBoxRefreshPeriod";
			this.groupBoxRefreshPeriod.Size = new System.Drawing.Size(154, 90);
			this.groupBoxRefreshPeriod.TabIndex = 22;
			this.groupBoxRefreshPeriod.TabStop = false;
			this.groupBoxRefreshPeriod.Text = "période de rafraichissement";
			// 
			// labelPeriodRange
			// 
			this.labelPeriodRange.AutoSize = true;
			this.labelPeriodRange.Location = new System.Drawing.Point(59, 52);
			this.labelPeriodRange.Name = "labelPeriodRange";
			this.labelPeriodRange.Size = new System.Drawing.Size(64, 13);
			this.labelPeriodRange.TabIndex = 24;
			this.labelPeriodRange.Text = "(de 1 à 100)";
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Location = new System.Drawing.Point(88, 31);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(35, 13);
			this.label3.TabIndex = 23;
			this.label3.Text = "1/10s";
			// 
			// numericUpDownSuivi
			// 
			this.numericUpDownSuivi.Location = new System.Drawing.Point(41, 27);
			this.numericUpDownSuivi.Name = "numericUpDownSuivi";
			this.numericUpDownSuivi.Size = new System.Drawing.Size(43, 20);
			this.numericUpDownSuivi.TabIndex = 21;
			this.numericUpDownSuivi.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
			this.numericUpDownSuivi.ValueChanged += new System.EventHandler(this.numericUpDownSuivi_ValueChanged);
			this.numericUpDownSuivi.Enter += new System.EventHandler(this.numericUpDownSuivi_Enter);
			this.numericUpDownSuivi.KeyDown += new System.Windows.Forms.KeyEventHandler(this.numericUpDownSuivi_KeyDown);
			this.numericUpDownSuivi.Leave += new System.EventHandler(this.numericUpDownSuivi_Leave);
			// 
			// groupBoxSuivi
			// 
			this.groupBoxSuivi.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.groupBoxSuivi.Controls.Add(this.groupBoxRefreshPeriod);
			this.groupBoxSuivi.Location = new System.Drawing.Point(10, 6);
			this.groupBoxSuivi.Name = "groupBoxSuivi";
			this.groupBoxSuivi.Size = new System.Drawing.Size(174, 115);
			this.groupBoxSuivi.TabIndex = 23;
			this.groupBoxSuivi.TabStop = false;
			this.groupBoxSuivi.Text = "suivi des modules";
			// 
			// panel1
			// 
			this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
			this.panel1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.panel1.Controls.Add(this.groupBoxParamCom);
			this.panel1.Location = new System.Drawing.Point(6, 6);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(334, 128);
			this.panel1.TabIndex = 24;
			// 
			// panel2
			// 
			this.panel2.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.panel2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.panel2.Controls.Add(this.groupBoxSuivi);
			this.panel2.Location = new System.Drawing.Point(356, 6);
			this.panel2.Name = "panel2";
			this.panel2.Size = new System.Drawing.Size(194, 128);
			this.panel2.TabIndex = 25;
			// 
			// panel3
			// 
			this.panel3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
			this.panel3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
			this.panel3.Location = new System.Drawing.Point(346, 0);
			this.panel3.Name = "panel3";
			this.panel3.Size = new System.Drawing.Size(5, 147);
			this.panel3.TabIndex = 26;
			// 
			// Parametres
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.AutoSize = true;
			this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.ClientSize = new System.Drawing.Size(557, 141);
			this.Controls.Add(this.panel3);
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "Parametres";
			this.Text = "Sélection des paramètres de communication";
			this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.Parametres_FormClosed);
			this.groupBoxParamCom.ResumeLayout(false);
			this.groupBoxTypesModulesEnabled.ResumeLayout(false);
			this.groupBoxTypesModulesEnabled.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.groupBoxPortsSelection.ResumeLayout(false);
			this.groupBoxPortsSelection.PerformLayout();
			this.groupBoxRefreshPeriod.ResumeLayout(false);
			this.groupBoxRefreshPeriod.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownSuivi)).EndInit();
			this.groupBoxSuivi.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		private string str_baud_list_error = "  dans la liste des baudrates n'est pas compris entre 300 et 115200 !";
		private string str_baud_list_error_en = "  in the list is not a baudrate value between 300 and 115200 !";

		/// <summary>
		/// Setting `Checked` from code does not raise `Click`, so the flags are not rewritten here.
		/// Setting `Value` raises `ValueChanged`, which writes the period back to `miCom`.
		/// </summary>
		public Parametres()
		{
			InitializeComponent();
			setLanguage();
			if (f_com) checkBoxCom.Checked = true;
			if (f_usb) checkBoxUsb.Checked = true;
			if (f_eth) checkBoxEth.Checked = true;
			if (f_xMac) checkBoxXMac.Checked = true;
			if (f_Mac) checkBoxMac.Checked = true;
			foreach(string s in listBaudrates)
			{
				textBoxListBaud.Text += s + "\r\n";
			}
			numericUpDownSuivi.Value = periodeSuivi;
			numericUpDownSuivi.BackColor = Color.White;
			if (!Options.f_typesModulesEnabled) groupBoxTypesModulesEnabled.Enabled = false;
			typesModulesGroupBox = this.groupBoxTypesModulesEnabled;
		}

		private void Parametres_FormClosed(object sender, FormClosedEventArgs e)
		{
			// Must run before `form` is cleared, because `Finalise` reaches the controls only
			// through `form`.
			Finalise();
			form = null;
		}

		/// <summary>
		/// `Click` fires after `Checked` has toggled. At least one port kind stays enabled: if only
		/// Com is on and the user unticks it, Com is ticked again. Changing ports then releases all
		/// modules.
		/// </summary>
		private void checkBoxCom_Click(object sender, EventArgs e)
		{
			f_com = false;
			if (checkBoxCom.Checked) f_com = true;
			if (!f_com & !f_usb & !f_eth)
			{
				f_com = true;
				checkBoxCom.Checked = true;
			}	
			Set_Ports();
			miCom.ReleaseAllModules();
		}
		private void checkBoxUsb_Click(object sender, EventArgs e)
		{
			f_usb = false;
			if (checkBoxUsb.Checked) f_usb = true;
			if (!f_com & !f_usb & !f_eth)
			{
				f_com = true;
				checkBoxCom.Checked = true;
			}
			Set_Ports();
			miCom.ReleaseAllModules();
		}
		private void checkBoxEth_Click(object sender, EventArgs e)
		{
			f_eth = false;
			if (checkBoxEth.Checked) f_eth = true;
			if (!f_com & !f_usb & !f_eth)
			{
				f_com = true;
				checkBoxCom.Checked = true;
			}
			Set_Ports();
			miCom.ReleaseAllModules();
		}
		/// <summary>
		/// Rebuilds both arrays from the flags in COM, USB, ETH order; CAN is always put in the
		/// disabled list.
		/// </summary>
		public static void Set_Ports()
		{
			ArrayList portsEnabled = new ArrayList();
			miCom.portsDisabled = new string[]{"CAN"};
			portsEnabled.Clear();
			if (f_com) portsEnabled.Add("COM");
			if (f_usb) portsEnabled.Add("USB");
			if (f_eth) portsEnabled.Add("ETH");
			miCom.portsEnabled = (string[])portsEnabled.ToArray(typeof(string));
		}
		/// <summary>
		/// Same rule for module types: unticking the last type falls back to xMac.
		/// </summary>
		private void checkBoxXMac_Click(object sender, EventArgs e)
		{
			f_xMac = false;
			if (checkBoxXMac.Checked) f_xMac = true;
			if (!f_xMac & !f_Mac)
			{
				f_xMac = true;
				checkBoxXMac.Checked = true;
			}
			Set_Types();
		}
		private void checkBoxMac_Click(object sender, EventArgs e)
		{
			f_Mac = false;
			if (checkBoxMac.Checked) f_Mac = true;
			if (!f_xMac & !f_Mac)
			{
				f_xMac = true;
				checkBoxXMac.Checked = true;
			}
			Set_Types();
		}
		public static void Set_Types()
		{
			ArrayList fonctionsEnabled = new ArrayList();
			fonctionsEnabled.Clear();
			if (f_xMac) fonctionsEnabled.Add("xMAC");
			if (f_Mac) fonctionsEnabled.Add("MAC");
			miCom.typesModuleEnabled = (string[])fonctionsEnabled.ToArray(typeof(string));
		}

		/// <summary>
		/// Typed digits are committed only if a key was pressed; arrow-button changes already went
		/// through `ValueChanged`.
		/// </summary>
		private void numericUpDownSuivi_Leave(object sender, EventArgs e)
		{
			if (f_periodeChanged) numericUpDownSuivi_ValueChanged(null, null);
			numericUpDownSuivi.BackColor = Color.White;
			numericUpDownSuivi.Select(0, 0);
		}

		private void numericUpDownSuivi_Enter(object sender, EventArgs e)
		{
			numericUpDownSuivi.BackColor = Color.Cyan;
			numericUpDownSuivi.Select(0, 0);
		}

		private void numericUpDownSuivi_KeyDown(object sender, KeyEventArgs e)
		{
			// Yellow marks a typed value that has not been committed yet.
			numericUpDownSuivi.BackColor = Color.Yellow;
			f_periodeChanged = true;
		}
		private bool f_periodeChanged = false;

		/// <summary>
		/// Reading the value back from `miCom` lets the control show whatever period `miCom`
		/// actually keeps.
		/// </summary>
		private void numericUpDownSuivi_ValueChanged(object sender, EventArgs e)
		{
			miCom.visualComponentsRefreshPeriod = (int)numericUpDownSuivi.Value;
			numericUpDownSuivi.Value = miCom.visualComponentsRefreshPeriod;
			periodeSuivi = (int)numericUpDownSuivi.Value;
			numericUpDownSuivi.BackColor = Color.Cyan;
			numericUpDownSuivi.Select(0, 0);
			f_periodeChanged = false;
		}

		private void textBoxListBaud_Enter(object sender, EventArgs e)
		{
			textBoxListBaud.BackColor = Color.Cyan;
			textBoxListBaud.Select(0, 0);
		}

		private void textBoxListBaud_KeyDown(object sender, KeyEventArgs e)
		{
			textBoxListBaud.BackColor = Color.Yellow;
			f_listBaudChanged = true;
		}
		private bool f_listBaudChanged = false;

		/// <summary>
		/// Rebuilds the list only after a key press. Blank lines are skipped. For example, lines
		/// "9600", "abc" and "200000" leave only "9600" and show two warnings.
		/// </summary>
		private void textBoxListBaud_Leave(object sender, EventArgs e)
		{
			if (f_listBaudChanged)
			{
				listBaudrates.Clear();
				// An empty box becomes "38400", and the loop then re-reads `Lines` and picks it
				// up.
				if (textBoxListBaud.Lines.Length == 0) textBoxListBaud.Text = "38400";
				int baud;
				foreach(string s in textBoxListBaud.Lines)
				{
					string s1 = s.Trim();
					if (s1 == "") continue;
					try
					{
						baud = int.Parse(s1);
					}
					catch
					{
						// A value that cannot be parsed becomes -1, so the range check below
						// rejects it.
						baud = -1;
					}
					if ((baud < 300) | (baud > 115200))
					{
						// A null `e` means the call came from `Finalise`, so invalid entries are
						// dropped without a message box.
						if (e != null) MessageBox.Show(s1 + str_baud_list_error, "Attention !");
						continue;
					}
					listBaudrates.Add(s1);
				}
				miCom.baudratesEnabled = (string[])listBaudrates.ToArray(typeof(string));
				miCom.ReleaseAllModules();
				f_listBaudChanged = false;
			}
			textBoxListBaud.BackColor = Color.White;
			textBoxListBaud.Select(0, 0);
		}
		/// <summary>
		/// Fills defaults (Com, xMac, 38400) when nothing is set, then pushes every setting to
		/// `miCom`.
		/// </summary>
		public static void Initialise()
		{
			if (!f_com & !f_usb & !f_eth) f_com = true;
			Set_Ports();
			if (!f_xMac & !f_Mac) f_xMac = true;
			Set_Types();
			if (listBaudrates.Count == 0) listBaudrates.Add("38400");
			miCom.baudratesEnabled = (string[])listBaudrates.ToArray(typeof(string));
			miCom.visualComponentsRefreshPeriod = periodeSuivi;
			SetFormPos();
		}

		/// <summary>
		/// Without a space, both coordinates stay at 0, so "120" gives (0, 0). Any part that fails
		/// to parse also becomes 0. Manual start position makes Windows use the stored `Location`
		/// instead of placing the window itself.
		/// </summary>
		public static void SetFormPos()
		{
			if ((form != null) && (strPos != null))
			{
				int i, x, y;
				string s0 = "0", s1 = "0";
				if ((i = strPos.IndexOf(" ")) != -1)
				{
					s0 = strPos.Substring(0, i);
					s1 = strPos.Substring(i).Trim();
				}
				try
				{
					x = int.Parse(s0);
				}
				catch
				{
					x = 0;
				}
				try
				{
					y = int.Parse(s1);
				}
				catch
				{
					y = 0;
				}
				form.Location = new Point(x, y);
				form.StartPosition = FormStartPosition.Manual;
			}
		}

		public static void Finalise()
		{
			if (form != null)
			{
				// Calling both leave handlers commits edits still pending when the window closes.
				form.textBoxListBaud_Leave(null, null);
				form.numericUpDownSuivi_Leave(null, null);
				// The space-separated format is the one `SetFormPos` splits.
				strPos = form.Location.X.ToString() + " " + form.Location.Y.ToString();			
			}
		}

		public static void AllControlsEnable ()
		{
			if (form != null) form.Enabled = true;
		}
		public static void AllControlsDisable ()
		{
			if (form != null) form.Enabled = false;
		}
		/// <summary>
		/// Replaces the designer's French captions and the baud error text only when English is
		/// selected.
		/// </summary>
		private void setLanguage()
		{
			if (!MonMenu.f_english) return;
			this.Text = "communication parameters selection";
			this.groupBoxParamCom.Text = "communication parameters";
			this.groupBoxPortsSelection.Text = "ports selection";
			this.checkBoxEth.Text = "ethernet";
			this.groupBoxTypesModulesEnabled.Text = "modules types";
			this.groupBoxSuivi.Text = "modules refresh process";
			this.groupBoxRefreshPeriod.Text = "refresh period";
			this.labelPeriodRange.Text = "(from 1 to 100)";
			str_baud_list_error = str_baud_list_error_en;
		}
	}
}

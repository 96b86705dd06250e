using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using DaldeTia.Com;

namespace MonMiCom
{
	/// <summary>
	/// Fenêtre de contrôle d'un axe : envoi d'une commande au module et suivi de quatre variables.
	/// Plusieurs fenêtres peuvent être ouvertes ; listAxes tient celles qui sont ouvertes.
	/// </summary>
	public class Axe : System.Windows.Forms.Form
	{
		public static ArrayList listAxes = new ArrayList();

		// contexte de l'axe ("12", ou "M12" pour un module MAC), lu et écrit par MonMenu
		public string strAdresse = "";
		public string strCde = "";
		public string strPanels = "TRUE TRUE";
		public string strPos = null;
		public string strVar3 = "b#status";
		public string strVar4 = "b#error";
		public string strVar5 = "#supply_voltage";
		public string strVar6 = "#torque_ratio";
		public bool f_suivi = true;

		private Panel panelAdresse;
		private Label labelAdresse;
		private TextBox textBoxAdresse;
		private CheckBox checkBoxPanelCom;
		private CheckBox checkBoxPanelSuivi;
		private Panel panelCom;
		private TextBox textBoxCde;
		private Button buttonEnvoi;
		private TextBox textBoxRep;
		private Panel panelSuivi;
		private CheckBox checkBoxSuivi;
		private TextBox[] textBoxVar = new TextBox[4];
		private TextBox[] textBoxVal = new TextBox[4];
		private MiCom.DelegateVisualComponentsRefresh suivi;

		private string str_titre = "Contrôle d'axe ";
		private string str_titre_en = "Axis control ";

		private void InitializeComponent()
		{
			this.panelAdresse = new Panel();
			this.labelAdresse = new Label();
			this.textBoxAdresse = new TextBox();
			this.checkBoxPanelCom = new CheckBox();
			this.checkBoxPanelSuivi = new CheckBox();
			this.panelCom = new Panel();
			this.textBoxCde = new TextBox();
			this.buttonEnvoi = new Button();
			this.textBoxRep = new TextBox();
			this.panelSuivi = new Panel();
			this.checkBoxSuivi = new CheckBox();
			this.SuspendLayout();
			// 
			// panelAdresse
			// 
			this.panelAdresse.Dock = DockStyle.Top;
			this.panelAdresse.Height = 28;
			this.panelAdresse.BackColor = Color.FromArgb(192, 255, 192);
			this.labelAdresse.AutoSize = true;
			this.labelAdresse.Location = new Point(6, 7);
			this.labelAdresse.Text = "adresse";
			this.textBoxAdresse.Location = new Point(60, 4);
			this.textBoxAdresse.Size = new Size(50, 20);
			this.textBoxAdresse.Leave += new EventHandler(this.textBoxAdresse_Leave);
			this.checkBoxPanelCom.AutoSize = true;
			this.checkBoxPanelCom.Location = new Point(130, 6);
			this.checkBoxPanelCom.Text = "communication";
			this.checkBoxPanelCom.Click += new EventHandler(this.checkBoxPanel_Click);
			this.checkBoxPanelSuivi.AutoSize = true;
			this.checkBoxPanelSuivi.Location = new Point(260, 6);
			this.checkBoxPanelSuivi.Text = "suivi";
			this.checkBoxPanelSuivi.Click += new EventHandler(this.checkBoxPanel_Click);
			this.panelAdresse.Controls.Add(this.labelAdresse);
			this.panelAdresse.Controls.Add(this.textBoxAdresse);
			this.panelAdresse.Controls.Add(this.checkBoxPanelCom);
			this.panelAdresse.Controls.Add(this.checkBoxPanelSuivi);
			// 
			// panelCom
			// 
			this.panelCom.Dock = DockStyle.Top;
			this.panelCom.Height = 56;
			this.panelCom.BackColor = Color.FromArgb(255, 255, 192);
			this.textBoxCde.Location = new Point(6, 4);
			this.textBoxCde.Size = new Size(330, 20);
			this.textBoxCde.KeyDown += new KeyEventHandler(this.textBoxCde_KeyDown);
			this.buttonEnvoi.Location = new Point(342, 2);
			this.buttonEnvoi.Size = new Size(80, 23);
			this.buttonEnvoi.Text = "envoyer";
			this.buttonEnvoi.BackColor = Color.Lime;
			this.buttonEnvoi.Click += new EventHandler(this.buttonEnvoi_Click);
			this.textBoxRep.Location = new Point(6, 30);
			this.textBoxRep.Size = new Size(416, 20);
			this.textBoxRep.ReadOnly = true;
			this.panelCom.Controls.Add(this.textBoxCde);
			this.panelCom.Controls.Add(this.buttonEnvoi);
			this.panelCom.Controls.Add(this.textBoxRep);
			// 
			// panelSuivi
			// 
			this.panelSuivi.Dock = DockStyle.Top;
			this.panelSuivi.Height = 110;
			this.panelSuivi.BackColor = Color.FromArgb(255, 255, 192);
			this.checkBoxSuivi.AutoSize = true;
			this.checkBoxSuivi.Location = new Point(6, 4);
			this.checkBoxSuivi.Text = "suivi actif";
			this.checkBoxSuivi.Click += new EventHandler(this.checkBoxSuivi_Click);
			this.panelSuivi.Controls.Add(this.checkBoxSuivi);
			for (int i = 0; i < 4; i++)
			{
				this.textBoxVar[i] = new TextBox();
				this.textBoxVar[i].Location = new Point(6, 26 + i * 20);
				this.textBoxVar[i].Size = new Size(160, 20);
				this.textBoxVal[i] = new TextBox();
				this.textBoxVal[i].Location = new Point(172, 26 + i * 20);
				this.textBoxVal[i].Size = new Size(250, 20);
				this.textBoxVal[i].ReadOnly = true;
				this.panelSuivi.Controls.Add(this.textBoxVar[i]);
				this.panelSuivi.Controls.Add(this.textBoxVal[i]);
			}
			// 
			// Axe
			// 
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.BackColor = Color.FromArgb(192, 255, 192);
			this.ClientSize = new Size(430, 194);
			this.Controls.Add(this.panelSuivi);
			this.Controls.Add(this.panelCom);
			this.Controls.Add(this.panelAdresse);
			this.MaximizeBox = false;
			this.Name = "Axe";
			this.FormClosed += new FormClosedEventHandler(this.Axe_FormClosed);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Une fenêtre ouverte par le menu garde les valeurs par défaut ; loadConfig et Topologie
		/// donnent les leurs puis rappellent Initialise.
		/// </summary>
		public Axe()
		{
			InitializeComponent();
			setLanguage();
			suivi = new MiCom.DelegateVisualComponentsRefresh(Suivi);
			Initialise();
		}

		private void Axe_FormClosed(object sender, FormClosedEventArgs e)
		{
			MonMenu.MiCom.RemoveVisualComponentsRefresh(suivi);
			listAxes.Remove(this);
		}

		// "12" ou "M12" donne 12 ; -1 si l'adresse n'est pas un nombre
		private int Adresse()
		{
			string s = textBoxAdresse.Text.Trim().TrimStart('M', 'm');
			int adr;
			if (!int.TryParse(s, out adr))
				return -1;
			return adr;
		}

		private void buttonEnvoi_Click(object sender, EventArgs e)
		{
			string rep = "";
			int adr = Adresse();
			if (adr < 0)
				return;
			int cr = MonMenu.MiCom.DialogueModule(adr, textBoxCde.Text.Trim(), ref rep);
			textBoxRep.Text = (cr == 0) ? rep : MonMenu.MiCom.GetErrorString(cr);
		}

		private void textBoxCde_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Return)
				buttonEnvoi_Click(null, null);
		}

		private void textBoxAdresse_Leave(object sender, EventArgs e)
		{
			strAdresse = textBoxAdresse.Text.Trim();
			this.Text = str_titre + strAdresse;
		}

		/// <summary>
		/// Appelé par MiCom à chaque période de rafraichissement : lit les quatre variables.
		/// </summary>
		private void Suivi()
		{
			int adr = Adresse();
			if (adr < 0)
				return;
			for (int i = 0; i < 4; i++)
			{
				string rep = "";
				if (textBoxVar[i].Text.Trim() == "")
					continue;
				int cr = MonMenu.MiCom.DialogueModule(adr, "REA " + textBoxVar[i].Text.Trim(), ref rep, false);
				textBoxVal[i].Text = (cr == 0) ? rep : "?";
			}
		}

		private void checkBoxSuivi_Click(object sender, EventArgs e)
		{
			f_suivi = checkBoxSuivi.Checked;
			SetSuivi();
		}

		private void SetSuivi()
		{
			if (f_suivi)
			{
				MonMenu.MiCom.AddVisualComponentsRefresh(suivi);
				MonMenu.MiCom.StartVisualComponentsRefresh();
			}
			else
				MonMenu.MiCom.RemoveVisualComponentsRefresh(suivi);
		}

		private void checkBoxPanel_Click(object sender, EventArgs e)
		{
			SetPanels(checkBoxPanelCom.Checked, checkBoxPanelSuivi.Checked);
		}

		private void SetPanels(bool f_com, bool f_suiviVisible)
		{
			checkBoxPanelCom.Checked = f_com;
			checkBoxPanelSuivi.Checked = f_suiviVisible;
			panelCom.Visible = f_com;
			panelSuivi.Visible = f_suiviVisible;
			ClientSize = new Size(ClientSize.Width, panelAdresse.Height + (f_com ? panelCom.Height : 0) + (f_suiviVisible ? panelSuivi.Height : 0));
		}

		/// <summary>
		/// Les champs vers la fenêtre, la position, puis le suivi lancé ou arrêté selon f_suivi.
		/// </summary>
		public void Initialise()
		{
			textBoxAdresse.Text = strAdresse;
			this.Text = str_titre + strAdresse;
			textBoxCde.Text = strCde;
			// "TRUE TRUE" : panel de communication, panel de suivi ; seul FALSE cache un panel
			string[] panels = (strPanels == null ? "" : strPanels).Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
			SetPanels(!(panels.Length > 0 && String.Compare(panels[0], "FALSE", true) == 0),
					  !(panels.Length > 1 && String.Compare(panels[1], "FALSE", true) == 0));
			textBoxVar[0].Text = strVar3;
			textBoxVar[1].Text = strVar4;
			textBoxVar[2].Text = strVar5;
			textBoxVar[3].Text = strVar6;
			checkBoxSuivi.Checked = f_suivi;
			SetFormPos();
			SetSuivi();
		}

		public void SetFormPos()
		{
			if (strPos == null)
				return;
			int i, x = 0, y = 0;
			if ((i = strPos.IndexOf(" ")) != -1)
			{
				int.TryParse(strPos.Substring(0, i), out x);
				int.TryParse(strPos.Substring(i).Trim(), out y);
			}
			Location = new Point(x, y);
			StartPosition = FormStartPosition.Manual;
		}

		/// <summary>
		/// La fenêtre vers les champs, avant que SaveConfig ne les écrive.
		/// </summary>
		public void Finalise()
		{
			strAdresse = textBoxAdresse.Text.Trim();
			strCde = textBoxCde.Text;
			strPanels = (checkBoxPanelCom.Checked ? "TRUE" : "FALSE") + " " + (checkBoxPanelSuivi.Checked ? "TRUE" : "FALSE");
			strPos = Location.X.ToString() + " " + Location.Y.ToString();
			strVar3 = textBoxVar[0].Text.Trim();
			strVar4 = textBoxVar[1].Text.Trim();
			strVar5 = textBoxVar[2].Text.Trim();
			strVar6 = textBoxVar[3].Text.Trim();
			f_suivi = checkBoxSuivi.Checked;
		}

		public static void AllControlsEnable()
		{
			foreach (Axe a in listAxes) a.Enabled = true;
		}

		public static void AllControlsDisable()
		{
			foreach (Axe a in listAxes) a.Enabled = false;
		}

		private void setLanguage()
		{
			if (!MonMenu.f_english) return;
			labelAdresse.Text = "address";
			checkBoxPanelSuivi.Text = "follow";
			buttonEnvoi.Text = "send";
			checkBoxSuivi.Text = "follow on";
			str_titre = str_titre_en;
		}
	}
}

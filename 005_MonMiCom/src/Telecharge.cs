using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using DaldeTia.Com;

namespace MonMiCom
{
	/// <summary>
	/// Téléchargement d'un fichier de commandes vers les modules, ligne par ligne, par
	/// miCom.UploadFile sur un thread ; le suivi des axes est arrêté pendant le téléchargement.
	/// </summary>
	public class Telecharge : System.Windows.Forms.Form
	{
		public static Telecharge form = null;
		public static MiCom miCom;
		public static string fileName = "";
		public static string strPos = null;

		private TextBox textBoxFichier;
		private Button buttonParcourir;
		private Button buttonEnvoi;
		private Button buttonStop;
		private TextBox textBoxResultat;
		private Thread t;

		private string str_ok = "téléchargement terminé";
		private string str_ok_en = "download done";
		private string str_ligne = "erreur ligne ";
		private string str_ligne_en = "error line ";

		private void InitializeComponent()
		{
			this.textBoxFichier = new TextBox();
			this.buttonParcourir = new Button();
			this.buttonEnvoi = new Button();
			this.buttonStop = new Button();
			this.textBoxResultat = new TextBox();
			this.SuspendLayout();
			this.textBoxFichier.Location = new Point(6, 8);
			this.textBoxFichier.Size = new Size(380, 20);
			this.buttonParcourir.Location = new Point(392, 6);
			this.buttonParcourir.Size = new Size(30, 23);
			this.buttonParcourir.Text = "...";
			this.buttonParcourir.Click += new EventHandler(this.buttonParcourir_Click);
			this.buttonEnvoi.Location = new Point(6, 34);
			this.buttonEnvoi.Size = new Size(150, 23);
			this.buttonEnvoi.BackColor = Color.Lime;
			this.buttonEnvoi.Text = "télécharger";
			this.buttonEnvoi.Click += new EventHandler(this.buttonEnvoi_Click);
			this.buttonStop.Location = new Point(162, 34);
			this.buttonStop.Size = new Size(150, 23);
			this.buttonStop.Text = "arrêter";
			this.buttonStop.Enabled = false;
			this.buttonStop.Click += new EventHandler(this.buttonStop_Click);
			this.textBoxResultat.Location = new Point(6, 64);
			this.textBoxResultat.Size = new Size(416, 20);
			this.textBoxResultat.ReadOnly = true;
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.BackColor = Color.FromArgb(255, 255, 192);
			this.ClientSize = new Size(430, 92);
			this.Controls.Add(this.textBoxFichier);
			this.Controls.Add(this.buttonParcourir);
			this.Controls.Add(this.buttonEnvoi);
			this.Controls.Add(this.buttonStop);
			this.Controls.Add(this.textBoxResultat);
			this.MaximizeBox = false;
			this.Name = "Telecharge";
			this.Text = "Téléchargement d'un fichier de commandes";
			this.FormClosed += new FormClosedEventHandler(this.Telecharge_FormClosed);
			this.ResumeLayout(false);
		}

		public Telecharge()
		{
			InitializeComponent();
			setLanguage();
		}

		private void Telecharge_FormClosed(object sender, FormClosedEventArgs e)
		{
			// le thread rend la main par Invoke : on fait tourner les messages jusqu'à sa fin
			if (t != null)
			{
				miCom.StopUploadFile();
				while (t.IsAlive)
					Application.DoEvents();
			}
			Finalise();
			form = null;
		}

		private void buttonParcourir_Click(object sender, EventArgs e)
		{
			OpenFileDialog dlg = new OpenFileDialog();
			dlg.FileName = textBoxFichier.Text;
			if (dlg.ShowDialog() == DialogResult.OK)
				textBoxFichier.Text = dlg.FileName;
		}

		private void buttonEnvoi_Click(object sender, EventArgs e)
		{
			fileName = textBoxFichier.Text.Trim();
			textBoxResultat.Text = "";
			buttonEnvoi.Enabled = false;
			buttonEnvoi.BackColor = Color.Red;
			buttonStop.Enabled = true;
			miCom.StopVisualComponentsRefresh();
			t = new Thread(ThreadTelecharge);
			t.Start();
		}

		private void buttonStop_Click(object sender, EventArgs e)
		{
			miCom.StopUploadFile();
		}

		private delegate void FinTelechargeCallback(int cr, string[] infos);

		private void ThreadTelecharge()
		{
			int cr = miCom.UploadFile(fileName);
			string[] infos = miCom.GetLastErrorInfos();
			this.Invoke(new FinTelechargeCallback(FinTelecharge), cr, infos);
		}

		// infos : code, message, méthode, numéro de ligne, ligne en erreur
		private void FinTelecharge(int cr, string[] infos)
		{
			if (cr == 0)
				textBoxResultat.Text = str_ok;
			else
				textBoxResultat.Text = str_ligne + infos[3] + " : " + infos[4] + "  (" + infos[1] + ")";
			buttonEnvoi.Enabled = true;
			buttonEnvoi.BackColor = Color.Lime;
			buttonStop.Enabled = false;
			miCom.StartVisualComponentsRefresh();
		}

		/// <summary>
		/// Le nom de fichier dans la fenêtre puis la position : loadConfig ouvre la fenêtre avant
		/// de lire strPos.
		/// </summary>
		public static void Initialise()
		{
			if (form != null)
				form.textBoxFichier.Text = fileName;
			SetFormPos();
		}

		public static void SetFormPos()
		{
			if ((form == null) || (strPos == null))
				return;
			int i, x = 0, y = 0;
			if ((i = strPos.IndexOf(" ")) != -1)
			{
				int.TryParse(strPos.Substring(0, i), out x);
				int.TryParse(strPos.Substring(i).Trim(), out y);
			}
			form.Location = new Point(x, y);
			form.StartPosition = FormStartPosition.Manual;
		}

		public static void Finalise()
		{
			if (form != null)
			{
				fileName = form.textBoxFichier.Text.Trim();
				strPos = form.Location.X.ToString() + " " + form.Location.Y.ToString();
			}
		}

		public static void AllControlsEnable()
		{
			if (form != null) form.Enabled = true;
		}

		public static void AllControlsDisable()
		{
			if (form != null) form.Enabled = false;
		}

		private void setLanguage()
		{
			if (!MonMenu.f_english) return;
			this.Text = "Command file download";
			buttonEnvoi.Text = "download";
			buttonStop.Text = "stop";
			str_ok = str_ok_en;
			str_ligne = str_ligne_en;
		}
	}
}

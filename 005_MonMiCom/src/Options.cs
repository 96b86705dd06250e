using System;
using System.Drawing;
using System.Windows.Forms;
using DaldeTia.Com;

namespace MonMiCom
{
	/// <summary>
	/// Options avancées (fenêtre modale) : sélection des types de modules autorisée dans les autres
	/// fenêtres, et mode de logging de miCom. Les options sont sauvegardées avec le contexte.
	/// </summary>
	public class Options : System.Windows.Forms.Form
	{
		public static Options form = null;
		public static MiCom miCom;
		public static bool f_typesModulesEnabled;
		public static bool f_loggAll;
		public static bool f_loggErr;
		public static bool f_loggUsingComponent;

		private CheckBox checkBoxTypes;
		private GroupBox groupBoxLogging;
		private CheckBox checkBoxLoggComponent;
		private RadioButton radioButtonOff;
		private RadioButton radioButtonAll;
		private RadioButton radioButtonErr;
		private Button buttonOK;

		private void InitializeComponent()
		{
			this.checkBoxTypes = new CheckBox();
			this.groupBoxLogging = new GroupBox();
			this.checkBoxLoggComponent = new CheckBox();
			this.radioButtonOff = new RadioButton();
			this.radioButtonAll = new RadioButton();
			this.radioButtonErr = new RadioButton();
			this.buttonOK = new Button();
			this.SuspendLayout();
			this.checkBoxTypes.AutoSize = true;
			this.checkBoxTypes.Location = new Point(12, 10);
			this.checkBoxTypes.Text = "sélection des types de modules autorisée";
			this.groupBoxLogging.Location = new Point(12, 34);
			this.groupBoxLogging.Size = new Size(306, 110);
			this.groupBoxLogging.Text = "mode logging";
			this.checkBoxLoggComponent.AutoSize = true;
			this.checkBoxLoggComponent.Location = new Point(10, 18);
			this.checkBoxLoggComponent.Text = "utilisation du composant";
			this.radioButtonOff.AutoSize = true;
			this.radioButtonOff.Location = new Point(10, 40);
			this.radioButtonOff.Text = "pas de logging des communications";
			this.radioButtonAll.AutoSize = true;
			this.radioButtonAll.Location = new Point(10, 62);
			this.radioButtonAll.Text = "toutes les communications";
			this.radioButtonErr.AutoSize = true;
			this.radioButtonErr.Location = new Point(10, 84);
			this.radioButtonErr.Text = "erreurs de communication";
			this.groupBoxLogging.Controls.Add(this.checkBoxLoggComponent);
			this.groupBoxLogging.Controls.Add(this.radioButtonOff);
			this.groupBoxLogging.Controls.Add(this.radioButtonAll);
			this.groupBoxLogging.Controls.Add(this.radioButtonErr);
			this.buttonOK.Location = new Point(243, 152);
			this.buttonOK.Size = new Size(75, 23);
			this.buttonOK.Text = "OK";
			this.buttonOK.Click += new EventHandler(this.buttonOK_Click);
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.BackColor = Color.FromArgb(255, 255, 192);
			this.ClientSize = new Size(330, 184);
			this.Controls.Add(this.checkBoxTypes);
			this.Controls.Add(this.groupBoxLogging);
			this.Controls.Add(this.buttonOK);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "Options";
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Options avancées";
			this.FormClosed += new FormClosedEventHandler(this.Options_FormClosed);
			this.ResumeLayout(false);
		}

		public Options()
		{
			InitializeComponent();
			setLanguage();
			checkBoxTypes.Checked = f_typesModulesEnabled;
			checkBoxLoggComponent.Checked = f_loggUsingComponent;
			radioButtonOff.Checked = true;
			if (f_loggAll)
				radioButtonAll.Checked = true;
			else if (f_loggErr)
				radioButtonErr.Checked = true;
		}

		private void Options_FormClosed(object sender, FormClosedEventArgs e)
		{
			form = null;
		}

		private void buttonOK_Click(object sender, EventArgs e)
		{
			f_typesModulesEnabled = checkBoxTypes.Checked;
			f_loggUsingComponent = checkBoxLoggComponent.Checked;
			f_loggAll = radioButtonAll.Checked;
			f_loggErr = radioButtonErr.Checked;
			Initialise();
			Close();
		}

		/// <summary>
		/// Applique les options : les group boxes des types de modules publiées par Parametres,
		/// Configuration et Topologie, puis le mode de logging de miCom.
		/// </summary>
		public static void Initialise()
		{
			foreach (GroupBox g in new GroupBox[] { Parametres.typesModulesGroupBox, Configuration.typesModulesGroupBox, Topologie.typesModulesGroupBox })
				if (g != null) g.Enabled = f_typesModulesEnabled;
			// OFF remet tout à zéro ; OnUsingComponent s'ajoute ; OnAllCommunication l'emporte sur OnCommunicationError
			miCom.loggingEnable = "OFF";
			if (f_loggUsingComponent) miCom.loggingEnable = "OnUsingComponent";
			if (f_loggAll) miCom.loggingEnable = "OnAllCommunication";
			else if (f_loggErr) miCom.loggingEnable = "OnCommunicationError";
		}

		private void setLanguage()
		{
			if (!MonMenu.f_english) return;
			this.Text = "Advanced options";
			checkBoxTypes.Text = "modules types selection enabled";
			groupBoxLogging.Text = "logging mode";
			checkBoxLoggComponent.Text = "component using";
			radioButtonOff.Text = "no communication logging";
			radioButtonAll.Text = "all communications";
			radioButtonErr.Text = "communication errors";
		}
	}
}

/*
 * Runs the application's main window: a maximized MDI container whose menu opens the communication
 * parameters, module configuration, network topology, file download, options and axis windows
 * inside it. At construction it reads the language choice from MonMiCom.lg and, if English,
 * applies English texts over the French designer texts. It then builds the title and hands the one
 * MiCom component to five other classes through their static fields. Next it restores the saved
 * context from MonMiCom.cf, reopening windows and axes, and finally puts the component online.
 * Saving goes the other way: the other classes and each axis are asked to Finalise, their static
 * values are written to a temporary file, and that file then replaces MonMiCom.cf.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DaldeTia.Com;


namespace MonMiCom

{
	/// <summary>
	/// The static fields form, MiCom and menuStrip are assigned in the constructor. The static
	/// AllControlsEnable and AllControlsDisable methods depend on menuStrip, so they need a MonMenu
	/// to have been constructed first.
	/// </summary>
	public class MonMenu: System.Windows.Forms.Form

	{

        //déclarations pour le fichier d'aide
        System.Diagnostics.Process pHelp = new System.Diagnostics.Process();

        //déclarations des variables pour la gestion des langues
        string langue = "EN";
        /// <summary>
        /// Starts true and is set false only by loadLanguage, when MonMiCom.lg holds FR.
        /// setLanguage reads it to decide whether to overwrite the French designer texts and the
        /// French string fields below.
        /// </summary>
        public static bool f_english = true;

        //déclarations des strings pour génération multilangages
        string str_titre_1 = "Moniteur d'axes    ";                                                                           //debut titre du form
        /// <summary>
        /// Each French string has an _en twin. When English is active, setLanguage copies every
        /// twin over its French field, so the rest of the class reads only the unsuffixed fields.
        /// </summary>
        string str_titre_1_en = "Axis monitor    ";                                                                           //debut titre du form en
        /// <summary>
        /// Appended after the assembly version when the constructor builds the window title.
        /// </summary>
        string str_titre_2 = "                                              Axonis  -  Division  Vertika Group";   //fin titre du form
        string str_titre_2_en = "                                              Axonis  -  Vertika Group  Division";   //fin titre du form en

        string str_save_ask = "Voulez-vous sauvegarder le contexte?";
        string str_save_ask_en = "Do you want to save the all context?";

        string str_save_context = "Sauvegarde du contexte";
        string str_save_context_en = "Context saving";   

        string str_save_done = "Sauvegarde du contexte effectuée";
        string str_save_done_en = "The context saving is done";   
        
        /// <summary>
        /// Has no English twin, so it is shown unchanged in both languages at the bottom of the
        /// About box.
        /// </summary>
        string str_site_MI = "www.axonis.example";

        /// <summary>
        /// str_info_1 and str_info_2 also have no twins; in the About box they frame the assembly
        /// name and version.
        /// </summary>
        string str_info_1 = "\nApplication  : ";                                                             
        string str_info_2 = ".exe version ";                                      
        string str_info_3 = "Composant de communication utilisé:  ";  
        string str_info_3_en = "Used communication component:  ";  
        string str_info_4 = "Utilitaire de contrôle d'axe Axonis";   
        string str_info_4_en = "Axonis axis control tool"; 
        string str_sorry = "désolé";
        string str_sorry_en = "sorry";
        string str_helpfile_not_exist = "le fichier d'aide n'existe pas";
        string str_helpfile_not_exist_en = "no existing help file";
        /// <summary>
        /// The _1 name is the guide searched first and the _2 name is the fallback. The _en pair
        /// swaps them, so English looks for um_en before um_fr and French does the reverse.
        /// aideToolStripMenuItem1_Click compares only the first five characters of these names.
        /// </summary>
        string str_helpfile_name_1 = "um_fr.pdf";
        string str_helpfile_name_1_en = "um_en.pdf";
        string str_helpfile_name_2 = "um_en.pdf";
        string str_helpfile_name_2_en = "um_fr.pdf";

        /// <summary>
        /// Passed to the MiCom constructor in InitializeComponent, and disposed in Dispose when not
        /// null.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.MenuStrip menuStrip1;
        private System.Windows.Forms.ToolStripMenuItem communicationRéseauToolStripMenuItem;
        /// <summary>
        /// Configured in InitializeComponent. The constructor publishes this same object through
        /// the static MiCom field and the static miCom fields of Parametres, Configuration,
        /// Telecharge, Topologie and Options.
        /// </summary>
        private MiCom miCom;
        private System.Windows.Forms.ToolStripMenuItem paramètresToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ajouterUnAxeToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem outilsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem sauvegardeDuContexteToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem configurationModuleToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem aideToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
        private System.Windows.Forms.ToolStripMenuItem àproposdeToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem aideToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem topologieDuRéseauToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem téléchargerUnFichierToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem langueToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem françaisToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem englishToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem optionAvancéesToolStripMenuItem;
        /// <summary>
        /// Points to the single main window once the constructor has run.
        /// </summary>
        public static MonMenu form;
        public static MiCom MiCom;
        /// <summary>
        /// Static alias of menuStrip1, used by the static enable and disable methods. It is null
        /// until the constructor has run.
        /// </summary>
        public static System.Windows.Forms.MenuStrip menuStrip;
        /// <summary>
        /// Captured once in the constructor; its name and version feed both the window title and
        /// the About box.
        /// </summary>
        System.Reflection.AssemblyName assembly;

        /// <summary>
        /// Tries to close any help viewer started through pHelp before the usual disposal. The
        /// empty catch absorbs any exception from these two calls, for example when no help viewer
        /// was ever launched, so disposal always continues.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                pHelp.CloseMainWindow();
                pHelp.Close();
            }
            catch
            {
            }

            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

		/// <summary>
		/// Builds the French menu tree and sets the miCom component's lists of enabled and disabled
		/// ports, protocol, CAN baud rate and module types. setLanguage overwrites the menu texts
		/// afterwards when English is active, and the constructor replaces the window title set
		/// here. Because the form is an MDI container, every window given MdiParent = this is drawn
		/// inside it.
		/// </summary>
		private void InitializeComponent()

		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MonMenu));
			this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.communicationRéseauToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.paramètresToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ajouterUnAxeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.outilsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.configurationModuleToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.topologieDuRéseauToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.téléchargerUnFichierToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.sauvegardeDuContexteToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.optionAvancéesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.aideToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.àproposdeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.aideToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.langueToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.françaisToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.englishToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.miCom = new DaldeTia.Com.MiCom(this.components);
            this.menuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.communicationRéseauToolStripMenuItem,
            this.outilsToolStripMenuItem,
            this.aideToolStripMenuItem,
            this.langueToolStripMenuItem});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.ShowItemToolTips = true;
            this.menuStrip1.Size = new System.Drawing.Size(939, 24);
            this.menuStrip1.TabIndex = 1;
            this.menuStrip1.Text = "menuStrip1";

            // 
            // communicationRéseauToolStripMenuItem
            // 
            this.communicationRéseauToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control;
            this.communicationRéseauToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.paramètresToolStripMenuItem,
            this.ajouterUnAxeToolStripMenuItem});
            this.communicationRéseauToolStripMenuItem.Name = "communicationRéseauToolStripMenuItem";
            this.communicationRéseauToolStripMenuItem.Size = new System.Drawing.Size(127, 20);
            this.communicationRéseauToolStripMenuItem.Text = "Communication réseau";

            this.communicationRéseauToolStripMenuItem.ToolTipText = "pour communiquer avec différents axes";
            this.communicationRéseauToolStripMenuItem.Click += new System.EventHandler(this.communicationRéseauToolStripMenuItem_Click);
            // 
            // paramètresToolStripMenuItem
            // 
            this.paramètresToolStripMenuItem.Name = "paramètresToolStripMenuItem";
            this.paramètresToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.paramètresToolStripMenuItem.Text = "Paramètres de communication";
            this.paramètresToolStripMenuItem.ToolTipText = "accès à la fenêtre de sélection des paramètres de communication (choix des ports," +
                " baudrates ...)";
            this.paramètresToolStripMenuItem.Click += new System.EventHandler(this.paramètresToolStripMenuItem_Click);
            // 
            // ajouterUnAxeToolStripMenuItem
            // 
            this.ajouterUnAxeToolStripMenuItem.Name = "ajouterUnAxeToolStripMenuItem";
            this.ajouterUnAxeToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.ajouterUnAxeToolStripMenuItem.Text = "Ajouter un contrôle d\'axe ";
            this.ajouterUnAxeToolStripMenuItem.ToolTipText = "ajouter une nouvelle fenêtre de gestion d\'axe  qui utilise les données de la fenêt" +
                "re Sélection des paramètres de communication";
            this.ajouterUnAxeToolStripMenuItem.Click += new System.EventHandler(this.ajouterUnAxeToolStripMenuItem_Click);
            // 
            // outilsToolStripMenuItem
            // 
            this.outilsToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control;
            this.outilsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.configurationModuleToolStripMenuItem,
            this.topologieDuRéseauToolStripMenuItem,
            this.téléchargerUnFichierToolStripMenuItem,
            this.sauvegardeDuContexteToolStripMenuItem1,
            this.optionAvancéesToolStripMenuItem});
            this.outilsToolStripMenuItem.Name = "outilsToolStripMenuItem";
            this.outilsToolStripMenuItem.Size = new System.Drawing.Size(46, 20);
            this.outilsToolStripMenuItem.Text = "Outils";
            this.outilsToolStripMenuItem.ToolTipText = "divers outils disponibles";
            // 
            // configurationModuleToolStripMenuItem
            // 
            this.configurationModuleToolStripMenuItem.Name = "configurationModuleToolStripMenuItem";
            this.configurationModuleToolStripMenuItem.Size = new System.Drawing.Size(238, 22);
            this.configurationModuleToolStripMenuItem.Text = "Configurer un module";
            this.configurationModuleToolStripMenuItem.ToolTipText = "accès à l\'outil de configuration d\'un module sur le réseau - Programmer l\'adresse" +
                " et le baudrate du module sans connaître les paramètres actuels";
            this.configurationModuleToolStripMenuItem.Click += new System.EventHandler(this.configurationModuleToolStripMenuItem_Click);
            // 
            // topologieDuRéseauToolStripMenuItem
            // 
            this.topologieDuRéseauToolStripMenuItem.Name = "topologieDuRéseauToolStripMenuItem";
            this.topologieDuRéseauToolStripMenuItem.Size = new System.Drawing.Size(238, 22);
            this.topologieDuRéseauToolStripMenuItem.Text = "Visualiser la topologie du réseau";
            this.topologieDuRéseauToolStripMenuItem.ToolTipText = "accès à l\'outil de visualisation de la topologie du réseau  - Visualisation en mod" +
                "e mono-coup ou continu";
            this.topologieDuRéseauToolStripMenuItem.Click += new System.EventHandler(this.topologieDuRéseauToolStripMenuItem_Click);
            // 
            // téléchargerUnFichierToolStripMenuItem
            // 
            this.téléchargerUnFichierToolStripMenuItem.Name = "téléchargerUnFichierToolStripMenuItem";
            this.téléchargerUnFichierToolStripMenuItem.Size = new System.Drawing.Size(238, 22);
            this.téléchargerUnFichierToolStripMenuItem.Text = "Télécharger un fichier";
            this.téléchargerUnFichierToolStripMenuItem.ToolTipText = "accès à l\'outil de téléchargement d\'un fichier de commandes qui utilise les donné" +
                "es de la fenêtre Sélection des paramètres de communication";
            this.téléchargerUnFichierToolStripMenuItem.Click += new System.EventHandler(this.téléchargerUnFichierToolStripMenuItem_Click);
            // 
            // sauvegardeDuContexteToolStripMenuItem1
            // 
            this.sauvegardeDuContexteToolStripMenuItem1.Name = "sauvegardeDuContexteToolStripMenuItem1";
            this.sauvegardeDuContexteToolStripMenuItem1.Size = new System.Drawing.Size(238, 22);
            this.sauvegardeDuContexteToolStripMenuItem1.Text = "Sauvegarder le contexte";
            this.sauvegardeDuContexteToolStripMenuItem1.ToolTipText = "pour sauvegarder l\'ensemble du contexte des fenêtres de communication et d\'outils " +
                " (paramètres, disposition des fenêtres ...)";
            this.sauvegardeDuContexteToolStripMenuItem1.Click += new System.EventHandler(this.sauvegardeDuContexteToolStripMenuItem_Click);
            // 
            // optionAvancéesToolStripMenuItem
            // 
            this.optionAvancéesToolStripMenuItem.Name = "optionAvancéesToolStripMenuItem";
            this.optionAvancéesToolStripMenuItem.Size = new System.Drawing.Size(238, 22);
            this.optionAvancéesToolStripMenuItem.Text = "Options avancées";
            this.optionAvancéesToolStripMenuItem.ToolTipText = "Pour accéder aux différentes options avancés - Les options sont sauvegardées avec " +
                "la sauvegarde du contexte";
            this.optionAvancéesToolStripMenuItem.Click += new System.EventHandler(this.optionAvancéesToolStripMenuItem_Click);
            // 
            // aideToolStripMenuItem
            // 
            this.aideToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripSeparator5,
            this.àproposdeToolStripMenuItem,
            this.aideToolStripMenuItem1});
            this.aideToolStripMenuItem.Name = "aideToolStripMenuItem";
            this.aideToolStripMenuItem.Size = new System.Drawing.Size(40, 20);
            this.aideToolStripMenuItem.Text = "&Aide";
            this.aideToolStripMenuItem.ToolTipText = "aide et informations";

            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            this.toolStripSeparator5.Size = new System.Drawing.Size(152, 6);
            // 
            // àproposdeToolStripMenuItem
            // 
            this.àproposdeToolStripMenuItem.Name = "àproposdeToolStripMenuItem";
            this.àproposdeToolStripMenuItem.Size = new System.Drawing.Size(155, 22);
            this.àproposdeToolStripMenuItem.Text = "À &propos de...";
            this.àproposdeToolStripMenuItem.ToolTipText = "informations de version de l\'application et des composants  .net associés";
            this.àproposdeToolStripMenuItem.Click += new System.EventHandler(this.àproposdeToolStripMenuItem_Click);
            // 
            // aideToolStripMenuItem1
            // 
            this.aideToolStripMenuItem1.Name = "aideToolStripMenuItem1";
            this.aideToolStripMenuItem1.Size = new System.Drawing.Size(155, 22);
            this.aideToolStripMenuItem1.Text = "Aide";
            this.aideToolStripMenuItem1.ToolTipText = "accès au fichier guide d\'utilisation de l\'application  (le fichier MonMiCom_Vx_um" +
                "_fr.pdf doit être présent dans le répertoire de l\'application ou le sous répert" +
                "oire \\help)";
            this.aideToolStripMenuItem1.Click += new System.EventHandler(this.aideToolStripMenuItem1_Click);

            // 
            // langueToolStripMenuItem
            // 
            this.langueToolStripMenuItem.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.langueToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.françaisToolStripMenuItem,
            this.englishToolStripMenuItem});
            this.langueToolStripMenuItem.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.langueToolStripMenuItem.Name = "langueToolStripMenuItem";
            this.langueToolStripMenuItem.Size = new System.Drawing.Size(32, 20);
            this.langueToolStripMenuItem.Text = "EN";
            this.langueToolStripMenuItem.ToolTipText = "selection de la langue";
            // 
            // françaisToolStripMenuItem
            // 
            this.françaisToolStripMenuItem.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.françaisToolStripMenuItem.Name = "françaisToolStripMenuItem";
            this.françaisToolStripMenuItem.Size = new System.Drawing.Size(125, 22);
            this.françaisToolStripMenuItem.Text = "Français";
            this.françaisToolStripMenuItem.Click += new System.EventHandler(this.françaisToolStripMenuItem_Click);
            // 
            // englishToolStripMenuItem
            // 
            this.englishToolStripMenuItem.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.englishToolStripMenuItem.Name = "englishToolStripMenuItem";
            this.englishToolStripMenuItem.Size = new System.Drawing.Size(125, 22);
            this.englishToolStripMenuItem.Text = "English";
            this.englishToolStripMenuItem.Click += new System.EventHandler(this.englishToolStripMenuItem_Click);
            // 
            // miCom
            // 
            this.miCom.baudratesCanEnabled = new string[] {
            "1000"};
            this.miCom.baudratesEnabled = new string[0];
            this.miCom.DesignName = "miCom [DaldeTia.Com.MiCom]";
            this.miCom.portsAddress = new string[0];
            this.miCom.portsDisabled = new string[] {
                "CAN",
                "ETH"
			};
            this.miCom.portsEnabled = new string[0];
            this.miCom.protocolesEnabled = new string[] {
            "XON"};
            this.miCom.typesModuleEnabled = new string[] {
            "µMAC",
            "DMAC17",
            "DMAC23",
            "DMAC34",
            "BMAC",
            "BMAC_H"};
            // 
            // MonMenu
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(939, 566);
            this.Controls.Add(this.menuStrip1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.IsMdiContainer = true;
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "MonMenu";
            this.Text = "ier";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

		}

		/// <summary>
		/// Order matters here. The language is resolved before the title is built. The shared
		/// component is published before loadConfig reopens windows and calls each class's
		/// Initialise. The component is put online only after the saved context has been applied.
		/// </summary>
		public MonMenu()

		{
			InitializeComponent();
            //
            // gestion multilangages
            //
            setLanguage();
            // With English active, the title reads "Axis monitor    ", then the assembly name, two
            // spaces, the version, and the English str_titre_2 text.
            assembly = System.Reflection.Assembly.GetExecutingAssembly().GetName();
            this.Text = str_titre_1 + assembly.Name.ToString() + "  " + assembly.Version.ToString() + str_titre_2;
            // These static assignments let the other window classes and the static enable and
            // disable methods reach this form, its component and its menu. They must precede
            // loadConfig, which may create child windows.
            form = this;
            MiCom = miCom;
            Parametres.miCom = miCom;
            Configuration.miCom = miCom;
            Telecharge.miCom = miCom;
            Topologie.miCom = miCom;
            Options.miCom = miCom;
            menuStrip = menuStrip1;

            // Runs loadLanguage again and reapplies the same texts. The language file is not
            // changed in between, so the result matches the first call.
            setLanguage();

            //récupération du contexte précedent
            loadConfig();

            // Called last, after loadConfig has reset and loaded every static option and called
            // Initialise on the five classes.
            miCom.SetOnLine();
		}


        /// <summary>
        /// Clicking the top-level network menu header closes an open configuration window and
        /// clears its static reference, so a later configuration click can open a fresh one.
        /// </summary>
        private void communicationRéseauToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (Configuration.form != null)
            {
                Configuration.form.Close();
                Configuration.form = null;
            }
        }

        /// <summary>
        /// Single-instance rule: the click does nothing if the parameters window is already open.
        /// It also refuses while the topology window is open, because opening topology closes this
        /// window.
        /// </summary>
        private void paramètresToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (Parametres.form != null)
                return;
            if (Topologie.form != null)
                return;
            Parametres.form = new Parametres();
            Parametres.form.MdiParent = this;
            Parametres.form.Show();
            Parametres.SetFormPos();
        }

        /// <summary>
        /// No limit or duplicate check: each click adds another axis window. Every entry in
        /// Axe.listAxes is later written out by SaveConfig as its own .AXE: block.
        /// </summary>
        private void ajouterUnAxeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Axe form = new Axe();
            form.MdiParent = this;
            form.Show();
            Axe.listAxes.Add(form);
        }

        /// <summary>
        /// Only one configuration window at a time. Its reference is cleared when the network
        /// header, the download handler or the topology handler closes it.
        /// </summary>
        private void configurationModuleToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (Configuration.form != null)
                return;
            Configuration.form = new Configuration();
            Configuration.form.MdiParent = this;
            Configuration.form.Show();
        }

        /// <summary>
        /// Opening topology first closes any parameters and configuration windows and clears their
        /// references. Through these handlers, those two are therefore never shown alongside the
        /// topology window.
        /// </summary>
        private void topologieDuRéseauToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (Topologie.form != null)
                return;
            if (Parametres.form != null)
            {
                Parametres.form.Close();
                Parametres.form = null;
            }
            if (Configuration.form != null)
            {
                Configuration.form.Close();
                Configuration.form = null;
            }
            Topologie.form = new Topologie();
            Topologie.form.MdiParent = this;
            Topologie.form.Show();
            Topologie.SetFormPos();
        }

        /// <summary>
        /// The Tools menu turns orange while confirmation is pending and lime while saving. The
        /// last line restores the default color whether or not the user confirmed.
        /// </summary>
        private void sauvegardeDuContexteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            outilsToolStripMenuItem.BackColor = System.Drawing.Color.FromArgb(255, 128, 0);

            DialogResult result = MessageBox.Show(str_save_ask,str_save_context, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation);
            if (result == DialogResult.Yes)
            {
                outilsToolStripMenuItem.BackColor = System.Drawing.Color.Lime;
                SaveConfig();
                // Empty message body; the confirmation text is shown as the caption.
                MessageBox.Show("", str_save_done);
            }

            outilsToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control;
        }

        /// <summary>
        /// Configuration is closed before the single-instance check, so clicking while the download
        /// window is already open still closes the configuration window. Initialise runs after
        /// MdiParent is set and before Show.
        /// </summary>
        private void téléchargerUnFichierToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (Configuration.form != null)
            {
                Configuration.form.Close();
                Configuration.form = null;
            }
            if (Telecharge.form != null)
                return;
            Telecharge.form = new Telecharge();
            Telecharge.form.MdiParent = this;
            Telecharge.Initialise();
            Telecharge.form.Show();
            Telecharge.SetFormPos();
        }

        /// <summary>
        /// Opened modally with ShowDialog, so the handler blocks until the options window closes.
        /// If Options.form is already non-null, the click does nothing.
        /// </summary>
        private void optionAvancéesToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
			if(Options.form != null )
				return;
			Options.form = new Options();
			Options.form.ShowDialog();
        }

        /// <summary>
        /// Resets every persisted static setting to a built-in default. It then applies MonMiCom.cf
        /// from the application folder or, if that file is absent, a first-run configuration.
        /// Finally it calls Initialise on the five classes. Because defaults come first, any
        /// section missing from the file keeps its default value.
        /// </summary>
        private void loadConfig()
        {
            Parametres.f_com = false;
            Parametres.f_usb = false;
            Parametres.f_eth = false;
            Parametres.f_xMac = false;
            Parametres.f_Mac = false;
            Parametres.f_F30xx = false;
            Parametres.listBaudrates.Clear();
            Parametres.periodeSuivi = 10;

            Configuration.f_com = false;
            Configuration.f_usb = false;
            Configuration.f_eth = false;
            Configuration.f_xMac = false;
            Configuration.f_Mac = false;
            Configuration.listBaudrates.Clear();
            Configuration.baudrate = "38400";

            Telecharge.fileName = "";

            Topologie.f_continu = false;
            Topologie.adr_first = 0;
            Topologie.adr_last = 9;

            Options.f_typesModulesEnabled = false;
            Options.f_loggAll = false;
            Options.f_loggErr = false;
            Options.f_loggUsingComponent = false;

            string fc = Application.StartupPath + "\\MonMiCom.cf";
            if (System.IO.File.Exists(fc))
            {
                // ouverture d'un fichier existant
                using (System.IO.StreamReader reader = new System.IO.StreamReader(fc))
                {
                    int value, index;
                    Axe axe;
                    int axe_index;
                    // -1 means no section header has been seen yet. The rubrique >= 0 test drops
                    // any value lines that come before the first header.
                    int rubrique = -1;
                    String line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        // Example: ".PORTS:\t\t; ports..." becomes ".PORTS:" after the cut and
                        // Trim. This is why the explanatory comments SaveConfig writes after each
                        // header do not stop the header from matching.
                        index = line.IndexOf(";");   // on enlève le commentaire eventuel
                        if (index != -1)
                            line = line.Substring(0, index);
                        line = line.Trim();
                        // Blank lines, including lines that held only a comment, are skipped
                        // without changing the current section.
                        if (String.Compare(line, "", true) == 0)
                        { }
                        else if (String.Compare(line, ".PORTS:", true) == 0)
                        {
                            // Section codes are grouped by owner: 0 to 4 for Parametres, 10 to 13
                            // for Configuration, 20 to 21 for Telecharge, 30 to 38 for the current
                            // axis, 40 to 44 for Topologie and 50 to 51 for Options. Headers are
                            // matched case-insensitively and carry no value on their own line.
                            rubrique = 0;
                        }
                        else if (String.Compare(line, ".TYPES:", true) == 0)
                        {
                            rubrique = 1;
                        }
                        else if (String.Compare(line, ".BAUDRATES:", true) == 0)
                        {
                            rubrique = 2;
                        }
                        else if (String.Compare(line, ".SUIVI:", true) == 0)
                        {
                            rubrique = 3;
                        }
                        else if (String.Compare(line, ".AFFICHE_PARAMETRES:", true) == 0)
                        {
                            rubrique = 4;
                        }
                        else if (String.Compare(line, ".CONFIG_SEARCH_PORTS:", true) == 0)
                        {
                            rubrique = 10;
                        }
                        else if (String.Compare(line, ".CONFIG_SEARCH_TYPES:", true) == 0)
                        {
                            rubrique = 11;
                        }
                        else if (String.Compare(line, ".CONFIG_SEARCH_BAUDRATES:", true) == 0)
                        {
                            rubrique = 12;
                        }
                        else if (String.Compare(line, ".CONFIG_MODULE_BAUDRATE:", true) == 0)
                        {
                            rubrique = 13;
                        }
                        else if (String.Compare(line, ".TELECHARGE_FILENAME:", true) == 0)
                        {
                            rubrique = 20;
                        }
                        else if (String.Compare(line, ".AFFICHE_TELECHARGE_FICHIER:", true) == 0)
                        {
                            rubrique = 21;
                        }
                        else if (String.Compare(line, ".AXE:", true) == 0)
                        {
                            rubrique = 30;
                        }
                        else if (String.Compare(line, ".COMMANDE:", true) == 0)
                        {
                            rubrique = 31;
                        }
                        else if (String.Compare(line, ".PANELS:", true) == 0)
                        {
                            rubrique = 32;
                        }
                        else if (String.Compare(line, ".POSITION:", true) == 0)
                        {
                            rubrique = 33;
                        }
                        else if (String.Compare(line, ".CHOIX_VAR3:", true) == 0)
                        {
                            rubrique = 34;
                        }
                        else if (String.Compare(line, ".CHOIX_VAR4:", true) == 0)
                        {
                            rubrique = 35;
                        }
                        else if (String.Compare(line, ".CHOIX_VAR5:", true) == 0)
                        {
                            rubrique = 36;
                        }
                        else if (String.Compare(line, ".CHOIX_VAR6:", true) == 0)
                        {
                            rubrique = 37;
                        }
                        else if (String.Compare(line, ".SUIVI_ENABLE:", true) == 0)
                        {
                            rubrique = 38;
                        }
                        else if (String.Compare(line, ".TOPOLOGIE_ADR_FIRST:", true) == 0)
                        {
                            rubrique = 40;
                        }
                        else if (String.Compare(line, ".TOPOLOGIE_ADR_LAST:", true) == 0)
                        {
                            rubrique = 41;
                        }
                        else if (String.Compare(line, ".TOPOLOGIE_MODE_CONTINU:", true) == 0)
                        {
                            rubrique = 42;
                        }
                        else if (String.Compare(line, ".AFFICHE_TOPOLOGIE:", true) == 0)
                        {
                            rubrique = 44;
                        }
                        else if (String.Compare(line, ".OPTION_TYPES_MODULES_ENABLED:", true) == 0)
                        {
                            rubrique = 50;
                        }
                        else if (String.Compare(line, ".OPTION_LOGGING_ENABLED:", true) == 0)
                        {
                            rubrique = 51;
                        }
                        else if (rubrique >= 0)
                        {
                            switch (rubrique)
                            {
                                default:
                                    break;
                                case 0:     // ports
                                    // Each value line sets at most one port flag and unknown words
                                    // are ignored. Nothing here clears a flag, which is why all
                                    // flags were reset before reading.
                                    if (String.Compare(line, "COM", true) == 0)
                                        Parametres.f_com = true;
                                    if (String.Compare(line, "USB", true) == 0)
                                        Parametres.f_usb = true;
                                    if (String.Compare(line, "ETH", true) == 0)
                                        Parametres.f_eth = true;
                                    break;
                                case 1:     // types
                                    // Comparisons are whole-string and case-insensitive: "xmac"
                                    // sets f_xMac, but "XMAC2" sets nothing.
                                    if (String.Compare(line, "XMAC", true) == 0)
                                        Parametres.f_xMac = true;
                                    if (String.Compare(line, "MAC", true) == 0)
                                        Parametres.f_Mac = true;
                                    if (String.Compare(line, "F30xx", true) == 0)
                                        Parametres.f_F30xx = true;
                                    break;
                                case 2:     // baudrates
                                    // Example: "38400" parses and passes the 300 to 115200 check,
                                    // so its text is added. "230400" or "fast" is dropped with no
                                    // message. The list keeps file order and accepts duplicates.
                                    try
                                    {
                                        value = Int32.Parse(line);
                                    }
                                    catch
                                    {
                                        break;
                                    }
                                    if (value < 300 || value > 115200)
                                        break;
                                    Parametres.listBaudrates.Add(line);
                                    break;
                                case 3:     // période de suivi
                                    try
                                    {
                                        // An unparsable value, or one outside 1 to 100, falls back
                                        // to 10. For example, "0" or "250" gives 10, while "25" is
                                        // kept.
                                        Parametres.periodeSuivi = Int32.Parse(line);
                                    }
                                    catch
                                    {
                                        Parametres.periodeSuivi = 10;
                                    }
                                    if (Parametres.periodeSuivi < 1 || Parametres.periodeSuivi > 100)
                                        Parametres.periodeSuivi = 10;
                                    break;
                                case 4:     // fenêtre de paramètres affichée
                                    // Opens the parameters window as if from the menu, returning
                                    // early if it or the topology window is already open. It then
                                    // stores the saved position text; the Initialise calls at the
                                    // end of loadConfig run after this assignment.
                                    paramètresToolStripMenuItem_Click(null, null);
                                    Parametres.strPos = line;
                                    break;
                                case 10:     // ports de recherche module à configurer
                                    // Same matching as section 0, but for the ports searched when
                                    // configuring a module.
                                    if (String.Compare(line, "COM", true) == 0)
                                        Configuration.f_com = true;
                                    if (String.Compare(line, "USB", true) == 0)
                                        Configuration.f_usb = true;
                                    if (String.Compare(line, "ETH", true) == 0)
                                        Configuration.f_eth = true;
                                    break;
                                case 11:     // types de module de recherche module à configurer
                                    if (String.Compare(line, "XMAC", true) == 0)
                                        Configuration.f_xMac = true;
                                    if (String.Compare(line, "MAC", true) == 0)
                                        Configuration.f_Mac = true;
                                    break;
                                case 12:     // baudrates de recherche module à configurer
                                    try
                                    {
                                        value = Int32.Parse(line);
                                    }
                                    catch
                                    {
                                        break;
                                    }
                                    if (value < 300 || value > 115200)
                                        break;
                                    // Same parse and 300 to 115200 range rule as the communication
                                    // baud rates.
                                    Configuration.listBaudrates.Add(line);
                                    break;
                                case 13:     // baudrate de configuration du module
                                    try
                                    {
                                        value = Int32.Parse(line);
                                    }
                                    catch
                                    {
                                        break;
                                    }
                                    if (value < 300 || value > 115200)
                                        break;
                                    // Replaces the default "38400" only with an in-range value; if
                                    // several valid lines follow the header, the last one wins.
                                    Configuration.baudrate = line;
                                    break;
                                case 20:     // nom de fichier pour téléchargement
                                    // SaveConfig writes an empty line when the name is empty. Such
                                    // a line is skipped as blank, so the reset value "" stays.
                                    Telecharge.fileName = line;
                                    break;
                                case 21:     // fenêtre Telechargement de fichier affichée
                                    // Opens the download window through its menu handler, which
                                    // also closes any configuration window, and then stores its
                                    // position text.
                                    téléchargerUnFichierToolStripMenuItem_Click(null, null);
                                    Telecharge.strPos = line;
                                    break;
                                // Each .AXE: value creates and shows a new axis window with that
                                // address and appends it to Axe.listAxes. The axis sections that
                                // follow modify this last entry, so each axis's settings must come
                                // after its own .AXE: line, as SaveConfig writes them.
                                case 30:     // ajout d'un axe avec son adresse
                                    Axe f = new Axe();
                                    f.MdiParent = this;
                                    f.strAdresse = line;
                                    f.Show();
                                    Axe.listAxes.Add(f);
                                    break;
                                case 31:     // commande 
                                    // Sections 31 to 38 all target the most recently added axis.
                                    // When no axis exists yet, they skip the line instead of
                                    // indexing an empty list.
                                    axe_index = Axe.listAxes.Count;
                                    if (axe_index == 0)
                                        break;
                                    axe = (Axe)Axe.listAxes[axe_index - 1];
                                    axe.strCde = line;
                                    break;
                                case 32:     // panels 
                                    axe_index = Axe.listAxes.Count;
                                    if (axe_index == 0)
                                        break;
                                    axe = (Axe)Axe.listAxes[axe_index - 1];
                                    axe.strPanels = line;
                                    break;
                                case 33:     // position 
                                    axe_index = Axe.listAxes.Count;
                                    if (axe_index == 0)
                                        break;
                                    axe = (Axe)Axe.listAxes[axe_index - 1];
                                    axe.strPos = line;
                                    break;
                                case 34:     // choix var3 
                                    axe_index = Axe.listAxes.Count;
                                    if (axe_index == 0)
                                        break;
                                    axe = (Axe)Axe.listAxes[axe_index - 1];
                                    axe.strVar3 = line;
                                    break;
                                case 35:     // choix var4
                                    axe_index = Axe.listAxes.Count;
                                    if (axe_index == 0)
                                        break;
                                    axe = (Axe)Axe.listAxes[axe_index - 1];
                                    axe.strVar4 = line;
                                    break;
                                case 36:     // choix var5 
                                    axe_index = Axe.listAxes.Count;
                                    if (axe_index == 0)
                                        break;
                                    axe = (Axe)Axe.listAxes[axe_index - 1];
                                    axe.strVar5 = line;
                                    break;
                                case 37:     // choix var6 
                                    axe_index = Axe.listAxes.Count;
                                    if (axe_index == 0)
                                        break;
                                    axe = (Axe)Axe.listAxes[axe_index - 1];
                                    axe.strVar6 = line;
                                    break;
                                // SaveConfig writes .SUIVI_ENABLE: last in each axis block, and it
                                // is the only section that calls Initialise on the axis. That call
                                // therefore comes after the address, command, panels, position and
                                // variable choices are assigned. Only FALSE clears f_suivi; any
                                // other value leaves it unchanged. An axis block without this
                                // section gets no Initialise call here.
                                case 38:     // gestion de case à cocher du suivi 
                                    axe_index = Axe.listAxes.Count;
                                    if (axe_index == 0)
                                        break;
                                    axe = (Axe)Axe.listAxes[axe_index - 1];
                                    if (String.Compare(line, "FALSE", true) == 0)
                                        axe.f_suivi = false;
                                    axe.Initialise();
                                    break;
                                case 40:     // topologie_adr_first 
                                    try
                                    {
                                        value = Int32.Parse(line);
                                    }
                                    catch
                                    {
                                        break;
                                    }
                                    // Addresses must be in 0 to 63. An out-of-range or unparsable
                                    // value keeps the reset default: 0 for the first address, 9
                                    // for the last.
                                    if (value < 0 || value > 63)
                                        break;
                                    Topologie.adr_first = value;
                                    break;
                                case 41:     // topologie_adr_last 
                                    try
                                    {
                                        value = Int32.Parse(line);
                                    }
                                    catch
                                    {
                                        break;
                                    }
                                    if (value < 0 || value > 63)
                                        break;
                                    Topologie.adr_last = value;
                                    break;
                                case 42:     // topologie_mode_continu 
                                    // Only TRUE changes anything. The FALSE that SaveConfig
                                    // writes, or any other text, keeps the reset value false.
                                    if (String.Compare(line, "TRUE", true) == 0)
                                        Topologie.f_continu = true;
                                    break;
                                case 44:     // fenêtre Topologie affichée
                                    // Opening topology closes any parameters or configuration
                                    // window that earlier sections of the file have already
                                    // reopened.
                                    topologieDuRéseauToolStripMenuItem_Click(null, null);
                                    Topologie.strPos = line;
                                    break;
                                case 50:     // option types de modules autorisés
                                    if (String.Compare(line, "TRUE", true) == 0)
                                        Options.f_typesModulesEnabled = true;
                                    break;
                                case 51:     // option options logging
                                    // Only the first three letters are checked. Trace for a saved
                                    // pair: "OnUsingComponent" sets f_loggUsingComponent; then
                                    // "OnAllCommunication" fails the ONU test, clears f_loggAll
                                    // and f_loggErr, and sets f_loggAll through ONA.
                                    // "OnCommunicationError" would set f_loggErr through ONC
                                    // instead.
                                    if (String.Compare(line, 0, "ONU", 0, 3, true) == 0)
                                    {
                                        Options.f_loggUsingComponent = true;
                                    }
                                    else
                                    {
                                        Options.f_loggAll = false;
                                        Options.f_loggErr = false;
                                        if (String.Compare(line, 0, "ALL", 0, 3, true) == 0)
                                        {
                                            Options.f_loggUsingComponent = true;
                                            Options.f_loggAll = true;
                                        }
                                        else if (String.Compare(line, 0, "ONA", 0, 3, true) == 0)
                                        {
                                            Options.f_loggAll = true;
                                        }
                                        else if (String.Compare(line, 0, "ONC", 0, 3, true) == 0)
                                        {
                                            Options.f_loggErr = true;
                                        }
                                    }
                                    break;
                            }
                        }
                    }
                }
            }
            else
            {
                //configuration par défaut
                Configuration.listBaudrates.Add("38400");

                Parametres.f_com = true;
                Parametres.f_xMac = true;
                Parametres.listBaudrates.Add("38400");
                Parametres.periodeSuivi = 10;
                Parametres.strPos = "200 1";

                topologieDuRéseauToolStripMenuItem_Click(null, null);
                Topologie.strPos = "1 1";

                Telecharge.strPos = "200 200";
            }

            // Runs whichever branch was taken, after every static value and position text has been
            // assigned.
            Parametres.Initialise();
            Telecharge.Initialise();
            Configuration.Initialise();
            Topologie.Initialise();
            Options.Initialise();


        }

        /// <summary>
        /// Writes the same format loadConfig parses: a header line, optionally followed by ";
        /// comment", then zero or more value lines. Finalise is called on four classes before their
        /// fields are written. Options gets no Finalise call and is written from its current flags.
        /// </summary>
        private void SaveConfig()
        {

            Parametres.Finalise();
            Telecharge.Finalise();
            Configuration.Finalise();
            Topologie.Finalise();

            // Writing goes to MonMiCom.tmp first, so an exception while writing leaves the
            // existing MonMiCom.cf untouched.
            string tmpFile = Application.StartupPath + "\\MonMiCom.tmp";

            using (System.IO.StreamWriter writer = System.IO.File.CreateText(tmpFile))
            {
                writer.WriteLine("; fichier de sauvegarde de configuration");
                writer.WriteLine("");

                writer.WriteLine("; paramètres de communication");
                writer.WriteLine(".PORTS:\t\t; ports autosisés en communication");
                // When no flag is set, the section is written as a bare header; on load it simply
                // sets nothing.
                if (Parametres.f_com)
                    writer.WriteLine("COM");
                if (Parametres.f_usb)
                    writer.WriteLine("USB");
                if (Parametres.f_eth)
                    writer.WriteLine("ETH");
                writer.WriteLine(".TYPES:\t\t; types de modules autosisés en communication");
                if (Parametres.f_xMac)
                    writer.WriteLine("XMAC");
                if (Parametres.f_Mac)
                    writer.WriteLine("MAC");
                if (Parametres.f_F30xx)
                    writer.WriteLine("F30xx");
                writer.WriteLine(".BAUDRATES:\t; baudrates autosisés en communication");
                // Blank entries are skipped and the rest are trimmed before writing.
                foreach (String it in Parametres.listBaudrates)
                {
                    if (it.Trim() == "")
                        continue;
                    writer.WriteLine(it.Trim());
                }
                writer.WriteLine(".SUIVI:\t\t; période de rafraichissement des éléments de suivi");
                writer.WriteLine(Parametres.periodeSuivi);
                // The display marker is written only while the window is open. Its value is the
                // stored position text, or "0 0" when none is stored. On load, this marker reopens
                // the window.
                if (Parametres.form != null)
                {
                    writer.WriteLine(".AFFICHE_PARAMETRES:\t\t; fenêtre des paramètres affichée");
                    if (Parametres.strPos == null)
                        writer.WriteLine("0 0");
                    else
                        writer.WriteLine(Parametres.strPos);
                }

                writer.WriteLine("");
                writer.WriteLine("; options avancées");
                writer.WriteLine(".OPTION_TYPES_MODULES_ENABLED:    ; option sélection types de modules autorisés");
                if (Options.f_typesModulesEnabled)
                    writer.WriteLine("TRUE");
                writer.WriteLine(".OPTION_LOGGING_ENABLED:          ; option sélection du type de mode logging");
                // Writes up to two lines: OnUsingComponent, then one of OnAllCommunication or
                // OnCommunicationError. loadConfig reads each back by its first three letters
                // (ONU, ONA, ONC).
                if (Options.f_loggUsingComponent)
                    writer.WriteLine("OnUsingComponent");
                if (Options.f_loggAll)
                    writer.WriteLine("OnAllCommunication");
                else if (Options.f_loggErr)
                    writer.WriteLine("OnCommunicationError");

                writer.WriteLine("");

                writer.WriteLine("; paramètres de configuration de module");
                writer.WriteLine(".CONFIG_SEARCH_PORTS:\t\t; ports autosisés pour la recherche du module à configurer");
                if (Configuration.f_com)
                    writer.WriteLine("COM");
                if (Configuration.f_usb)
                    writer.WriteLine("USB");
                if (Configuration.f_eth)
                    writer.WriteLine("ETH");
                writer.WriteLine(".CONFIG_SEARCH_TYPES:\t\t; types de modules autosisés pour la recherche du module à configurer");
                if (Configuration.f_xMac)
                    writer.WriteLine("XMAC");
                if (Configuration.f_Mac)
                    writer.WriteLine("MAC");
                writer.WriteLine(".CONFIG_SEARCH_BAUDRATES:\t; baudrates autosisés pour la recherche du module à configurer");
                foreach (String it in Configuration.listBaudrates)
                {
                    writer.WriteLine(it);
                }
                writer.WriteLine(".CONFIG_MODULE_BAUDRATE:\t; baudrate de configuration du module");
                writer.WriteLine(Configuration.baudrate);

                writer.WriteLine("");

                writer.WriteLine("; paramètres de recherche de topologie de réseau");
                writer.WriteLine(".TOPOLOGIE_ADR_FIRST:\t; adresse de début de champ d'adresse pour la scrutation des modules");
                writer.WriteLine(Topologie.adr_first);
                writer.WriteLine(".TOPOLOGIE_ADR_LAST:\t; adresse de fin de champ d'adresse pour la scrutation des modules");
                writer.WriteLine(Topologie.adr_last);
                writer.WriteLine(".TOPOLOGIE_MODE_CONTINU:\t; mode de scrutation FALSE pour cycle unique et TRUE pour cyclique continu");
                // FALSE is written explicitly here, although loadConfig acts only on TRUE.
                if (Topologie.f_continu)
                    writer.WriteLine("TRUE");
                else
                    writer.WriteLine("FALSE");
                if (Topologie.form != null)
                {
                    writer.WriteLine(".AFFICHE_TOPOLOGIE:\t\t; fenêtre de topologie du réseau");
                    if (Topologie.strPos == null)
                        writer.WriteLine("0 0");
                    else
                        writer.WriteLine(Topologie.strPos);
                }

                writer.WriteLine("");
                writer.WriteLine("; paramètres de téléchargement de fichier");
                writer.WriteLine(".TELECHARGE_FILENAME:\t    ; chemin/nom du fichier de téléchargement");
                // Written even when empty; the loader then skips the blank line and keeps "".
                writer.WriteLine(Telecharge.fileName);
                if (Telecharge.form != null)
                {
                    writer.WriteLine(".AFFICHE_TELECHARGE_FICHIER:\t\t; fenêtre de téchargement de fichier affichée");
                    if (Telecharge.strPos == null)
                        writer.WriteLine("0 0");
                    else
                        writer.WriteLine(Telecharge.strPos);
                }

                // Each axis is asked to Finalise before its fields are written. Block order
                // matters: on load, .AXE: creates the axis, the following sections fill it, and
                // .SUIVI_ENABLE: comes last because reading it triggers the axis's Initialise.
                foreach (Axe it in Axe.listAxes)
                {
                    it.Finalise();

                    writer.WriteLine("");
                    writer.WriteLine("; paramètres d'axe");
                    writer.WriteLine(".AXE:");
                    writer.WriteLine(it.strAdresse);
                    // .COMMANDE: is left out when no command is stored, so the loaded axis keeps
                    // whatever strCde it starts with.
                    if (it.strCde != null)
                    {
                        writer.WriteLine(".COMMANDE:");
                        writer.WriteLine(it.strCde);
                    }
                    writer.WriteLine(".PANELS:\t; visibilité des panels de communication et de suivi");
                    writer.WriteLine(it.strPanels);
                    writer.WriteLine(".POSITION:");
                    if (it.strPos == null)
                        writer.WriteLine("0 0");
                    else
                        writer.WriteLine(it.strPos);
                    // When a variable choice is null, a fixed default name is written in its
                    // place, so the next load always finds a value for each of the four choices.
                    writer.WriteLine(".CHOIX_VAR3:");
                    if (it.strVar3 == null)
                        writer.WriteLine("b#status");
                    else
                        writer.WriteLine(it.strVar3);
                    writer.WriteLine(".CHOIX_VAR4:");
                    if (it.strVar4 == null)
                        writer.WriteLine("b#error");
                    else
                        writer.WriteLine(it.strVar4);
                    writer.WriteLine(".CHOIX_VAR5:");
                    if (it.strVar5 == null)
                        writer.WriteLine("#supply_voltage");
                    else
                        writer.WriteLine(it.strVar5);
                    writer.WriteLine(".CHOIX_VAR6:");
                    if (it.strVar6 == null)
                        writer.WriteLine("#torque_ratio");
                    else
                        writer.WriteLine(it.strVar6);
                    writer.WriteLine(".SUIVI_ENABLE:");
                    if (it.f_suivi)
                        writer.WriteLine("TRUE");
                    else
                        writer.WriteLine("FALSE");
                }

                writer.Close();
            }

            // File.Replace swaps the temporary file into MonMiCom.cf and keeps the previous
            // contents as MonMiCom.cf1. On the first save there is nothing to replace, so the
            // temporary file is renamed instead.
            string cFile = Application.StartupPath + "\\MonMiCom.cf";
            if (System.IO.File.Exists(cFile))
            {
                // remplacement du fichier existant
                string bkFile = cFile + "1";
                System.IO.File.Replace(tmpFile, cFile, bkFile);
            }
            else
            {
                // renommage du fichier temporaire en fichier de configuration
                System.IO.File.Move(tmpFile, cFile);
            }


        }

        /// <summary>
        /// Builds the About text from the assembly name and version captured in the constructor,
        /// plus the component's version string. The caption is str_info_4 in the active language.
        /// </summary>
        private void àproposdeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            MessageBox.Show(str_info_1 + assembly.Name.ToString() + str_info_2 + assembly.Version.ToString() + "\n\n" + str_info_3 + miCom.version
                            + "\n\n\n\n                                       " + str_site_MI,str_info_4);

        }

        /// <summary>
        /// Looks for the user guide in two passes: first a name matching str_helpfile_name_1, then
        /// one matching str_helpfile_name_2. Each pass checks the application folder, then its help
        /// subfolder, and stops at the first match.
        /// </summary>
        private void aideToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            string name = "";
            string dir = Application.StartupPath;
            string dir_scan = "";
            String s_key = "monmicom_v";
            int index, i, q;
            bool f_found = false;
 

            dir_scan = dir;
            // The first iteration scans the startup folder and the second scans startup folder +
            // "\help". A missing folder ends the pass early.
            for (q = 0; q < 2; q++)
            {
                // on balaye les fichiers d'aide spécifiques à la langue choisie
                if (!System.IO.Directory.Exists(dir_scan))
                    break;
                System.IO.DirectoryInfo d = new System.IO.DirectoryInfo(dir_scan);
                System.IO.FileInfo[] files1 = d.GetFiles();
                foreach (System.IO.FileInfo fi in files1)
                {
                    // Example: for "MonMiCom_V3_um_en.pdf", the first 10 characters match s_key
                    // ignoring case. IndexOf('_', 10) then finds the underscore at 11, and
                    // characters 12 to 16 ("um_en") are compared with the first five characters of
                    // the wanted name. With English active, the file matches.
                    if (string.Compare(fi.Name, 0, s_key, 0, 10, true) == 0)
                    {
                        index = fi.Name.IndexOf('_', 10);
                        // A file with the right prefix but no later underscore is skipped.
                        if (index < 0)
                            continue;
                        if (string.Compare(fi.Name, index + 1, str_helpfile_name_1, 0, 5, true) == 0)
                        {
                            name = fi.Name;
                            f_found = true;
                            break;
                        }
                    }
                }
                // On a match the loop stops before appending "\help", so dir_scan still names the
                // folder where the file was found.
                if (f_found)
                    break;
                // on cherche dans le sous-répertoire help
                dir_scan = dir_scan + "\\help";
            }

            // Fallback pass for the other language's guide, restarting from the startup folder.
            if (!f_found)
            {
                dir_scan = dir;
                for (i = 0; i < 2; i++)
                {
                    // on balaye les fichiers d'aide de l'autre langue
                    if (!System.IO.Directory.Exists(dir_scan))
                        break;
                    System.IO.DirectoryInfo d = new System.IO.DirectoryInfo(dir_scan);
                    System.IO.FileInfo[] files2 = d.GetFiles();
                    foreach (System.IO.FileInfo fi in files2)
                    {
                        if (string.Compare(fi.Name, 0, s_key, 0, 10, true) == 0)
                        {
                            index = fi.Name.IndexOf('_', 10);
                            if (index < 0)
                                continue;
                            if (string.Compare(fi.Name, index + 1, str_helpfile_name_2, 0, 5, true) == 0)
                            {
                                name = fi.Name;
                                f_found = true;
                                break;
                            }
                        }
                    }
                    if (f_found)
                        break;
                    // on cherche dans le sous-répertoire help
                    dir_scan = dir_scan + "\\help";
                }
            }
            // The folder and the bare file name are passed separately; lanceProcess sets the
            // folder as working directory.
            if (f_found)
                lanceProcess(pHelp, dir_scan, name, "", name);
            else
                MessageBox.Show(str_helpfile_not_exist, str_sorry, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }


        /// <summary>
        /// Starts the given Process object with UseShellExecute, so a document such as the PDF
        /// opens in its associated program. Any exception is shown in a message box captioned err
        /// instead of propagating. pHelp is reused on every help click, and each call overwrites
        /// its StartInfo before starting.
        /// </summary>
        private void lanceProcess(System.Diagnostics.Process pProcess, String dir, String name, String args, String err)
        {

            try
            {
                string workingDir = string.Format(dir);
                pProcess.StartInfo.UseShellExecute = true;
                pProcess.StartInfo.WorkingDirectory = workingDir;
                pProcess.StartInfo.FileName = name;
                pProcess.StartInfo.Arguments = string.Format(args);
                pProcess.StartInfo.CreateNoWindow = false;
                pProcess.Start();

            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, err, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }


        /// <summary>
        /// Static so other classes can call it without a MonMenu reference. It re-enables the
        /// parameters, download and axis controls together with the whole menu bar.
        /// </summary>
        public static void AllControlsEnable()
        {
            Parametres.AllControlsEnable();
            Telecharge.AllControlsEnable();
            Axe.AllControlsEnable();
            menuStrip.Enabled = true;
        }

        /// <summary>
        /// Counterpart of AllControlsEnable; it disables the same three classes' controls and the
        /// menu bar together.
        /// </summary>
        public static void AllControlsDisable()
        {
            Parametres.AllControlsDisable();
            Telecharge.AllControlsDisable();
            Axe.AllControlsDisable();
            menuStrip.Enabled = false;
        }


        /// <summary>
        /// Reads MonMiCom.lg. If English remains selected, it overwrites the French designer texts
        /// and copies every _en string into its French field. For French nothing changes, because
        /// the designer texts and the unsuffixed fields are already French.
        /// </summary>
        private void setLanguage()
        {
            loadLanguage();
            if (f_english)
            {
                communicationRéseauToolStripMenuItem.Text = "Network communication";
                communicationRéseauToolStripMenuItem.ToolTipText = "to communicate with many axis";
                paramètresToolStripMenuItem.Text = "Communication parameters";
                paramètresToolStripMenuItem.ToolTipText = "access to the communication parameters selection window (ports selection, baudrates ...)";
                ajouterUnAxeToolStripMenuItem.Text = "Add a new axis control";
                ajouterUnAxeToolStripMenuItem.ToolTipText = "add a new axis control child window using the communication parameters window data selection";

                outilsToolStripMenuItem.Text = "Tools";
                outilsToolStripMenuItem.ToolTipText = "several available tools";
                sauvegardeDuContexteToolStripMenuItem1.Text = "Save the context";
                sauvegardeDuContexteToolStripMenuItem1.ToolTipText = "to save all the communication and tools windows context (parameters, child windows position ...)";
                configurationModuleToolStripMenuItem.Text = "Configure one module";
                configurationModuleToolStripMenuItem.ToolTipText = "access to the network one module configuration tool - To programm module address and baudrate without knowing actual parameters";

                aideToolStripMenuItem.Text = "Help";
                aideToolStripMenuItem.ToolTipText = "help and informations";
                àproposdeToolStripMenuItem.Text = "About";
                àproposdeToolStripMenuItem.ToolTipText = "application and associated .net components version informations";
                aideToolStripMenuItem1.Text = "Help";
                aideToolStripMenuItem1.ToolTipText = "access to the application user guide file (the MonMiCom_Vx_um_en.pdf file must exist in the application directory or in the subdirectory \\help)";


                topologieDuRéseauToolStripMenuItem.Text = "Display the network topology";
                topologieDuRéseauToolStripMenuItem.ToolTipText = "access to the network topology display tool - single or continuous displaying mode";
                téléchargerUnFichierToolStripMenuItem.Text = "Download a command file";
                téléchargerUnFichierToolStripMenuItem.ToolTipText = "access to the file download tool child window using the communication parameters window data selection";
                optionAvancéesToolStripMenuItem.Text = "Advanced options";
                optionAvancéesToolStripMenuItem.ToolTipText = "access to the advanced options window - Selections are saved with the context saving";

                // Resets the language indicator to EN; loadLanguage shows FR only when French is
                // chosen.
                langueToolStripMenuItem.Text = "EN";
                langueToolStripMenuItem.ToolTipText = "language selection";


            //déclarations des strings pour génération multilangages
            str_titre_1 = str_titre_1_en;
            str_titre_2 = str_titre_2_en;

            str_save_ask = str_save_ask_en;

            str_save_context = str_save_context_en;

            str_save_done = str_save_done_en;

            str_info_3 = str_info_3_en;

            str_info_4 = str_info_4_en;
            str_sorry = str_sorry_en;
            str_helpfile_not_exist = str_helpfile_not_exist_en;

            // After this swap, the help lookup searches um_en first and um_fr second.
            str_helpfile_name_1 = str_helpfile_name_1_en;
            str_helpfile_name_2 = str_helpfile_name_2_en;
            }
        }

        /// <summary>
        /// The choice is only written to MonMiCom.lg. Nothing on screen changes until restart,
        /// because loadLanguage runs only from the constructor. The Tools menu is tinted lime while
        /// saving and reset afterwards, whether or not the user confirmed.
        /// </summary>
        private void françaisToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {

            DialogResult result = MessageBox.Show("Confirmez-vous le choix de la langue française ?", "Sélection de la langue", MessageBoxButtons.YesNo);
            if (result == DialogResult.Yes)
            {
                outilsToolStripMenuItem.BackColor = System.Drawing.Color.Lime;
                SaveLanguage("FR");
                MessageBox.Show("Pour opérer selon la nouvelle langue sélectionnée, vous devez redémarrer l'application.", "Attention");
            }

            outilsToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control;


        }

        /// <summary>
        /// Mirror of the French handler: it writes EN, which loadLanguage treats like a missing
        /// file, since English is the default.
        /// </summary>
        private void englishToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {

            DialogResult result = MessageBox.Show("Do you confirm the english language choice ?", "Language selection", MessageBoxButtons.YesNo);
            if (result == DialogResult.Yes)
            {
                outilsToolStripMenuItem.BackColor = System.Drawing.Color.Lime;
                SaveLanguage("EN");
                MessageBox.Show("To work with the new selected language, you must restart the application.", "Attention");
            }

            outilsToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control;
        }

        /// <summary>
        /// Uses the same temporary-file scheme, and the same MonMiCom.tmp name, as SaveConfig. The
        /// backup name is null, so File.Replace keeps no copy of the previous language file.
        /// </summary>
        private void SaveLanguage(string langue)
        {
            string tmpFile = Application.StartupPath + "\\MonMiCom.tmp";
            using (System.IO.StreamWriter writer = System.IO.File.CreateText(tmpFile))
            {
                writer.WriteLine("; fichier de sauvegarde du choix de la langue");
                writer.WriteLine(langue);
                writer.Close();
            }

            string filename = Application.StartupPath + "\\MonMiCom.lg";
            if (System.IO.File.Exists(filename))
            {
                System.IO.File.Replace(tmpFile, filename, null);
            }
            else
            {
                System.IO.File.Move(tmpFile, filename);
            }
        }

        /// <summary>
        /// Only a line reading FR, in any letter case and after comment stripping, changes
        /// anything: it selects French and shows FR on the language menu. EN, any other text, or a
        /// missing file leaves English selected.
        /// </summary>
        private void loadLanguage()
        {
            string fc = Application.StartupPath + "\\MonMiCom.lg";
            if (System.IO.File.Exists(fc))
            {
                using (System.IO.StreamReader reader = new System.IO.StreamReader(fc))
                {
                    int index;
                    String line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        index = line.IndexOf(";");   // on enlève le commentaire eventuel
                        if (index != -1)
                            line = line.Substring(0, index);
                        line = line.Trim();
                        if ((String.Compare(line, "", true) != 0) && (String.Compare(line, "FR", true) == 0))
                        {
                            langue = "FR";
                            f_english = false;
                            langueToolStripMenuItem.Text = "FR";
                        }

                    }
                }
            }
        }

    }



}

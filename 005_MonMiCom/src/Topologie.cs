/*
 * Scans the Com, USB and Ethernet ports that miCom reports, probes each one for modules over a
 * list of baud rates and an address range, and shows the result as a three-level tree of family,
 * port and module. The start button checks the settings, disables the rest of the application and
 * starts a worker thread. The thread passes progress steps, tree redraws and the final cleanup
 * back to the UI thread through Invoke; in continuous mode it repeats the scan until the stop flag
 * is set. Scan settings are kept in static fields and in Parametres, and the check boxes and the
 * Leave handlers of the text boxes check and store them. Finalise stores any pending edits and
 * saves the window position as an "X Y" string that SetFormPos reads back. Right-clicking a module
 * node opens a menu that parses the node text to open an Axe or Configuration window for that
 * module.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using System.Threading;
using DaldeTia.Com;

namespace MonMiCom
{
    /// <summary>
    /// Window that runs the module scan and shows its result; its static fields keep the scan
    /// settings and the window position across instances of the form.
    /// </summary>
    public class Topologie : Form
    {
        // index pour les 3 types de port utilisables (liste des noeuds)
        private const int INDEX_COM = 0;
        private const int INDEX_USB = 1;
        private const int INDEX_ETH = 2;
        /// <summary>
        /// Number of port families; it sizes nodesList and ExpandedPortList and bounds each family
        /// loop. The three root tree nodes, the INDEX_ values and the first three image indexes
        /// must stay in the same order.
        /// </summary>
        private const int INDEX_MAX = 3;

        // index des images de l'imageList
        private const int IMAGE_COM = 0;            
        /// <summary>
        /// These indexes follow the key order set on imageList in InitializeComponent.
        /// AfficheThreadTopologie also uses the family index directly as the port image, which
        /// works because IMAGE_COM, IMAGE_USB and IMAGE_ETH equal the INDEX_ values.
        /// </summary>
        private const int IMAGE_USB = 1;                 
        private const int IMAGE_ETH = 2;               
        private const int IMAGE_AXE = 3;              
        private const int IMAGE_F30XX = 4;               

        

        /// <summary>
        /// Designer container, disposed in Dispose; the image list and the context menu are created
        /// with it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Root nodes 0, 1 and 2 are the Com, Usb and Eth families; level 1 nodes are ports and
        /// level 2 nodes are module replies.
        /// </summary>
        private System.Windows.Forms.TreeView treeView;
        private System.Windows.Forms.Button buttonTopologie;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.GroupBox groupBoxParamCom;
        private System.Windows.Forms.GroupBox groupBoxScrutationChamp;
        private System.Windows.Forms.GroupBox groupBox7;
        private TextBox textBoxAdrFirst;
        private System.Windows.Forms.GroupBox groupBoxPortsSelection;
        private System.Windows.Forms.CheckBox checkBoxEth;
        private System.Windows.Forms.CheckBox checkBoxCom;
        private System.Windows.Forms.CheckBox checkBoxUsb;
        private System.Windows.Forms.GroupBox groupBoxBaudratesSelection;
        private System.Windows.Forms.TextBox textBoxListBaud;
        private System.Windows.Forms.ProgressBar progressBar1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.CheckBox checkBoxContinu;
        private System.Windows.Forms.ImageList imageList;
        private System.Windows.Forms.GroupBox groupBoxTypesModulesEnabled;
        private System.Windows.Forms.CheckBox checkBoxMac;
        private System.Windows.Forms.CheckBox checkBoxXMac;
        private System.Windows.Forms.CheckBox checkBoxF30xx;
        private System.Windows.Forms.GroupBox groupBox6;
        private TextBox textBoxAdrLast;
        private System.Windows.Forms.GroupBox groupBoxScrutation;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.GroupBox groupBoxSuivi;
        private System.Windows.Forms.GroupBox groupBoxRefreshPeriod;
        private System.Windows.Forms.Label labelPeriodRange;
        private System.Windows.Forms.Label labelUnit;
        private System.Windows.Forms.NumericUpDown numericUpDownSuivi;
        private System.Windows.Forms.GroupBox groupBoxScrutationMode;
        private System.Windows.Forms.Panel panel6;
        private System.Windows.Forms.Panel panel7;
        /// <summary>
        /// Not assigned to treeView; treeView_NodeMouseClick shows it by hand, and only for module
        /// nodes.
        /// </summary>
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem toolStripMenuItemAjoutAxe;
        private ToolStripMenuItem toolStripMenuItemConfigurerAxe;
        private Panel panel8;
        private Panel panel9;
        private Panel panel10;
        private Panel panel5;

        /// <summary>
        /// Static reference used by the static helpers; SetFormPos, Finalise and the enable/disable
        /// pair check it for null first, and FormClosed sets it back to null.
        /// </summary>
        public static Topologie form;
        /// <summary>
        /// Communication object supplied from outside; the scan reads its lists of detected ports
        /// and opens, queries and closes ports through it.
        /// </summary>
        public static MiCom miCom;
        /// <summary>
        /// When true the worker thread repeats the scan until it is stopped; the field is static,
        /// so the check box state survives reopening the window.
        /// </summary>
        public static bool f_continu;
        /// <summary>
        /// Inclusive scan address range. -1 marks a missing or invalid entry; otherwise the value
        /// is 0 to 63, and the Leave handlers keep adr_first from being above adr_last.
        /// </summary>
        public static int adr_first,adr_last;
        public static bool f_espion;
        /// <summary>
        /// Window position stored as "X Y"; Finalise writes it and SetFormPos parses it.
        /// </summary>
        public static string strPos;
        /// <summary>
        /// Gives other code access to the module-types group box; it is set at the end of the
        /// constructor.
        /// </summary>
        public static GroupBox typesModulesGroupBox;

        /// <summary>
        /// Scan worker, null until the first scan. While it is alive the start button acts as a
        /// stop button and both context menu actions return at once.
        /// </summary>
        private Thread t;
        /// <summary>
        /// The UI thread sets this to ask the worker to stop. The worker checks it between ports,
        /// baud rates and addresses, so it stops after the current probe. It is cleared before each
        /// start and in EndThreadTopologie.
        /// </summary>
        bool f_stopThread;
        /// <summary>
        /// Set by any key press in the baud list; textBoxListBaud_Leave rebuilds
        /// Parametres.listBaudrates only while it is set.
        /// </summary>
        private bool f_listBaudChanged;
        /// <summary>
        /// True until the first redraw, which expands every enabled family root.
        /// </summary>
        bool f_firstTime;
        /// <summary>
        /// Set by a key press in the period field and cleared once the value is applied, so Leave
        /// applies a typed value that has not been applied yet.
        /// </summary>
        private bool f_periodeChanged;
        /// <summary>
        /// Disposes the designer container together with the form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Builds the designer layout. The root nodes are added in the order Com, Usb, Eth to match
        /// the INDEX_ values, and the image keys in the order the IMAGE_ values assume. Each edit
        /// field is wired to Enter, KeyDown and Leave handlers that color it cyan while it has
        /// focus, yellow after a key press, and white or red after the check. The context menu is
        /// created here but not assigned to the tree.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.TreeNode treeNode1 = new System.Windows.Forms.TreeNode("Com-Vcp");
            System.Windows.Forms.TreeNode treeNode2 = new System.Windows.Forms.TreeNode("Usb(hid).");
            System.Windows.Forms.TreeNode treeNode3 = new System.Windows.Forms.TreeNode("Ethernet.");
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Topologie));
            this.treeView = new System.Windows.Forms.TreeView();
            this.imageList = new System.Windows.Forms.ImageList(this.components);
            this.buttonTopologie = new System.Windows.Forms.Button();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel9 = new System.Windows.Forms.Panel();
            this.panel7 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel5 = new System.Windows.Forms.Panel();
            this.panel10 = new System.Windows.Forms.Panel();
            this.groupBoxScrutation = new System.Windows.Forms.GroupBox();
            this.groupBoxScrutationMode = new System.Windows.Forms.GroupBox();
            this.checkBoxContinu = new System.Windows.Forms.CheckBox();
            this.progressBar1 = new System.Windows.Forms.ProgressBar();
            this.groupBoxScrutationChamp = new System.Windows.Forms.GroupBox();
            this.groupBox6 = new System.Windows.Forms.GroupBox();
            this.textBoxAdrLast = new System.Windows.Forms.TextBox();
            this.groupBox7 = new System.Windows.Forms.GroupBox();
            this.textBoxAdrFirst = new System.Windows.Forms.TextBox();
            this.panel6 = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.groupBoxSuivi = new System.Windows.Forms.GroupBox();
            this.groupBoxRefreshPeriod = new System.Windows.Forms.GroupBox();
            this.labelPeriodRange = new System.Windows.Forms.Label();
            this.labelUnit = new System.Windows.Forms.Label();
            this.numericUpDownSuivi = new System.Windows.Forms.NumericUpDown();
            this.panel1 = new System.Windows.Forms.Panel();
            this.groupBoxParamCom = new System.Windows.Forms.GroupBox();
            this.groupBoxTypesModulesEnabled = new System.Windows.Forms.GroupBox();
            this.checkBoxF30xx = new System.Windows.Forms.CheckBox();
            this.checkBoxMac = new System.Windows.Forms.CheckBox();
            this.checkBoxXMac = new System.Windows.Forms.CheckBox();
            this.groupBoxPortsSelection = new System.Windows.Forms.GroupBox();
            this.checkBoxEth = new System.Windows.Forms.CheckBox();
            this.checkBoxCom = new System.Windows.Forms.CheckBox();
            this.checkBoxUsb = new System.Windows.Forms.CheckBox();
            this.groupBoxBaudratesSelection = new System.Windows.Forms.GroupBox();
            this.textBoxListBaud = new System.Windows.Forms.TextBox();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemAjoutAxe = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemConfigurerAxe = new System.Windows.Forms.ToolStripMenuItem();
            this.panel8 = new System.Windows.Forms.Panel();
            this.panel3.SuspendLayout();
            this.panel2.SuspendLayout();
            this.groupBoxScrutation.SuspendLayout();
            this.groupBoxScrutationMode.SuspendLayout();
            this.groupBoxScrutationChamp.SuspendLayout();
            this.groupBox6.SuspendLayout();
            this.groupBox7.SuspendLayout();
            this.panel4.SuspendLayout();
            this.groupBoxSuivi.SuspendLayout();
            this.groupBoxRefreshPeriod.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownSuivi)).BeginInit();
            this.panel1.SuspendLayout();
            this.groupBoxParamCom.SuspendLayout();
            this.groupBoxTypesModulesEnabled.SuspendLayout();
            this.groupBoxPortsSelection.SuspendLayout();
            this.groupBoxBaudratesSelection.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.panel8.SuspendLayout();
            this.SuspendLayout();
            // 
            // treeView
            // 
            this.treeView.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.treeView.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(162)));
            this.treeView.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            this.treeView.ImageIndex = 0;
            this.treeView.ImageList = this.imageList;
            this.treeView.Location = new System.Drawing.Point(0, 255);
            this.treeView.Name = "treeView";
            treeNode1.Name = "Com";
            treeNode1.Text = "Com-Vcp";
            treeNode2.Name = "Usb";
            treeNode2.Text = "Usb(hid).";
            treeNode3.Name = "Eth";
            treeNode3.Text = "Ethernet.";
            this.treeView.Nodes.AddRange(new System.Windows.Forms.TreeNode[] {
            treeNode1,
            treeNode2,
            treeNode3});
            this.treeView.SelectedImageIndex = 0;
            this.treeView.Size = new System.Drawing.Size(541, 391);
            this.treeView.TabIndex = 0;
            this.treeView.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.treeView_NodeMouseClick);
            // 
            // imageList
            // 
            this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
            this.imageList.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList.Images.SetKeyName(0, "V24.ico");
            this.imageList.Images.SetKeyName(1, "Usb.ico");
            this.imageList.Images.SetKeyName(2, "Eth.ico");
            this.imageList.Images.SetKeyName(3, "Axe.ico");
            this.imageList.Images.SetKeyName(4, "F30xx.ico");
            // 
            // buttonTopologie
            // 
            this.buttonTopologie.BackColor = System.Drawing.Color.Lime;
            this.buttonTopologie.Location = new System.Drawing.Point(8, 17);
            this.buttonTopologie.Name = "buttonTopologie";
            this.buttonTopologie.Size = new System.Drawing.Size(119, 38);
            this.buttonTopologie.TabIndex = 1;
            this.buttonTopologie.Text = "démarrer la scrutation";
            this.buttonTopologie.UseVisualStyleBackColor = false;
            this.buttonTopologie.Click += new System.EventHandler(this.buttonTopologie_Click);
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.panel3.Controls.Add(this.panel9);
            this.panel3.Controls.Add(this.panel7);
            this.panel3.Controls.Add(this.panel2);
            this.panel3.Controls.Add(this.panel6);
            this.panel3.Controls.Add(this.panel4);
            this.panel3.Controls.Add(this.panel1);
            this.panel3.Location = new System.Drawing.Point(0, 0);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(544, 237);
            this.panel3.TabIndex = 13;
            // 
            // panel9
            // 
            this.panel9.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
            this.panel9.Location = new System.Drawing.Point(539, 0);
            this.panel9.Name = "panel9";
            this.panel9.Size = new System.Drawing.Size(5, 248);
            this.panel9.TabIndex = 16;
            // 
            // panel7
            // 
            this.panel7.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
            this.panel7.Location = new System.Drawing.Point(338, 0);
            this.panel7.Name = "panel7";
            this.panel7.Size = new System.Drawing.Size(5, 137);
            this.panel7.TabIndex = 13;
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.panel2.Controls.Add(this.panel5);
            this.panel2.Controls.Add(this.panel10);
            this.panel2.Controls.Add(this.groupBoxScrutation);
            this.panel2.Location = new System.Drawing.Point(0, 139);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(545, 109);
            this.panel2.TabIndex = 12;
            // 
            // panel5
            // 
            this.panel5.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
            this.panel5.Location = new System.Drawing.Point(0, 93);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(545, 5);
            this.panel5.TabIndex = 20;
            // 
            // panel10
            // 
            this.panel10.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
            this.panel10.Location = new System.Drawing.Point(-11, 105);
            this.panel10.Name = "panel10";
            this.panel10.Size = new System.Drawing.Size(572, 5);
            this.panel10.TabIndex = 16;
            // 
            // groupBoxScrutation
            // 
            this.groupBoxScrutation.Controls.Add(this.groupBoxScrutationMode);
            this.groupBoxScrutation.Controls.Add(this.progressBar1);
            this.groupBoxScrutation.Controls.Add(this.buttonTopologie);
            this.groupBoxScrutation.Controls.Add(this.groupBoxScrutationChamp);
            this.groupBoxScrutation.Location = new System.Drawing.Point(6, 3);
            this.groupBoxScrutation.Name = "groupBoxScrutation";
            this.groupBoxScrutation.Size = new System.Drawing.Size(528, 85);
            this.groupBoxScrutation.TabIndex = 0;
            this.groupBoxScrutation.TabStop = false;
            this.groupBoxScrutation.Text = "recherche des modules";
            // 
            // groupBoxScrutationMode
            // 
            this.groupBoxScrutationMode.Controls.Add(this.checkBoxContinu);
            this.groupBoxScrutationMode.Location = new System.Drawing.Point(132, 10);
            this.groupBoxScrutationMode.Name = "groupBoxScrutationMode";
            this.groupBoxScrutationMode.Size = new System.Drawing.Size(195, 45);
            this.groupBoxScrutationMode.TabIndex = 18;
            this.groupBoxScrutationMode.TabStop = false;
            this.groupBoxScrutationMode.Text = "mode de scrutation";
            // 
            // checkBoxContinu
            // 
            this.checkBoxContinu.AutoSize = true;
            this.checkBoxContinu.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.checkBoxContinu.Location = new System.Drawing.Point(29, 19);
            this.checkBoxContinu.Name = "checkBoxContinu";
            this.checkBoxContinu.Size = new System.Drawing.Size(139, 19);
            this.checkBoxContinu.TabIndex = 12;
            this.checkBoxContinu.Text = "scrutation en continu";
            this.checkBoxContinu.UseVisualStyleBackColor = true;
            this.checkBoxContinu.Click += new System.EventHandler(this.checkBoxContinu_Click);
            // 
            // progressBar1
            // 
            this.progressBar1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.progressBar1.Cursor = System.Windows.Forms.Cursors.No;
            this.progressBar1.Location = new System.Drawing.Point(8, 62);
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Size = new System.Drawing.Size(319, 17);
            this.progressBar1.Step = 2;
            this.progressBar1.TabIndex = 11;
            // 
            // groupBoxScrutationChamp
            // 
            this.groupBoxScrutationChamp.Controls.Add(this.groupBox6);
            this.groupBoxScrutationChamp.Controls.Add(this.groupBox7);
            this.groupBoxScrutationChamp.Location = new System.Drawing.Point(338, 10);
            this.groupBoxScrutationChamp.Name = "groupBoxScrutationChamp";
            this.groupBoxScrutationChamp.Size = new System.Drawing.Size(182, 69);
            this.groupBoxScrutationChamp.TabIndex = 17;
            this.groupBoxScrutationChamp.TabStop = false;
            this.groupBoxScrutationChamp.Text = "champ de scrutation";
            // 
            // groupBox6
            // 
            this.groupBox6.Controls.Add(this.textBoxAdrLast);
            this.groupBox6.Location = new System.Drawing.Point(94, 17);
            this.groupBox6.Name = "groupBox6";
            this.groupBox6.Size = new System.Drawing.Size(81, 45);
            this.groupBox6.TabIndex = 0;
            this.groupBox6.TabStop = false;
            this.groupBox6.Text = "à l\'adresse";
            // 
            // textBoxAdrLast
            // 
            this.textBoxAdrLast.Location = new System.Drawing.Point(21, 18);
            this.textBoxAdrLast.Name = "textBoxAdrLast";
            this.textBoxAdrLast.Size = new System.Drawing.Size(37, 20);
            this.textBoxAdrLast.TabIndex = 1;
            this.textBoxAdrLast.Text = "9";
            this.textBoxAdrLast.Enter += new System.EventHandler(this.textBoxAdrLast_Enter);
            this.textBoxAdrLast.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxAdrLast_KeyDown);
            this.textBoxAdrLast.Leave += new System.EventHandler(this.textBoxAdrLast_Leave);
            // 
            // groupBox7
            // 
            this.groupBox7.Controls.Add(this.textBoxAdrFirst);
            this.groupBox7.Location = new System.Drawing.Point(7, 17);
            this.groupBox7.Name = "groupBox7";
            this.groupBox7.Size = new System.Drawing.Size(81, 45);
            this.groupBox7.TabIndex = 15;
            this.groupBox7.TabStop = false;
            this.groupBox7.Text = "de l\'adresse";
            // 
            // textBoxAdrFirst
            // 
            this.textBoxAdrFirst.Location = new System.Drawing.Point(21, 18);
            this.textBoxAdrFirst.Name = "textBoxAdrFirst";
            this.textBoxAdrFirst.Size = new System.Drawing.Size(37, 20);
            this.textBoxAdrFirst.TabIndex = 0;
            this.textBoxAdrFirst.Text = "0";
            this.textBoxAdrFirst.Enter += new System.EventHandler(this.textBoxAdrFirst_Enter);
            this.textBoxAdrFirst.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxAdrFirst_KeyDown);
            this.textBoxAdrFirst.Leave += new System.EventHandler(this.textBoxAdrFirst_Leave);
            // 
            // panel6
            // 
            this.panel6.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
            this.panel6.Location = new System.Drawing.Point(0, 134);
            this.panel6.Name = "panel6";
            this.panel6.Size = new System.Drawing.Size(545, 5);
            this.panel6.TabIndex = 15;
            // 
            // panel4
            // 
            this.panel4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.panel4.Controls.Add(this.groupBoxSuivi);
            this.panel4.Location = new System.Drawing.Point(348, 6);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(186, 123);
            this.panel4.TabIndex = 12;
            // 
            // groupBoxSuivi
            // 
            this.groupBoxSuivi.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.groupBoxSuivi.Controls.Add(this.groupBoxRefreshPeriod);
            this.groupBoxSuivi.Location = new System.Drawing.Point(8, 3);
            this.groupBoxSuivi.Name = "groupBoxSuivi";
            this.groupBoxSuivi.Size = new System.Drawing.Size(170, 113);
            this.groupBoxSuivi.TabIndex = 24;
            this.groupBoxSuivi.TabStop = false;
            this.groupBoxSuivi.Text = "suivi des modules";
            // 
            // groupBoxRefreshPeriod
            // 
            this.groupBoxRefreshPeriod.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.groupBoxRefreshPeriod.Controls.Add(this.labelPeriodRange);
            this.groupBoxRefreshPeriod.Controls.Add(this.labelUnit);
            this.groupBoxRefreshPeriod.Controls.Add(this.numericUpDownSuivi);
            this.groupBoxRefreshPeriod.Location = new System.Drawing.Point(8, 15);
            this.groupBoxRefreshPeriod.Name = "groupBoxRefreshPeriod";
            this.groupBoxRefreshPeriod.Size = new System.Drawing.Size(154, 90);
            this.groupBoxRefreshPeriod.TabIndex = 22;
            this.groupBoxRefreshPeriod.TabStop = false;
            this.groupBoxRefreshPeriod.Text = "période de rafraichissement";
            // 
            // labelPeriodRange
            // 
            this.labelPeriodRange.AutoSize = true;
            this.labelPeriodRange.Location = new System.Drawing.Point(33, 52);
            this.labelPeriodRange.Name = "labelPeriodRange";
            this.labelPeriodRange.Size = new System.Drawing.Size(64, 13);
            this.labelPeriodRange.TabIndex = 24;
            this.labelPeriodRange.Text = "(de 1 à 100)";
            // 
            // labelUnit
            // 
            this.labelUnit.AutoSize = true;
            this.labelUnit.Location = new System.Drawing.Point(88, 31);
            this.labelUnit.Name = "labelUnit";
            this.labelUnit.Size = new System.Drawing.Size(35, 13);
            this.labelUnit.TabIndex = 23;
            this.labelUnit.Text = "1/10s";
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
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.panel1.Controls.Add(this.groupBoxParamCom);
            this.panel1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.panel1.Location = new System.Drawing.Point(6, 6);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(327, 123);
            this.panel1.TabIndex = 11;
            // 
            // groupBoxParamCom
            // 
            this.groupBoxParamCom.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.groupBoxParamCom.Controls.Add(this.groupBoxTypesModulesEnabled);
            this.groupBoxParamCom.Controls.Add(this.groupBoxPortsSelection);
            this.groupBoxParamCom.Controls.Add(this.groupBoxBaudratesSelection);
            this.groupBoxParamCom.Location = new System.Drawing.Point(8, 3);
            this.groupBoxParamCom.Name = "groupBoxParamCom";
            this.groupBoxParamCom.Size = new System.Drawing.Size(311, 113);
            this.groupBoxParamCom.TabIndex = 10;
            this.groupBoxParamCom.TabStop = false;
            this.groupBoxParamCom.Text = "paramètres de communication";
            // 
            // groupBoxTypesModulesEnabled
            // 
            this.groupBoxTypesModulesEnabled.Controls.Add(this.checkBoxF30xx);
            this.groupBoxTypesModulesEnabled.Controls.Add(this.checkBoxMac);
            this.groupBoxTypesModulesEnabled.Controls.Add(this.checkBoxXMac);
            this.groupBoxTypesModulesEnabled.Location = new System.Drawing.Point(200, 15);
            this.groupBoxTypesModulesEnabled.Name = "groupBoxTypesModulesEnabled";
            this.groupBoxTypesModulesEnabled.Size = new System.Drawing.Size(103, 90);
            this.groupBoxTypesModulesEnabled.TabIndex = 18;
            this.groupBoxTypesModulesEnabled.TabStop = false;
            this.groupBoxTypesModulesEnabled.Text = "types de modules";
            // 
            // checkBoxF30xx
            // 
            this.checkBoxF30xx.AutoSize = true;
            this.checkBoxF30xx.Location = new System.Drawing.Point(25, 68);
            this.checkBoxF30xx.Name = "checkBoxF30xx";
            this.checkBoxF30xx.Size = new System.Drawing.Size(54, 17);
            this.checkBoxF30xx.TabIndex = 3;
            this.checkBoxF30xx.Text = "F30xx";
            this.checkBoxF30xx.UseVisualStyleBackColor = true;
            this.checkBoxF30xx.Click += new System.EventHandler(this.checkBoxF30xx_Click);
            // 
            // checkBoxMac
            // 
            this.checkBoxMac.AutoSize = true;
            this.checkBoxMac.Location = new System.Drawing.Point(25, 45);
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
            this.checkBoxXMac.Location = new System.Drawing.Point(25, 22);
            this.checkBoxXMac.Name = "checkBoxXMac";
            this.checkBoxXMac.Size = new System.Drawing.Size(52, 17);
            this.checkBoxXMac.TabIndex = 0;
            this.checkBoxXMac.Text = "xMac";
            this.checkBoxXMac.UseVisualStyleBackColor = true;
            this.checkBoxXMac.Click += new System.EventHandler(this.checkBoxXMac_Click);
            // 
            // groupBoxPortsSelection
            // 
            this.groupBoxPortsSelection.Controls.Add(this.checkBoxEth);
            this.groupBoxPortsSelection.Controls.Add(this.checkBoxCom);
            this.groupBoxPortsSelection.Controls.Add(this.checkBoxUsb);
            this.groupBoxPortsSelection.Location = new System.Drawing.Point(8, 15);
            this.groupBoxPortsSelection.Name = "groupBoxPortsSelection";
            this.groupBoxPortsSelection.Size = new System.Drawing.Size(109, 90);
            this.groupBoxPortsSelection.TabIndex = 16;
            this.groupBoxPortsSelection.TabStop = false;
            this.groupBoxPortsSelection.Text = "sélection des ports";
            // 
            // checkBoxEth
            // 
            this.checkBoxEth.AutoSize = true;
            this.checkBoxEth.Location = new System.Drawing.Point(19, 68);
            this.checkBoxEth.Name = "checkBoxEth";
            this.checkBoxEth.Size = new System.Drawing.Size(65, 17);
            this.checkBoxEth.TabIndex = 10;
            this.checkBoxEth.Text = "éthernet";
            this.checkBoxEth.UseVisualStyleBackColor = true;
            this.checkBoxEth.Click += new System.EventHandler(this.checkBoxEth_Click);
            // 
            // checkBoxCom
            // 
            this.checkBoxCom.AutoSize = true;
            this.checkBoxCom.Location = new System.Drawing.Point(19, 22);
            this.checkBoxCom.Name = "checkBoxCom";
            this.checkBoxCom.Size = new System.Drawing.Size(81, 17);
            this.checkBoxCom.TabIndex = 1;
            this.checkBoxCom.Text = "Com et Vpc";
            this.checkBoxCom.UseVisualStyleBackColor = true;
            this.checkBoxCom.Click += new System.EventHandler(this.checkBoxCom_Click);
            // 
            // checkBoxUsb
            // 
            this.checkBoxUsb.AutoSize = true;
            this.checkBoxUsb.Location = new System.Drawing.Point(19, 45);
            this.checkBoxUsb.Name = "checkBoxUsb";
            this.checkBoxUsb.Size = new System.Drawing.Size(45, 17);
            this.checkBoxUsb.TabIndex = 1;
            this.checkBoxUsb.Text = "Usb";
            this.checkBoxUsb.UseVisualStyleBackColor = true;
            this.checkBoxUsb.Click += new System.EventHandler(this.checkBoxUsb_Click);
            // 
            // groupBoxBaudratesSelection
            // 
            this.groupBoxBaudratesSelection.Controls.Add(this.textBoxListBaud);
            this.groupBoxBaudratesSelection.Location = new System.Drawing.Point(124, 15);
            this.groupBoxBaudratesSelection.Name = "groupBoxBaudratesSelection";
            this.groupBoxBaudratesSelection.Size = new System.Drawing.Size(69, 90);
            this.groupBoxBaudratesSelection.TabIndex = 15;
            this.groupBoxBaudratesSelection.TabStop = false;
            this.groupBoxBaudratesSelection.Text = "baudrates";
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
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemAjoutAxe,
            this.toolStripMenuItemConfigurerAxe});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(208, 70);
            // 
            // toolStripMenuItemAjoutAxe
            // 
            this.toolStripMenuItemAjoutAxe.Name = "toolStripMenuItemAjoutAxe";
            this.toolStripMenuItemAjoutAxe.Size = new System.Drawing.Size(207, 22);
            this.toolStripMenuItemAjoutAxe.Text = "Ajouter un contrôle d\'axe";
            this.toolStripMenuItemAjoutAxe.ToolTipText = "ajouter un contrôle d\'axe correspondant à l\'axe sélectionné";
            this.toolStripMenuItemAjoutAxe.Click += new System.EventHandler(this.toolStripMenuAjoutAxe_Click);
            // 
            // toolStripMenuItemConfigurerAxe
            // 
            this.toolStripMenuItemConfigurerAxe.Name = "toolStripMenuItemConfigurerAxe";
            this.toolStripMenuItemConfigurerAxe.Size = new System.Drawing.Size(207, 22);
            this.toolStripMenuItemConfigurerAxe.Text = "Configurer l\'axe";
            this.toolStripMenuItemConfigurerAxe.ToolTipText = "donner une nouvelle adresse (et/ou baudrate) à  l\'axe sélectionné";
            this.toolStripMenuItemConfigurerAxe.Click += new System.EventHandler(this.toolStripMenuItemConfigurerAxe_Click);
            // 
            // panel8
            // 
            this.panel8.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel8.AutoScroll = true;
            this.panel8.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.panel8.Controls.Add(this.panel3);
            this.panel8.Location = new System.Drawing.Point(0, 0);
            this.panel8.Name = "panel8";
            this.panel8.Size = new System.Drawing.Size(541, 254);
            this.panel8.TabIndex = 16;
            // 
            // Topologie
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(541, 644);
            this.Controls.Add(this.treeView);
            this.Controls.Add(this.panel8);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "Topologie";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Visualisation de la topologie du réseau";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.Topologie_FormClosed);
            this.panel3.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.groupBoxScrutation.ResumeLayout(false);
            this.groupBoxScrutationMode.ResumeLayout(false);
            this.groupBoxScrutationMode.PerformLayout();
            this.groupBoxScrutationChamp.ResumeLayout(false);
            this.groupBox6.ResumeLayout(false);
            this.groupBox6.PerformLayout();
            this.groupBox7.ResumeLayout(false);
            this.groupBox7.PerformLayout();
            this.panel4.ResumeLayout(false);
            this.groupBoxSuivi.ResumeLayout(false);
            this.groupBoxRefreshPeriod.ResumeLayout(false);
            this.groupBoxRefreshPeriod.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownSuivi)).EndInit();
            this.panel1.ResumeLayout(false);
            this.groupBoxParamCom.ResumeLayout(false);
            this.groupBoxTypesModulesEnabled.ResumeLayout(false);
            this.groupBoxTypesModulesEnabled.PerformLayout();
            this.groupBoxPortsSelection.ResumeLayout(false);
            this.groupBoxPortsSelection.PerformLayout();
            this.groupBoxBaudratesSelection.ResumeLayout(false);
            this.groupBoxBaudratesSelection.PerformLayout();
            this.contextMenuStrip1.ResumeLayout(false);
            this.panel8.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Copies the stored flags, baud list, refresh period and address range into the controls,
        /// creates the three per-family result lists and sets the root images. The lists must exist
        /// before any scan or redraw indexes them.
        /// </summary>
        public Topologie()
        {
            InitializeComponent();
            setLanguage();

            if (Parametres.f_com == true)
                checkBoxCom.Checked = true;
            if (Parametres.f_usb == true)
                checkBoxUsb.Checked = true;
            if (Parametres.f_eth == true)
                checkBoxEth.Checked = true;
            if (Parametres.f_xMac == true)
                checkBoxXMac.Checked = true;
            if (Parametres.f_Mac == true)
                checkBoxMac.Checked = true;
            if (Parametres.f_F30xx == true)
                checkBoxF30xx.Checked = true;
            if( f_continu == true)
                checkBoxContinu.Checked = true;

            // Each stored baud rate becomes one line of the multi-line box, and
            // textBoxListBaud_Leave later splits the box back into lines.
            foreach (string baudrate in Parametres.listBaudrates)
            {
                textBoxListBaud.Text = textBoxListBaud.Text + baudrate + "\r\n";
            }

            numericUpDownSuivi.Value = Parametres.periodeSuivi;
            numericUpDownSuivi.BackColor = Color.White;

            // A negative stored address is set to -1, the marker for an invalid entry, and the
            // designer text stays. A non-negative stored value replaces the designer text.
            if (adr_first < 0)
                adr_first = -1;
            else
                textBoxAdrFirst.Text = adr_first.ToString();

            if (adr_last < 0)
                adr_last = -1;
            else
                textBoxAdrLast.Text = adr_last.ToString();

            nodesList[0] = new List<nodeTreeViewClass>();
            nodesList[1] = new List<nodeTreeViewClass>();
            nodesList[2] = new List<nodeTreeViewClass>();

            f_firstTime = true;

            treeView.Nodes[0].ImageIndex = 0;
            treeView.Nodes[0].SelectedImageIndex = 0;
            treeView.Nodes[1].ImageIndex = 1;
            treeView.Nodes[1].SelectedImageIndex = 1;
            treeView.Nodes[2].ImageIndex = 2;
            treeView.Nodes[2].SelectedImageIndex = 2;

            // When type selection is turned off in Options, the flags from Parametres still apply
            // but cannot be changed here.
            if (Options.f_typesModulesEnabled == false)
                groupBoxTypesModulesEnabled.Enabled = false;

            typesModulesGroupBox = groupBoxTypesModulesEnabled;
        }

        /// <summary>
        /// Stops any running scan before finalising.
        /// </summary>
        private void Topologie_FormClosed(object sender, FormClosedEventArgs e)
        {
            if (t != null)
            {
                f_stopThread = true;
                // The worker calls Invoke, which only completes when the UI thread processes
                // messages. Pumping Application.DoEvents here lets the pending Invoke calls
                // finish, so the thread can reach its end instead of both threads waiting on each
                // other.
                while (t.IsAlive == true)
                {
                    Application.DoEvents();
                }
            }
            // Finalise stores the pending edits and the position while form still points to this
            // window; form is cleared afterwards so the static helpers see that no window is open.
            Finalise();
            form = null;
        }

        /// <summary>
        /// Works as both start and stop. A click while the worker runs only sets the stop flag.
        /// Otherwise it checks the baud list and the address range and, if both pass, locks the UI
        /// and starts the worker.
        /// </summary>
        private void buttonTopologie_Click(object sender, EventArgs e)
        {
            bool f_okBaud, f_okAdrFirst, f_okAdrLast;

            if ((t != null) && (t.IsAlive == true))
            {
                f_stopThread = true;
                return;
            }

            // Each stored rate must parse as an int; the first one that fails is shown and cancels
            // the start.
            f_okBaud = true;
            if (Parametres.listBaudrates != null)
                foreach (string baudrate in Parametres.listBaudrates)
                {
                    try
                    {
                        int.Parse(baudrate);
                    }
                    catch
                    {
                        MessageBox.Show(baudrate, str_baud_list_error_1);
                        f_okBaud = false;
                        break;
                    }
                }

            // The loop runs at most once and serves as a block: the address checks run only when
            // the baud list is valid, and the break ends it.
            while (f_okBaud == true)
            {
                // An empty list falls back to 38400, so the worker has at least one rate to try.
                if (Parametres.listBaudrates.Count == 0)
                {
                    Parametres.listBaudrates.Add("38400");
                    textBoxListBaud.Clear();
                    textBoxListBaud.Text = "38400";
                }

                if (adr_first == -1)
                {
                    textBoxAdrFirst.BackColor = Color.Red;
                    MessageBox.Show(textBoxAdrFirst.Text, str_adr_start_error);
                    f_okAdrFirst = false;
                }
                else
                    f_okAdrFirst = true;

                // The end address is checked only when the start address passed, so at most one
                // message box is shown.
                if ((f_okAdrFirst == true) && (adr_last == -1))
                {
                    textBoxAdrLast.BackColor = Color.Red;
                    MessageBox.Show(textBoxAdrLast.Text, str_adr_end_error);
                    f_okAdrLast = false;
                }
                else
                    f_okAdrLast = true;

                f_okBaud = f_okBaud && f_okAdrFirst && f_okAdrLast;
                break;
            }

            if (f_okBaud == true)
            {
                // Before scanning, other windows are disabled, miCom's visual refresh is stopped
                // and its modules are released; EndThreadTopologie undoes each of these steps.
                MonMenu.AllControlsDisable();
                miCom.StopVisualComponentsRefresh();
                miCom.ReleaseAllModules();
                buttonTopologie.BackColor = Color.Red;
                buttonTopologie.Text = str_button_scan_stop;
                buttonTopologie.Refresh();
                GesProgressBar(1);
                groupBoxParamCom.Enabled = false;
                groupBoxSuivi.Enabled = false;
                groupBoxScrutationChamp.Enabled = false;
                // The tree is disabled during the scan, so its context menu cannot be used on
                // nodes that are being rebuilt.
                treeView.Enabled = false;
                // The flag is cleared before Start, so an old stop request cannot end the new
                // thread at once.
                f_stopThread = false;
                t = new Thread(ThreadTopologie);
                t.Start();
            }
            else
                Parametres.Initialise();
        }

        // @/ t : thread de construction de la topologie étendue après scrutation
        private void ThreadTopologie()
        {
            // These three delegates let the worker run GesProgressBar, AfficheThreadTopologie and
            // EndThreadTopologie on the UI thread through Invoke, which waits for each call to
            // finish.
            GesProgressBarCallback callbackGPB = new GesProgressBarCallback(GesProgressBar);
            EndThreadTopologieCallback callbackEnd = new EndThreadTopologieCallback(EndThreadTopologie);
            AfficheThreadTopologieCallback callbackAffiche = new AfficheThreadTopologieCallback(AfficheThreadTopologie);
            int cr = 0;
            int idCom;
            string psz_reply = "";
            int i_status = 0;
            nodeTreeViewClass node;

            // One pass scans every enabled family. In continuous mode the passes repeat with a 20
            // ms pause until f_stopThread is set.
            while (f_stopThread == false)
            {
                // Results of the previous pass are discarded. AfficheThreadTopologie reads these
                // lists only during Invoke, while the worker is waiting.
                nodesList[0].Clear(); nodesList[1].Clear(); nodesList[2].Clear();
                for (int i=0; i<INDEX_MAX; i++)
                {
                    if (f_stopThread == true)
                        break;
                    
                    string[] portsTable;
                    // Disabled families are skipped with continue, so their nodesList stays empty.
                    switch (i)
                    {
                        case INDEX_COM:
                            if (Parametres.f_com == false)
                                continue;
                            portsTable = miCom.portsComDetected;
                            break;
                        case INDEX_USB:
                            if (Parametres.f_usb == false)
                                continue;
                            portsTable = miCom.portsUsbDetected;
                            break;
                        case INDEX_ETH:
                            if (Parametres.f_eth == false)
                                continue;
                            portsTable = miCom.portsEthDetected;
                            break;
                        default:
                            continue;
                    }

                    // Every detected port gets one node, even when no module answers, so empty
                    // ports still appear in the tree.
                    foreach (string port in portsTable)
                    {
                        if (f_stopThread == true)
                            break;

                        // initialisation
                        List<string> baudsList = new List<string>();
                        List<string> protocolesList = new List<string>();
                        List<string> modulesList = new List<string>();
                        node = new nodeTreeViewClass();
                        node.path = port;
                        node.modulesList = modulesList;

                        // communication en mode console à 38400 bauds
                        if (Parametres.f_F30xx == true)
                        {
                            // The console probe runs only when F30xx is enabled, at a fixed 38400
                            // and apart from the baud list. A reply of exactly eight characters
                            // with cr 0 counts as a module.
                            idCom = miCom.Open(port, "38400", "CON", "");
                            if (idCom > 0)
                            {
                                this.Invoke(callbackGPB, 1);
                                cr = miCom.Dialogue(idCom, "R00", ref psz_reply, ref i_status);
                                // A null reply makes Length throw; the catch treats that as a
                                // failed probe too.
                                try
                                {
                                    if (psz_reply.Length != 8) // protection module inadapté
                                        cr = -1;
                                }
                                catch { cr = -1; }
                                if (cr == 0)
                                {
                                    baudsList.Add("38400");
                                    protocolesList.Add("Console");
                                    modulesList.Add("(Console 38400 bauds) sécateur Evronor F30xx");
                                }
                                miCom.Close(idCom);
                            }    
                        }

                        foreach (string baud in Parametres.listBaudrates)
                        {
                            // Once any module is found on this port, the remaining baud rates are
                            // not tried, so the first rate that answers wins; every address at
                            // that rate is still polled.
                            if ((modulesList.Count != 0) || (f_stopThread == true))
                                break;

                            // Xon
                            idCom = miCom.Open(port, baud, "XON", "");
                            // If the port cannot be opened at one rate, no further rate is tried
                            // on this port.
                            if (idCom <= 0)
                                break;
                            // The range is inclusive: for adr_first 0 and adr_last 9 this polls
                            // ten addresses and adds ten progress steps for each rate.
                            for (int adr = adr_first; adr < adr_last + 1; adr++)
                            {
                                if (f_stopThread == true)
                                    break;

                                this.Invoke(callbackGPB, 1);

                                // With xMac and Mac both enabled, address 5 is first asked with
                                // "05RV" and, only if that fails, with "/mac23/05RV". With xMac
                                // disabled only the second form is sent, whatever the Mac flag is.
                                // With only xMac enabled, a failed first form is not retried.
                                if (Parametres.f_xMac != false)
                                    cr = miCom.Dialogue(idCom, adr.ToString("D2") + "RV", ref psz_reply, ref i_status);
                                if ((Parametres.f_xMac == false) || ((cr != 0) && (Parametres.f_Mac == true)))
                                    cr = miCom.Dialogue(idCom, "/mac23/" + adr.ToString("D2") + "RV", ref psz_reply, ref i_status);
                                // Each answering address adds one entry whose text starts with the
                                // protocol and rate in parentheses; the context menu handlers
                                // parse that prefix back.
                                if (cr == 0)
                                {
                                    baudsList.Add(baud);
                                    protocolesList.Add("Xon");
                                    modulesList.Add("(Xon " + baud + " bauds) " + psz_reply);
                                }
                            }
                            miCom.Close(idCom);
                        }
                        
                        // The nodesList index i matches the tree root index, and
                        // AfficheThreadTopologie relies on that.
                        nodesList[i].Add(node);
                    }
                }

                // The tree is redrawn after every pass, so continuous mode refreshes it on each
                // cycle.
                this.Invoke(callbackAffiche);

                if (f_continu == false)
                    break;

                Thread.Sleep(20);
            }
            // Reached after the last pass or after a stop request; EndThreadTopologie restores the
            // controls locked at start.
            this.Invoke(callbackEnd);
        }

        /// <summary>
        /// Rebuilds the port and module levels of the tree from nodesList and keeps each port's
        /// expanded state across redraws.
        /// </summary>
        private void AfficheThreadTopologie()
        {
            // Inutile de continuer lors de l'arrêt de la scrutation
            if ((f_continu == true) && (f_stopThread == true))
            {
                return;
            }

            // BeginUpdate and EndUpdate hold off repainting while all child nodes are cleared and
            // added again.
            treeView.BeginUpdate();

            TreeNode nodePort, nodeModule;
            int portShade = 0;
            int moduleShade = 0;
            
            for (int i = 0; i < INDEX_MAX; i++)
            {
                // liste des noeuds ports développés avant la reconstruction de l'arbre
                ExpandedPortList[i] = new List<ExpandedPortClass>();
                // Before clearing, each port's expanded state is recorded by its node text. A port
                // with no children is recorded as expanded, so a port that was empty and now has
                // modules opens by default.
                foreach (TreeNode p in treeView.Nodes[i].Nodes)
                {
                    ExpandedPortClass expandedPort = new ExpandedPortClass();
                    expandedPort.path = p.Text;
                    expandedPort.isExpanded = false;
                    if (p.IsExpanded == true)
                        expandedPort.isExpanded = true;
                    if (p.Nodes.Count == 0)
                        expandedPort.isExpanded = true;
                    ExpandedPortList[i].Add(expandedPort);
                }
                treeView.Nodes[i].Nodes.Clear();
            }

            for( int i = 0; i < INDEX_MAX ; i++)
            {
                // A disabled family gets a grey italic root and no children, because its children
                // were cleared above and its nodesList is empty.
                if ((i == INDEX_COM && Parametres.f_com == false)
                    || (i == INDEX_USB && Parametres.f_usb == false)
                    || (i == INDEX_ETH && Parametres.f_eth == false))
                {
                    treeView.Nodes[i].BackColor = Color.Gainsboro;
                    treeView.Nodes[i].NodeFont = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Italic, GraphicsUnit.Point, ((byte)(162)));
                }
                else
                {
                    // noeud port
                    treeView.Nodes[i].NodeFont = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(162)));
                    treeView.Nodes[i].BackColor = Color.FromArgb(192, 255, 192);
                    // Ports alternate between two yellow shades, and the alternation restarts for
                    // each family.
                    portShade = 0;
                    foreach (nodeTreeViewClass portFound in nodesList[i])
                    {
                        nodePort = treeView.Nodes[i].Nodes.Add(portFound.path);
                        if (portShade == 0)
                        {
                            nodePort.BackColor = System.Drawing.Color.FromArgb(255, 255, 128);
                            portShade = 1;
                        }
                        else
                        {
                            nodePort.BackColor = System.Drawing.Color.FromArgb(255, 255, 192);
                            portShade = 0;
                        }
                        // A port without modules is grey and italic, and the shade is reset so the
                        // next port starts with the first yellow.
                        if (portFound.modulesList.Count == 0)
                        {
                            nodePort.BackColor = Color.Gainsboro;
                            nodePort.NodeFont = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Italic, GraphicsUnit.Point, ((byte)(162)));
                            portShade = 0;
                        }
                        // The port image index equals the family index, which selects the
                        // IMAGE_COM, IMAGE_USB or IMAGE_ETH image.
                        nodePort.ImageIndex = i;
                        nodePort.SelectedImageIndex = i;

                        // noeud module
                        moduleShade = 0;
                        foreach (string moduleFound in portFound.modulesList)
                        {
                            nodeModule = nodePort.Nodes.Add(moduleFound);
                            if (moduleShade == 0)
                            {
                                nodeModule.BackColor = Color.LightCyan;
                                moduleShade = 1;
                            }
                            else
                            {
                                nodeModule.BackColor = Color.MintCream;
                                moduleShade = 0;
                            }
                            // Only the console probe adds text containing "sécateur", so those
                            // entries get the F30xx image and Xon replies get the axis image.
                            if (nodeModule.Text.IndexOf("sécateur") >= 0)
                            {
                                nodeModule.ImageIndex = IMAGE_F30XX;
                                nodeModule.SelectedImageIndex = IMAGE_F30XX;
                            }
                            else
                            {
                                nodeModule.ImageIndex = IMAGE_AXE;
                                nodeModule.SelectedImageIndex = IMAGE_AXE;
                            }
                        }

                        // développe ou réduit le port juste rafraichi 
                        if (nodePort.BackColor != Color.LightGray)
                        {
                            // A port that was not in the previous tree is expanded by default; a
                            // matching port, compared without regard to case, keeps its old state.
                            Boolean f_expanded = true;
                            foreach (ExpandedPortClass port in ExpandedPortList[i])
                            {
                                if (String.Compare(port.path, portFound.path, true) == 0) // pas de distinction minuscules/majuscules
                                {
                                    if (port.isExpanded == true)
                                        break;
                                    else
                                    {
                                        f_expanded = false;
                                        break;
                                    }
                                }
                            }

                            if (f_expanded == true)
                                nodePort.ExpandAll();
                        }
                    }

                    // A family root that was expanded stays expanded, and on the first redraw
                    // every enabled root is expanded.
                    if ((treeView.Nodes[i].IsExpanded == true) || (f_firstTime == true))
                        treeView.Nodes[i].Expand();
                }
            }

            if (f_firstTime == true)
                f_firstTime = false;
            treeView.EndUpdate();
        }

        /// <summary>
        /// Runs on the UI thread through Invoke after the worker loop ends. It undoes the locking
        /// done in buttonTopologie_Click and restarts miCom's visual refresh and the other windows.
        /// </summary>
        private void EndThreadTopologie()
        {
            buttonTopologie.BackColor = Color.Lime;
            buttonTopologie.Text = str_button_scan_start;
            GesProgressBar(0);
            groupBoxParamCom.Enabled = true;
            groupBoxSuivi.Enabled = true;
            groupBoxScrutationChamp.Enabled = true;
            treeView.Enabled = true;
            // Clearing the flag here keeps the stop request that ended this scan from affecting
            // the next start.
            f_stopThread = false;
            miCom.ReleaseAllModules();
            Parametres.Initialise();
            miCom.StartVisualComponentsRefresh();
            MonMenu.AllControlsEnable();
        }

        /// <summary>
        /// Moves the bar by its Step of 2 on each probe and wraps it to 0 at Maximum, so the bar
        /// cycles instead of showing real progress; with the default Maximum of 100 it wraps after
        /// 50 probes. An increment of 0 still steps but then clears the bar, which is how
        /// EndThreadTopologie resets it.
        /// </summary>
        private void GesProgressBar(int increment)
        {
            progressBar1.PerformStep();
            if (progressBar1.Value == progressBar1.Maximum)
                progressBar1.Value = 0;

            if (increment == 0) // arrêt
                progressBar1.Value = 0;
        }

        // ////////////////////////////////////////
        // Gestion de la sélection des ports
        // ////////////////////////////////////////
        private void checkBoxCom_Click(object sender, EventArgs e)
        {
            // Each port check box writes its flag and then applies the rule that at least one
            // family stays selected.
            Parametres.f_com = false;
            if (checkBoxCom.Checked == true)
                Parametres.f_com = true;
            GesPortsSelection();
        }

        private void checkBoxUsb_Click(object sender, EventArgs e)
        {
            Parametres.f_usb = false;
            if (checkBoxUsb.Checked == true)
                Parametres.f_usb = true;
            GesPortsSelection();
        }

        private void checkBoxEth_Click(object sender, EventArgs e)
        {
            Parametres.f_eth = false;
            if (checkBoxEth.Checked == true)
                Parametres.f_eth = true;
            GesPortsSelection();
        }

        private void GesPortsSelection()
        {
            // If all three are cleared, Com is selected again; for example, unchecking Usb when it
            // was the only box checked turns Com on.
            if (((Parametres.f_com | Parametres.f_usb | Parametres.f_eth) == false))
            {
                Parametres.f_com = true;
                checkBoxCom.Checked = true;
            }
            // After every port change, Parametres.Set_Ports is called and the modules are released
            // through miCom.
            Parametres.Set_Ports();
            miCom.ReleaseAllModules();
        }

        // ////////////////////////////////////////
        // Gestion du type de modules à identifier
        // ////////////////////////////////////////
        private void checkBoxXMac_Click(object sender, EventArgs e)
        {
            // The module type boxes follow the same pattern as the port boxes.
            Parametres.f_xMac = false;
            if (checkBoxXMac.Checked == true)
                Parametres.f_xMac = true;
            GesTypesSelection();
        }

        private void checkBoxMac_Click(object sender, EventArgs e)
        {
            Parametres.f_Mac = false;
            if (checkBoxMac.Checked == true)
                Parametres.f_Mac = true;
            GesTypesSelection();
        }

        private void checkBoxF30xx_Click(object sender, EventArgs e)
        {
            Parametres.f_F30xx = false;
            if (checkBoxF30xx.Checked == true)
                Parametres.f_F30xx = true;
            GesTypesSelection();
        }

        private void GesTypesSelection()
        {
            // With none of the three types selected, xMac is selected again, so the scan still has
            // a probe to send.
            if ((Parametres.f_xMac | Parametres.f_Mac | Parametres.f_F30xx) == false)
            {
                Parametres.f_xMac = true;
                checkBoxXMac.Checked = true;
            }
            Parametres.Set_Types();
        }


        // ////////////////////////////////////////
        // Gestion de la période du suivi des modules
        // ////////////////////////////////////////
        private void numericUpDownSuivi_Enter(object sender, EventArgs e)
        {
            // Cyan marks the field that has focus; Select(0, 0) removes the text selection.
            numericUpDownSuivi.BackColor = System.Drawing.Color.Cyan;
            numericUpDownSuivi.Select(0, 0);
        }

        private void numericUpDownSuivi_KeyDown(object sender, KeyEventArgs e)
        {
            // Yellow marks a typed change that has not been applied yet.
            numericUpDownSuivi.BackColor = System.Drawing.Color.Yellow;
            f_periodeChanged = true;
        }

        private void numericUpDownSuivi_Leave(object sender, EventArgs e)
        {
            // Leave applies a typed value. Finalise calls this handler with null arguments to
            // store pending input when the window closes.
            if (f_periodeChanged == true)
                numericUpDownSuivi_ValueChanged(null, null);
            numericUpDownSuivi.BackColor = System.Drawing.Color.White;
            numericUpDownSuivi.Select(0, 0);
        }

        private void numericUpDownSuivi_ValueChanged(object sender, EventArgs e)
        {
            // The value is written to miCom and read back, so the control shows the period miCom
            // kept, and that period is then stored in Parametres.
            miCom.visualComponentsRefreshPeriod = (int)numericUpDownSuivi.Value;
            numericUpDownSuivi.Value = miCom.visualComponentsRefreshPeriod;
            Parametres.periodeSuivi = (int)numericUpDownSuivi.Value;
            numericUpDownSuivi.BackColor = System.Drawing.Color.Cyan;
            numericUpDownSuivi.Select(0, 0);
            f_periodeChanged = false;
        }

        // ////////////////////////////////////////
        // Gestion de la liste des vitesses à explorer
        // ////////////////////////////////////////
        private void textBoxListBaud_Enter(object sender, EventArgs e)
        {
            textBoxListBaud.BackColor = System.Drawing.Color.Cyan;
            textBoxListBaud.Select(0, 0);
        }

        private void textBoxListBaud_KeyDown(object sender, KeyEventArgs e)
        {
            textBoxListBaud.BackColor = System.Drawing.Color.Yellow;
            f_listBaudChanged = true;
        }

        /// <summary>
        /// Rebuilds Parametres.listBaudrates from the lines of the box, but only after an edit. For
        /// the lines "9600", "abc" and "250000" only "9600" is kept, and the other two are
        /// reported. With e null, as when called from Finalise, invalid lines are dropped without a
        /// message.
        /// </summary>
        private void textBoxListBaud_Leave(object sender, EventArgs e)
        {
            if (f_listBaudChanged == true)
            {
                Parametres.listBaudrates.Clear();
                // An empty box is reset to 38400, which the loop then reads back into the list.
                if (textBoxListBaud.Lines.Length == 0)
                    textBoxListBaud.Text = "38400";

                string chaine;
                int nombre;
                foreach (string ligne in textBoxListBaud.Lines)
                {
                    chaine = ligne.Trim();
                    if (chaine != "")
                    {
                        try
                        {
                            nombre = int.Parse(chaine);
                        }
                        catch
                        {
                            nombre = -1;
                        }
                        // A parse failure becomes -1, so it fails the same 300 to 115200 range
                        // check.
                        if ((nombre < 300) || (nombre > 115200))
                        {
                            if (e != null)
                                MessageBox.Show(chaine + str_baud_list_error_2, "Attention !");
                        }
                        else
                            Parametres.listBaudrates.Add(chaine);
                    }
                }
            }
            textBoxListBaud.BackColor = System.Drawing.Color.White;
            textBoxListBaud.Select(0, 0);
        }

        // ////////////////////////////////////////
        // Gestion du champ d'adresse à explorer
        // ////////////////////////////////////////
        private void textBoxAdrFirst_Enter(object sender, EventArgs e)
        {
            textBoxAdrFirst.BackColor = System.Drawing.Color.Cyan;
            textBoxAdrFirst.Select(0, 0);
        }

        /// <summary>
        /// Return only checks and colors the field; textBoxAdrFirst_Leave is what stores the value.
        /// Any other key turns the field yellow.
        /// </summary>
        private void textBoxAdrFirst_KeyDown(object sender, KeyEventArgs e)
        {
            int a;
            switch (e.KeyCode)
            {
                case Keys.Return:
                    try
                    {
                        a = int.Parse(textBoxAdrFirst.Text);
                    }
                    catch
                    {
                        a = -1;
                    }
                    // Valid addresses are 0 to 63. A start above an already valid end is refused;
                    // an end of -1 skips that comparison.
                    if ((a < 0) || (a > 63))
                    {
                        this.textBoxAdrFirst.BackColor = System.Drawing.Color.Red;
                        MessageBox.Show(str_adr_error, "attention !");
                    }
                    else if ((adr_last >= 0) && (a > adr_last))
                    {
                        this.textBoxAdrFirst.BackColor = System.Drawing.Color.Red;
                        MessageBox.Show(str_adr_start_end_default, "attention !");
                    }
                    else
                        this.textBoxAdrFirst.BackColor = System.Drawing.Color.Cyan;
                    break;
                default:
                    this.textBoxAdrFirst.BackColor = System.Drawing.Color.Yellow;
                    break;
            }
        }

        /// <summary>
        /// Stores the start address. adr_first is first set to -1 and changed only when the text
        /// parses to a value from 0 to 63 that does not exceed a valid adr_last. For example, "12"
        /// with adr_last 9 leaves -1, so the next scan start reports a start address error.
        /// </summary>
        private void textBoxAdrFirst_Leave(object sender, EventArgs e)
        {
            textBoxAdrFirst.BackColor = System.Drawing.Color.White;
            adr_first = -1;

            // An empty field leaves -1 and shows no message.
            if (textBoxAdrFirst.Text.Trim() == "")
                return;

            int a;
            try
            {
                a = int.Parse(textBoxAdrFirst.Text);
            }
            catch
            {
                a = -1;
            }
            textBoxAdrFirst.Select(0, 0);
            if ((a < 0) || (a > 63))
            {
                this.textBoxAdrFirst.BackColor = System.Drawing.Color.Red;
                // e is null when called from Finalise; the message box is then skipped, but the
                // field is still marked red.
                if (e != null)
                    MessageBox.Show(str_adr_error, "attention !");
            }
            else if ((adr_last >= 0) && (a > adr_last))
            {
                this.textBoxAdrFirst.BackColor = System.Drawing.Color.Red;
                if (e != null)
                    MessageBox.Show(str_adr_start_end_default, "attention !");
            }
            else
                adr_first = a;
        }

        private void textBoxAdrLast_Enter(object sender, EventArgs e)
        {
            textBoxAdrLast.BackColor = System.Drawing.Color.Cyan;
            textBoxAdrLast.Select(0, 0);
        }

        /// <summary>
        /// Same rules as the start field, except that an end below adr_first is refused; when
        /// adr_first is -1, any end from 0 to 63 passes.
        /// </summary>
        private void textBoxAdrLast_KeyDown(object sender, KeyEventArgs e)
        {
            int a;
            switch (e.KeyCode)
            {
                case Keys.Return:
                    try
                    {
                        a = int.Parse(textBoxAdrLast.Text);
                    }
                    catch
                    {
                        a = -1;
                    }
                    if ((a < 0) || (a > 63))
                    {
                        this.textBoxAdrLast.BackColor = System.Drawing.Color.Red;
                        MessageBox.Show(str_adr_error, "attention !");
                    }
                    else if (a < adr_first)
                    {
                        this.textBoxAdrLast.BackColor = System.Drawing.Color.Red;
                        MessageBox.Show(str_adr_start_end_default, "attention !");
                    }
                    else
                        this.textBoxAdrLast.BackColor = System.Drawing.Color.Cyan;
                    break;
                default:
                    this.textBoxAdrLast.BackColor = System.Drawing.Color.Yellow;
                    break;
            }
        }

        /// <summary>
        /// Stores the end address with the same pattern as textBoxAdrFirst_Leave: adr_last is set
        /// to -1 first and changed only for a valid value.
        /// </summary>
        private void textBoxAdrLast_Leave(object sender, EventArgs e)
        {
            textBoxAdrLast.BackColor = System.Drawing.Color.White;
            adr_last = -1;

            if (textBoxAdrLast.Text.Trim() == "")
                return;

            int a;
            try
            {
                a = int.Parse(textBoxAdrLast.Text);
            }
            catch
            {
                a = -1;
            }
            textBoxAdrLast.Select(0, 0);
            if ((a < 0) || (a > 63))
            {
                this.textBoxAdrLast.BackColor = System.Drawing.Color.Red;
                if (e != null)
                    MessageBox.Show(str_adr_error, "attention !");
            }
            else if (a < adr_first)
            {
                this.textBoxAdrLast.BackColor = System.Drawing.Color.Red;
                if (e != null)
                    MessageBox.Show(str_adr_start_end_default, "attention !");
            }
            else
                adr_last = a;
        }

        /// <summary>
        /// Static entry point that only reapplies the saved window position.
        /// </summary>
        public static void Initialise()
        {
            SetFormPos();
        }

        // restaure la position de la fenetre
        public static void SetFormPos()
        {
            // Does nothing until a window exists and a position has been saved.
            if ((form == null) || (strPos == null))
                return;

            int x, y;
            string chX = "0", chY = "0";

            int i;
            // The text before the first space is X and the trimmed rest is Y, so "120 45" gives
            // (120, 45). Without a space both stay "0", and any part that does not parse becomes
            // 0.
            if ((i = strPos.IndexOf(" ")) != -1)
            {
                chX = strPos.Substring(0, i);
                chY = strPos.Substring(i).Trim();
            }

            try
            {
                x = int.Parse(chX);
            }
            catch
            {
                x = 0;
            }
            try
            {
                y = int.Parse(chY);
            }
            catch
            {
                y = 0;
            }

            form.Location = new Point(x, y);
            // With StartPosition set to Manual, the Location assigned above is the one used when
            // the window is shown.
            form.StartPosition = FormStartPosition.Manual;
        }

        /// <summary>
        /// Stores any pending edits by calling the Leave handlers with null arguments, which skips
        /// their message boxes, and then saves the location in the "X Y" form that SetFormPos
        /// reads.
        /// </summary>
        public static void Finalise()
        {
            if (form != null)
            {
                form.textBoxListBaud_Leave(null, null);
                form.textBoxAdrFirst_Leave(null, null);
                form.textBoxAdrLast_Leave(null, null);
                form.numericUpDownSuivi_Leave(null, null);

                strPos = form.Location.X.ToString() + " " + form.Location.Y.ToString();
            }
        }

        /// <summary>
        /// Result for one port: its path and the display texts of the modules that answered.
        /// modulesList is what AfficheThreadTopologie shows.
        /// </summary>
        private class nodeTreeViewClass
        {
            public string path;
            public List<string> baudsList;
            public List<string> protocolesList;
            public List<string> modulesList;
        }

        /// <summary>
        /// Expanded state of one port node, matched by its text from one redraw to the next.
        /// </summary>
        private class ExpandedPortClass
        {
            public string path;
            public bool isExpanded;
        }

        /// <summary>
        /// Delegate types for the Invoke calls made from the worker thread.
        /// </summary>
        private delegate void GesProgressBarCallback(int increment);
        private delegate void EndThreadTopologieCallback();
        private delegate void AfficheThreadTopologieCallback();
        /// <summary>
        /// Indexed by the INDEX_ values; the three lists are created in the constructor and
        /// refilled by each scan pass.
        /// </summary>
        private List<nodeTreeViewClass>[] nodesList = new List<nodeTreeViewClass>[INDEX_MAX];
        /// <summary>
        /// Rebuilt on every redraw, before the port nodes are cleared.
        /// </summary>
        private List<ExpandedPortClass>[] ExpandedPortList = new List<ExpandedPortClass>[INDEX_MAX];

        readonly string[] BAUDRATES = { "38400", "115200", "19200", "9600" };

        /// <summary>
        /// This can change during a scan. The worker reads f_continu after each pass, so unchecking
        /// the box makes the current pass the last one.
        /// </summary>
        private void checkBoxContinu_Click(object sender, EventArgs e)
        {
            f_continu = false;
            if (checkBoxContinu.Checked == true)
                f_continu = true;
        }

        /// <summary>
        /// Selects the clicked node so the menu handlers can find it through IsSelected, and opens
        /// the menu only for level 2, the module nodes. The menu position adds the form location,
        /// the tree offset and the click location to place it near the cursor on screen.
        /// </summary>
        private void treeView_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            Point p = new Point(0, 0);

            treeView.SelectedNode = e.Node;
            if (e.Node.Level == 2)
            {
                p.X = Location.X + treeView.Location.X + e.Location.X;
                p.Y = Location.Y + treeView.Location.Y + e.Location.Y;
                contextMenuStrip1.Show(p);
            }
        }

        /// <summary>
        /// Separator that splits a module node text into the part holding the address and the part
        /// holding the module type.
        /// </summary>
        readonly char[] tiret = { '_' };
        /// <summary>
        /// Opens an Axe window for the selected module node. Only the first selected module found
        /// is handled: the f_OK flag stops all three loops once it is found, even when its text
        /// cannot be parsed.
        /// </summary>
        private void toolStripMenuAjoutAxe_Click(object sender, EventArgs e)
        {
            int i;
            string[] res;
            string moduleType = "";
            string adresse = "";
            int adrOrigine = 0;
            int x, y;
            bool f_OK = true;

            if ((t != null) && (t.IsAlive == true))
                return;

            for (i = 0; i < INDEX_MAX; i++)
            {
                if (f_OK == false)
                    break;

                foreach (TreeNode node in treeView.Nodes[i].Nodes)
                {
                    if (f_OK == false)
                        break;

                    foreach (TreeNode subNode in node.Nodes)
                    {
                        if (f_OK == false)
                            break;

                        if (subNode.IsSelected == true)
                        {
                            f_OK = false;
                            // A text without an underscore gives a single part and is ignored,
                            // which includes the console-mode F30xx entries.
                            res = subNode.Text.Split(tiret, StringSplitOptions.RemoveEmptyEntries);
                            if (res.Length >= 2)
                            {
                                // The address lies between the second character after the closing
                                // parenthesis and the first "EV". For "(Xon 9600 bauds)
                                // 12EVx_Mac3", x is 17, y is 19 and the address is 12.
                                x = res[0].IndexOf(")");
                                x += 2;
                                y = res[0].IndexOf("EV");
                                // A missing or misplaced "EV", or an address that does not parse,
                                // ends the search without opening anything.
                                if (y <= x)
                                    break;
                                try
                                {
                                    adrOrigine = int.Parse(res[0].Substring(x, y - x).Trim());
                                }
                                catch
                                {
                                    break;
                                }

                                // The type is the first three upper-case letters after the
                                // underscore. "Mac3" becomes "MAC", which puts "M" before the
                                // address, so the example gives "M12"; other types leave the
                                // address without a prefix.
                                moduleType = res[1].Trim();
                                moduleType = moduleType.ToUpper(); // pour if ultérieur
                                if (moduleType.Length >= 3)
                                    moduleType = moduleType.Substring(0, 3);
                                if (moduleType == "MAC")
                                    adresse = "M";

                                // Restores the Topologie window that the static form field points
                                // to before the new child window is shown.
                                form.WindowState = FormWindowState.Normal;
                                Axe axe = new Axe();
                                axe.MdiParent = MonMenu.form;
                                // éléments sélectionnés
                                axe.strAdresse = adresse + adrOrigine.ToString();

                                axe.Show();
                                Axe.listAxes.Add(axe);

                                // valeurs paramétrées par défaut
                                axe.strCde = "";
                                // These default display settings are assigned after Show and
                                // before axe.Initialise, which is called last.
                                axe.strPanels = "TRUE TRUE";
                                axe.strPos = "500 1";
                                axe.strVar3 = "b#status";
                                axe.strVar4 = "b#error";
                                axe.strVar5 = "#supply_voltage";
                                axe.strVar6 = "#torque_ratio";
                                axe.f_suivi = true;

                                // lancement de l'axe
                                axe.Initialise();
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Opens the single allowed Configuration window, preset for the selected module: its
        /// address, the one baud rate it answered at, its port family and port, and the xMac or Mac
        /// protocol.
        /// </summary>
        private void toolStripMenuItemConfigurerAxe_Click(object sender, EventArgs e)
        {
            // attention : un seul formulaire de configuration est autorisé
            if (Configuration.form != null)
                return;

            int i;
            string[] res;
            string moduleType = "";
            int adrOrigine = 0;
            int baudrate = 0;
            int x, y;
            bool f_OK;

            if ((t != null) && (t.IsAlive == true))
                return;

            f_OK = true;
            for (i = 0; i < INDEX_MAX; i++)
            {
                if (f_OK == false)
                    break;

                foreach (TreeNode node in treeView.Nodes[i].Nodes)
                {
                    if (f_OK == false)
                        break;

                    foreach (TreeNode subNode in node.Nodes)
                    {
                        if (f_OK == false)
                            break;

                        if (subNode.IsSelected == true)
                        {
                            f_OK = false;
                            res = subNode.Text.Split(tiret, StringSplitOptions.RemoveEmptyEntries);
                            if (res.Length >= 2)
                            {
                                x = res[0].IndexOf(")");
                                x += 2;
                                y = res[0].IndexOf("EV");
                                if (y <= x)
                                    break;
                                try
                                {
                                    adrOrigine = int.Parse(res[0].Substring(x, y - x).Trim());
                                }
                                catch
                                {
                                    break;
                                }
                                Configuration.adrOrigine = adrOrigine.ToString();
                                // The rate lies between the first space and "bauds": for "(Xon
                                // 9600 bauds) ...", x is 5, y is 10 and the trimmed text is 9600.
                                x = res[0].IndexOf(" ");
                                x++;
                                y = res[0].IndexOf("bauds");
                                if (y <= x)
                                    break;
                                try
                                {
                                    baudrate = int.Parse(res[0].Substring(x, y - x).Trim());
                                }
                                catch
                                {
                                    break;
                                }
                                Configuration.listBaudrates.Clear();
                                Configuration.listBaudrates.Add(baudrate.ToString());
                                Configuration.f_com = false;
                                Configuration.f_usb = false;
                                Configuration.f_eth = false;
                                Configuration.comSelection = null;
                                Configuration.usbSelection = null;
                                Configuration.ethSelection = null;
                                // i is the family index of the loop and node.Text is the port path
                                // shown at level 1, so only the family where the module was found
                                // is selected.
                                switch (i)
                                {
                                    case INDEX_COM:
                                        Configuration.f_com = true;
                                        Configuration.comSelection = node.Text;
                                        break;
                                    case INDEX_USB:
                                        Configuration.f_usb = true;
                                        Configuration.usbSelection = node.Text;
                                        break;
                                    case INDEX_ETH:
                                        Configuration.f_eth = true;
                                        Configuration.ethSelection = node.Text;
                                        break;
                                }

                                moduleType = res[1].Trim();
                                moduleType = moduleType.ToUpper(); // pour if ultérieur
                                if (moduleType.Length >= 3)
                                    moduleType = moduleType.Substring(0, 3);

                                // xMac is the default protocol; a type starting with MAC selects
                                // Mac instead.
                                Configuration.f_xMac = true;
                                Configuration.f_Mac = false;
                                if (moduleType == "MAC")
                                {
                                    Configuration.f_xMac = false;
                                    Configuration.f_Mac = true;
                                }
                                // Configuration.form is set here, and the check at the top of this
                                // method tests it.
                                Configuration.form = new Configuration();
                                Configuration.form.MdiParent = MonMenu.form;
                                Configuration.form.Show();
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Static helpers that lock or unlock the whole window from other code; they do nothing
        /// when the window is not open.
        /// </summary>
        public static void AllControlsEnable()
        {
            if (form != null)
                form.Enabled = true;
        }

        public static void AllControlsDisable()
        {
            if (form != null)
                form.Enabled = false;
        }

        /// <summary>
        /// Switches captions and messages to English when MonMenu.f_english is set; otherwise the
        /// French defaults stay. The constructor calls it right after InitializeComponent, before
        /// any message text is used.
        /// </summary>
        private void setLanguage()
        {
            if (MonMenu.f_english == false)
                return;

            // ------------------------------------- //
            // Changement des textes sellectionnés
            // ------------------------------------- //

            this.Text = "Network topology display";
            groupBoxParamCom.Text = "communication parameters";
            groupBoxPortsSelection.Text = "ports selection";
            checkBoxEth.Text = "ethernet";
            groupBoxTypesModulesEnabled.Text = "modules types";
            groupBoxSuivi.Text = "modules refresh process";
            groupBoxRefreshPeriod.Text = "refresh period";
            labelPeriodRange.Text = "(from 1 to 100)";
            groupBoxScrutation.Text = "modules scanning";
            buttonTopologie.Text = "start the scanning";
            groupBoxScrutationMode.Text = "scanning mode";
            checkBoxContinu.Text = "continuous scanning";
            groupBoxScrutationChamp.Text = "scanning zone";
            groupBox7.Text = "from address";
            groupBox6.Text = "to address";
            toolStripMenuItemAjoutAxe.Text = "Add an axis control";
            toolStripMenuItemAjoutAxe.ToolTipText = "add an axis control about the selected axis";
            toolStripMenuItemConfigurerAxe.Text = "Configure the selected axis";
            toolStripMenuItemConfigurerAxe.ToolTipText = "give a new address (and/or baurate) to the selected axis";

            // -----------------------------------------//
            // Sauvegarde des textes de remplacement  //
            // -----------------------------------------//

            str_baud_list_error_1 = str_baud_list_error_1_en;
            // The message fields are overwritten in place, so later handlers show English text
            // without checking the flag again.
            str_baud_list_error_2 = str_baud_list_error_2_en;
            str_adr_start_error = str_adr_start_error_en;
            str_adr_end_error = str_adr_end_error_en;
            str_adr_error = str_adr_error_en;
            str_adr_start_end_default = str_adr_start_end_default_en;
            str_button_scan_start = str_button_scan_start_en;
            str_button_scan_stop = str_button_scan_stop_en;
        }

        /// <summary>
        /// French message texts; setLanguage replaces them with the _en fields.
        /// </summary>
        private string str_baud_list_error_1 = "Attention: la liste des baudrates pour la recherche des modules est érronée !";
        private string str_baud_list_error_2 = "  dans la liste des baudrates n'est pas compris entre 300 et 115200 !";
        private string str_adr_start_error = "l'adresse de début de champ de scrutation est érronée !";
        private string str_adr_end_error = "l'adresse de fin de champ de scrutation est érronée !";
        private string str_adr_error = "l'adresse saisie n'est pas comprise entre 0 et 63 !";
        private string str_adr_start_end_default = "l'adresse de début du champ de scrutation est supérieure à l'adresse de fin du champ !";

        private string str_baud_list_error_1_en = "Attention: module scanning baudrates list in error !";
        private string str_baud_list_error_2_en = "  in the list is not a baudrate value between 300 and 115200 !";
        private string str_adr_start_error_en = "scanning start address in error !";
        private string str_adr_end_error_en = "scanning end address in error !";
        private string str_adr_error_en = "the entered address is not between 0 and 63 !";
        private string str_adr_start_end_default_en = "the scanning zone start address is upper the zone end address !";

        /// <summary>
        /// Button captions that buttonTopologie_Click and EndThreadTopologie switch between when a
        /// scan starts and ends.
        /// </summary>
        private string str_button_scan_start = "démarrer la scutation";
        private string str_button_scan_stop = "arrêter la scutation";
        private string str_button_scan_start_en = "start the scanning";
        private string str_button_scan_stop_en = "stop the scanning";
    }
}

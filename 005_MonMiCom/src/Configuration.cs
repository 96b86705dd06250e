/*
 * Provides a window that finds one module on the chosen ports, module types and baudrates, then
 * reprograms its address and baudrate. Static fields keep the settings between openings of the
 * window: Initialise fills in defaults, the constructor copies the fields into the controls, and
 * the text box handlers write edits back. buttonConfig_Click checks the inputs, loads the search
 * parameters into miCom and starts ThreadConfiguration. That thread probes addresses in
 * adrDeb..adrFin and sends "sad" then "sba" to the first module that answers. It then runs
 * EndThreadConfiguration on the UI thread, which probes the module again with only the new
 * baudrate and reports the result.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

using DaldeTia.Com;

namespace MonMiCom
{
    /// <summary>
    /// Outil de configuration des modules
    /// </summary>
    public class Configuration : Form
    {
        /// <summary>
        /// Finalise acts only while this is non-null, and Configuration_FormClosed sets it back to
        /// null.
        /// </summary>
        public static Configuration form;                      // "cette" forme

        /// <summary>
        /// Shared communication object; buttonConfig_Click overwrites its portsEnabled,
        /// typesModuleEnabled and baudratesEnabled before each search, and EndThreadConfiguration
        /// narrows baudratesEnabled to the new baudrate.
        /// </summary>
        public static MiCom miCom;

        /// <summary>
        /// Port flags mirror the check boxes; every handler and Initialise keep at least one of
        /// them true, falling back to COM.
        /// </summary>
        public static bool f_com;                              // validation des ports
        public static bool f_usb;
        public static bool f_eth;

        /// <summary>
        /// Module type flags; at least one stays true, falling back to xMAC.
        /// </summary>
        public static bool f_xMac;                             // validation des types de module
        public static bool f_Mac;

        /// <summary>
        /// Null means scan every address from 0 to 0x3F; a value limits the search to that single
        /// address. The Return and Leave handlers store the trimmed text, or null when it is empty.
        /// </summary>
        public static string adrOrigine;                       // paramètres de configuration
        /// <summary>
        /// A null selection makes the search use the generic family name ("COM", "USB" or "ETH")
        /// instead of a specific port.
        /// </summary>
        public static string comSelection;
        public static string usbSelection;
        public static string ethSelection;
        // liste courante des baudrates de recherche
        public static ArrayList listBaudrates = new ArrayList();
        /// <summary>
        /// Updated only when textBoxBaud holds a value from 300 to 115200; it is sent with the
        /// "sba" command and is the only baudrate tried when the module is probed again afterwards.
        /// </summary>
        public static string baudrate;

        /// <summary>
        /// Set to the module types group box at the end of the constructor.
        /// </summary>
        public static GroupBox typesModulesGroupBox;           // adresse de la groupBox

        /// <summary>
        /// Null until the first start; buttonConfig_Click uses IsAlive to decide whether a click
        /// starts a search or stops it.
        /// </summary>
        Thread t;                                              // le thread de configuration
        /// <summary>
        /// The thread reads this only at the top of each address iteration, so a stop takes effect
        /// between addresses, never in the middle of a dialogue.
        /// </summary>
        bool f_stopThread;
        /// <summary>
        /// Set by any key press in the baud list; textBoxListBaud_Leave rebuilds listBaudrates only
        /// while it is true.
        /// </summary>
        bool f_listBaudChanged;

        /// <summary>
        /// Search list used when listBaudrates is empty, tried in this order.
        /// </summary>
        readonly string[] BAUDRATES = new string[] {"38400", "115200", "19200", "9600"};

        /// <summary>
        /// Tells EndThreadConfiguration which failure to report: no module found at all, or a
        /// module that was found but no longer answers.
        /// </summary>
        bool f_detected;
        string adrConfig;                                      // textBoxAdr.Text, lu par le thread
        /// <summary>
        /// Inclusive address range scanned by the thread: 0..63 by default, or for example 12..12
        /// when the origin address is "12".
        /// </summary>
        int adrDeb, adrFin;

        // textes qui peuvent être modifiés 
        string str_adr_origine_error = "Attention: l'adresse d'origine du module est érronée !";
        /// <summary>
        /// Each French text has an _en twin, which setLanguage copies over it when English is
        /// selected.
        /// </summary>
        string str_adr_origine_error_en  = "Attention: original module address in error !";

        string str_baud_list_error_1 = "Attention: la liste des baudrates pour la recherche du module est érronée !";
        string str_baud_list_error_1_en = "Attention: module scanning baudrates list in error !";

        /// <summary>
        /// The text begins with spaces because it is appended to the offending entry, as in
        /// "500000" followed by this message.
        /// </summary>
        string str_baud_list_error_2 = "  dans la liste des baudrates n'est pas compris entre 300 et 115200 !";
        string str_baud_list_error_2_en = "  in the list is not a baudrate value between 300 and 115200 !";
          
        string str_adr_config_error_1 = "Attention: l'adresse de configuration est érronée !";
        string str_adr_config_error_1_en = "Attention: configuration address in error !";

        /// <summary>
        /// The range 0 to 63 matches the 0x3F limit tested by the address handlers and by
        /// buttonConfig_Click.
        /// </summary>
        string str_adr_config_error_2 = "l'adresse saisie n'est pas comprise entre 0 et 63 !";
        string str_adr_config_error_2_en = "the entered address is not between 0 and 63 !";

        string str_baud_config_error_1 = "Attention: le baudrate de configuration est érroné !";
        string str_baud_config_error_1_en = "Attention: configuration baudrate in error !";

        string str_baud_config_error_2 = "le baudrate saisi n'est pas compris entre 300 et 115200 !";
        string str_baud_config_error_2_en = "the entered baudrate is not between 300 and 115200 !";
        
        string str_button_config_start =  "démarrer la configuration";
        string str_button_config_start_en =  "start the configuration";

        string str_button_config_stop =  "arrêter la configuration";
        string str_button_config_stop_en =  "stop the configuration";

        string str_adr_config_failure = "la configuration de l'adresse a échoué !";
        string str_adr_config_failure_en = "address configuration failure !";

        string str_baud_config_failure = "la configuration du baudrate a échoué !";
        string str_baud_config_failure_en = "baudrate configuration failure !";

        string str_config_success = "succès de la configuration !";
        string str_config_success_en = "configuration success !";

        /// <summary>
        /// The success message is built as msg_1 + new address + msg_2 + baudrate; msg_2 begins
        /// with a newline, so the baudrate appears on a second line.
        /// </summary>
        string str_config_success_msg_1 = "le module répond maintenant à l'adresse ";
        string str_config_success_msg_1_en = "the module is working now with the address ";

        string str_config_success_msg_2 = "\nselon le baudrate ";
        string str_config_success_msg_2_en = "\nand with the baudrate ";

        string str_config_failure = "échec de la configuration !"; 
        string str_config_failure_en = "configuration failure !"; 

        /// <summary>
        /// Shown when a module answered the search but does not answer the probe at its new address
        /// and baudrate.
        /// </summary>
        string str_config_failure_msg_1 = "le module ne répond pas à sa nouvelle configuration!";
        string str_config_failure_msg_1_en = "the module doesn't work with the new configuration!"; 

        /// <summary>
        /// Shown when no address in the range answered "rv".
        /// </summary>
        string str_config_failure_msg_2 = "aucun module n'a pu être configuré sur le réseau!";
        string str_config_failure_msg_2_en = "no module has been configurated on the network!"; 

        /// <summary>
        /// Initialisation du composant Configuration
        /// </summary>
        public Configuration()
        {
            // Must run first: every later step uses the controls it creates.
            InitializeComponent();

            // Runs after InitializeComponent because it overwrites the texts the designer set.
            setLanguage();

            Parametres.Finalise();

            // The boxes are only ever checked here, because the designer leaves all of them
            // unchecked.
            if (f_com) {
                checkBoxCom.Checked = true;
                }

            if (f_usb) {
                checkBoxUsb.Checked = true;
                }

            if (f_eth) {
                checkBoxEth.Checked = true;
            }

            if (f_xMac) {
                checkBoxXMac.Checked = true;
                }

            if (f_Mac) {
                checkBoxMac.Checked = true;
                }

            // One entry per line, so textBoxListBaud.Lines gives the same entries back in
            // textBoxListBaud_Leave; entries stored as "error" appear as they are.
            foreach (string s in listBaudrates) {
                textBoxListBaud.Text = textBoxListBaud.Text + s + "\r\n";
                }

            textBoxAdrOrigine.Text = adrOrigine;

            textBoxComSelection.Text = comSelection;
            textBoxUsbSelection.Text = usbSelection;
            textBoxEthSelection.Text = ethSelection;

            textBoxBaud.Text = baudrate;

            // Locks the controls of the other windows while this tool is open;
            // Configuration_FormClosed unlocks them.
            MonMenu.AllControlsDisable();
            Topologie.AllControlsDisable();

            // When the options turn module types off, the group stays disabled and the xMac/Mac
            // flags cannot be changed here.
            if (Options.f_typesModulesEnabled == false)
                groupBoxTypesModulesEnabled.Enabled = false;

            typesModulesGroupBox = groupBoxTypesModulesEnabled;
            }


        /// <summary>
        /// "CLOSE" de la forme
        /// </summary>
        private void Configuration_FormClosed(object sender, FormClosedEventArgs e)
          {
          // If a search thread exists, ask it to stop and pump messages until it ends. The pumping
          // is needed because the thread calls Invoke on this form, and that call can only
          // complete while the UI thread processes messages; EndThreadConfiguration also runs
          // during this loop.
          if (t != null)
            {
            f_stopThread = true;
            while (t.IsAlive)
              Application.DoEvents();
            }

          // Saves any unconfirmed edits of the baud list and baudrate into the static fields
          // before the window goes away.
          Finalise();

          miCom.ReleaseAllModules();

          Parametres.Initialise();

          // Clearing this makes any later Finalise call do nothing.
          form = null;

          // libérartion variables
          adrOrigine = null;
          // The origin address and the port selections are reset on close, while the flags, the
          // baud list and the baudrate stay in the static fields for the next opening.
          comSelection = null;
          usbSelection = null;
          ethSelection = null;

          // Restarts the refresh that buttonConfig_Click stopped before the search.
          miCom.StartVisualComponentsRefresh();

          MonMenu.AllControlsEnable();
          Topologie.AllControlsEnable();
          }


        /// <summary>
        /// Action bouton configuration ON-OFF
        /// </summary>
        private void buttonConfig_Click(object sender, EventArgs e)
          {
          // test liste des baudrates
          ArrayList portsEnabled = new ArrayList();
          // Filled only after the address check passes.
          ArrayList typesEnabled;
          // f_ok stays true while inputs are valid; false cancels the start.
          bool f_ok = true;

          // configuration = arrêt
          if ((t != null) && t.IsAlive)
            {
            // A click during a search only asks the thread to stop; the button, progress bar and
            // inputs are reset by EndThreadConfiguration once the thread ends.
            f_stopThread = true;
            return;
            }

          // Clears the results of the previous run.
          textBoxPortUsed.Text = "";
          textBoxRep.Clear();

          // Stops the visual refresh so that it does not compete with the search for the ports;
          // Configuration_FormClosed restarts it.
          miCom.StopVisualComponentsRefresh();

          // libère tout sauf Console
          miCom.ReleaseAllModules();

// paramètres de recherche du module à configurer

          // adresses
          adrDeb = 0;
          // Default search range covers all 64 addresses, from 0 to 0x3F.
          adrFin = 0x3F;
          // With an origin address, the range shrinks to that one address; if parsing fails, f_ok
          // is false and the range is never used.
          if (adrOrigine != null)
            {
            try {
                adrDeb = int.Parse(adrOrigine);
              } 
            catch {
                MessageBox.Show(adrOrigine, str_adr_origine_error);
                f_ok = false;
                }
            // An address outside 0..0x3F is refused as KeyDown and Leave mark it, not probed.
            if (f_ok && (adrDeb < 0 || adrDeb > 0x3F))
                {
                MessageBox.Show(adrOrigine, str_adr_origine_error);
                f_ok = false;
                }
            adrFin = adrDeb;
            }

          if (f_ok)
            {
            // ports
            miCom.portsDisabled = new string[] {"CAN"};     // CAN forcément désactivé

            // CAN is always excluded. Each enabled port family adds either its typed selection or
            // its generic name; for example, COM and USB checked with no selections gives {"COM",
            // "USB"}.
            portsEnabled.Clear();
            // Falls back to COM, as the check box handlers do.
            if ((f_com == false) && (f_usb == false) && (f_eth == false)) {
                f_com = true;
                }

            if (f_com) {
                if (comSelection != null)
                    portsEnabled.Add(comSelection);
                else
                    portsEnabled.Add("COM"); 
                }

            if (f_usb) {
                if (usbSelection != null)
                    portsEnabled.Add(usbSelection);
                else
                    portsEnabled.Add("USB");  
                }

            if (f_eth) {
                if (ethSelection != null)
                    portsEnabled.Add(ethSelection);
                else
                    portsEnabled.Add("ETH");
                }

            miCom.portsEnabled = (string[])portsEnabled.ToArray(typeof(string));

            // types MAC
            typesEnabled = new ArrayList();
            typesEnabled.Clear();

            // Falls back to xMAC when neither type is selected.
            if ((f_xMac == false) && (f_Mac == false)) {
                f_xMac = true;
                }

            if (f_xMac) {
                typesEnabled.Add("xMAC");
                }

            if (f_Mac) {
                typesEnabled.Add("MAC");
                }

            miCom.typesModuleEnabled = (string[])typesEnabled.ToArray(typeof(string));

            // baudrates
            if (listBaudrates != null)
              {
              // Each entry must parse as an integer; textBoxListBaud_Leave has already replaced
              // out-of-range or unparsable entries with "error", so one bad line stops the start
              // here and shows that entry.
              foreach (string s in listBaudrates)
                {
                try
                  {
                  int.Parse(s);
                  }
                catch
                  {
                  MessageBox.Show(s, str_baud_list_error_1);
                  f_ok = false;
                  break;
                  }
                }
              }

            if (f_ok)
              {
              // An empty list means the default set of four baudrates is searched.
              if (listBaudrates.Count == 0)
                {
                miCom.baudratesEnabled = BAUDRATES;
                }
              else
                {
                miCom.baudratesEnabled = (string[])listBaudrates.ToArray(typeof(string));
                }

              // Red is how the address handlers mark an invalid address, and an empty box is
              // refused too. The address is checked before the baudrate, so at most one message is
              // shown.
              if ((textBoxAdr.BackColor == Color.Red) || (textBoxAdr.Text.Trim() == ""))
                {
                textBoxAdr.BackColor = Color.Red;
                MessageBox.Show(textBoxAdr.Text, str_adr_config_error_1);
                f_ok = false;
                }
              else if (textBoxBaud.BackColor == Color.Red)
                {
                MessageBox.Show(textBoxBaud.Text, str_baud_config_error_1);
                f_ok = false;
                }
              }
            }

          if (f_ok)
            {
            // The red button with the stop text shows that the next click stops the search;
            // Refresh repaints it at once, before the thread starts.
            buttonConfig.BackColor = Color.Red;
            buttonConfig.Text = str_button_config_stop;
            buttonConfig.Refresh();

            GesProgressBar(1);

            // The inputs stay locked while the thread runs, because it reads adrConfig, copied
            // here from textBoxAdr.Text, and baudrate.
            groupBoxParamCom.Enabled = false;
            // With both groups disabled, the user cannot change the values while the thread is
            // reading them.
            groupBoxParamConfiguration.Enabled = false;

            // Cleared before the thread starts, so that a stop left over from an earlier run does
            // not end the new search at once.
            f_stopThread = false;
            adrConfig = textBoxAdr.Text;
            // Runs the search off the UI thread; each UI update it makes goes through Invoke.
            t = new Thread(new ThreadStart(ThreadConfiguration));
            t.Start();
            }
          }


        /// <summary>
        /// Recherche et configuration
        /// </summary>
        void ThreadConfiguration()
          {
          // A zero result from DialogueModule is treated as success throughout this method.
          int cr;

          f_detected = false;

          // configure le premier module répondant dans la plage d'adresses donnée
          for (int ad = adrDeb; ad <= adrFin; ad ++)
            {
            string rep = "";
            int timeout = 0;

            // Stop requests are honoured only here, once per address, before that address is
            // probed.
            if (f_stopThread)
              break;
            // Invoke runs the progress step on the UI thread and waits for it, because the
            // progress bar may only be changed from that thread.
            this.Invoke(new GesProgressBarCallback(GesProgressBar), new object[] {1});

            // existe
            cr = miCom.DialogueModule(ad, "rv", ref rep, ref timeout);
            // The first address that answers "rv" is the one that gets configured.
            if (cr == 0)
              {
              f_detected = true;
              // configure l'adresse
              cr = miCom.DialogueModule(ad, "sad " + adrConfig.Trim(), ref rep, ref timeout);
              // If the new address is refused, the loop ends without trying the baudrate or any
              // other address.
              if (cr != 0)
                {
                MessageBox.Show(adrConfig, str_adr_config_failure);
                break;
                }
              // configure le baudrate
              cr = miCom.DialogueModule(int.Parse(adrConfig), "sba " + baudrate, ref rep, ref timeout);
              // The "sba" command above goes to the new address parsed from adrConfig, not to ad,
              // because "sad" has already succeeded. Both outcomes end the loop, so at most one
              // module is configured per run.
              if (cr == 0)
                {
                // fonctionne ?
                break;
                }
              else
                {
                MessageBox.Show(baudrate, str_baud_config_failure);
                break;
                }
              }
            }

          // Always runs, whether the loop stopped, failed or succeeded; the thread ends once this
          // synchronous call returns.
          this.Invoke(new EndThreadConfigurationCallback(EndThreadConfiguration));
          }

        private delegate void EndThreadConfigurationCallback();

        /// <summary>
        /// Runs on the UI thread after each search. It releases the modules, searches again using
        /// only the new baudrate, and probes the new address with "rv" to check that the change
        /// took effect, then puts the window back in its idle state.
        /// </summary>
        void EndThreadConfiguration()
          {
          int cr;
          string rep = "";
          int timeout = 0;
          // Stays 0 if textBoxAdr does not parse, because the catch below is empty.
          int adr = 0;

          int n;

          // A single-entry table, so the new configuration is checked only at the baudrate that
          // was just set.
          string[] baudratesTable = new string[] {baudrate};

          // libère tout sauf Console
          miCom.ReleaseAllModules();

          // cherche à joindre le module avec la nouvelle configuration
          miCom.baudratesEnabled = baudratesTable;

          try {
              adr = int.Parse(textBoxAdr.Text);
              }
          catch
            {
            }
          
          // The address comes from textBoxAdr.Text, which cannot have changed since adrConfig was
          // copied, because its group was disabled during the search.
          cr = miCom.DialogueModule(adr, "rv ", ref rep, ref timeout);

          if (cr == 0) { 
            // cherche à afficher le type du module détecté
            textBoxRep.Text = rep;

            // GetModuleInstalled reuses rep, and the text before its first space is shown as the
            // port used; for example, a reply "P1 rest" shows "P1". A reply with no space, or one
            // that starts with a space, leaves the box empty.
            cr = miCom.GetModuleInstalled(adr, ref rep);
            if (cr == 0)
              {
              n = rep.IndexOf(" ");
              if (n > 0)
                textBoxPortUsed.Text = rep.Substring(0, n);
              }


            // affiche le message de succès
            MessageBox.Show(str_config_success_msg_1 + textBoxAdr.Text + str_config_success_msg_2 + textBoxBaud.Text, 
                            str_config_success);
            }
          else
            {
            // This branch is also reached after a stop request, and it reports whether any module
            // answered before the stop.
            if (f_detected)
              {
              // affiche le message d'échec de la communication
              MessageBox.Show(str_config_failure_msg_1, str_config_failure);
              }
            else
              {
              // affiche le message d'échec de la détection
              MessageBox.Show(str_config_failure_msg_2, str_config_failure);
              }
            }

          // Puts the button back in start mode, matching the designer's colour.
          buttonConfig.BackColor = Color.Lime;
          buttonConfig.Text = str_button_config_start;

          // Passing 0 steps the bar once and then resets it to zero.
          GesProgressBar(0);

          groupBoxParamCom.Enabled = true;
          groupBoxParamConfiguration.Enabled = true;

          // Cleared so that a stop request made during this run cannot affect the next one.
          f_stopThread = false;
          }


        /// <summary>
        /// Pas barre de progression
        /// </summary>
        private delegate void GesProgressBarCallback(int increment);
        /// <summary>
        /// Each call advances by Step (2 in the designer) and wraps to zero on reaching Maximum,
        /// which is 100 by default, so about 50 probed addresses fill the bar. Calling it with 0
        /// resets the bar.
        /// </summary>
        void GesProgressBar(int increment)
          {
          progressBar1.PerformStep();

          if (progressBar1.Value == progressBar1.Maximum)
            progressBar1.Value = 0;

          if (increment == 0)
            progressBar1.Value = 0;
          }


        /// <summary>
        /// Copies the box state into f_com; if that leaves no port selected, COM is checked again,
        /// so unchecking the last port has no effect.
        /// </summary>
        private void checkBoxCom_Click(object sender, EventArgs e)
          {
          f_com = false;
          if (checkBoxCom.Checked)
            f_com = true;
          if ((f_com == false) && (f_usb == false) && (f_eth == false)) {
            f_com = true;
            checkBoxCom.Checked = true;
            }
          }

        /// <summary>
        /// If USB was the only port and is unchecked, COM is checked instead.
        /// </summary>
        private void checkBoxUsb_Click(object sender, EventArgs e)
        {
        f_usb = false;
        if (checkBoxUsb.Checked)
          f_usb = true;
        if ((f_com == false) && (f_usb == false) && (f_eth == false)) {
          f_com = true;
          checkBoxCom.Checked = true;
          }
        }

        /// <summary>
        /// If Ethernet was the only port and is unchecked, COM is checked instead.
        /// </summary>
        private void checkBoxEth_Click(object sender, EventArgs e)
        {
          f_eth = false;
          if (checkBoxEth.Checked)
            f_eth = true;
          if ((f_com == false) && (f_usb == false) && (f_eth == false)) {
            f_com = true;
            checkBoxCom.Checked = true;
          }
        }


        /// <summary>
        /// Unchecking xMac while Mac is also unchecked checks xMac again.
        /// </summary>
        private void checkBoxXMac_Click(object sender, EventArgs e)
        {
        f_xMac = false;
        if (checkBoxXMac.Checked)
          f_xMac = true;
        if ((f_xMac == false) && (f_Mac == false))
          {
          f_xMac = true;
          checkBoxXMac.Checked = true;
          }
        }

        /// <summary>
        /// If Mac was the only type and is unchecked, xMac is checked instead.
        /// </summary>
        private void checkBoxMac_Click(object sender, EventArgs e)
          {
          f_Mac = false;
          if (checkBoxMac.Checked)
            f_Mac = true;
          if ((f_xMac == false) && (f_Mac == false))
            {
            f_xMac = true;
            checkBoxXMac.Checked = true;
            }
          }

        /// <summary>
        /// Liste des baudrates
        /// </summary>
        private void textBoxListBaud_Enter(object sender, EventArgs e)
          {
          // The colours follow one pattern across these boxes: cyan with focus, yellow while
          // typing, white once left, and red when a value is invalid.
          textBoxListBaud.BackColor = Color.Cyan;
          // Places the caret at the start without selecting the text.
          textBoxListBaud.Select(0, 0);
          }

        private void textBoxListBaud_KeyDown(object sender, KeyEventArgs e)
          {
          textBoxListBaud.BackColor = Color.Yellow;
          f_listBaudChanged = true;
          }

        private void textBoxListBaud_Leave(object sender, EventArgs e)
          {
          // Rebuilds listBaudrates from the lines only after an edit, so focusing and leaving
          // without typing keeps the current list.
          if (f_listBaudChanged)
            {
            listBaudrates.Clear();

            // An emptied box becomes "38400"; the foreach below reads Lines again, so that value
            // enters the list.
            if (textBoxListBaud.Lines.Length == 0)
              textBoxListBaud.Text = "38400";

            foreach (string s in textBoxListBaud.Lines)
              {
              // Blank lines are skipped, so they never become entries.
              string str = s.Trim();
              if (str != "")
                {
                int n;
                try
                  {
                  n = int.Parse(str);
                  }
                catch
                  {
                  n = -1;
                  }
                // An out-of-range or unparsable line is stored as "error", which
                // buttonConfig_Click refuses to start with; for example, "250" and "abc" both
                // become "error".
                if ((n < 300) || (n > 115200))
                  {
                  // The event argument is null when this is called from Finalise, so the message
                  // box is shown only on a real Leave.
                  if (e != null)
                    MessageBox.Show(str + str_baud_list_error_2, "Attention !");
                  str = "error";
                  }
                listBaudrates.Add(str);
                }
              }
            }
          textBoxListBaud.BackColor = Color.White;
          textBoxListBaud.Select(0, 0);
          }


        /// <summary>
        /// Adresse
        /// </summary>
        private void textBoxAdr_Enter(object sender, EventArgs e)
          {
          textBoxAdr.BackColor = Color.Cyan;
          textBoxAdr.Select(0, 0);
          }

        private void textBoxAdr_KeyDown(object sender, KeyEventArgs e)
          {
          int adr;
          switch (e.KeyCode)
            {
            // Return checks the range 0 to 0x3F without storing anything; the text is read when
            // the search starts, and red marks it for buttonConfig_Click to refuse.
            case Keys.Return:
              try
                {
                adr = int.Parse(textBoxAdr.Text);
                }
              catch
                {
                adr = -1;
                }

              if (adr < 0 || adr > 0x3F)
                {
                textBoxAdr.BackColor = Color.Red;
                MessageBox.Show(str_adr_config_error_2, "attention !");
                }
              else
                {
                textBoxAdr.BackColor = Color.Cyan;
                }
              break;

            default:
              // Any other key turns the box yellow and removes a red mark, so the value must be
              // checked again on Return or Leave.
              textBoxAdr.BackColor = Color.Yellow;
              break;
            }
          }

        private void textBoxAdr_Leave(object sender, EventArgs e)
          {
          int adr;
          textBoxAdr.BackColor = Color.White;

          // An empty box stays white here, and buttonConfig_Click refuses it separately.
          if (textBoxAdr.Text.Trim() == "")
            return;

          try
            {
            adr = int.Parse(textBoxAdr.Text);
            }
          catch
            {
            adr = -1;
            }
          
          // The same range check as on Return, so that leaving with a bad value also marks the box
          // red.
          if (adr < 0 || adr > 0x3F)
            {
            textBoxAdr.BackColor = Color.Red;
            MessageBox.Show(str_adr_config_error_2, "attention !");
            }
          textBoxAdr.Select(0, 0);
          }


        /// <summary>
        /// Baudrate
        /// </summary>
        private void textBoxBaud_Enter(object sender, EventArgs e)
          {
          textBoxBaud.BackColor = Color.Cyan;
          textBoxBaud.Select(0, 0);
          }

        private void textBoxBaud_KeyDown(object sender, KeyEventArgs e)
          {
          int baud;
          switch (e.KeyCode)
            {
            case Keys.Return:
              try
                {
                baud = int.Parse(textBoxBaud.Text);
                }
              catch
                {
                baud = -1;
                }

              // An invalid value leaves the previous baudrate in place and marks the box red,
              // which buttonConfig_Click refuses.
              if (baud < 300 || baud > 115200)
                {
                textBoxBaud.BackColor = Color.Red;
                MessageBox.Show(str_baud_config_error_2, "attention !");
                }
              else
                {
                textBoxBaud.BackColor = Color.Cyan;
                // Only an accepted value reaches the shared baudrate.
                baudrate = textBoxBaud.Text;
                }
              break;

            default:
              textBoxBaud.BackColor = Color.Yellow;
              break;
            }
          }


        private void textBoxBaud_Leave(object sender, EventArgs e)
        {
        textBoxBaud.BackColor = Color.White;

        int baud;
        try
          {
          baud = int.Parse(textBoxBaud.Text);
          }
        catch
          {
          baud = -1;
          }
          
        // The same 300 to 115200 range as the baud list and the Return check.
        if (baud < 300 || baud > 115200)
          {
          textBoxBaud.BackColor = Color.Red;
          // The event argument is null when this is called from Finalise, which skips the message
          // box.
          if (e != null)
            MessageBox.Show(str_baud_config_error_2, "attention !");
          }
        else
          {
          baudrate = textBoxBaud.Text;
          }

        textBoxBaud.Select(0, 0);
        }


        /// <summary>
        /// Adresse d'orgine
        /// </summary>
        private void textBoxAdrOrigine_Enter(object sender, EventArgs e)
          {
          textBoxAdrOrigine.BackColor = Color.Cyan;
          textBoxAdrOrigine.Select(0, 0);
          }

        private void textBoxAdrOrigine_KeyDown(object sender, KeyEventArgs e)
          {
          int adr;
          switch (e.KeyCode)
            {
            case Keys.Return:
              // Stores the trimmed text, even if it is out of range, because buttonConfig_Click
              // checks it again before searching; an empty box becomes null, meaning scan all
              // addresses.
              adrOrigine = textBoxAdrOrigine.Text.Trim();
              if (adrOrigine == "")
                adrOrigine = null;

              // An empty origin is valid: it means the full range is searched.
              if (adrOrigine == null)
                {
                textBoxAdrOrigine.BackColor = Color.Cyan;
                break;
                }

              try
                {
                adr = int.Parse(adrOrigine);
                }
              catch
                {
                adr = -1;
                }

              if (adr < 0 || adr > 0x3F)
                {
                textBoxAdrOrigine.BackColor = Color.Red;
                MessageBox.Show(adrOrigine, str_adr_origine_error);
                }
              else
                {
                textBoxAdrOrigine.BackColor = Color.Cyan;
                }
              break;

            default:
              textBoxAdrOrigine.BackColor = Color.Yellow;
              break;
            }
          }

        private void textBoxAdrOrigine_Leave(object sender, EventArgs e)
          {
          int adr;
          textBoxAdrOrigine.BackColor = Color.White;
          // Leaving stores the value just as Return does, so the address is kept without pressing
          // Return.
          adrOrigine = textBoxAdrOrigine.Text.Trim();
          if (adrOrigine == "")
            adrOrigine = null;

          if (adrOrigine == null)
            return;

          try
            {
            adr = int.Parse(adrOrigine);
            }
          catch
            {
            adr = -1;
            }
          if (adr < 0 || adr > 0x3F)
            {
            textBoxAdrOrigine.BackColor = Color.Red;
            MessageBox.Show(adrOrigine, str_adr_origine_error);
            }
          textBoxAdrOrigine.Select(0, 0);
          }


        /// <summary>
        /// Port Com
        /// </summary>
        private void textBoxComSelection_Enter(object sender, EventArgs e)
          {
          textBoxComSelection.BackColor = Color.Cyan;
          textBoxComSelection.Select(0, 0);
          }

        private void textBoxComSelection_KeyDown(object sender, KeyEventArgs e)
          {
          switch (e.KeyCode)
            {
            case Keys.Return:
              // Port selections are not checked here; an empty box becomes null, so the generic
              // "COM" name is searched instead.
              comSelection = textBoxComSelection.Text.Trim();
              if (comSelection == "")
                comSelection = null;
              textBoxComSelection.BackColor = Color.Cyan;
              break;

            default:
              textBoxComSelection.BackColor = Color.Yellow;
              break;
            }
          }

        private void textBoxComSelection_Leave(object sender, EventArgs e)
          {
          textBoxComSelection.BackColor = Color.White;
          // Stores on leave as well as on Return.
          comSelection = textBoxComSelection.Text.Trim();
          if (comSelection == "")
            comSelection = null;
          textBoxComSelection.Select(0, 0);
          }
          

        /// <summary>
        /// Port Usb
        /// </summary>
        private void textBoxUsbSelection_Enter(object sender, EventArgs e)
        {
          textBoxUsbSelection.BackColor = Color.Cyan;
          textBoxUsbSelection.Select(0, 0);
        }

        private void textBoxUsbSelection_KeyDown(object sender, KeyEventArgs e)
        {
          switch (e.KeyCode)
          {
            case Keys.Return:
              // An empty box becomes null, so the generic "USB" name is searched.
              usbSelection = textBoxUsbSelection.Text.Trim();
              if (usbSelection == "")
                usbSelection = null;
              textBoxUsbSelection.BackColor = Color.Cyan;
              break;

            default:
              textBoxUsbSelection.BackColor = Color.Yellow;
              break;
          }
        }

        private void textBoxUsbSelection_Leave(object sender, EventArgs e)
        {
          textBoxUsbSelection.BackColor = Color.White;
          // Stores on leave as well as on Return.
          usbSelection = textBoxUsbSelection.Text.Trim();
          if (usbSelection == "")
            usbSelection = null;
          textBoxUsbSelection.Select(0, 0);
        }


      /// <summary>
      /// Port Eth
      /// </summary>
      private void textBoxEthSelection_Enter(object sender, EventArgs e)
      {
        textBoxEthSelection.BackColor = Color.Cyan;
        textBoxEthSelection.Select(0, 0);
      }

      private void textBoxEthSelection_KeyDown(object sender, KeyEventArgs e)
      {
        switch (e.KeyCode)
        {
          case Keys.Return:
            // An empty box becomes null, so the generic "ETH" name is searched.
            ethSelection = textBoxEthSelection.Text.Trim();
            if (ethSelection == "")
              ethSelection = null;
            textBoxEthSelection.BackColor = Color.Cyan;
            break;

          default:
            textBoxEthSelection.BackColor = Color.Yellow;
            break;
        }
      }

      private void textBoxEthSelection_Leave(object sender, EventArgs e)
      {
        textBoxEthSelection.BackColor = Color.White;
        // Stores on leave as well as on Return.
        ethSelection = textBoxEthSelection.Text.Trim();
        if (ethSelection == "")
          ethSelection = null;
        textBoxEthSelection.Select(0, 0);
      }



      /// <summary>
      /// Initialise les paramètres globaux
      /// </summary>
      public static void Initialise()
        {
        // Sets the same fallbacks that the search and the check boxes use: COM when no port is
        // selected, xMAC when no type is, and a one-entry list "38400" when the list is empty.
        if ((f_com == false) && (f_usb == false) && (f_eth == false)) {
          f_com = true;
          }

        if ((f_xMac == false) && (f_Mac == false))
          {
          f_xMac = true;
          }

        if (listBaudrates.Count == 0)
          {
          listBaudrates.Add("38400");
          }

        }

      /// <summary>
      /// Pour mémoriser les données non validées 
      /// </summary>
      public static void Finalise()
        {
          // Commits pending baud list and baudrate edits by running their Leave handlers with null
          // arguments, which suppresses the message boxes; the baud list changes only if it was
          // edited.
          if (Configuration.form != null)
                {
               Configuration.form.textBoxListBaud_Leave(null, null);
                Configuration.form.textBoxBaud_Leave(null, null);
                }
        }

        /// <summary>
        /// Does nothing unless English is selected; it then replaces the control texts and copies
        /// each _en message over its French twin, so it must run after InitializeComponent.
        /// </summary>
        private void setLanguage()
          {
            if (MonMenu.f_english == false)
              return;

            // textes
            this.Text = "One module configuration tool";

            groupBoxParamCom.Text = "original parameters"; 
            groupBoxAdrOrigine.Text = "address"; 
            groupBoxPortsSelection.Text = "ports selection";
            checkBoxEth.Text = "ethernet";
            groupBoxTypesModulesEnabled.Text = "module types";
            
            groupBoxParamConfiguration.Text = "configuration parameters";
            groupBoxAdr.Text = "new address"; 
            groupBoxBaud.Text = "new baudrate";

            groupBoxConfiguration.Text = "module configuration";
            groupBoxPortUsed.Text = "used port";
            buttonConfig.Text =  "configuration start";
            groupBoxRep.Text = "just configurated module reply";

            // messages
            str_adr_origine_error = str_adr_origine_error_en;
            str_baud_list_error_1 = str_baud_list_error_1_en;
            str_baud_list_error_2 = str_baud_list_error_2_en;
            str_adr_config_error_1 = str_adr_config_error_1_en;
            str_adr_config_error_2 = str_adr_config_error_2_en;
            str_baud_config_error_1 = str_baud_config_error_1_en;
            str_baud_config_error_2 = str_baud_config_error_2_en;
            str_button_config_start = str_button_config_start_en;
            str_button_config_stop = str_button_config_stop_en;
            str_adr_config_failure = str_adr_config_failure_en;
            str_baud_config_failure = str_baud_config_failure_en;
            str_config_success = str_config_success_en;
            str_config_success_msg_1 = str_config_success_msg_1_en;
            str_config_success_msg_2 = str_config_success_msg_2_en;
            str_config_failure = str_config_failure_en; 
            str_config_failure_msg_1 = str_config_failure_msg_1_en; 
            str_config_failure_msg_2 = str_config_failure_msg_2_en;
            }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container only when called from Dispose() and the container
            // exists, then lets the base form release the controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
          {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Configuration));
            this.buttonConfig = new System.Windows.Forms.Button();
            this.groupBoxParamConfiguration = new System.Windows.Forms.GroupBox();
            this.groupBoxAdr = new System.Windows.Forms.GroupBox();
            this.textBoxAdr = new System.Windows.Forms.TextBox();
            this.groupBoxBaud = new System.Windows.Forms.GroupBox();
            this.textBoxBaud = new System.Windows.Forms.TextBox();
            this.groupBoxPortUsed = new System.Windows.Forms.GroupBox();
            this.textBoxPortUsed = new System.Windows.Forms.TextBox();
            this.progressBar1 = new System.Windows.Forms.ProgressBar();
            this.groupBoxParamCom = new System.Windows.Forms.GroupBox();
            this.groupBoxAdrOrigine = new System.Windows.Forms.GroupBox();
            this.textBoxAdrOrigine = new System.Windows.Forms.TextBox();
            this.groupBoxTypesModulesEnabled = new System.Windows.Forms.GroupBox();
            this.checkBoxMac = new System.Windows.Forms.CheckBox();
            this.checkBoxXMac = new System.Windows.Forms.CheckBox();
            this.groupBoxPortsSelection = new System.Windows.Forms.GroupBox();
            this.textBoxEthSelection = new System.Windows.Forms.TextBox();
            this.textBoxUsbSelection = new System.Windows.Forms.TextBox();
            this.textBoxComSelection = new System.Windows.Forms.TextBox();
            this.checkBoxEth = new System.Windows.Forms.CheckBox();
            this.checkBoxCom = new System.Windows.Forms.CheckBox();
            this.checkBoxUsb = new System.Windows.Forms.CheckBox();
            this.groupBoxBauratesOrigine = new System.Windows.Forms.GroupBox();
            this.textBoxListBaud = new System.Windows.Forms.TextBox();
            this.panel5 = new System.Windows.Forms.Panel();
            this.groupBoxConfiguration = new System.Windows.Forms.GroupBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.groupBoxRep = new System.Windows.Forms.GroupBox();
            this.textBoxRep = new System.Windows.Forms.TextBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel6 = new System.Windows.Forms.Panel();
            this.panel7 = new System.Windows.Forms.Panel();
            this.panel8 = new System.Windows.Forms.Panel();
            this.groupBoxParamConfiguration.SuspendLayout();
            this.groupBoxAdr.SuspendLayout();
            this.groupBoxBaud.SuspendLayout();
            this.groupBoxPortUsed.SuspendLayout();
            this.groupBoxParamCom.SuspendLayout();
            this.groupBoxAdrOrigine.SuspendLayout();
            this.groupBoxTypesModulesEnabled.SuspendLayout();
            this.groupBoxPortsSelection.SuspendLayout();
            this.groupBoxBauratesOrigine.SuspendLayout();
            this.panel5.SuspendLayout();
            this.groupBoxConfiguration.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel4.SuspendLayout();
            this.groupBoxRep.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel8.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonConfig
            // 
            this.buttonConfig.BackColor = System.Drawing.Color.Lime;
            this.buttonConfig.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonConfig.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonConfig.Location = new System.Drawing.Point(25, 88);
            this.buttonConfig.Name = "buttonConfig";
            this.buttonConfig.Size = new System.Drawing.Size(108, 59);
            this.buttonConfig.TabIndex = 3;
            this.buttonConfig.Text = "démarrer la configuration";
            this.buttonConfig.UseVisualStyleBackColor = false;
            this.buttonConfig.Click += new System.EventHandler(this.buttonConfig_Click);
            // 
            // groupBoxParamConfiguration
            // 
            this.groupBoxParamConfiguration.Controls.Add(this.groupBoxAdr);
            this.groupBoxParamConfiguration.Controls.Add(this.groupBoxBaud);
            this.groupBoxParamConfiguration.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxParamConfiguration.Location = new System.Drawing.Point(10, 7);
            this.groupBoxParamConfiguration.Name = "groupBoxParamConfiguration";
            this.groupBoxParamConfiguration.Size = new System.Drawing.Size(156, 160);
            this.groupBoxParamConfiguration.TabIndex = 1;
            this.groupBoxParamConfiguration.TabStop = false;
            this.groupBoxParamConfiguration.Text = "paramètres de configuration";
            // 
            // groupBoxAdr
            // 
            this.groupBoxAdr.Controls.Add(this.textBoxAdr);
            this.groupBoxAdr.Location = new System.Drawing.Point(25, 31);
            this.groupBoxAdr.Name = "groupBoxAdr";
            this.groupBoxAdr.Size = new System.Drawing.Size(108, 45);
            this.groupBoxAdr.TabIndex = 1;
            this.groupBoxAdr.TabStop = false;
            this.groupBoxAdr.Text = "nouvelle adresse";
            // 
            // textBoxAdr
            // 
            this.textBoxAdr.Location = new System.Drawing.Point(26, 19);
            this.textBoxAdr.Name = "textBoxAdr";
            this.textBoxAdr.Size = new System.Drawing.Size(57, 20);
            this.textBoxAdr.TabIndex = 1;
            this.textBoxAdr.Enter += new System.EventHandler(this.textBoxAdr_Enter);
            this.textBoxAdr.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxAdr_KeyDown);
            this.textBoxAdr.Leave += new System.EventHandler(this.textBoxAdr_Leave);
            // 
            // groupBoxBaud
            // 
            this.groupBoxBaud.Controls.Add(this.textBoxBaud);
            this.groupBoxBaud.Location = new System.Drawing.Point(25, 84);
            this.groupBoxBaud.Name = "groupBoxBaud";
            this.groupBoxBaud.Size = new System.Drawing.Size(108, 45);
            this.groupBoxBaud.TabIndex = 16;
            this.groupBoxBaud.TabStop = false;
            this.groupBoxBaud.Text = "nouveau baudrate";
            // 
            // textBoxBaud
            // 
            this.textBoxBaud.Cursor = System.Windows.Forms.Cursors.SizeNS;
            this.textBoxBaud.Location = new System.Drawing.Point(26, 19);
            this.textBoxBaud.Name = "textBoxBaud";
            this.textBoxBaud.Size = new System.Drawing.Size(57, 20);
            this.textBoxBaud.TabIndex = 1;
            this.textBoxBaud.Text = "38400";
            this.textBoxBaud.Enter += new System.EventHandler(this.textBoxBaud_Enter);
            this.textBoxBaud.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxBaud_KeyDown);
            this.textBoxBaud.Leave += new System.EventHandler(this.textBoxBaud_Leave);
            // 
            // groupBoxPortUsed
            // 
            this.groupBoxPortUsed.Controls.Add(this.textBoxPortUsed);
            this.groupBoxPortUsed.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxPortUsed.Location = new System.Drawing.Point(25, 31);
            this.groupBoxPortUsed.Name = "groupBoxPortUsed";
            this.groupBoxPortUsed.Size = new System.Drawing.Size(108, 45);
            this.groupBoxPortUsed.TabIndex = 19;
            this.groupBoxPortUsed.TabStop = false;
            this.groupBoxPortUsed.Text = "port utilisé";
            // 
            // textBoxPortUsed
            // 
            this.textBoxPortUsed.BackColor = System.Drawing.Color.Gainsboro;
            this.textBoxPortUsed.Location = new System.Drawing.Point(26, 18);
            this.textBoxPortUsed.Name = "textBoxPortUsed";
            this.textBoxPortUsed.ReadOnly = true;
            this.textBoxPortUsed.Size = new System.Drawing.Size(57, 20);
            this.textBoxPortUsed.TabIndex = 0;
            // 
            // progressBar1
            // 
            this.progressBar1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.progressBar1.Cursor = System.Windows.Forms.Cursors.No;
            this.progressBar1.Location = new System.Drawing.Point(297, 188);
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Size = new System.Drawing.Size(355, 17);
            this.progressBar1.Step = 2;
            this.progressBar1.TabIndex = 11;
            // 
            // groupBoxParamCom
            // 
            this.groupBoxParamCom.Controls.Add(this.groupBoxAdrOrigine);
            this.groupBoxParamCom.Controls.Add(this.groupBoxTypesModulesEnabled);
            this.groupBoxParamCom.Controls.Add(this.groupBoxPortsSelection);
            this.groupBoxParamCom.Controls.Add(this.groupBoxBauratesOrigine);
            this.groupBoxParamCom.Location = new System.Drawing.Point(10, 7);
            this.groupBoxParamCom.Name = "groupBoxParamCom";
            this.groupBoxParamCom.Size = new System.Drawing.Size(256, 182);
            this.groupBoxParamCom.TabIndex = 1;
            this.groupBoxParamCom.TabStop = false;
            this.groupBoxParamCom.Text = "paramètres d\'origine";
            this.groupBoxParamCom.UseCompatibleTextRendering = true;
            // 
            // groupBoxAdrOrigine
            // 
            this.groupBoxAdrOrigine.Controls.Add(this.textBoxAdrOrigine);
            this.groupBoxAdrOrigine.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxAdrOrigine.Location = new System.Drawing.Point(173, 112);
            this.groupBoxAdrOrigine.Name = "groupBoxAdrOrigine";
            this.groupBoxAdrOrigine.Size = new System.Drawing.Size(68, 62);
            this.groupBoxAdrOrigine.TabIndex = 20;
            this.groupBoxAdrOrigine.TabStop = false;
            this.groupBoxAdrOrigine.Text = "adresse";
            // 
            // textBoxAdrOrigine
            // 
            this.textBoxAdrOrigine.Location = new System.Drawing.Point(11, 25);
            this.textBoxAdrOrigine.Name = "textBoxAdrOrigine";
            this.textBoxAdrOrigine.Size = new System.Drawing.Size(46, 20);
            this.textBoxAdrOrigine.TabIndex = 0;
            this.textBoxAdrOrigine.Enter += new System.EventHandler(this.textBoxAdrOrigine_Enter);
            this.textBoxAdrOrigine.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxAdrOrigine_KeyDown);
            this.textBoxAdrOrigine.Leave += new System.EventHandler(this.textBoxAdrOrigine_Leave);
            // 
            // groupBoxTypesModulesEnabled
            // 
            this.groupBoxTypesModulesEnabled.Controls.Add(this.checkBoxMac);
            this.groupBoxTypesModulesEnabled.Controls.Add(this.checkBoxXMac);
            this.groupBoxTypesModulesEnabled.Location = new System.Drawing.Point(10, 112);
            this.groupBoxTypesModulesEnabled.Name = "groupBoxTypesModulesEnabled";
            this.groupBoxTypesModulesEnabled.Size = new System.Drawing.Size(155, 62);
            this.groupBoxTypesModulesEnabled.TabIndex = 18;
            this.groupBoxTypesModulesEnabled.TabStop = false;
            this.groupBoxTypesModulesEnabled.Text = "types de module";
            // 
            // checkBoxMac
            // 
            this.checkBoxMac.AutoSize = true;
            this.checkBoxMac.Location = new System.Drawing.Point(14, 41);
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
            this.checkBoxXMac.Location = new System.Drawing.Point(14, 18);
            this.checkBoxXMac.Name = "checkBoxXMac";
            this.checkBoxXMac.Size = new System.Drawing.Size(52, 17);
            this.checkBoxXMac.TabIndex = 0;
            this.checkBoxXMac.Text = "xMac";
            this.checkBoxXMac.UseVisualStyleBackColor = true;
            this.checkBoxXMac.Click += new System.EventHandler(this.checkBoxXMac_Click);
            // 
            // groupBoxPortsSelection
            // 
            this.groupBoxPortsSelection.Controls.Add(this.textBoxEthSelection);
            this.groupBoxPortsSelection.Controls.Add(this.textBoxUsbSelection);
            this.groupBoxPortsSelection.Controls.Add(this.textBoxComSelection);
            this.groupBoxPortsSelection.Controls.Add(this.checkBoxEth);
            this.groupBoxPortsSelection.Controls.Add(this.checkBoxCom);
            this.groupBoxPortsSelection.Controls.Add(this.checkBoxUsb);
            this.groupBoxPortsSelection.Location = new System.Drawing.Point(10, 18);
            this.groupBoxPortsSelection.Name = "groupBoxPortsSelection";
            this.groupBoxPortsSelection.Size = new System.Drawing.Size(155, 90);
            this.groupBoxPortsSelection.TabIndex = 16;
            this.groupBoxPortsSelection.TabStop = false;
            this.groupBoxPortsSelection.Text = "sélection des ports";
            // 
            // textBoxEthSelection
            // 
            this.textBoxEthSelection.Location = new System.Drawing.Point(84, 64);
            this.textBoxEthSelection.Name = "textBoxEthSelection";
            this.textBoxEthSelection.Size = new System.Drawing.Size(65, 20);
            this.textBoxEthSelection.TabIndex = 13;
            this.textBoxEthSelection.Enter += new System.EventHandler(this.textBoxEthSelection_Enter);
            this.textBoxEthSelection.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxEthSelection_KeyDown);
            this.textBoxEthSelection.Leave += new System.EventHandler(this.textBoxEthSelection_Leave);
            // 
            // textBoxUsbSelection
            // 
            this.textBoxUsbSelection.Location = new System.Drawing.Point(84, 41);
            this.textBoxUsbSelection.Name = "textBoxUsbSelection";
            this.textBoxUsbSelection.Size = new System.Drawing.Size(65, 20);
            this.textBoxUsbSelection.TabIndex = 12;
            this.textBoxUsbSelection.Enter += new System.EventHandler(this.textBoxUsbSelection_Enter);
            this.textBoxUsbSelection.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxUsbSelection_KeyDown);
            this.textBoxUsbSelection.Leave += new System.EventHandler(this.textBoxUsbSelection_Leave);
            // 
            // textBoxComSelection
            // 
            this.textBoxComSelection.Location = new System.Drawing.Point(84, 18);
            this.textBoxComSelection.Name = "textBoxComSelection";
            this.textBoxComSelection.Size = new System.Drawing.Size(65, 20);
            this.textBoxComSelection.TabIndex = 11;
            this.textBoxComSelection.Enter += new System.EventHandler(this.textBoxComSelection_Enter);
            this.textBoxComSelection.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxComSelection_KeyDown);
            this.textBoxComSelection.Leave += new System.EventHandler(this.textBoxComSelection_Leave);
            // 
            // checkBoxEth
            // 
            this.checkBoxEth.AutoSize = true;
            this.checkBoxEth.Location = new System.Drawing.Point(14, 66);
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
            this.checkBoxCom.Location = new System.Drawing.Point(14, 20);
            this.checkBoxCom.Name = "checkBoxCom";
            this.checkBoxCom.Size = new System.Drawing.Size(74, 17);
            this.checkBoxCom.TabIndex = 1;
            this.checkBoxCom.Text = "Com/ Vpc";
            this.checkBoxCom.UseVisualStyleBackColor = true;
            this.checkBoxCom.Click += new System.EventHandler(this.checkBoxCom_Click);
            // 
            // checkBoxUsb
            // 
            this.checkBoxUsb.AutoSize = true;
            this.checkBoxUsb.Location = new System.Drawing.Point(14, 43);
            this.checkBoxUsb.Name = "checkBoxUsb";
            this.checkBoxUsb.Size = new System.Drawing.Size(45, 17);
            this.checkBoxUsb.TabIndex = 1;
            this.checkBoxUsb.Text = "Usb";
            this.checkBoxUsb.UseVisualStyleBackColor = true;
            this.checkBoxUsb.Click += new System.EventHandler(this.checkBoxUsb_Click);
            // 
            // groupBoxBauratesOrigine
            // 
            this.groupBoxBauratesOrigine.Controls.Add(this.textBoxListBaud);
            this.groupBoxBauratesOrigine.Location = new System.Drawing.Point(173, 19);
            this.groupBoxBauratesOrigine.Name = "groupBoxBauratesOrigine";
            this.groupBoxBauratesOrigine.Size = new System.Drawing.Size(68, 90);
            this.groupBoxBauratesOrigine.TabIndex = 15;
            this.groupBoxBauratesOrigine.TabStop = false;
            this.groupBoxBauratesOrigine.Text = "baudrates";
            // 
            // textBoxListBaud
            // 
            this.textBoxListBaud.Location = new System.Drawing.Point(11, 18);
            this.textBoxListBaud.Multiline = true;
            this.textBoxListBaud.Name = "textBoxListBaud";
            this.textBoxListBaud.Size = new System.Drawing.Size(45, 63);
            this.textBoxListBaud.TabIndex = 11;
            this.textBoxListBaud.Enter += new System.EventHandler(this.textBoxListBaud_Enter);
            this.textBoxListBaud.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxListBaud_KeyDown);
            this.textBoxListBaud.Leave += new System.EventHandler(this.textBoxListBaud_Leave);
            // 
            // panel5
            // 
            this.panel5.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.panel5.Controls.Add(this.groupBoxConfiguration);
            this.panel5.Location = new System.Drawing.Point(477, 6);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(175, 176);
            this.panel5.TabIndex = 15;
            // 
            // groupBoxConfiguration
            // 
            this.groupBoxConfiguration.Controls.Add(this.groupBoxPortUsed);
            this.groupBoxConfiguration.Controls.Add(this.buttonConfig);
            this.groupBoxConfiguration.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxConfiguration.Location = new System.Drawing.Point(9, 7);
            this.groupBoxConfiguration.Name = "groupBoxConfiguration";
            this.groupBoxConfiguration.Size = new System.Drawing.Size(156, 160);
            this.groupBoxConfiguration.TabIndex = 13;
            this.groupBoxConfiguration.TabStop = false;
            this.groupBoxConfiguration.Text = "configuration du module";
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.panel2.Controls.Add(this.groupBoxParamConfiguration);
            this.panel2.Location = new System.Drawing.Point(297, 6);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(175, 176);
            this.panel2.TabIndex = 1;
            // 
            // panel4
            // 
            this.panel4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.panel4.Controls.Add(this.groupBoxRep);
            this.panel4.Location = new System.Drawing.Point(6, 6);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(646, 57);
            this.panel4.TabIndex = 12;
            // 
            // groupBoxRep
            // 
            this.groupBoxRep.Controls.Add(this.textBoxRep);
            this.groupBoxRep.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxRep.Location = new System.Drawing.Point(10, 4);
            this.groupBoxRep.Name = "groupBoxRep";
            this.groupBoxRep.Size = new System.Drawing.Size(627, 45);
            this.groupBoxRep.TabIndex = 0;
            this.groupBoxRep.TabStop = false;
            this.groupBoxRep.Text = "réponse du module configuré";
            // 
            // textBoxRep
            // 
            this.textBoxRep.BackColor = System.Drawing.Color.Gainsboro;
            this.textBoxRep.Location = new System.Drawing.Point(8, 18);
            this.textBoxRep.Name = "textBoxRep";
            this.textBoxRep.ReadOnly = true;
            this.textBoxRep.Size = new System.Drawing.Size(613, 20);
            this.textBoxRep.TabIndex = 0;
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.panel1.Controls.Add(this.groupBoxParamCom);
            this.panel1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.panel1.Location = new System.Drawing.Point(6, 6);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(275, 199);
            this.panel1.TabIndex = 11;
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.panel3.Controls.Add(this.panel6);
            this.panel3.Controls.Add(this.progressBar1);
            this.panel3.Controls.Add(this.panel5);
            this.panel3.Controls.Add(this.panel1);
            this.panel3.Controls.Add(this.panel2);
            this.panel3.Location = new System.Drawing.Point(0, 0);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(655, 211);
            this.panel3.TabIndex = 12;
            // 
            // panel6
            // 
            this.panel6.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
            this.panel6.Location = new System.Drawing.Point(287, 0);
            this.panel6.Name = "panel6";
            this.panel6.Size = new System.Drawing.Size(5, 216);
            this.panel6.TabIndex = 16;
            // 
            // panel7
            // 
            this.panel7.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel7.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
            this.panel7.Location = new System.Drawing.Point(0, 211);
            this.panel7.Name = "panel7";
            this.panel7.Size = new System.Drawing.Size(661, 5);
            this.panel7.TabIndex = 17;
            // 
            // panel8
            // 
            this.panel8.Controls.Add(this.panel4);
            this.panel8.Location = new System.Drawing.Point(0, 216);
            this.panel8.Name = "panel8";
            this.panel8.Size = new System.Drawing.Size(655, 68);
            this.panel8.TabIndex = 18;
            // 
            // Configuration
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.ClientSize = new System.Drawing.Size(658, 284);
            this.Controls.Add(this.panel8);
            this.Controls.Add(this.panel7);
            this.Controls.Add(this.panel3);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Configuration";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Outil de configuration d\'un module";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.Configuration_FormClosed);
            this.groupBoxParamConfiguration.ResumeLayout(false);
            this.groupBoxAdr.ResumeLayout(false);
            this.groupBoxAdr.PerformLayout();
            this.groupBoxBaud.ResumeLayout(false);
            this.groupBoxBaud.PerformLayout();
            this.groupBoxPortUsed.ResumeLayout(false);
            this.groupBoxPortUsed.PerformLayout();
            this.groupBoxParamCom.ResumeLayout(false);
            this.groupBoxAdrOrigine.ResumeLayout(false);
            this.groupBoxAdrOrigine.PerformLayout();
            this.groupBoxTypesModulesEnabled.ResumeLayout(false);
            this.groupBoxTypesModulesEnabled.PerformLayout();
            this.groupBoxPortsSelection.ResumeLayout(false);
            this.groupBoxPortsSelection.PerformLayout();
            this.groupBoxBauratesOrigine.ResumeLayout(false);
            this.groupBoxBauratesOrigine.PerformLayout();
            this.panel5.ResumeLayout(false);
            this.groupBoxConfiguration.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel4.ResumeLayout(false);
            this.groupBoxRep.ResumeLayout(false);
            this.groupBoxRep.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.panel8.ResumeLayout(false);
            this.ResumeLayout(false);
          }
        #endregion

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox groupBoxParamConfiguration;
        private System.Windows.Forms.GroupBox groupBoxParamCom;
        private System.Windows.Forms.CheckBox checkBoxEth;
        private System.Windows.Forms.CheckBox checkBoxUsb;
        private System.Windows.Forms.CheckBox checkBoxCom;
        private System.Windows.Forms.TextBox textBoxBaud;
        private System.Windows.Forms.TextBox textBoxAdr;
        private System.Windows.Forms.TextBox textBoxListBaud;
        private System.Windows.Forms.Button buttonConfig;
        private System.Windows.Forms.GroupBox groupBoxAdr;
        private System.Windows.Forms.GroupBox groupBoxBaud;
        private System.Windows.Forms.GroupBox groupBoxPortsSelection;
        private System.Windows.Forms.GroupBox groupBoxBauratesOrigine;
        private System.Windows.Forms.ProgressBar progressBar1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.GroupBox groupBoxRep;
        private System.Windows.Forms.TextBox textBoxRep;
        private System.Windows.Forms.GroupBox groupBoxTypesModulesEnabled;
        private System.Windows.Forms.CheckBox checkBoxMac;
        private System.Windows.Forms.CheckBox checkBoxXMac;
        private System.Windows.Forms.GroupBox groupBoxPortUsed;
        private System.Windows.Forms.TextBox textBoxPortUsed;
        private System.Windows.Forms.TextBox textBoxComSelection;
        private System.Windows.Forms.GroupBox groupBoxConfiguration;
        private System.Windows.Forms.GroupBox groupBoxAdrOrigine;
        private System.Windows.Forms.TextBox textBoxAdrOrigine;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TextBox textBoxEthSelection;
        private System.Windows.Forms.TextBox textBoxUsbSelection;
        private System.Windows.Forms.Panel panel6;
        private System.Windows.Forms.Panel panel7;
        private System.Windows.Forms.Panel panel8;
        }
    }

/*
 * Drives slave modules reached through serial, CAN, USB or Ethernet drivers from one component. A
 * configuration list says which address may sit on which port, at which speed, with which protocol
 * and type, and going online turns each entry into a module bound to an open pipe that was found
 * by probing. A command for a module is sent through its pipe as a frame carrying the module's
 * relative address, and the address echo is stripped from the reply. Commands tagged /MAC23/ or
 * /MAC34/ are first translated from text into fixed-length hex frames, and their replies are
 * decoded back into text. listConfig and listModules stay index-aligned and pipes are shared by a
 * user count, so changes must go through the insert and release helpers. Settings come from
 * properties or from a sectioned text file that SaveConfig writes and LoadConfig reads back;
 * nearly every public member takes lockThis, reports failures through an event and can write a log
 * entry.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Text;
using System.Collections;
using System.IO;
using System.Reflection;
using System.Globalization;
using System.Resources;
using System.Runtime.InteropServices;
using System.Drawing.Design;
using System.Drawing;
using System.Windows.Forms;
using System.Threading;

namespace DaldeTia.Com               
{
    /// <summary>
    /// Component that owns the four driver objects and all module state; each instance manages its
    /// own configuration, pipes and modules. The toolbox bitmap attribute only sets the icon shown
    /// by the designer.
    /// </summary>
    [ToolboxBitmap(typeof(MiCom), "MiCom.ico")]
    public class MiCom : Component
    {
        private const string emptyString = "";
        private const string trueString = "true";
        private const string falseString = "false";

        /// <summary>
        /// Driver identifiers sit in bits 16 to 23 of every handle that Open returns, so a public
        /// handle is the driver's own handle plus one of these values; Dialogue and Close split it
        /// back with the masks 0x00FF0000 and 0x7F00FFFF. COM is 0, so a serial handle keeps its
        /// driver value unchanged.
        /// </summary>
        private const int N_DRIVER_COM = 0;
        private const int N_DRIVER_CAN = 0x10000;
        private const int N_DRIVER_USB = 0x20000;
        private const int N_DRIVER_ETH = 0x30000;

        /// <summary>
        /// Callback type used by the refresh timer; each registered delegate is called on its own
        /// tick, in list order.
        /// </summary>
        public delegate void DelegateVisualComponentsRefresh();

        /// <summary>
        /// Section headers of the configuration file. _LoadConfig compares a whole line with them,
        /// ignoring case, and _SaveConfig writes them in this order; a header that differs from
        /// these texts by more than case is not recognised as a section.
        /// </summary>
        private const string strRubrique1 = ":adresse de groupe";
        private const string strRubrique2 = ":charge le fichier de configuration avant la connexion au réseau";
        private const string strRubrique3 = ":liste de configuration des modules";
        private const string strRubrique4 = ":liste des baudrates";
        private const string strRubrique5 = ":liste des baudrates Can";
        private const string strRubrique6 = ":liste des protocoles";
        private const string strRubrique7 = ":liste des types de module";
        private const string strRubrique8 = ":liste des adresses de port";
        private const string strRubrique9 = ":liste des ports autorisés";
        private const string strRubrique10 = ":liste des ports inhibés";

        /// <summary>
        /// Indexes into Npas, KL and KR: GesPrefixe returns 1 for MAC23 and 2 for MAC34, and
        /// _DialogueMac subtracts one to get these values.
        /// </summary>
        private const int TYPE_MAC23 = 0;
        private const int TYPE_MAC34 = 1;

        private const int N_TOURSPARMIN = 3;
        private const int IMAX = 255;

        private const int MODE_ASCII = 0;
        private const int MODE_EXPERT = 1;

        /// <summary>
        /// Steps of the multi-transaction commands in _DialogueMac. Formatage stores one of these
        /// in typeReadParam when a command first needs a value read from the module, AnalyseParam
        /// stores that value, and the command is formatted again with the step still set; 0 means
        /// no read is pending.
        /// </summary>
        private const int N_READ_INOMINAL = 1;
        private const int N_READ_EEPROM1 = 2;
        private const int N_READ_EEPROM2 = 3;
        private const int N_READ_HIGH_SPEED = 4;
        private const int N_READ_COEFF_ACC = 5;

        /// <summary>
        /// NextInstanceID only grows, giving each instance a distinct InstanceID, while
        /// ClassInstanceCount goes down again when an instance is disposed.
        /// </summary>
        private static int NextInstanceID = 0;
        private static long ClassInstanceCount = 0;
        public readonly int InstanceID;

        private System.ComponentModel.IContainer components;

        private string MyDenomination = "";
        /// <summary>
        /// Set while an error notification handler runs; both error helpers return without raising
        /// while it is set, so a handler that itself fails a property write or a method call does
        /// not start a nested notification.
        /// </summary>
        private bool f_OnError;
        /// <summary>
        /// Guards all list and driver state. Monitor locks are re-entrant for the thread that holds
        /// them, which the code relies on: _SetOnLine calls _LoadConfig, and _DialogueModule calls
        /// _GetModule and _SetModule, and each of these takes this lock again.
        /// </summary>
        private object lockThis = new object();

        /// <summary>
        /// indexSuivi is the next delegate the timer will call; timeSuivi is the full refresh cycle
        /// in milliseconds, which Ges_timer1_interval shares out between the registered delegates.
        /// </summary>
        private int indexSuivi;
        private int timeSuivi;
        private List<DelegateVisualComponentsRefresh> listSuivi = new List<DelegateVisualComponentsRefresh>();
        private System.Windows.Forms.Timer timer1;

        /// <summary>
        /// Set by StopUploadFile and tested before each line in _UploadFile; StopUploadFile does
        /// not take the lock, so the flag can be set while an upload holds it.
        /// </summary>
        private bool f_StopUploadFile;

        /// <summary>
        /// Set by _SetOnLine and cleared by _SetOffLine and disposal; while it is false, SetModule
        /// and ReleaseModule change only the configuration list and never open or close a pipe.
        /// </summary>
        private bool f_isOnline;

        /// <summary>
        /// fichierConfig is read by _LoadConfig and fichierSaveConfig is written by _SaveConfig;
        /// when either is null or empty, the method that uses it returns an error code at once.
        /// rubriqueFichierConfigOnError holds the number of the section whose line the last load
        /// rejected, or 0 when none was rejected.
        /// </summary>
        private string fichierConfig;
        private string fichierSaveConfig;
        private int rubriqueFichierConfigOnError;
        private bool f_loadConfigOnSetOnLine;

        internal string name = "DrvMi";
        /// <summary>
        /// One object per transport. __Open, __Dialogue and __Close pick one of them by the driver
        /// identifier, and CloseAll asks all four to close.
        /// </summary>
        private DrvMiCom Com = new DrvMiCom();
        private DrvMiUsb Usb = new DrvMiUsb();
        private DrvMiCan Can = new DrvMiCan();
        private DrvMiEth Eth = new DrvMiEth();

        /// <summary>
        /// Group offset added to a module's relative address before it is masked into a frame; the
        /// accepted range is 0 to 0xF000.
        /// </summary>
        private int globalAdresse;

        /// <summary>
        /// Scratch lists of usable port names. The Get_Paths_ methods rebuild them before each
        /// new-pipe search, applying the enabled and disabled filters.
        /// </summary>
        ArrayList listCom = new ArrayList();
        ArrayList listCan = new ArrayList();
        ArrayList listUsb = new ArrayList();
        ArrayList listEth = new ArrayList();

        /// <summary>
        /// Values tried in order when a configuration line leaves the baud rate or the protocol
        /// open. The defaults allow only 38400 and XON on serial and USB, and 1000 on CAN.
        /// </summary>
        ArrayList listBaudrates = new ArrayList() { "38400" };
        ArrayList listBaudratesCan = new ArrayList() { "1000" };
        ArrayList listProtocoles = new ArrayList() { "XON" };
        /// <summary>
        /// Kept only to be read back and saved. What changes probing is the pair f_MacEnabled and
        /// f_xMacEnabled, which are set as names are accepted.
        /// </summary>
        ArrayList listTypes = new ArrayList() { "µMAC", "DMAC17", "DMAC23", "DMAC34", "BMAC", "BMAC_H" };
        /// <summary>
        /// Filters used by the Get_Paths_ methods. An empty enabled list allows every port that is
        /// not disabled; the default bare entries CAN and ETH in the disabled list switch those two
        /// transports off entirely.
        /// </summary>
        ArrayList listPortsEnabled = new ArrayList();
        ArrayList listPortsDisabled = new ArrayList() { "CAN", "ETH" };

        /// <summary>
        /// Five strings filled by GesMethodError after each wrapped call: the code, its text, the
        /// method name, the address and the argument.
        /// </summary>
        string[] lastError;

        /// <summary>
        /// These flags choose the discovery probe: f_xMacEnabled sends a plain 'NNRV' frame, and
        /// f_MacEnabled sends the '/MAC23/' form, which is tried after the plain one fails. Type
        /// names starting with 'M' set f_MacEnabled and the others set f_xMacEnabled; an empty type
        /// list falls back to f_xMacEnabled.
        /// </summary>
        private bool f_MacEnabled;
        private bool f_xMacEnabled = true;
        /// <summary>
        /// True until this instance writes its first log entry, which then starts with the session
        /// banner.
        /// </summary>
        private bool f_loggStart = true;
        /// <summary>
        /// Logging switches, set by loggingEnable or by a /keyword/ prefix in a command. f_loggAll
        /// traces every exchange, f_loggErr only the failing ones, and f_loggUsingComponent every
        /// property and method use. f_loggAllMac is set for the length of one translated exchange
        /// so that each underlying frame is traced too.
        /// </summary>
        private bool f_loggAll;
        private bool f_loggAllMac;
        private bool f_loggErr;
        private bool f_loggUsingComponent;
        private string logg1Str;
        private string logg2Str;
        private string logg3Str;
        /// <summary>
        /// Open connections, each with a count of the modules using it; a pipe is closed when its
        /// count drops to zero.
        /// </summary>
        private List<pipeClass> listPipes = new List<pipeClass>();
        /// <summary>
        /// Configured modules sorted by ascending address, with at most 256 entries. While online,
        /// listModules holds one entry per configuration at the same index, and _ReleaseModule
        /// removes both entries by that shared index.
        /// </summary>
        private List<configClass> listConfig = new List<configClass>();
        private List<moduleClass> listModules = new List<moduleClass>();
        /// <summary>
        /// Base address per port. A module's address minus the base of its port is the address put
        /// in the frame, so modules behind different ports can share low frame addresses.
        /// </summary>
        private List<portAdresseClass> listPortsAdresse = new List<portAdresseClass>();
        /// <summary>
        /// Text put in front of every command sent through a handle that the public Open opened
        /// with a non-empty prefix.
        /// </summary>
        private List<prefixeClass> listPrefixe = new List<prefixeClass>();

        /// <summary>
        /// Lists of accepted values; Ges_Baudrate_Line and Ges_Config_Line refuse any other number.
        /// The STR_ texts are used only as the advice part of write-property error messages.
        /// </summary>
        private readonly int[] BAUDRATES = { 300, 600, 1200, 2400, 4800, 9600, 19200, 38400, 115200, 125000 };
        private readonly string STR_BAUDRATES = "'300' '4800' '9600' '19200' '38400' '115200' '125000'";

        private readonly int[] BAUDRATES_CAN = { 10, 20, 50, 125, 250, 500, 800, 1000 };
        private readonly string STR_BAUDRATES_CAN = "'10' '20' '50' '125' '250' '500' '800' '1000'";

        private readonly string[] PROTOCOLES = { "XON", "CON" };
        private readonly string STR_PROTOCOLES = "'XON' 'CONSOLE'";

        /// <summary>
        /// Type names accepted in configuration and in the type list. Names beginning with 'M'
        /// count as MAC types when choosing the probe, and _DialogueModule gives such modules a
        /// /type/ prefix.
        /// </summary>
        private readonly string[] TYPES = { "µMAC", "DMAC17", "DMAC23", "DMAC34", "BMAC", "BMAC_H", "xMAC", "MAC23", "MAC34", "MAC", "F3005", "F3010", "F3015", "F30xx" };
        private readonly string STR_TYPES = "'µMac' 'DMAC17' 'DMAC23' 'DMAC34' 'BMAC' 'BMAC_H' 'xMAC' 'MAC23' 'MAC34' 'MAC' 'F3005' 'F3010' 'F3015' 'F30xx'";

        private readonly string STR_PORTS = "'COM' 'COM1...255' 'CAN' 'CAN1...2' 'USB' 'ETH'";

        /// <summary>
        /// Blanks and tabs split configuration lines; underscores split the reply to the RV probe
        /// into its fields.
        /// </summary>
        private readonly char[] separe = { ' ', '\t' };
        private readonly char[] tiret = { '_' };

        /// <summary>
        /// Per-type factors indexed by typeMac and used in the speed and time conversions of
        /// Formatage and Analyse. The two entries of KL are equal, as are the two of KR, so between
        /// the two types only Npas changes a result.
        /// </summary>
        private readonly uint[] Npas = { 10, 50 };

        private readonly uint[] KL = { 200, 200 };
        private readonly uint[] KR = { 120, 120 };

        /// <summary>
        /// Designer constructor. Adding the component to the container lets the owning form dispose
        /// it together with its other components.
        /// </summary>
        public MiCom(System.ComponentModel.IContainer container)
        {
            ///
            /// Requis pour la prise en charge du Concepteur de composants Windows
            ///
            container.Add(this);
            _MiCom();
            InstanceID = NextInstanceID++;
        }
        public MiCom()
        {
            ///
            /// Requis pour la prise en charge du Concepteur de composants Windows
            ///
            _MiCom();
            InstanceID = NextInstanceID++;
        }
        /// <summary>
        /// Shared construction: creates the components container first because the timer is created
        /// inside it, picks the log texts for the current culture and sets a refresh cycle of 1000
        /// ms. The timer is not started here.
        /// </summary>
        private void _MiCom()
        {
            //
            // Requis pour la prise en charge du Concepteur de composants Windows
            //
            InitializeComponent();

            ClassInstanceCount++;

            Langage();

            timeSuivi = 1000;
            timer1 = new System.Windows.Forms.Timer(components);
            timer1.Tick += new EventHandler(timer1_Tick);
        }
        /// <summary>
        /// Closes every driver connection and drops pipes and modules; the configuration lists and
        /// settings stay as they are.
        /// </summary>
        private void _DestroyMiCom()
        {
            CloseAll();
            f_isOnline = false;
            ClassInstanceCount--;
        }
        #region ==============================  Evenements  ====================================

        [LocalizedDescription("Description_OnErrorOnWriteProperty")]
        [LocalizedCategory("Category_error")]
        public event System.EventHandler<OnErrorOnWritePropertyNotificationArgs> OnErrorOnWriteProperty;
        [LocalizedDescription("Description_OnErrorOnUseMethode")]
        [LocalizedCategory("Category_error")]
        public event System.EventHandler<OnErrorOnUseMethodNotificationArgs> OnErrorOnUseMethod;

        #endregion


        #region ==============================  Propriétés  ====================================

        /// <summary>
        /// Number of instances constructed and not yet disposed, counted over all instances.
        /// </summary>
        public static long InstanceCount
        {
            get { return ClassInstanceCount; }
        }

        /// <summary>
        /// Reports the assembly that holds this class as its name, then '.dll version ', then its
        /// four-part version.
        /// </summary>
        [Category("Design")]
        [LocalizedDescription("Description_version")]
        [Browsable(true)]
        public string version
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  version");

                Assembly arr = System.Reflection.Assembly.GetExecutingAssembly();
                AssemblyName aname = arr.GetName();
                return aname.Name.ToString() + ".dll version " + aname.Version.ToString();
            }
        }

        /// <summary>
        /// In the designer the name comes from ToString, which returns base.ToString() in design
        /// mode, so the getter does not loop back through the override below. At run time a name
        /// that was never set reads as 'unknow'. Writing null is ignored.
        /// </summary>
        [Browsable(false)]
        public string DesignName
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  DesignName");

                if (DesignMode)
                {
                    MyDenomination = this.ToString();
                }
                else
                {
                    if (MyDenomination.Length == 0) MyDenomination = "unknow";
                }
                return MyDenomination;
            }
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  DesignName", DateTime.Now, null);

                if (value == null) return;
                MyDenomination = value;
            }
        }

        /// <summary>
        /// Outside the designer this returns DesignName, so an instance shows the name it was given
        /// wherever it is turned into text.
        /// </summary>
        public override string ToString()
        {
            return DesignMode ? base.ToString() : DesignName;
        }

        /// <summary>
        /// True from SetOnLine until SetOffLine or disposal.
        /// </summary>
        [Category("Design")]
        [Browsable(true)]
        [LocalizedDescription("Description_isOnLine")]
        public bool isOnLine
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  isOnLine");

                return f_isOnline;
            }
        }

        /// Liste des ports COM présent sur le système
        [Browsable(false)]
        public string[] portsComDetected
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  portsComDetected");

                string[] ret;
                // Every detected-port query runs under the lock, so it never overlaps a dialogue
                // or a probe held by another thread.
                lock (lockThis)
                {
                    ret = Com.availabledPorts;
                }
                return ret;
            }
        }

        /// Liste des ports Can présent sur le système
        [Browsable(false)]
        public string[] portsCanDetected
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  portsCanDetected");

                string[] ret;
                lock (lockThis)
                {
                    ret = Can.availabledPorts;
                }
                return ret;
            }
        }

        /// Liste des ports Usb présent sur le système
        [Browsable(false)]
        public string[] portsUsbDetected
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  portsUsbDetected");

                string[] ret;
                lock (lockThis)
                {
                    ret = Usb.availabledPorts;
                }
                return ret;
            }
        }

        /// Liste des ports Eth présent sur le système
        [Browsable(false)]
        public string[] portsEthDetected
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  portsEthDetected");

                string[] ret;
                lock (lockThis)
                {
                    ret = Eth.availabledPorts;
                }
                return ret;
            }
        }

        /// <summary>
        /// Each count asks the driver for its port list again, so it can differ from a list read
        /// earlier.
        /// </summary>
        [Browsable(false)]
        public int nbrPortsComDetected
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  nbrPortsComDetected");

                int ret;
                lock (lockThis)
                {
                    ret = Com.availabledPorts.Length;
                }
                return ret;
            }
        }

        /// Nombre de ports Can présents sur le système
        [Browsable(false)]
        public int nbrPortsCanDetected
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  nbrPortsCanDetected");

                int ret;
                lock (lockThis)
                {
                    ret = Can.availabledPorts.Length;
                }
                return ret;
            }
        }

        /// Nombre de ports Usb présents sur le système
        [Browsable(false)]
        public int nbrPortsUsbDetected
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  nbrPortsUsbDetected");

                int ret;
                lock (lockThis)
                {
                    ret = Usb.availabledPorts.Length;
                }
                return ret;
            }
        }

        /// Nombre de ports Eth présents sur le système
        [Browsable(false)]
        public int nbrPortsEthDetected
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  nbrPortsEthDetected");

                int ret;
                lock (lockThis)
                {
                    ret = Eth.availabledPorts.Length;
                }
                return ret;
            }
        }

        #endregion


        #region ============================  Configurations  ==================================

        /// <summary>
        /// One string per module that is bound to a pipe: address, pipe path, speed, protocol, and
        /// the type the module reported. Modules without a pipe are left out.
        /// </summary>
        [Browsable(false)]
        public string[] modulesInstalled
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  modulesInstalled");

                string[] ret;
                lock (lockThis)
                {
                    ret = Get_Modules_Installed();
                }
                return ret;
            }
        }

        // Liste des baudrates activés
        [LocalizedDescription("Description_baudratesEnabled")]
        [LocalizedCategory("Category_parametres_communication")]
        [Browsable(true)]
        [DefaultValue(new string[] { "38400" })]
        public string[] baudratesEnabled
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  baudratesEnabled");

                string[] ret;
                lock (lockThis)
                {
                    ret = (string[]) listBaudrates.ToArray(typeof(string));
                }
                return ret;
            }
            // Replaces the whole list. Each value is normalised by Ges_Baudrate_Line, so '09600'
            // is stored as '9600'; a value outside BAUDRATES is dropped with a notification while
            // the other values are still accepted.
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  baudratesEnabled", DateTime.Now, null);

                string baudrate;
                lock (lockThis)
                {
                    listBaudrates.Clear();
                    foreach (string str in value)
                    {
                        baudrate = Ges_Baudrate_Line(str);
                        if (baudrate != null)
                        {
                            listBaudrates.Add(baudrate);
                        }
                        else
                        {
                            GesWritePropertyError(1, "baudratesEnabled", str, STR_BAUDRATES);
                        }
                    }
                }
            }
        }

        // Liste des baudrates Can activés
        [LocalizedDescription("Description_baudratesCanEnabled")]
        [LocalizedCategory("Category_parametres_communication")]
        [Browsable(true)]
        [DefaultValue(new string[] { "1000" })]
        public string[] baudratesCanEnabled
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  baudratesCanEnabled");

                string[] ret;
                lock (lockThis)
                {
                    ret = (string[]) listBaudratesCan.ToArray(typeof(string));
                }
                return ret;
            }
            // Same rules as baudratesEnabled, checked against BAUDRATES_CAN.
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  baudratesCanEnabled", DateTime.Now, null);

                string baudrate;
                lock (lockThis)
                {
                    listBaudratesCan.Clear();
                    foreach (string str in value)
                    {
                        baudrate = Ges_BaudrateCan_Line(str);
                        if (baudrate != null)
                        {
                            listBaudratesCan.Add(baudrate);
                        }
                        else
                        {
                            GesWritePropertyError(2, "baudratesCanEnabled", str, STR_BAUDRATES_CAN);
                        }
                    }
                }
            }
        }

        // Liste des protocoles activés
        [LocalizedDescription("Description_protocolesEnabled")]
        [LocalizedCategory("Category_parametres_communication")]
        [Browsable(true)]
        [DefaultValue(new string[] { "XON" })]
        public string[] protocolesEnabled
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  protocolesEnabled");

                string[] ret;
                lock (lockThis)
                {
                    ret = (string[])listProtocoles.ToArray(typeof(string));
                }
                return ret;
            }
            // Only the first three characters are compared, so 'console' is stored as 'CON' and
            // 'xon' as 'XON'.
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  protocolesEnabled", DateTime.Now, null);

                string protocole;
                lock (lockThis)
                {
                    listProtocoles.Clear();
                    foreach (string str in value)
                    {
                        protocole = Ges_Protocole_Line(str);
                        if (protocole != null)
                        {
                            listProtocoles.Add(protocole);
                        }
                        else
                        {
                            GesWritePropertyError(3, "protocolesEnabled", str, STR_PROTOCOLES);
                        }
                    }
                }
            }
        }

        // Liste des types de module activés
        [LocalizedDescription("Description_typesModuleEnabled")]
        [LocalizedCategory("Category_parametres_communication")]
        [Browsable(true)]
        [DefaultValue(new string[] { "µMac", "DMAC17", "DMAC23", "DMAC34", "BMAC", "BMAC_H" })]
        public string[] typesModuleEnabled
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  typesModuleEnabled");

                string[] ret;
                lock (lockThis)
                {
                    ret = (string[])listTypes.ToArray(typeof(string));
                }
                return ret;
            }
            // Both MAC flags are cleared first and set again by Ges_TypeModule_Line for each
            // accepted name, so the flags follow the new list; if no name is accepted, plain
            // probing is switched back on.
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  typesModuleEnabled", DateTime.Now, null);

                string type;
                lock (lockThis)
                {
                    listTypes.Clear();
                    f_MacEnabled = false;
                    f_xMacEnabled = false;
                    foreach (string str in value)
                    {
                        type = Ges_TypeModule_Line(str);
                        if (type != null)
                        {
                            listTypes.Add(type);
                        }
                        else
                        {
                            GesWritePropertyError(4, "typesModuleEnabled", str, STR_TYPES);
                        }
                    }
                    if (listTypes.Count == 0) f_xMacEnabled = true;
                }
            }
        }

        // Liste des ports autorisés
        [LocalizedDescription("Description_portsEnabled")]
        [LocalizedCategory("Category_parametres_communication")]
        [Browsable(true)]
        [DefaultValue(new string[] { })]
        public string[] portsEnabled
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  portsEnabled");

                string[] ret;
                lock (lockThis)
                {
                    ret = (string[])listPortsEnabled.ToArray(typeof(string));
                }
                return ret;
            }
            // Values are normalised by Ges_Path: 'com03' becomes 'COM3' and any name starting with
            // 'eth' becomes 'ETH'. A bare transport name such as 'COM' here enables every port of
            // that transport.
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  portsEnabled", DateTime.Now, null);

                string port;
                lock (lockThis)
                {
                    listPortsEnabled.Clear();
                    foreach (string str in value)
                    {
                        port = Ges_Path(str);
                        if (port != null)
                        {
                            listPortsEnabled.Add(port);
                        }
                        else
                        {
                            GesWritePropertyError(5, "portsEnabled", str, STR_PORTS);
                        }

                    }
                }
            }
        }

        // Liste des ports inhibés
        [LocalizedDescription("Description_portsDisabled")]
        [LocalizedCategory("Category_parametres_communication")]
        [Browsable(true)]
        [DefaultValue(new string[] { "CAN", "ETH" })]
        public string[] portsDisabled
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  portsDisabled");

                string[] ret;
                lock (lockThis)
                {
                    ret = (string[])listPortsDisabled.ToArray(typeof(string));
                }
                return ret;
            }
            // A bare transport name here, such as the default 'CAN', makes the matching Get_Paths_
            // method return no port at all.
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  portsDisabled", DateTime.Now, null);

                string port;
                lock (lockThis)
                {
                    listPortsDisabled.Clear();
                    foreach (string str in value)
                    {
                        port = Ges_Path(str);
                        if (port != null)
                        {
                            listPortsDisabled.Add(port);
                        }
                        else
                        {
                            GesWritePropertyError(6, "portsDisabled", str, STR_PORTS);
                        }
                    }
                }
            }
        }

        // Liste des adresses de ports reparties
        [LocalizedDescription("Description_portsAddress")]
        [LocalizedCategory("Category_parametres_communication")]
        [Browsable(true)]
        [DefaultValue(new string[] { })]
        public string[] portsAddress
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  portsAddress");

                string[] ret; ;
                lock (lockThis)
                {
                    ret = Get_PortsAdresse();
                }
                return ret;
            }
            // Each entry is 'path base' separated by blanks or tabs, for example 'COM3 32', with a
            // base from 0 to 0xF000. The list is cleared first, so rejected entries are simply
            // missing afterwards.
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  portsAddress", DateTime.Now, null);

                portAdresseClass portAdresse;
                lock (lockThis)
                {
                    listPortsAdresse.Clear();
                    foreach (string str in value)
                    {
                        portAdresse = Ges_PortAdresse_Line(str);
                        if (portAdresse != null)
                        {
                            listPortsAdresse.Add(portAdresse);
                        }
                        else
                        {
                            GesWritePropertyError(7, "portsAddress", str, STR_PORTS);
                        }
                    }
                }
            }
        }

        // Adresse de group des appels du maître aux modules esclaves
        [LocalizedDescription("Description_groupAddress")]
        [LocalizedCategory("Category_parametres_communication")]
        [Browsable(true)]
        [DefaultValue(0)]
        public int groupAddress
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  groupAddress");

                return globalAdresse;
            }
            // A rejected value is reported as 8 hex digits and the previous value is kept.
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  groupAddress", DateTime.Now, null);

                if (value < 0 || value > 0xF000)
                {
                    GesWritePropertyError(8, "groupAddress", value.ToString("X8"), "");
                    return;
                }
                globalAdresse = value;
            }
        }

        [LocalizedDescription("Description_configModules")]
        [LocalizedCategory("Category_parametres_communication")]
        [Browsable(true)]
        public string[] configModules
        {
            // Lines in the same format as the module section of the configuration file, with the
            // address first and open fields left out.
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  groupAddress");

                string[] ret;
                lock (lockThis)
                {
                    ret = Get_Config();
                }
                return ret;
            }
        }


        #endregion


        #region ==============================  Modes  =========================================

        [LocalizedCategory("Category_fichier_configuration")]
        [LocalizedDescription("Description_loadConfigOnSetOnLine")]
        [Browsable(true)]
        [DefaultValue(false)]
        public bool loadConfigOnSetOnLine
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  loadConfigOnSetOnLine");

                return f_loadConfigOnSetOnLine;
            }
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  loadConfigOnSetOnLine", DateTime.Now, null);

                f_loadConfigOnSetOnLine = value;
            }
        }

        [LocalizedDescription("Description_configFileName")]
        [LocalizedCategory("Category_fichier_configuration")]
        [DefaultValue(null)]
        [Browsable(true)]
        public string configFileName
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  configFileName");

                return fichierConfig;
            }
            // Null or empty clears the name. An existing file is accepted as it is; a missing one
            // is accepted only if it can be created, and the test file is deleted again.
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  configFileName", DateTime.Now, null);

                bool f_erreur = false;
                lock (lockThis)
                {
                    if (value == emptyString || value == null)
                    {
                        fichierConfig = value;
                        return;
                    }
                    else if (!File.Exists(value))
                    {
                        try
                        {
                            // Creating and then deleting a file is how the path is checked; an
                            // exception at either step rejects the name and keeps the old one.
                            StreamWriter monStreamWriter = File.CreateText(value);
                            using (monStreamWriter) { }
                            File.Delete(value);
                        }
                        catch { f_erreur = true; }
                    }
                    if (!f_erreur)
                    {
                        fichierConfig = value;
                        return;
                    }
                }
                GesWritePropertyError(10, "configFileName", value, "");
            }
        }

        [LocalizedDescription("Description_configSaveFileName")]
        [LocalizedCategory("Category_fichier_configuration")]
        [DefaultValue(null)]
        [Browsable(true)]
        public string configSaveFileName
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  configSaveFileName");

                return fichierSaveConfig;
            }
            // Same checks as configFileName, for the file that _SaveConfig writes.
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  configSaveFileName", DateTime.Now, null);

                bool f_erreur = false;
                lock (lockThis)
                {
                    if (value == emptyString || value == null)
                    {
                        fichierSaveConfig = value;
                        return;
                    }
                    else if (!File.Exists(value))
                    {
                        try
                        {
                            StreamWriter monStreamWriter = File.CreateText(value);
                            using (monStreamWriter) { }
                            File.Delete(value);
                        }
                        catch { f_erreur = true; }
                    }
                    if (!f_erreur)
                    {
                        fichierSaveConfig = value;
                        return;
                    }
                }
                GesWritePropertyError(11, "configSaveFileName", value, "");
            }
        }

        /// <summary>
        /// Works as a designer button: it always reads false, and writing true runs a load.
        /// RefreshProperties.All makes the property grid read every property again, so the loaded
        /// values show at once.
        /// </summary>
        [LocalizedDescription("Description_loadConfigFromConfigFile")]
        [LocalizedCategory("Category_fichier_configuration")]
        [Browsable(true)]
        [DefaultValue(false)]
        [RefreshPropertiesAttribute(RefreshProperties.All)]
        public bool loadConfigFromConfigFile
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  loadConfigFromConfigFile");

                return false;
            }
            set
            {
                int err = 0;

                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  loadConfigFromConfigFile", DateTime.Now, null);

                if (value)
                {
                    err = _LoadConfig();
                    switch (err)
                    {
                        case 0: break;
                        // 1008 is 0x03F0, the code _LoadConfig returns when a section line is
                        // rejected; the number of that section is then put into the message.
                        case 1008: GesWritePropertyError(13, "loadConfigFromConfigFile", "", rubriqueFichierConfigOnError.ToString("D")); break;
                        default: GesWritePropertyError(12, "loadConfigFromConfigFile", "", ""); break;
                    }
                }
            }
        }

        /// <summary>
        /// Same button pattern as loadConfigFromConfigFile: writing true saves to
        /// configSaveFileName, and false does nothing.
        /// </summary>
        [LocalizedDescription("Description_saveConfigToConfigFile")]
        [LocalizedCategory("Category_fichier_configuration")]
        [Browsable(true)]
        [DefaultValue(false)]
        public bool saveConfigToConfigFile
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  saveConfigToConfigFile");

                return false;
            }
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  saveConfigToConfigFile", DateTime.Now, null);

                if (value && _SaveConfig() != 0)
                {
                    GesWritePropertyError(14, "saveConfigToConfigFile", "", "");
                }
            }
        }

        [LocalizedCategory("Category_fichier_configuration")]
        [LocalizedDescription("Description_configFileReport")]
        [Browsable(true)]
        public int configFileReport
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  configFileReport");

                return rubriqueFichierConfigOnError;
            }
        }

        /// <summary>
        /// Stored in milliseconds and shown in tenths of a second: 10 gives a cycle of 1000 ms, and
        /// values from 1 to 100 are accepted.
        /// </summary>
        [LocalizedCategory("Category_rafraichissement")]
        [LocalizedDescription("Description_visualComponentsRefreshPeriod")]
        [Browsable(true)]
        [DefaultValue(10)]
        public int visualComponentsRefreshPeriod
        {
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  visualComponentsRefreshPeriod");

                return timeSuivi / 100;
            }
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  visualComponentsRefreshPeriod", DateTime.Now, null);

                if (value < 1 || value > 100)
                {
                    GesWritePropertyError(15, "visualComponentsRefreshPeriod", value.ToString("D"), "");
                }
                else
                {
                    timeSuivi = value * 100;
                }
                // Called even after a rejected value; timeSuivi is then unchanged, so the interval
                // stays the same.
                Ges_timer1_interval();
            }
        }


        #endregion


        #region ==============================  Logg  ==========================================

        [LocalizedDescription("Description_loggingEnabled")]
        [LocalizedCategory("Category_parametres_logging")]
        [Browsable(true)]
        [DefaultValue("OFF")]
        public string loggingEnable
        {
            // Priority: component logging together with all-traffic logging reads 'All', then
            // component logging alone, then all traffic, then errors only.
            get
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, null, DateTime.Now, "Getting  loggingEnable");

                if (f_loggAll && f_loggUsingComponent) return "All";
                if (f_loggUsingComponent) return "OnUsingComponent";
                if (f_loggAll) return "OnAllCommunication";
                if (f_loggErr) return "OnCommunicationError";
                return "OFF";
            }
            // Only the first three letters count, ignoring case. 'ONU...' adds component logging
            // without touching traffic logging. Every other word first clears both traffic
            // switches: 'ALL' turns on component and all-traffic logging, 'ONA' all traffic, 'ONC'
            // errors only, and 'OFF' also clears component logging. An unknown word still clears
            // traffic logging.
            set
            {
                if (f_loggUsingComponent) _Logg(DateTime.Now, "Setting  loggingEnable", DateTime.Now, null);

                string val = value.ToUpper();
                try
                {
                    if ((string.Compare(val, 0, "ONU", 0, 3, true) == 0)) { f_loggUsingComponent = true; return; }
                    f_loggAll = false;
                    f_loggErr = false;
                    if ((string.Compare(val, 0, "ALL", 0, 3, true) == 0))
                    {
                        f_loggUsingComponent = true;
                        f_loggAll = true;
                        return;
                    }
                    if ((string.Compare(val, 0, "ONA", 0, 3, true) == 0))
                    {
                        f_loggAll = true;
                        return;
                    }
                    if ((string.Compare(val, 0, "ONC", 0, 3, true) == 0))
                    {
                        f_loggErr = true;
                        return;
                    }
                    if ((string.Compare(val, 0, "OFF", 0, 3, true) == 0))
                    {
                        f_loggUsingComponent = false;
                        return;
                    }
                }
                catch { }
            }
        }

        #endregion


        #region ===================  Méthodes "configuration"  =================================

        // Passer le système en marche. Les fichiers de configuration sont interprétés
        public int SetOnLine()
        {
            return GesMethodError(_SetOnLine(), "SetOnLine()");
        }
        /// <summary>
        /// Closes everything, marks the component online, reloads the file when asked to, then
        /// probes each configuration in order so that listModules is rebuilt at the same indexes as
        /// listConfig. A configuration whose module does not answer still gets an entry with a null
        /// pipe, so the result is 0 even when nothing answers.
        /// </summary>
        private int _SetOnLine()
        {
            int index = 0;

            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  _SetOnLine()", DateTime.Now, null);

            lock (lockThis)
            {
                CloseAll();
                f_isOnline = true;
                // The load runs inside the lock and clears and refills listConfig before the
                // probing loop reads it.
                if (f_loadConfigOnSetOnLine)
                {
                    int err = _LoadConfig();
                    if (err != 0)
                    {
                        return err;
                    }
                }
                foreach (configClass config in listConfig)
                {
                    Insert_One_Module_To_listModule(config, index);
                    index++;
                }
                return 0;
            }
        }


        // Passer le système en arrêt. Les voies de communication sont fermées
        public int SetOffLine()
        {
            return GesMethodError(_SetOffLine(), "SetOffLine()");
        }
        /// <summary>
        /// The configuration survives; only pipes and modules are dropped, and SetOnLine probes
        /// again from listConfig.
        /// </summary>
        private int _SetOffLine()
        {
            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  _SetOffLine()", DateTime.Now, null);

            int ret;
            lock (lockThis)
            {
                CloseAll();
                f_isOnline = false;
                ret = (0);
            }
            return ret;
        }


        /// <summary>
        /// Text for a code from the Defaut table; the codes are the ones the methods of this class
        /// return.
        /// </summary>
        public string GetErrorString(int num_err)
        {
            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  GetErrorString()", DateTime.Now, null);

            return Defaut.GetString(num_err);
        }


        /// <summary>
        /// Returns the array itself. GesMethodError replaces lastError with a new array on each
        /// call instead of changing the old one, so an array already returned is left as it was.
        /// </summary>
        public string[] GetLastErrorInfos()
        {
            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  GetLastErrorInfos()", DateTime.Now, null);

            string[] ret;
            lock (lockThis)
            {
                ret = lastError;
            }
            return ret;
        }


        public int SetModule(int address)
        {
            int cr = 0;
            cr = _SetModule(address, "");
            return GesMethodError(cr, "SetModule()", address, "");
        }
        public int SetModule(int address, string configModule)
        {
            int cr = 0;
            cr = _SetModule(address, configModule);
            return GesMethodError(cr, "SetModule()", address, configModule);
        }
        /// <summary>
        /// Adds or replaces one configuration. The text is parsed behind a dummy address 0 and the
        /// real address is set afterwards, which lets SetModule use addresses up to 0x3FFFF while
        /// Ges_Config_Line accepts only 0 to 65535. An address out of range returns 0 without any
        /// change. Returns 1000 for unreadable text, 1002 when the list refuses the entry, and 1003
        /// when online and no module answered.
        /// </summary>
        private int _SetModule(int adresse, string configModule)
        {
            configClass config;
            moduleClass module;
            int err = 0;
            int cr = 0;

            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  _SetModule()", DateTime.Now, null);

            if (adresse < 0 || adresse > 0x3FFFF) return (0);
            lock (lockThis)
            {
                // The two blanks keep the dummy address apart from the text: an empty configModule
                // gives '0  ', which splits to a single token and yields a configuration with
                // every field open.
                config = Ges_Config_Line("0" + "  " + configModule);
                if (config == null)
                {
                    return (1000);
                }
                config.adresse = adresse;
                cr = Insert_One_Module_To_listConfig(config);
                if (cr < 0)
                {
                    return (1002);
                }
                if (f_isOnline)
                {
                    // cr is the index where the configuration went, so the module goes to the same
                    // index and the two lists stay aligned.
                    module = Insert_One_Module_To_listModule(config, cr);
                    if (module.pipe == null) err = 1003;
                }
                return err;
            }
        }


        public int GetModule(int address, ref string rep)
        {
            int cr = 0;
            cr = _GetModule(address, ref rep);
            return GesMethodError(cr, "GetModule()", address, "");
        }
        /// <summary>
        /// With errorEventEnabled false GesMethodError is skipped entirely, so lastError is not
        /// updated and no event is raised.
        /// </summary>
        public int GetModule(int address, ref string rep, bool errorEventEnabled)
        {
            int cr = 0;
            cr = _GetModule(address, ref rep);
            return errorEventEnabled ? GesMethodError(cr, "GetModule()", address, "") : cr;
        }
        /// <summary>
        /// Builds 'path baud protocol type' from the configured entry, leaving open fields out.
        /// When the entry has no path, the text is appended to whatever reponse held on entry, so
        /// callers pass an empty string. Returns 1001 for an address that is not configured.
        /// </summary>
        private int _GetModule(int adresse, ref string reponse)
        {
            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  _GetModule()", DateTime.Now, null);

            lock (lockThis)
            {
                foreach (configClass config in listConfig)
                {
                    if (config.adresse == adresse)
                    {
                        if (config.path != null) reponse = config.path;
                        if (config.baudrate != null) reponse = reponse + " " + config.baudrate;
                        if (config.protocole != null) reponse = reponse + " " + config.protocole;
                        if (config.type != null) reponse = reponse + " " + config.type;
                        return (0);
                    }
                }
                return 1001;
            }
        }


        public int GetModuleInstalled(int address, ref string rep)
        {
            int cr = 0;
            cr = _GetModuleInstalled(address, ref rep);
            return GesMethodError(cr, "GetModuleInstalled()", address, "");
        }
        public int GetModuleInstalled(int address, ref string rep, bool errorEventEnabled)
        {
            int cr = 0;
            cr = _GetModuleInstalled(address, ref rep);
            return errorEventEnabled ? GesMethodError(cr, "GetModuleInstalled()", address, "") : cr;
        }
        /// <summary>
        /// Reports the pipe actually in use and the type the module gave when probed. Returns 1002
        /// when there is no module entry, which is the case whenever the component is offline
        /// because listModules is empty then, and 1003 when the module was found on no pipe.
        /// </summary>
        private int _GetModuleInstalled(int adresse, ref string reponse)
        {
            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  _GetModuleInstalled()", DateTime.Now, null);

            pipeClass pipe;
            int ret = 1002;
            lock (lockThis)
            {
                foreach (moduleClass module in listModules)
                {
                    if (module.adresse == adresse)
                    {
                        if (module.pipe == null)
                        {
                            ret = 1003;
                            break;
                        }
                        pipe = module.pipe;
                        reponse = Get_Infos_Pipe(pipe) + " " + module.type;
                        ret = (0);
                        break;
                    }
                }
            }
            return ret;
        }


        /// <summary>
        /// Closes every pipe once and empties both lists. Unlike the other methods it neither logs
        /// nor reports through the error event.
        /// </summary>
        public int ReleaseAllModules()
        {
            int ret;
            lock (lockThis)
            {
                Remove_All_Modules_From_listPipe();
                listModules.Clear();
                listConfig.Clear();
                ret = (0);
            }
            return ret;
        }


        public int ReleaseModule(int address)
        {
            int cr = 0;
            cr = _ReleaseModule(address);
            return GesMethodError(cr, "ReleaseModule()", address, "");
        }
        /// <summary>
        /// Finds the configuration's index and, when online, drops the module at the same index and
        /// its reference to its pipe. Each of these steps sits in its own try so that a missing
        /// module entry does not stop the configuration from being removed. An unknown address also
        /// returns 0.
        /// </summary>
        private int _ReleaseModule(int adresse)
        {
            int index = 0;

            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  _ReleaseModule()", DateTime.Now, null);

            lock (lockThis)
            {
                foreach (configClass config in listConfig)
                {
                    if (config.adresse == adresse)
                    {
                        if (f_isOnline)
                        {
                            // Lowers the pipe's user count; the pipe is closed only when no other
                            // module is using it.
                            try { Remove_One_Module_From_listPipe(listModules[index].pipe); }
                            catch { }
                            try { listModules.RemoveAt(index); }
                            catch { }
                        }
                        listConfig.RemoveAt(index);
                        return (0);
                    }
                    index++;
                }
                return (0);
            }
        }


        #endregion


        #region =========================  Méthode "DialogueModule"  ============================

        /// <summary>
        /// Sends the command to every open pipe through the broadcast path; replies are discarded
        /// and the result is always 0.
        /// </summary>
        public int DialogueAllModules(string cmd)
        {
            string rep = "";
            int status = 0;
            _DialogueModule(-1, cmd, ref rep, ref status);
            return 0;
        }


        /// <summary>
        /// The address is the run of leading digits: '12RV' sends 'RV' to module 12. Text with no
        /// leading digit keeps the address -1 and is broadcast like DialogueAllModules, with an
        /// empty reply.
        /// </summary>
        public int DialogueModule(string cmd, ref string rep)
        {
            int cr;
            int status = 0;
            int adr = -1;
            int indexCmd = 0;
            indexCmd = _ExtractCdeAdresse(cmd, ref adr);
            cr = _DialogueModule(adr, cmd.Substring(indexCmd), ref rep, ref status);
            return GesMethodError(cr, "DialogueModule()", adr, cmd);
        }
        public int DialogueModule(int address, string cmd, ref string rep)
        {
            int cr;
            int status = 0;
            cr = _DialogueModule(address, cmd, ref rep, ref status);
            return GesMethodError(cr, "DialogueModule()", address, cmd);
        }
        /// <summary>
        /// errorEventEnabled false returns the raw code without calling GesMethodError, so
        /// lastError keeps the values of an earlier call.
        /// </summary>
        public int DialogueModule(string cmd, ref string rep, bool errorEventEnabled)
        {
            int cr;
            int status = 0;
            int adr = -1;
            int indexCmd = 0;
            indexCmd = _ExtractCdeAdresse(cmd, ref adr);
            cr = _DialogueModule(adr, cmd.Substring(indexCmd), ref rep, ref status);
            return errorEventEnabled ? GesMethodError(cr, "DialogueModule()", adr, cmd) : cr;
        }
        public int DialogueModule(int address, string cmd, ref string rep, bool errorEventEnabled)
        {
            int cr;
            int status = 0;
            cr = _DialogueModule(address, cmd, ref rep, ref status);
            return errorEventEnabled ? GesMethodError(cr, "DialogueModule()", address, cmd) : cr;
        }

        public int DialogueModule(string cmd, ref string rep, ref int status)
        {
            int cr;
            int adr = -1;
            int indexCmd = 0;
            indexCmd = _ExtractCdeAdresse(cmd, ref adr);
            cr = _DialogueModule(adr, cmd.Substring(indexCmd), ref rep, ref status);
            return GesMethodError(cr, "DialogueModule()", adr, cmd);
        }
        public int DialogueModule(int address, string cmd, ref string rep, ref int status)
        {
            int cr = _DialogueModule(address, cmd, ref rep, ref status);
            return GesMethodError(cr, "DialogueModule()", address, cmd);
        }
        public int DialogueModule(string cmd, ref string rep, ref int status, bool errorEventEnabled)
        {
            int cr;
            int adr = -1;
            int indexCmd = 0;
            indexCmd = _ExtractCdeAdresse(cmd, ref adr);
            cr = _DialogueModule(adr, cmd.Substring(indexCmd), ref rep, ref status);
            return errorEventEnabled ? GesMethodError(cr, "DialogueModule()", adr, cmd) : cr;
        }
        public int DialogueModule(int address, string cmd, ref string rep, ref int status, bool errorEventEnabled)
        {
            int cr = _DialogueModule(address, cmd, ref rep, ref status);
            return errorEventEnabled ? GesMethodError(cr, "DialogueModule()", address, cmd) : cr;
        }


        /// <summary>
        /// Returns the number of digits consumed, which the caller uses to cut them off the
        /// command. A run of digits too long for an int gives the address 99999.
        /// </summary>
        private int _ExtractCdeAdresse(string commande, ref int adresse)
        {
            string strAdr = "";
            int index = 0;
            foreach (char car in commande)
            {
                if (car < '0' || car > '9') break;
                strAdr = strAdr + car;
                index++;
            }
            if (strAdr != "")
            {
                try
                {
                    adresse = int.Parse(strAdr);
                }
                catch
                {
                    adresse = 99999;
                }
            }
            return index;
        }
        /// <summary>
        /// Finds the module's pipe and re-registers the module when it has none. It then builds the
        /// frame and sends it, and retries once after dropping the pipe when the driver returns one
        /// of 0x5A, 0x5B, 0xC9 or 0x1F. Returns 0x0022 for an empty command. When no pipe can be
        /// found it returns 0x03EB, or the driver code of the first attempt. A module address below
        /// its port's base gives 0x03EC.
        /// </summary>
        private int _DialogueModule(int adresse, string commande, ref string reponse, ref int status)
        {
            int cr;
            int hdrv;
            int handle;
            int adrBase;
            string cmd = "";
            string type = "";
            int indexConfig = 0;
            int compteurRetry = 0;

            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  _DialogueModule()", DateTime.Now, null);

            if (commande == null || commande == "") return 0x0022;

            lock (lockThis)
            {
                // broadcast request ?
                if (adresse == -1)
                {
                    // Status and reply are reset after the broadcast, so the caller gets neither.
                    BraodcastMessage(commande, ref reponse, ref status);
                    status = 0;
                    reponse = "";
                    return (0);
                }
                cr = 0;
                while (true)
                {
                    // The values are reset on each pass because the retry pass has to look the
                    // module up again after its pipe was dropped.
                    handle = 0;
                    hdrv = 0;
                    indexConfig = 0;
                    adrBase = 0;
                    foreach (moduleClass module in listModules)
                    {
                        if (module.adresse == adresse)
                        {
                            if (module.pipe != null)
                            {
                                handle = module.pipe.hCom;
                                hdrv = module.pipe.hDrv;
                                // The base is kept negated so that adding the module's address
                                // below subtracts it.
                                adrBase = -module.pipe.adrBase;
                                break;
                            }
                            break;
                        }
                        indexConfig++;
                    }
                    if (handle == 0)
                    {
                        indexConfig = 0;
                        // When no handle was found, the module is re-registered from its stored
                        // config line. An unknown module therefore gets an empty config string, and
                        // the second scan picks up any pipe that registration found.
                        cmd = "";
                        // _GetModule appends to the text it is given when the configuration has no
                        // path, so cmd is cleared first to get a clean configuration line.
                        _GetModule(adresse, ref cmd);
                        _SetModule(adresse, cmd);
                        foreach (moduleClass module in listModules)
                        {
                            if (module.adresse == adresse)
                            {
                                if (module.pipe == null) break;
                                handle = module.pipe.hCom;
                                hdrv = module.pipe.hDrv;
                                adrBase = -module.pipe.adrBase;
                                break;
                            }
                            indexConfig++;
                        }
                    }

                    // Erreur "le module n'est pas correctement configuré"
                    if (handle == 0)
                    {
                        // On the retry pass cr still holds the failure code of the first attempt,
                        // and that code is returned instead of 0x03EB.
                        if (cr == 0) cr = 0x03EB;
                        return (cr);
                    }

                    // Génération de la trame d'appel
                    adrBase = adrBase + (adresse & 0x0000FFFF);
                    // Example: port base 32 and module 40 give -32 + 40 = 8. A module below its
                    // port's base gives a negative value and 0x03EC. The group address is added
                    // after this check, and the result is then masked to 7 bits, or to 6 bits
                    // unless the driver is CAN: with group 0 and a relative address of 70, a
                    // serial frame carries 6 and a CAN frame 70.
                    if (adrBase < 0)
                    {
                        return (0x03EC);
                    }
                    adrBase = adrBase + globalAdresse;
                    try
                    {
                        // Only types beginning with 'M' get a /type/ prefix; in _Dialogue,
                        // GesPrefixe turns '/MAC23/' and '/MAC34/' into the translated dialogue. A
                        // null or empty type ends in the catch and no prefix is sent. A frame then
                        // reads, for example, '/MAC23/08RV'.
                        if (listModules[indexConfig].type[0] == 'M') type = "/" + listModules[indexConfig].type + "/";
                    }
                    catch
                    {
                        type = "";
                    }
                    adrBase = adrBase & 0x0000007F;
                    if (hdrv != N_DRIVER_CAN) adrBase = adrBase & 0x0000003F;

                    // transaction de base
                    cr = _Dialogue(hdrv, handle, type + adrBase.ToString("D2") + commande, ref reponse, ref status);

                    // faille du pipe ?
                    if ((cr != 0x005A) && (cr != 0x005B) && (cr != 0x00C9) && (cr != 0x001F)) break;

                    // Only one retry: a second failure in the same call is returned to the caller.
                    compteurRetry++;
                    if (compteurRetry > 1)
                    {
                        return (cr);
                    }

                    // dead pipe : remove & retry
                    Remove_One_Module_From_listPipe(listModules[indexConfig].pipe);
                    // Clearing the pipe makes the next pass find no handle and run the
                    // re-registration path, which probes for a working pipe.
                    listModules[indexConfig].pipe = null;
                }

                // suppression du prefixe de reponse
                if (listModules[indexConfig].type == "F30xx")
                {
                    // Replies from F30xx modules are returned untouched.
                    return cr;
                }
                // Other replies start with a two-character address echo, which is cut. A single
                // leading digit that is not followed by a blank is then cut as well: '083A'
                // becomes '3A' and then 'A', while '081 OK' becomes '1 OK' and stays that way.
                if (reponse.Length > 1)
                {
                    reponse = reponse.Substring(2);
                }
                if ((reponse.Length > 1) &&
                    (reponse[0] >= '0' && reponse[0] <= '9') &&
                    (reponse[1] != ' '))
                {
                    reponse = reponse.Substring(1);
                }

                return cr;
            }
        }


        #endregion


        #region ==============================  Fichier Configuration  =========================

        // Charger le fichier de configuration qui porte le nom fichierConfig
        public int LoadConfig()
        {
            int cr = 0;
            cr = _LoadConfig();
            return GesMethodError(cr, "LoadConfig()");
        }
        /// <summary>
        /// Rebuilds every setting from fichierConfig. Returns 0x03EE when no name is set and 0x03EF
        /// when the file is missing, both before anything is reset. Otherwise pipes are closed and
        /// all lists, the group address and both MAC flags are reset, so after a rejected line,
        /// which gives 0x03F0, the component holds only what was read up to that line.
        /// </summary>
        private int _LoadConfig()
        {
            StreamReader monStreamReader;
            string line, str;
            portAdresseClass portAdresse;
            configClass config;
            int rubrique, val;

            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  _LoadConfig()", DateTime.Now, null);

            // Cleared before the name check, so configFileReport never shows a section left from
            // an earlier load.
            rubriqueFichierConfigOnError = 0;
            if (fichierConfig == emptyString || fichierConfig == null) return 0x03EE;
            lock (lockThis)
            {
                /// Vérification de l'existance du fichier
                if (!File.Exists(fichierConfig))
                {
                    return (0x03EF);
                }

                /// RAZ de toutes les configurations
                CloseAll();
                listConfig.Clear();
                listBaudrates.Clear();
                listBaudratesCan.Clear();
                listProtocoles.Clear();
                listTypes.Clear();
                listPortsAdresse.Clear();
                listPortsEnabled.Clear();
                listPortsDisabled.Clear();
                globalAdresse = 0;
                f_loadConfigOnSetOnLine = false;
                f_MacEnabled = false;
                f_xMacEnabled = false;

                /// Lecture du fichier
                monStreamReader = new StreamReader(fichierConfig);
                using (monStreamReader)
                {
                    rubrique = 0;
                    while ((line = monStreamReader.ReadLine()) != null)
                    {
                        // Blank lines and lines starting with ';' or '/' are comments anywhere in
                        // the file.
                        if (line == emptyString || line[0] == ';' || line[0] == '/') continue;

                        // A header line switches section only when it equals one of the known
                        // texts, ignoring case; any other line starting with ':' is skipped and
                        // the current section goes on.
                        if (line[0] == ':')
                        {
                            if (String.Compare(line, strRubrique1, true) == 0)
                            {
                                rubrique = 1;
                            }
                            else if (String.Compare(line, strRubrique2, true) == 0)
                            {
                                rubrique = 2;
                            }
                            else if (String.Compare(line, strRubrique3, true) == 0)
                            {
                                rubrique = 3;
                            }
                            else if (String.Compare(line, strRubrique4, true) == 0)
                            {
                                rubrique = 4;
                            }
                            else if (String.Compare(line, strRubrique5, true) == 0)
                            {
                                rubrique = 5;
                            }
                            else if (String.Compare(line, strRubrique6, true) == 0)
                            {
                                rubrique = 6;
                            }
                            else if (String.Compare(line, strRubrique7, true) == 0)
                            {
                                rubrique = 7;
                            }
                            else if (String.Compare(line, strRubrique8, true) == 0)
                            {
                                rubrique = 8;
                            }
                            else if (String.Compare(line, strRubrique9, true) == 0)
                            {
                                rubrique = 9;
                            }
                            else if (String.Compare(line, strRubrique10, true) == 0)
                            {
                                rubrique = 10;
                            }
                            continue;
                        }

                        // Lines before the first recognised header are ignored.
                        if (rubrique == 0) continue;
                        switch (rubrique)
                        {
                            case 1: // Adresse de groupe
                                try
                                {
                                    // int.Parse accepts surrounding blanks and a sign; a negative
                                    // value or one above 0xF000 is rejected in the next test.
                                    val = int.Parse(line);
                                }
                                catch
                                {
                                    rubriqueFichierConfigOnError = rubrique;
                                    break;
                                }
                                if (val < 0 || val > 0xF000)
                                {
                                    rubriqueFichierConfigOnError = rubrique;
                                    break;
                                }
                                globalAdresse = val;
                                break;

                            case 2: // Chargement du fichier de config avant la connexion au réseau
                                // Only 'true', in any case, sets the flag; any other text leaves
                                // it false as it was reset above.
                                if ((String.Compare(line, trueString, true) == 0))
                                {
                                    f_loadConfigOnSetOnLine = true;
                                }
                                break;

                            case 3: // Configuration des modules
                                // A module line such as '12 COM3 9600 XON DMAC23'. A repeated
                                // address replaces the earlier line through
                                // Insert_One_Module_To_listConfig, and a 257th module stops the
                                // load.
                                config = Ges_Config_Line(line);
                                if (config == null)
                                {
                                    rubriqueFichierConfigOnError = rubrique;
                                    break;
                                }
                                if (Insert_One_Module_To_listConfig(config) < 0)
                                {
                                    rubriqueFichierConfigOnError = rubrique;
                                }
                                break;

                            case 4: // Liste des baudrates
                                str = Ges_Baudrate_Line(line);
                                if (str == null)
                                {
                                    rubriqueFichierConfigOnError = rubrique;
                                    break;
                                }
                                listBaudrates.Add(str);
                                break;

                            case 5: // Liste des baudrates Can
                                str = Ges_BaudrateCan_Line(line);
                                if (str == null)
                                {
                                    rubriqueFichierConfigOnError = rubrique;
                                    break;
                                }
                                listBaudratesCan.Add(str);
                                break;

                            case 6: // Liste des protocoles
                                str = Ges_Protocole_Line(line);
                                if (str == null)
                                {
                                    rubriqueFichierConfigOnError = rubrique;
                                    break;
                                }
                                listProtocoles.Add(str);
                                break;

                            case 7: // Liste des types de module
                                str = Ges_TypeModule_Line(line);
                                if (str == null)
                                {
                                    rubriqueFichierConfigOnError = rubrique;
                                    break;
                                }
                                listTypes.Add(str);
                                break;

                            case 8: // Liste des adresses de port
                                portAdresse = Ges_PortAdresse_Line(line);
                                if (portAdresse == null)
                                {
                                    rubriqueFichierConfigOnError = rubrique;
                                    break;
                                }
                                listPortsAdresse.Add(portAdresse);
                                break;

                            case 9: // Liste des ports autorisés
                                str = Ges_Path(line);
                                if (str == null)
                                {
                                    rubriqueFichierConfigOnError = rubrique;
                                    break;
                                }
                                listPortsEnabled.Add(str);
                                break;

                            case 10: // Liste des ports inhibés
                                str = Ges_Path(line);
                                if (str == null)
                                {
                                    rubriqueFichierConfigOnError = rubrique;
                                    break;
                                }
                                listPortsDisabled.Add(str);
                                break;

                        }
                        // The first rejected line ends the read; later lines are not applied.
                        if (rubriqueFichierConfigOnError != 0) break;
                    }
                }

                // Same fallback as the typesModuleEnabled setter: when no type is listed, plain
                // probing stays on.
                if (listTypes.Count == 0) f_xMacEnabled = true;
                if (rubriqueFichierConfigOnError == 0)
                {
                    return (0);
                }
                else
                {
                    return (0x03F0);
                }
            }
        }


        /// Sauvegarder dans le fichier de configuration qui porte le nom fichierSaveConfig
        /// L'ancien fichier est détruit (s'il existe)
        public int SaveConfig()
        {
            int cr = 0;
            cr = _SaveConfig();
            return GesMethodError(cr, "SaveConfig()");
        }
        /// <summary>
        /// Writes every section in the order _LoadConfig reads them, one value per line and a blank
        /// line between sections, replacing any existing file. Returns 0x03F1 when no name is set
        /// and 0x03F2 for any exception while writing.
        /// </summary>
        private int _SaveConfig()
        {
            StreamWriter sr;
            string str;

            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  _SaveConfig()", DateTime.Now, null);

            if (fichierSaveConfig == emptyString || fichierSaveConfig == null) return 0x03F1;
            lock (lockThis)
            {
                /// Vectoriser l'entête
                try
                {
                    sr = File.CreateText(fichierSaveConfig);
                    using (sr)
                    {
                        /// groupe
                        sr.WriteLine(strRubrique1);
                        sr.WriteLine(globalAdresse.ToString());
                        sr.WriteLine("");

                        /// loadConfigOnSetOnLine
                        sr.WriteLine(strRubrique2);
                        str = falseString;
                        if (f_loadConfigOnSetOnLine) str = trueString;
                        sr.WriteLine(str);
                        sr.WriteLine("");

                        /// config
                        sr.WriteLine(strRubrique3);
                        foreach (configClass config in listConfig)
                        {
                            // Open fields are left out, giving the same text that Ges_Config_Line
                            // parses.
                            str = config.adresse.ToString();
                            if (config.path != null) str = str + " " + config.path;
                            if (config.baudrate != null) str = str + " " + config.baudrate;
                            if (config.protocole != null) str = str + " " + config.protocole;
                            if (config.type != null) str = str + " " + config.type;
                            sr.WriteLine(str);
                        }
                        sr.WriteLine("");

                        /// baudrate
                        sr.WriteLine(strRubrique4);
                        foreach (string baudrate in listBaudrates)
                        {
                            sr.WriteLine(baudrate);
                        }
                        sr.WriteLine("");

                        /// baudratecan
                        sr.WriteLine(strRubrique5);
                        foreach (string baudrate in listBaudratesCan)
                        {
                            sr.WriteLine(baudrate);
                        }
                        sr.WriteLine("");

                        /// protocole
                        sr.WriteLine(strRubrique6);
                        foreach (string protocole in listProtocoles)
                        {
                            sr.WriteLine(protocole);
                        }
                        sr.WriteLine("");

                        /// type
                        sr.WriteLine(strRubrique7);
                        foreach (string type in listTypes)
                        {
                            sr.WriteLine(type);
                        }
                        sr.WriteLine("");

                        /// adresse port
                        sr.WriteLine(strRubrique8);
                        foreach (portAdresseClass portAdresse in listPortsAdresse)
                        {
                            // Written as 'path base', the format that Ges_PortAdresse_Line reads
                            // back.
                            sr.WriteLine(portAdresse.path + " " + portAdresse.adrPort.ToString());
                        }
                        sr.WriteLine("");

                        /// ports autorisés
                        sr.WriteLine(strRubrique9);
                        foreach (string port in listPortsEnabled)
                        {
                            sr.WriteLine(port);
                        }
                        sr.WriteLine("");

                        /// ports inhibés
                        sr.WriteLine(strRubrique10);
                        foreach (string port in listPortsDisabled)
                        {
                            sr.WriteLine(port);
                        }

                        sr.Close();
                    }
                }
                catch
                {
                    return (0x03F2);
                }
                return (0);
            }
        }

        #endregion


        #region ==========================  Méthode "VisualComponentsRefresh"  ===================

        /// <summary>
        /// Restarts the cycle from the first delegate and returns how many are registered; with
        /// none registered the timer stays stopped and 0 is returned.
        /// </summary>
        public int StartVisualComponentsRefresh()
        {
            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  StartVisualComponentsRefresh()", DateTime.Now, null);

            timer1.Stop();
            if (listSuivi.Count == 0) return 0;
            indexSuivi = 0;
            Ges_timer1_interval();
            timer1.Start();

            return listSuivi.Count;
        }


        public int StopVisualComponentsRefresh()
        {
            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  StopVisualComponentsRefresh()", DateTime.Now, null);

            timer1.Stop();

            return 0;
        }


        /// <summary>
        /// A delegate equal to one already in the list is not added twice. The interval is
        /// recomputed, so the full cycle keeps its length with one more delegate.
        /// </summary>
        public int AddVisualComponentsRefresh(DelegateVisualComponentsRefresh process)
        {
            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  AddVisualComponentsRefresh()", DateTime.Now, null);

            lock (lockThis)
            {
                foreach (DelegateVisualComponentsRefresh p in listSuivi)
                {
                    if (p == process)
                    {
                        return (listSuivi.Count);
                    }
                }
                listSuivi.Add(process);
                Ges_timer1_interval();
                return (listSuivi.Count);
            }
        }


        /// <summary>
        /// Removes the first equal delegate, stops the timer when none are left, and shares the
        /// cycle out again among the rest.
        /// </summary>
        public int RemoveVisualComponentsRefresh(DelegateVisualComponentsRefresh process)
        {
            int index = 0;

            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  RemoveVisualComponentsRefresh()", DateTime.Now, null);

            int ret;
            lock (lockThis)
            {
                foreach (DelegateVisualComponentsRefresh p in listSuivi)
                {
                    if (p == process)
                    {
                        listSuivi.RemoveAt(index);
                        break;
                    }
                    index++;
                }
                if (listSuivi.Count == 0) timer1.Stop();
                Ges_timer1_interval();
                ret = (listSuivi.Count);
            }
            return ret;
        }


        public int RemoveVisualComponentsRefresh()
        {
            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  RemoveVisualComponentsRefresh()", DateTime.Now, null);

            int ret;
            lock (lockThis)
            {
                listSuivi.Clear();
                timer1.Stop();
                ret = (0);
            }
            return ret;
        }

        #endregion

        /// <summary>
        /// A failure is reported with the number of the failing line in the address slot and its
        /// text as the argument.
        /// </summary>
        public int UploadFile(string fileName)
        {
            int cr;
            string lineInError = "";
            int numLine = 0;

            cr = _UploadFile(fileName, ref numLine, ref lineInError);
            return GesMethodError(cr, "UploadFile()", numLine, lineInError);
        }
        public int UploadFile(string fileName, bool errorEventEnabled)
        {
            int cr;
            string lineInError = "";
            int numLine = 0;

            cr = _UploadFile(fileName, ref numLine, ref lineInError);
            return errorEventEnabled ? GesMethodError(cr, "UploadFile()", numLine, lineInError) : cr;
        }
        /// <summary>
        /// Sends each line of a text file as a DialogueModule command, with the address taken from
        /// its leading digits and no error events, stopping at the first line that fails. Lines
        /// starting with ';', '/' or ':' are skipped, and text after ';' or '//' is cut off.
        /// Returns 0x03F3 when no name is given and 0x03F4 for a missing file.
        /// </summary>
        private int _UploadFile(string fileName, ref int numLine, ref string lineInError)
        {
            f_StopUploadFile = false;

            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  _UploadFile()", DateTime.Now, null);

            if (fileName == "" || fileName == null) return 0x03F3;
            lock (lockThis)
            {
                /// Vérification de l'existance du fichier
                if (!File.Exists(fileName))
                {
                    return (0x03F4);
                }

                /// Initialisation
                int err = 0;
                int index;
                string cmd;
                StreamReader sr = new StreamReader(fileName);
                using (sr)
                {
                    string rep = "";
                    while ((cmd = sr.ReadLine()) != null)
                    {
                        cmd = cmd.Trim();
                        numLine = numLine + 1;
                        // The stop flag is checked after the line was counted, so numLine includes
                        // the line at which the stop was seen.
                        if (f_StopUploadFile) break;
                        if (Object.Equals(cmd, "") || cmd[0] == ';' || cmd[0] == '/' || cmd[0] == ':') continue;
                        index = cmd.IndexOf(';');
                        if (index >= 0) cmd = cmd.Substring(0, index);
                        index = cmd.IndexOf("//");
                        if (index >= 0) cmd = cmd.Substring(0, index);
                        cmd = cmd.Trim();
                        if (Object.Equals(cmd, "")) continue;
                        // The lock is already held here, and DialogueModule takes it again on the
                        // same thread. A line without leading digits is broadcast and always
                        // counts as success.
                        err = DialogueModule(cmd, ref rep, false);
                        if (err != 0)
                        {
                            lineInError = cmd;
                            break;
                        }
                    }
                }
                return (err);
            }
        }

        public int StopUploadFile()
        {
            if (f_loggUsingComponent) _Logg(DateTime.Now, "Using  StopUploadFile()", DateTime.Now, null);

            f_StopUploadFile = true;

            return 0;
        }

        public void Visu()
        {
        }


        /// <summary>
        /// Opens a raw connection outside the module tables. A positive result is the driver's
        /// handle plus the driver identifier, so CAN handle 3 gives 0x10003. Zero or negative
        /// results are reported through the error event and returned.
        /// </summary>
        public int Open(string path, string baudrate, string protocol, string prefix)
        {
            int cr = _Open(path, baudrate, protocol, prefix);
            if (cr <= 0) return GesMethodError(cr, "Open()", -1, path + " " + baudrate + " " + protocol + " " + prefix);
            return (cr);
        }
        /// <summary>
        /// The path picks the driver: 'COM...', 'CAN...', a Windows HID device path, or else any
        /// path the Ethernet driver accepts; any other path returns -1. A non-empty prefix is
        /// recorded against the combined handle so that Dialogue can put it in front of each
        /// command.
        /// </summary>
        private int _Open(string path, string baudrate, string protocole, string prefixe)
        {
            int handle = 0;
            int hdrv = 0;

            try
            {
                if ((string.Compare(path, 0, "COM", 0, 3, true) == 0))
                {
                    hdrv = N_DRIVER_COM;
                }
                else if ((string.Compare(path, 0, "CAN", 0, 3, true) == 0))
                {
                    hdrv = N_DRIVER_CAN;
                }
                else if ((string.Compare(path, 0, "\\\\?\\hid#vid_", 0, 12, true) == 0))
                {
                    hdrv = N_DRIVER_USB;
                }
                else
                {
                    if (!Eth.Test_Path(path)) return -1;
                    hdrv = N_DRIVER_ETH;
                }
            }
            catch
            {
                // Any exception while the path is classified returns -1, and is logged first when
                // traffic or error logging is on.
                if (f_loggAll || f_loggErr)
                {
                    _Logg(DateTime.Now, "Open(" + path + "," + baudrate + "," + protocole + "," + prefixe + ")", DateTime.Now, null);
                    _Logg(hdrv, -1, DateTime.Now, null);
                }
                return -1;
            }

            if (prefixe != null) prefixe = prefixe.Trim();
            handle = __Open(hdrv, path, baudrate, protocole, prefixe);
            if (handle > 0)
            {
                handle += hdrv;
                if (prefixe != null && prefixe != "")
                {
                    lock (lockThis)
                    {
                        prefixeClass p = new prefixeClass();
                        p.hCom = handle;
                        p.prefixe = prefixe;
                        listPrefixe.Add(p);
                    }
                }
            }
            return handle;
        }
        /// <summary>
        /// Dispatches to the driver for hdrv and logs the attempt; an unknown identifier leaves the
        /// handle at 0. A negative handle is logged even when only error logging is on.
        /// </summary>
        private int __Open(int hdrv, string path, string baudrate, string protocole, string prefixe)
        {
            int hCom = 0;

            int ret;
            lock (lockThis)
            {
                switch (hdrv)
                {
                    case N_DRIVER_COM:
                        hCom = Com.Open(path, baudrate, protocole, prefixe);
                        break;
                    case N_DRIVER_CAN:
                        hCom = Can.Open(path, baudrate, protocole, prefixe);
                        break;
                    case N_DRIVER_USB:
                        hCom = Usb.Open(path, baudrate, protocole, prefixe);
                        break;
                    case N_DRIVER_ETH:
                        hCom = Eth.Open(path, baudrate, protocole, prefixe);
                        break;
                }
                if (f_loggAll || (f_loggErr && (hCom < 0))) _Logg(hdrv, hCom, DateTime.Now, "Open(" + path + "," + baudrate + "," + protocole + "," + prefixe + ")");
                ret = (hCom);
            }
            return ret;
        }

        /// <summary>
        /// Splits a handle from Open: 0x10003 &amp; 0x00FF0000 = 0x10000 (CAN) and 0x10003 &amp;
        /// 0x7F00FFFF = 3; bits 24 to 30 stay in the driver handle. A prefix recorded for the
        /// handle is put in front of the command first.
        /// </summary>
        public int Dialogue(int hCom, string cmd, ref string rep, ref int status)
        {
            int cr;
            int hdrv;
            int handle;

            foreach (prefixeClass p in listPrefixe)
            {
                if (p.hCom == hCom)
                {
                    try
                    {
                        cmd = p.prefixe + cmd;
                        break;
                    }
                    catch { break; }
                }
            }
            hdrv = hCom & 0x00FF0000;
            handle = hCom & 0x7F00FFFF;
            cr = _Dialogue(hdrv, handle, cmd, ref rep, ref status);
            return GesMethodError(cr, "Dialogue()", -1, cmd);
        }
        /// <summary>
        /// Routes a frame: a /MAC23/ or /MAC34/ prefix goes to the translating _DialogueMac, and
        /// everything else goes straight to __Dialogue. With all-traffic logging the untranslated
        /// command is logged before the exchange, f_loggAllMac makes __Dialogue log each translated
        /// frame, and the final reply is logged after it.
        /// </summary>
        private int _Dialogue(int hdrv, int handle, string commande, ref string reponse, ref int status)
        {
            DateTime dateTxTraceCan;
            DateTime dateRxTraceCan;
            int cr;

            string c;
            int type;

            c = commande;
            // GesPrefixe strips the prefix from commande and may change the logging switches; c
            // keeps the original text for the log.
            type = GesPrefixe(ref commande);

            f_loggAllMac = false;
            dateTxTraceCan = DateTime.Now;
            if ((type == 1) || (type == 2))
            {
                if (f_loggAll)
                {
                    _Logg(hdrv, handle, dateTxTraceCan, c);
                    f_loggAllMac = true;
                }
                cr = _DialogueMac(hdrv, handle, type, commande, ref reponse, ref status);
                if (f_loggAll)
                {
                    dateRxTraceCan = DateTime.Now;
                    _Logg(dateRxTraceCan, reponse, cr, status);
                }
            }
            else
            {
                cr = __Dialogue(hdrv, handle, commande, ref reponse, ref status);
                if (f_loggAll)
                {
                    dateRxTraceCan = DateTime.Now;
                    _Logg(hdrv, handle, dateTxTraceCan, c, dateRxTraceCan, reponse, cr, status);
                }
            }
            return cr;
        }
        /// <summary>
        /// One driver transaction under the lock. Returns the driver's code, or 0x03ED for an
        /// unknown driver identifier, and logs the exchange when it failed and error logging is on.
        /// </summary>
        private int __Dialogue(int hdrv, int handle, string commande, ref string reponse, ref int status)
        {
            int cr;
            DateTime dateTxTraceCan;
            DateTime dateRxTraceCan;

            dateTxTraceCan = DateTime.Now;

            int ret;
            lock (lockThis)
            {
                switch (hdrv)
                {
                    case N_DRIVER_COM:
                        cr = Com.Dialogue(handle, commande, ref reponse, ref status);
                        break;
                    case N_DRIVER_CAN:
                        cr = Can.Dialogue(handle, commande, ref reponse, ref status);
                        break;
                    case N_DRIVER_USB:
                        cr = Usb.Dialogue(handle, commande, ref reponse, ref status);
                        break;
                    case N_DRIVER_ETH:
                        cr = Eth.Dialogue(handle, commande, ref reponse, ref status);
                        break;
                    default:
                        cr = 0x03ED;
                        break;
                }


                if ((cr != 0) && f_loggErr)
                {
                    dateRxTraceCan = DateTime.Now;
                    _Logg(hdrv, handle, dateTxTraceCan, commande, dateRxTraceCan, reponse, cr, status);
                }
                if (f_loggAllMac)
                {
                    dateRxTraceCan = DateTime.Now;
                    _Logg(dateTxTraceCan, commande, dateRxTraceCan, reponse);
                }

                ret = (cr);
            }

            return ret;
        }

        public int Close(int hCom)
        {
            int cr = _Close(hCom);
            return GesMethodError(cr, "Close()");
        }
        /// <summary>
        /// The prefix entry is dropped only after a successful close; an unknown driver identifier
        /// returns 0x03ED and leaves the entry in place.
        /// </summary>
        private int _Close(int hCom)
        {
            int handle;
            int hdrv;
            int cr = 0;

            hdrv = hCom & 0x00FF0000;
            handle = hCom & 0x7F00FFFF;

            cr = __Close(hdrv, handle);

            if (cr != 0) return cr;

            int index = 0;
            lock (lockThis)
            {
                foreach (prefixeClass p in listPrefixe)
                {
                    if (p.hCom == hCom)
                    {
                        listPrefixe.RemoveAt(index);
                        break;
                    }
                    index++;
                }
            }
            return 0;
        }
        /// <summary>
        /// The driver's close result is not checked; only an unknown driver identifier gives a
        /// non-zero code.
        /// </summary>
        private int __Close(int hdrv, int handle)
        {
            int cr = 0;

            int ret;
            lock (lockThis)
            {
                switch (hdrv)
                {
                    case N_DRIVER_COM:
                        Com.Close(handle);
                        break;
                    case N_DRIVER_CAN:
                        Can.Close(handle);
                        break;
                    case N_DRIVER_USB:
                        Usb.Close(handle);
                        break;
                    case N_DRIVER_ETH:
                        Eth.Close(handle);
                        break;
                    default:
                        cr = 0x03ED;
                        break;
                }
                if (f_loggAll || (f_loggErr && (cr != 0))) _Logg(hdrv, handle, DateTime.Now, "Close()");
                ret = (cr);
            }
            return ret;
        }
        /// <summary>
        /// Strips a leading /word/ prefix. MAC23 and MAC34 give types 1 and 2; logging keywords
        /// change the logging flags and return 0; any other word leaves the command unchanged. A
        /// command that is empty after trimming is returned empty, for the driver to refuse.
        /// </summary>
        private int GesPrefixe(ref string cmd)
        {
            bool prefixePresent = false;
            int type = 0;

            cmd = cmd.Trim();
            if (cmd.StartsWith("/"))
            {
                // The loop body runs at most once, since every path through it ends in break; it
                // is a loop only so that break can leave it early.
                int index = cmd.IndexOf('/', 1);
                while (index >= 0)
                {
                    prefixePresent = true;
                    char[] trimc = { ' ', '/' };
                    // The word between the slashes, with blanks and slashes trimmed and
                    // upper-cased: '/ mac23 /08RV' gives 'MAC23'.
                    string str = cmd.Substring(0, index + 1);
                    str = str.Trim(trimc);
                    str = str.ToUpper();
                    if (str == "MAC23")
                    {
                        type = 1;
                        break;
                    }
                    if (str == "MAC34")
                    {
                        type = 2;
                        break;
                    }
                    // For logging words the blanks inside are removed and three letters decide, so
                    // '/on c/' works like ONC. Unlike the loggingEnable setter, ONC here turns
                    // all-traffic logging off and ONA turns error logging off.
                    str = str.Replace(" ", "");
                    try
                    {
                        if ((string.Compare(str, 0, "ONU", 0, 3, true) == 0)) { f_loggUsingComponent = true; break; }
                        if ((string.Compare(str, 0, "ALL", 0, 3, true) == 0))
                        {
                            f_loggUsingComponent = true;
                            f_loggAll = true;
                            f_loggErr = false;
                            break;
                        }
                        if ((string.Compare(str, 0, "ONA", 0, 3, true) == 0))
                        {
                            f_loggAll = true;
                            f_loggErr = false;
                            break;
                        }
                        if ((string.Compare(str, 0, "ONC", 0, 3, true) == 0))
                        {
                            f_loggAll = false;
                            f_loggErr = true;
                            break;
                        }
                        if ((string.Compare(str, 0, "OFF", 0, 3, true) == 0))
                        {
                            f_loggUsingComponent = false;
                            f_loggAll = false;
                            f_loggErr = false;
                            break;
                        }
                    }
                    catch { }
                    // Any other word is not a prefix: the command keeps its slashes and is sent as
                    // typed.
                    prefixePresent = false;
                    break;
                }
                // Only the text after the closing slash is kept, with leading blanks removed.
                if (prefixePresent) cmd = cmd.Substring(index + 1).TrimStart();
            }
            return type;
        }
        /// <summary>
        /// Sends the command once on every open pipe, and a second time with '/MAC23/' when any
        /// module reported a type starting with 'MAC', so both kinds of module receive it. Each
        /// reply overwrites the previous one and the codes are ignored.
        /// </summary>
        private void BraodcastMessage(string commande, ref string reponse, ref int status)
        {
            int handle = 0;
            int hdrv = 0;

            bool mode_MAC = false;
            foreach (moduleClass module in listModules)
            {
                try
                {
                    if (module.type.Substring(0, 3) == "MAC")
                    {
                        mode_MAC = true;
                        break;
                    }
                }
                catch { }
            }
            foreach (pipeClass pipe in listPipes)
            {
                handle = pipe.hCom;
                hdrv = pipe.hDrv;
                _Dialogue(hdrv, handle, commande, ref reponse, ref status);
                if (mode_MAC) _Dialogue(hdrv, handle, "/MAC23/" + commande, ref reponse, ref status);
            }
        }
        /// <summary>
        /// Asks each driver to close its connections and forgets pipes and modules; listConfig and
        /// listPrefixe are kept.
        /// </summary>
        private void CloseAll()
        {
            Com.CloseAll();
            Can.CloseAll();
            Usb.CloseAll();
            Eth.CloseAll();
            listPipes.Clear();
            listModules.Clear();
        }
        /// <summary>
        /// Inserts in ascending address order and returns the index used. Example: with addresses
        /// [3, 7, 9], address 5 goes to index 1 and address 12 is appended at index 3. Returns -1
        /// for an address outside 0 to 0x3FFFF and -2 when the index would pass IMAX, so the list
        /// holds at most 256 entries.
        /// </summary>
        private int Insert_One_Module_To_listConfig(configClass config)
        {
            int index = 0;

            if (config.adresse < 0 || config.adresse > 0x3FFFF) return -1;

            foreach (configClass c in listConfig)
            {
                if (c.adresse == config.adresse)
                {
                    // A repeated address replaces the old entry: releasing it removes the entry,
                    // and its module when online, from this index, and the new entry goes into the
                    // same slot.
                    _ReleaseModule(config.adresse);
                    listConfig.Insert(index, config);
                    break;
                }
                else if (c.adresse > config.adresse)
                {
                    if (index > IMAX) return -2;
                    listConfig.Insert(index, config);
                    break;
                }
                index++;
            }
            if (index == listConfig.Count)
            {
                if (index > IMAX) return -2;
                listConfig.Add(config);
            }
            return index;
        }
        /// <summary>
        /// Always creates a module entry, with a null pipe when nothing answered. Shared pipes
        /// already open are tried first, and a new pipe is searched for only when that returns -1;
        /// the 0x03EB returned for an exact COMn or CANn path skips the new search.
        /// </summary>
        private moduleClass Insert_One_Module_To_listModule(configClass config, int index)
        {
            moduleClass module;

            module = new moduleClass();
            module.adresse = config.adresse;
            module.pipe = null;
            module.type = null;
            int cr = Search_Module_On_Pipes_Installed(config, module);
            if (cr == -1) Search_Module_On_New_Pipe(config, module);
            listModules.Insert(index, module);
            return module;
        }
        /// <summary>
        /// A null or unknown pipe matches nothing and changes nothing. The handle given to _Close
        /// is rebuilt as hCom plus hDrv.
        /// </summary>
        private void Remove_One_Module_From_listPipe(pipeClass pipe)
        {
            int index = 0;

            foreach (pipeClass p in listPipes)
            {
                if (p == pipe)
                {
                    p.nbr--;
                    if (p.nbr <= 0)
                    {
                        _Close(p.hCom + p.hDrv);
                        listPipes.RemoveAt(index);
                    }
                    break;
                }
                index++;
            }
        }
        /// <summary>
        /// Closes each pipe once, whatever its user count.
        /// </summary>
        private void Remove_All_Modules_From_listPipe()
        {
            foreach (pipeClass p in listPipes)
            {
                _Close(p.hCom + p.hDrv);
            }
            listPipes.Clear();
        }
        /// <summary>
        /// Returns 'path baud protocol' for a pipe still in listPipes and an empty string
        /// otherwise; a CAN pipe has no protocol, which leaves a trailing blank.
        /// </summary>
        private string Get_Infos_Pipe(pipeClass pipe)
        {
            foreach (pipeClass p in listPipes)
            {
                if (p == pipe)
                {
                    return p.path + " " + p.baudrate + " " + p.protocole;
                }
            }
            return "";
        }
        private string[] Get_PortsAdresse()
        {
            string[] ret = new string[listPortsAdresse.Count];
            int index = 0;
            foreach (portAdresseClass portAdresse in listPortsAdresse)
            {
                ret[index] = portAdresse.path + " " + portAdresse.adrPort.ToString();
                index++;
            }
            return ret;
        }
        /// <summary>
        /// Same text as the module lines that _SaveConfig writes.
        /// </summary>
        private string[] Get_Config()
        {
            string[] ret = new string[listConfig.Count];
            int index = 0;
            foreach (configClass config in listConfig)
            {
                ret[index] = config.adresse.ToString();
                if (config.path != null) ret[index] = ret[index] + " " + config.path;
                if (config.baudrate != null) ret[index] = ret[index] + " " + config.baudrate;
                if (config.protocole != null) ret[index] = ret[index] + " " + config.protocole;
                if (config.type != null) ret[index] = ret[index] + " " + config.type;
                index++;
            }
            return ret;
        }
        private string[] Get_Modules_Installed()
        {
            List<string> ret = new List<string>();
            foreach (moduleClass module in listModules)
            {
                if (module.pipe != null) ret.Add(module.adresse.ToString() + " " + Get_Infos_Pipe(module.pipe) + " " + module.type);
            }
            return ret.ToArray();
        }
        /// <summary>
        /// Needs exactly two fields, a path and a base. 'COM03 32' gives path 'COM3' and base 32;
        /// 'COM3' alone, a third field, or a base above 0xF000 gives null.
        /// </summary>
        private portAdresseClass Ges_PortAdresse_Line(string line)
        {
            portAdresseClass portAdresse;
            string[] strings;

            portAdresse = new portAdresseClass();

            strings = line.Split(separe, StringSplitOptions.RemoveEmptyEntries);
            if (strings.Length != 2) return null;
            portAdresse.path = Ges_Path(strings[0]);
            if (portAdresse.path == null) return null;
            try
            {
                portAdresse.adrPort = int.Parse(strings[1]);
            }
            catch { return null; }
            if (portAdresse.adrPort < 0 || portAdresse.adrPort > 0xF000) return null;
            return portAdresse;
        }
        /// <summary>
        /// Normalises a port name or returns null. 'CAN' and 'COM' alone are the names of whole
        /// transports; 'can2' becomes 'CAN2', and 'CAN0' or 'CAN300' are refused because a number
        /// must be from 1 to 255. A numbered name with non-digits such as 'COMX' throws in
        /// int.Parse and gives null without reaching the Ethernet test. Any other text is accepted
        /// only when the Ethernet driver's Test_Path accepts it.
        /// </summary>
        private string Ges_Path(string path)
        {
            int index;

            try
            {
                if (String.Compare(path, "USB", true) == 0) return "USB";
                if ((string.Compare(path, 0, "\\\\?\\hid#vid_", 0, 12, true) == 0)) return path;
                if ((string.Compare(path, 0, "eth", 0, 3, true) == 0)) return "ETH";
                if ((string.Compare(path, 0, "éth", 0, 3, true) == 0)) return "ETH";
                if (String.Compare(path, "CAN", true) == 0) return "CAN";
                if ((string.Compare(path, 0, "CAN", 0, 3, true) == 0))
                {
                    index = int.Parse(path.Substring(3));
                    if (index < 1 || index > IMAX) return null;
                    return "CAN" + index.ToString();
                }
                if (String.Compare(path, "COM", true) == 0) return "COM";
                if ((string.Compare(path, 0, "COM", 0, 3, true) == 0))
                {
                    index = int.Parse(path.Substring(3));
                    if (index < 1 || index > IMAX) return null;
                    return "COM" + index.ToString();
                }
                if (Eth.Test_Path(path)) return path;
            }
            catch { }
            return null;
        }
        /// <summary>
        /// After the address every field is optional, but the fields must come in the order path,
        /// baud rate, protocol, type. Each step moves index back when its token does not fit, so
        /// the next step tries the same token, and a token left over at the end gives null. '5 COM3
        /// XON' gives path COM3 and protocol XON; '5 COM3 1234' fails because 1234 is not in
        /// BAUDRATES and no later field accepts it.
        /// </summary>
        private configClass Ges_Config_Line(string configLine)
        {
            configClass config;

            config = new configClass();

            string[] strings = configLine.Split(separe, StringSplitOptions.RemoveEmptyEntries);

            int limit = strings.Length;
            if (limit == 0) return null;
            int index = 0;
            try
            {
                config.adresse = int.Parse(strings[index]);
            }
            catch
            {
                return null;
            }
            // The limit here is 65535; SetModule parses behind a dummy 0 and sets larger addresses
            // afterwards.
            if (config.adresse < 0 || config.adresse > 65535) return null;

            config.path = null;
            index++;
            if (index < limit)
            {
                config.path = Ges_Path(strings[index]);
            }
            if (config.path == null) index--;

            config.baudrate = null;
            index++;
            while (index < limit)
            {
                int br;
                try
                {
                    br = int.Parse(strings[index]);
                }
                catch
                {
                    index--;
                    break;
                }
                foreach (int bRate in BAUDRATES)
                {
                    if (br == bRate)
                    {
                        config.baudrate = br.ToString();
                        break;
                    }
                }
                if (config.baudrate == null) index--;
                break;
            }

            config.protocole = null;
            index++;
            while (index < limit)
            {
                foreach (string protocole in PROTOCOLES)
                {
                    if (String.Compare(strings[index], protocole, true) == 0)
                    {
                        config.protocole = protocole;
                        break;
                    }
                }
                if (config.protocole == null) index--;
                break;
            }
            config.type = null;
            index++;
            while (index < limit)
            {
                foreach (string type in TYPES)
                {
                    if (String.Compare(strings[index], type, true) == 0)
                    {
                        config.type = type;
                        break;
                    }
                }
                // Type is the last field, so index moves past it only on a match, and the test
                // below then sees whether any token is left.
                if (config.type != null) index++;
                break;
            }

            if (index < limit) return null;

            return config;
        }
        /// <summary>
        /// Returns the canonical text of an allowed value: ' 09600 ' gives '9600'. Text that is not
        /// a number, or a number not in BAUDRATES, gives null.
        /// </summary>
        private string Ges_Baudrate_Line(string line)
        {
            int b;
            try
            {
                b = int.Parse(line);
                foreach (int bRate in BAUDRATES)
                {
                    if (b == bRate)
                    {
                        return b.ToString("D");
                    }
                }
            }
            catch { }
            return null;
        }
        private string Ges_BaudrateCan_Line(string line)
        {
            int b;
            try
            {
                b = int.Parse(line);
                foreach (int bRate in BAUDRATES_CAN)
                {
                    if (b == bRate)
                    {
                        return b.ToString("D");
                    }
                }
            }
            catch { }
            return null;
        }
        /// <summary>
        /// The first three characters decide, ignoring case: 'console' gives 'CON'. A line shorter
        /// than three characters matches neither protocol.
        /// </summary>
        private string Ges_Protocole_Line(string line)
        {
            foreach (string p in PROTOCOLES)
            {
                try
                {
                    if ((string.Compare(p, 0, line, 0, 3, true) == 0))
                    {
                        return p;
                    }
                }
                catch { }
            }
            return null;
        }
        /// <summary>
        /// Exact match ignoring case, returned in the spelling of TYPES. It also sets the MAC flag
        /// that decides which probe discovery sends.
        /// </summary>
        private string Ges_TypeModule_Line(string line)
        {
            foreach (string t in TYPES)
            {
                if (String.Compare(t, line, true) == 0)
                {
                    if (t[0] == 'M') f_MacEnabled = true; else f_xMacEnabled = true;
                    return t;
                }
            }
            return null;
        }
        /// <summary>
        /// Tries the module on pipes already open that can be shared (f_multi), filtered by the
        /// configured path. No path tries every pipe, a bare 'COM' or 'CAN' tries pipes whose path
        /// starts with it, and other paths need the exact name. A probe answered with the module's
        /// own address binds the module, counts it on the pipe and returns 0. Addresses from
        /// 0x2FFFF to 0x3FFFE return -1 at once, so they always get a new pipe.
        /// </summary>
        private int Search_Module_On_Pipes_Installed(configClass config, moduleClass module)
        {
            int handle;
            int hdrv;
            int retour = 0;
            int pathClass;
            bool exec;
            int adrBase;
            int adresseModule = 0;
            string reponse = "";
            int status = 0;
            bool f_driverCAN = false;

            if (config.adresse >= 0xFFFF)
            {
                // Addresses from 0xFFFF to 0x1FFFE are probed only with the '/MAC23/' form.
                if (config.adresse < 0x1FFFF) f_driverCAN = true;
                else if (config.adresse >= 0x2FFFF && config.adresse < 0x3FFFF) return -1;
            }
            pathClass = Ges_Tri_Path(config.path);
            foreach (pipeClass pipe in listPipes)
            {
                exec = false;
                if (pipe.f_multi)
                {
                    switch (pathClass)
                    {
                        case 0:
                            exec = true;
                            break;
                        case 2:
                        case 4:
                            try
                            {
                                if ((string.Compare(config.path, 0, pipe.path, 0, 3, true) == 0))
                                {
                                    exec = true;
                                }
                            }
                            catch { }
                            break;
                        default:
                            if (String.Compare(config.path, pipe.path, true) == 0)
                            {
                                exec = true;
                            }
                            break;
                    }
                }
                if (exec)
                {
                    // Same relative address as in _DialogueModule: base subtracted, group added,
                    // then masked to 7 bits on CAN and to 6 bits elsewhere. A module below the
                    // pipe's base gets no probe.
                    adrBase = config.adresse & 0x0000FFFF;
                    adrBase = adrBase - pipe.adrBase;
                    retour = -1;
                    if (adrBase >= 0)
                    {
                        adrBase = adrBase + globalAdresse;
                        handle = pipe.hCom;
                        hdrv = pipe.hDrv;
                        adresseModule = adrBase & 0x0000007F;
                        if (hdrv != N_DRIVER_CAN) adresseModule = adrBase & 0x0000003F;
                        if (f_xMacEnabled && !f_driverCAN)
                        {
                            retour = _Dialogue(hdrv, handle, adresseModule.ToString("D2") + "RV", ref reponse, ref status);
                        }
                        if (retour != 0)
                        {
                            if (f_MacEnabled || f_driverCAN)
                            {
                                retour = _Dialogue(hdrv, handle, "/MAC23/" + adresseModule.ToString("D2") + "RV", ref reponse, ref status);
                            }
                        }
                    }
                    try
                    {
                        // An empty reply counts as a failure even with code 0.
                        if (reponse.Length == 0) retour = -1;
                    }
                    catch { }
                    if (retour == 0)
                    {
                        string[] strings;
                        strings = reponse.Split(tiret, StringSplitOptions.RemoveEmptyEntries);
                        // The last of the six fields is the address the module answers to.
                        if (strings.Length == 6)
                        {
                            try
                            {
                                adresseModule = int.Parse(strings[5]);
                            }
                            catch { }
                        }
                        // The probe succeeds only when the reply names the address that was asked
                        // for. A reply without six fields leaves adresseModule as sent, so it then
                        // matches only when adrBase is below 64, or below 128 on CAN.
                        if (adresseModule == adrBase)
                        {
                            // The second underscore-separated field is kept as the module's type.
                            if (strings.Length >= 2) module.type = strings[1].Trim();
                            module.pipe = pipe;
                            pipe.nbr++;
                            return (0);
                        }
                    }
                    // An exact COMn or CANn path stops at the first matching pipe that did not
                    // answer and returns 0x03EB.
                    if (pathClass == 1 || pathClass == 3)
                    {
                        return 0x03EB;
                    }
                }
            }
            return -1;
        }
        /// <summary>
        /// Opens new connections until the module answers: serial ports, then CAN, then USB, then
        /// Ethernet, as far as the configured path allows, and on each port every enabled baud rate
        /// and protocol unless the configuration fixes them. The first matching reply keeps its
        /// handle as a new pipe with one user and adds it to listPipes, and every handle not kept
        /// is closed. Returns 0 when the module is found and 0x03EB otherwise.
        /// </summary>
        private int Search_Module_On_New_Pipe(configClass config, moduleClass module)
        {
            bool found = false;
            int pathClass;
            int handle;
            int retour = 0;
            int adr = 0;
            int adrBase = 0;
            int adresseModule = config.adresse;
            string baudRate = config.baudrate;
            string protocole = config.protocole;
            int field = 0;
            string typeModule = "";
            string reponse = "";
            int status = 0;
            bool f_driverCAN = false;
            bool f_driverF30xx = false;

            pathClass = Ges_Tri_Path(config.path);
            // From 0xFFFF to 0x1FFFE the module is probed only with '/MAC23/'. From 0x1FFFF to
            // 0x2FFFE the protocol is forced to CON. From 0x2FFFF to 0x3FFFE it is an F30xx unit
            // at 38400 with CON, probed with 'R00'. The address is then cut to its low 16 bits:
            // 0x2FFFF + 5 = 0x30004 gives 4.
            if (adresseModule >= 0xFFFF)
            {
                if (adresseModule < 0x1FFFF)
                {
                    f_driverCAN = true;
                }
                else if (adresseModule < 0x2FFFF)
                {
                    protocole = "CON";
                }
                else if (adresseModule < 0x3FFFF)
                {
                    baudRate = "38400";
                    protocole = "CON";
                    f_driverF30xx = true;
                }
            }
            adresseModule &= 0xFFFF;

            // Path classes 0, 1 and 2: no path, COMn, or COM.
            if (pathClass < 3)   // si com ou tous autorisé
            {
                Get_Paths_Com();
                foreach (string port in listCom)
                {
                    // A COMn path limits the loop to that one port; a bare COM tries every usable
                    // port.
                    if (pathClass == 1 && string.Compare(config.path, port, true) != 0) continue;
                    adrBase = Get_adrPort(port);
                    // Example: a port base of 32 and module 40 give relative address 8; a module
                    // below the base skips the port.
                    adr = adresseModule - adrBase;
                    if (adr < 0) continue;
                    adr = adr + globalAdresse;
                    foreach (string baudcom in listBaudrates)
                    {
                        string baudrate = baudcom;
                        // A fixed baud rate replaces each list value, and the break further down
                        // leaves after one pass; a fixed protocol works the same way one loop
                        // deeper.
                        if (baudRate != null) baudrate = baudRate;
                        foreach (string p in listProtocoles)
                        {
                            string protsTest = p;
                            if (protocole != null) protsTest = protocole;
                            handle = __Open(N_DRIVER_COM, port, baudrate, protsTest, null);
                            if (handle > 0)
                            {
                                retour = -1;
                                field = adr & 0x0000003F;
                                // An F30xx unit must answer 'R00' with exactly eight characters.
                                if (f_driverF30xx)
                                {
                                    retour = _Dialogue(N_DRIVER_COM, handle, "R00", ref reponse, ref status);
                                    if (retour == 0 && (reponse.Length != 8))
                                    {
                                        retour = -1;
                                    }
                                }
                                else
                                {
                                    if (f_xMacEnabled && !f_driverCAN)
                                    {
                                        retour = _Dialogue(N_DRIVER_COM, handle, field.ToString("D2") + "RV", ref reponse, ref status);
                                    }
                                    if (retour != 0)
                                    {
                                        if (f_MacEnabled || f_driverCAN)
                                        {
                                            retour = _Dialogue(N_DRIVER_COM, handle, "/MAC23/" + field.ToString("D2") + "RV", ref reponse, ref status);
                                        }
                                    }
                                }
                                try
                                {
                                    if (reponse.Length == 0) retour = -1;
                                }
                                catch { }
                                if (retour == 0)
                                {
                                    if (f_driverF30xx)
                                    {
                                        typeModule = "F30xx";
                                    }
                                    else
                                    {
                                        string[] strings;
                                        strings = reponse.Split(tiret, StringSplitOptions.RemoveEmptyEntries);
                                        if (strings.Length == 6)
                                        {
                                            try
                                            {
                                                field = int.Parse(strings[5]);
                                            }
                                            catch { }
                                        }
                                        if (strings.Length >= 2) typeModule = strings[1].Trim();
                                    }
                                    // For an F30xx unit, field still holds adr & 0x3F, so it
                                    // matches only when adr is below 64: adr 5 passes, while adr
                                    // 70 gives 6 and fails.
                                    if (field == adr)
                                    {
                                        module.type = typeModule;
                                        module.pipe = new pipeClass();
                                        module.pipe.hCom = handle;
                                        module.pipe.hDrv = N_DRIVER_COM;
                                        module.pipe.adrBase = adrBase;
                                        module.pipe.nbr = 1;
                                        // Serial and CAN pipes can always be shared; USB and
                                        // Ethernet pipes only when bits 24 to 30 of the handle are
                                        // zero.
                                        module.pipe.f_multi = true;
                                        module.pipe.path = port;
                                        module.pipe.baudrate = baudrate;
                                        module.pipe.protocole = protsTest;
                                        found = true;
                                    }
                                    else retour = -1;
                                }
                                if (retour != 0) __Close(N_DRIVER_COM, handle);
                            }
                            if (found || protocole != null) break;
                        }
                        if (found || baudRate != null) break;
                    }
                    if (found) break;
                }
            }

            // Path classes 0, 3 and 4. No protocol is used and the full 7-bit address goes into
            // the probe; there is no 'R00' branch on CAN.
            if ((!found) && (pathClass == 0 || pathClass == 3 || pathClass == 4))  // can
            {
                Get_Paths_Can();
                foreach (string port in listCan)
                {
                    if (pathClass == 3 && string.Compare(config.path, port, true) != 0) continue;
                    adrBase = Get_adrPort(port);
                    adr = adresseModule - adrBase;
                    if (adr < 0) continue;
                    adr = adr + globalAdresse;
                    foreach (string baudcan in listBaudratesCan)
                    {
                        string baudrate = baudcan;
                        if (baudRate != null) baudrate = baudRate;
                        handle = __Open(N_DRIVER_CAN, port, baudrate, null, null);
                        if (handle > 0)
                        {
                            field = adr & 0x7F;
                            retour = -1;
                            if (f_xMacEnabled && !f_driverCAN)
                            {
                                retour = _Dialogue(N_DRIVER_CAN, handle, field.ToString("D2") + "RV", ref reponse, ref status);
                            }
                            if (retour != 0)
                            {
                                if (f_MacEnabled || f_driverCAN)
                                {
                                    retour = _Dialogue(N_DRIVER_CAN, handle, "/MAC23/" + field.ToString("D2") + "RV", ref reponse, ref status);
                                }
                            }
                            if (retour == 0)
                            {
                                string[] strings;
                                strings = reponse.Split(tiret, StringSplitOptions.RemoveEmptyEntries);
                                if (strings.Length == 6)
                                {
                                    try
                                    {
                                        field = int.Parse(strings[5]);
                                    }
                                    catch { }
                                }
                                if (field == adr)
                                {
                                    if (strings.Length >= 2) module.type = strings[1].Trim();
                                    module.pipe = new pipeClass();
                                    module.pipe.hCom = handle;
                                    module.pipe.hDrv = N_DRIVER_CAN;
                                    module.pipe.adrBase = adrBase;
                                    module.pipe.nbr = 1;
                                    module.pipe.f_multi = true;
                                    module.pipe.path = port;
                                    module.pipe.baudrate = baudrate;
                                    module.pipe.protocole = null;
                                    found = true;
                                }
                                else retour = -1;
                            }
                            if (retour != 0) __Close(N_DRIVER_CAN, handle);
                        }
                        if (found || baudRate != null) break;
                    }
                    if (found) break;
                }
            }

            // Path classes 0 and 5. All USB devices share the base of the 'USB' entry in the port
            // address list, and the pipe path is stored as 'USB' whatever the device path is.
            if ((!found) && (pathClass == 0 || pathClass == 5))  // usb
            {
                Get_Paths_Usb();
                {
                    adrBase = Get_adrPort("USB");
                    adr = adresseModule - adrBase;
                    if (adr >= 0)
                    {
                        adr = adr + globalAdresse;
                        foreach (string port in listUsb)
                        {
                            foreach (string baudrs in listBaudrates)
                            {
                                string baudrate = baudrs;
                                if (baudRate != null) baudrate = baudRate;
                                foreach (string p in listProtocoles)
                                {
                                    string protsTest = p;
                                    if (protocole != null) protsTest = protocole;
                                    handle = __Open(N_DRIVER_USB, port, baudrate, protsTest, null);
                                    if (handle > 0)
                                    {
                                        retour = -1;
                                        field = adr & 0x0000003F;
                                        if (f_driverF30xx)
                                        {
                                            retour = _Dialogue(N_DRIVER_USB, handle, "R00", ref reponse, ref status);
                                            if (retour == 0 && (reponse.Length != 8))
                                            {
                                                retour = -1;
                                            }
                                        }
                                        else
                                        {
                                            if (f_xMacEnabled && !f_driverCAN)
                                            {
                                                retour = _Dialogue(N_DRIVER_USB, handle, field.ToString("D2") + "RV", ref reponse, ref status);
                                            }
                                            if (retour != 0)
                                            {
                                                if (f_MacEnabled || f_driverCAN)
                                                {
                                                    retour = _Dialogue(N_DRIVER_USB, handle, "/MAC23/" + field.ToString("D2") + "RV", ref reponse, ref status);
                                                }
                                            }
                                        }
                                        try
                                        {
                                            if (reponse.Length == 0) retour = -1;
                                        }
                                        catch { }
                                        if (retour == 0)
                                        {
                                            if (f_driverF30xx)
                                            {
                                                typeModule = "F30xx";
                                            }
                                            else
                                            {
                                                string[] strings;
                                                strings = reponse.Split(tiret, StringSplitOptions.RemoveEmptyEntries);
                                                if (strings.Length == 6)
                                                {
                                                    try
                                                    {
                                                        field = int.Parse(strings[5]);
                                                    }
                                                    catch { }
                                                }
                                                if (strings.Length >= 2) typeModule = strings[1].Trim();
                                            }
                                            if (field == adr)
                                            {
                                                module.type = typeModule;
                                                module.pipe = new pipeClass();
                                                module.pipe.hCom = handle;
                                                module.pipe.hDrv = N_DRIVER_USB;
                                                module.pipe.adrBase = adrBase;
                                                module.pipe.nbr = (1);
                                                module.pipe.f_multi = false;
                                                if ((handle & 0x7F000000) == 0) module.pipe.f_multi = true;
                                                module.pipe.path = "USB";
                                                module.pipe.baudrate = baudrate;
                                                module.pipe.protocole = protsTest;
                                                found = (true);
                                            }
                                            else retour = (-1);
                                        }
                                        if (retour != 0) __Close(N_DRIVER_USB, handle);
                                    }
                                    if (found || protocole != null) break;
                                }
                                if (found || baudRate != null) break;
                            }
                            if (found) break;
                        }
                    }
                }
            }

            // Path classes 0 and 6. The baud rate is fixed at '38400' and is not taken from the
            // configuration or the lists.
            if ((!found) && (pathClass == 0 || pathClass == 6))  // eth
            {
                Get_Paths_Eth();
                {
                    adrBase = Get_adrPort("ETH");
                    adr = adresseModule - adrBase;
                    if (adr >= 0)
                    {
                        adr = adr + globalAdresse;
                        foreach (string port in listEth)
                        {
                            string baudrate = "38400";
                            foreach (string p in listProtocoles)
                            {
                                string protsTest = p;
                                if (protocole != null) protsTest = protocole;
                                handle = __Open(N_DRIVER_ETH, port, baudrate, protsTest, null);
                                if (handle > 0)
                                {
                                    retour = -1;
                                    field = adr & 0x0000003F;
                                    if (f_driverF30xx)
                                    {
                                        retour = _Dialogue(N_DRIVER_ETH, handle, "R00", ref reponse, ref status);
                                        if (retour == 0 && (reponse.Length != 8))
                                        {
                                            retour = -1;
                                        }
                                    }
                                    else
                                    {
                                        if (f_xMacEnabled && !f_driverCAN)
                                        {
                                            retour = _Dialogue(N_DRIVER_ETH, handle, field.ToString("D2") + "RV", ref reponse, ref status);
                                        }
                                        if (retour != 0)
                                        {
                                            if (f_MacEnabled || f_driverCAN)
                                            {
                                                retour = _Dialogue(N_DRIVER_ETH, handle, "/MAC23/" + field.ToString("D2") + "RV", ref reponse, ref status);
                                            }
                                        }
                                    }
                                    try
                                    {
                                        if (reponse.Length == 0) retour = -1;
                                    }
                                    catch { }
                                    if (retour == 0)
                                    {
                                        if (f_driverF30xx)
                                        {
                                            typeModule = "F30xx";
                                        }
                                        else
                                        {
                                            string[] strings;
                                            strings = reponse.Split(tiret, StringSplitOptions.RemoveEmptyEntries);
                                            if (strings.Length == 6)
                                            {
                                                try
                                                {
                                                    field = int.Parse(strings[5]);
                                                }
                                                catch { }
                                            }
                                            if (strings.Length >= 2) typeModule = strings[1].Trim();
                                        }
                                        if (field == adr)
                                        {
                                            module.type = typeModule;
                                            module.pipe = new pipeClass();
                                            module.pipe.hCom = handle;
                                            module.pipe.hDrv = N_DRIVER_ETH;
                                            module.pipe.adrBase = adrBase;
                                            module.pipe.nbr = (1);
                                            module.pipe.f_multi = false;
                                            if ((handle & 0x7F000000) == 0) module.pipe.f_multi = true;
                                            module.pipe.path = "ETH";
                                            module.pipe.baudrate = baudrate;
                                            module.pipe.protocole = protsTest;
                                            found = (true);
                                        }
                                        else retour = (-1);
                                    }
                                    if (retour != 0) __Close(N_DRIVER_ETH, handle);
                                }
                                if (found || protocole != null) break;
                            }
                            if (found) break;
                        }
                    }
                }
            }
            // Only a found pipe is added; retour then still holds the 0 of the successful probe.
            if (found)
            {
                listPipes.Add(module.pipe);
            }
            else
            {
                retour = 0x03EB;
            }
            return retour;
        }
        /// <summary>
        /// Classes: 0 for no path or another path, 1 COMn, 2 COM, 3 CANn, 4 CAN, 5 USB, 6 ETH.
        /// Later tests override earlier ones, which is how 'COM' alone ends as 2 rather than 1. A
        /// HID device path or an Ethernet address other than 'ETH' is class 0 and is searched
        /// everywhere.
        /// </summary>
        private int Ges_Tri_Path(string path)
        {
            int pathClass = 0;
            try
            {
                if ((string.Compare(path, 0, "COM", 0, 3, true) == 0)) pathClass = 1;
                if (String.Compare(path, "COM", true) == 0) pathClass = 2;
                if ((string.Compare(path, 0, "CAN", 0, 3, true) == 0)) pathClass = 3;
                if (String.Compare(path, "CAN", true) == 0) pathClass = 4;
                if (String.Compare(path, "USB", true) == 0) pathClass = 5;
                if (String.Compare(path, "ETH", true) == 0) pathClass = 6;
            }
            catch { }
            return pathClass;
        }
        /// <summary>
        /// An exact entry wins, then the first three-letter entry whose letters start the port
        /// name, else 0. With entries 'COM 32' and 'COM3 64': COM3 gives 64, COM5 gives 32, CAN1
        /// gives 0.
        /// </summary>
        private int Get_adrPort(string port)
        {
            bool f_trouve = false;
            int adrBase = 0;

            foreach (portAdresseClass p in listPortsAdresse)
            {
                if (String.Compare(p.path, port, true) == 0)
                {
                    adrBase = p.adrPort;
                    f_trouve = true;
                    break;
                }
            }
            if (f_trouve) return adrBase;
            foreach (portAdresseClass p in listPortsAdresse)
            {
                if (p.path.Length == 3)
                {
                    try
                    {
                        if ((string.Compare(p.path, 0, port, 0, 3, true) == 0))
                        {
                            adrBase = p.adrPort;
                            f_trouve = true;
                            break;
                        }
                    }
                    catch { }
                }
            }
            return adrBase;
        }
        /// <summary>
        /// Builds listCom from the detected ports. A port named in the disabled list is skipped,
        /// and a bare 'COM' in that list leaves the result empty. When the enabled list is not
        /// empty a port must be named in it, unless the list holds a bare 'COM', which accepts that
        /// port and every later one without further checks. A null port list gives an empty result.
        /// </summary>
        private void Get_Paths_Com()
        {
            string[] ports;
            bool found;
            bool f_all = false;

            listCom.Clear();
            ports = (Com.availabledPorts);
            if (ports == null) return;
            foreach (string p in ports)
            {
                found = true;
                if (!f_all)
                {
                    foreach (string p2 in listPortsDisabled)
                    {
                        if (String.Compare(p2, "COM", true) == 0) return;
                        if (String.Compare(p2, p, true) == 0)
                        {
                            found = false;
                            break;
                        }
                    }
                    if (!found) continue;
                    if (listPortsEnabled.Count != 0)
                    {
                        found = false;
                        foreach (string p2 in listPortsEnabled)
                        {
                            if (String.Compare(p2, "COM", true) == 0)
                            {
                                f_all = true;
                                break;
                            }
                            if (String.Compare(p2, p, true) == 0)
                            {
                                found = true;
                                break;
                            }
                        }
                    }
                }
                if (found || f_all)
                {
                    listCom.Add(p);
                }
            }
        }
        /// <summary>
        /// Same rules as Get_Paths_Com, with the bare name 'CAN'.
        /// </summary>
        private void Get_Paths_Can()
        {
            string[] ports;
            bool found;
            bool f_all = false;

            listCan.Clear();
            ports = (Can.availabledPorts);
            if (ports == null) return;
            foreach (string p in ports)
            {
                found = true;
                if (!f_all)
                {
                    foreach (string p2 in listPortsDisabled)
                    {
                        if (String.Compare(p2, "CAN", true) == 0) return;
                        if (String.Compare(p2, p, true) == 0)
                        {
                            found = false;
                            break;
                        }
                    }
                    if (!found) continue;
                    if (listPortsEnabled.Count != 0)
                    {
                        found = false;
                        foreach (string p2 in listPortsEnabled)
                        {
                            if (String.Compare(p2, "CAN", true) == 0)
                            {
                                f_all = true;
                                break;
                            }
                            if (String.Compare(p2, p, true) == 0)
                            {
                                found = true;
                                break;
                            }
                        }
                    }
                }
                if (found || f_all)
                {
                    listCan.Add(p);
                }
            }
        }
        /// <summary>
        /// Same rules as Get_Paths_Com, with the bare name 'USB'.
        /// </summary>
        private void Get_Paths_Usb()
        {
            string[] ports;
            bool found;
            bool f_all = false;

            listUsb.Clear();
            ports = (Usb.availabledPorts);
            if (ports == null) return;
            foreach (string p in ports)
            {
                found = true;
                if (!f_all)
                {
                    foreach (string p2 in listPortsDisabled)
                    {
                        if (String.Compare(p2, "USB", true) == 0) return;
                        if (String.Compare(p2, p, true) == 0)
                        {
                            found = false;
                            break;
                        }
                    }
                    if (!found) continue;
                    if (listPortsEnabled.Count != 0)
                    {
                        found = false;
                        foreach (string p2 in listPortsEnabled)
                        {
                            if (String.Compare(p2, "USB", true) == 0)
                            {
                                f_all = true;
                                break;
                            }
                            if (String.Compare(p2, p, true) == 0)
                            {
                                found = true;
                                break;
                            }
                        }
                    }
                }
                if (found || f_all)
                {
                    listUsb.Add(p);
                }
            }
        }
        /// <summary>
        /// Same rules as Get_Paths_Com, with the bare name 'ETH'.
        /// </summary>
        private void Get_Paths_Eth()
        {
            string[] ports;
            bool found;
            bool f_all = false;

            listEth.Clear();
            ports = (Eth.availabledPorts);
            if (ports == null) return;
            foreach (string p in ports)
            {
                found = true;
                if (!f_all)
                {
                    foreach (string p2 in listPortsDisabled)
                    {
                        if (String.Compare(p2, "ETH", true) == 0) return;
                        if (String.Compare(p2, p, true) == 0)
                        {
                            found = false;
                            break;
                        }
                    }
                    if (!found) continue;
                    if (listPortsEnabled.Count != 0)
                    {
                        found = false;
                        foreach (string p2 in listPortsEnabled)
                        {
                            if (String.Compare(p2, "ETH", true) == 0)
                            {
                                f_all = true;
                                break;
                            }
                            if (String.Compare(p2, p, true) == 0)
                            {
                                found = true;
                                break;
                            }
                        }
                    }
                }
                if (found || f_all)
                {
                    listEth.Add(p);
                }
            }
        }


        //-------------------------------------------------------
        //
        //              MÉTHODE "VISUALCOMPONENTSREFRESH"
        //
        //-------------------------------------------------------
        private void timer1_Tick(object sender, EventArgs e)
        {
            // Stopping first means the next interval is counted from the end of the callback. The
            // index is checked before use because delegates may have been removed since the last
            // tick, and it wraps to the first delegate after the last one.
            timer1.Stop();
            if (indexSuivi >= listSuivi.Count)
            {
                indexSuivi = 0;
            }
            listSuivi[indexSuivi].Invoke();
            indexSuivi++;
            timer1.Start();
        }
        /// <summary>
        /// Shares the cycle between the delegates: 1000 ms with 4 delegates gives 250 ms per tick,
        /// so each one runs once a second; with 3 it gives 333 ms. The result is never below 1 ms.
        /// </summary>
        private void Ges_timer1_interval()
        {
            int val = timeSuivi;
            if (listSuivi.Count != 0)
            {
                val = timeSuivi / listSuivi.Count;
            }
            if (val == 0) val = 1;
            timer1.Interval = val;
        }


        //-------------------------------------------------------
        //
        //              DEFAUTS
        //
        //-------------------------------------------------------
        private void GesWritePropertyError(int numPropertyError, string memberName, string valueConstat, string valueConseil)
        {
            // Does nothing when no handler is attached. The message is built from four texts for
            // the error number: strings[0], the rejected value, strings[1], then strings[2], the
            // advice, strings[3]. The handler runs under the lock, so it can call back into the
            // component on the same thread.
            OnErrorOnWritePropertyNotificationArgs e;
            string[] strings;

            if (OnErrorOnWriteProperty == null) return;
            lock (lockThis)
            {
                if (f_OnError) return;
                f_OnError = true;
                e = new OnErrorOnWritePropertyNotificationArgs();
                strings = DefautProperties.GetString(numPropertyError);
                e.Init(memberName, strings[0] + valueConstat + strings[1], strings[2] + valueConseil + strings[3], numPropertyError, 0);
                this.OnErrorOnWriteProperty(this, e);
                f_OnError = false;
            }
        }

        private int GesMethodError(int cr, string memberName)
        {
            return GesMethodError(cr, memberName, -1, "");
        }
        /// <summary>
        /// Records lastError on every call, success included (its text is then empty), and raises
        /// OnErrorOnUseMethod for a non-zero code unless a handler is already running. Returns cr
        /// unchanged so that wrappers can return its result directly.
        /// </summary>
        private int GesMethodError(int cr, string memberName, int adr, string argMethode)
        {
            OnErrorOnUseMethodNotificationArgs e;

            lock (lockThis)
            {
                lastError = new string[5];
                lastError[0] = cr.ToString("D");
                lastError[1] = "";
                if (cr != 0) lastError[1] = Defaut.GetString(cr);
                lastError[2] = memberName;
                lastError[3] = adr.ToString("D");
                lastError[4] = argMethode;
            }

            if (OnErrorOnUseMethod == null) return (cr);

            lock (lockThis)
            {
                if (f_OnError)
                {
                    return cr;
                }
                if (cr != 0)
                {
                    f_OnError = true;
                    e = new OnErrorOnUseMethodNotificationArgs();
                    e.Init(memberName, Defaut.GetString(cr), argMethode, cr, adr);
                    this.OnErrorOnUseMethod(this, e);
                    f_OnError = false;
                }
                return (cr);
            }
        }


        // Journal de bord
        private void _Logg(int hdrv, int handle, DateTime dateTx, string commande)
        {
            // Entry with a driver line and the command, but no reply and no status line.
            _Logg(hdrv, handle, dateTx, commande, DateTime.Now, null, 0, 0);
        }
        /// <summary>
        /// hdrv -1 leaves out the driver line, and handle -1 leaves out the status line as well.
        /// </summary>
        private void _Logg(DateTime dateTx, string commande, DateTime dateRx, string reponse)
        {
            _Logg(-1, -1, dateTx, commande, dateRx, reponse, 0, 0);
        }
        /// <summary>
        /// Reply entry with a status line, but no driver line and no command.
        /// </summary>
        private void _Logg(DateTime dateRx, string reponse, int cr, int status)
        {
            _Logg(-1, 0, DateTime.Now, null, dateRx, reponse, cr, status);
        }
        /// <summary>
        /// Appends one entry to DaldeTia.Com.log in the current directory, writing a session banner
        /// the first time in this instance or when the file is new. hdrv &lt; 0 leaves out the
        /// driver line; handle &lt; 0 leaves out the status line. Write failures are ignored.
        /// </summary>
        private void _Logg(int hdrv, int handle, DateTime dateTx, string commande, DateTime dateRx, string reponse, int cr, int status)
        {
            StreamWriter sw;
            string filename = "DaldeTia.Com.log";
            bool dejaOuvert = false;

            lock (lockThis)
            {
                try
                {
                    if (File.Exists(filename))
                    {
                        sw = File.AppendText(filename);
                        dejaOuvert = true;
                    }
                    else
                    {
                        sw = File.CreateText(filename);
                    }
                    using (sw)
                    {
                        // A banner is written at this instance's first entry, with three blank
                        // lines before it when appending; a file that has gone missing in between
                        // also gets a banner.
                        if (f_loggStart || (!dejaOuvert))
                        {
                            f_loggStart = false;
                            if (dejaOuvert)
                            {
                                sw.WriteLine(" ");
                                sw.WriteLine(" ");
                                sw.WriteLine(" ");
                            }
                            sw.WriteLine("-----------------------------------");
                            sw.WriteLine(logg1Str);
                            sw.WriteLine("-----------------------------------");
                            sw.WriteLine(" ");
                        }
                        if (hdrv >= 0)
                        {
                            sw.WriteLine(logg2Str + hdrv.ToString() + logg3Str + handle.ToString() + " ---");
                        }
                        if (commande != null)
                        {
                            // Times are written as hour.minute.second..millisecond without
                            // padding, for example 9.5.7..42.
                            sw.WriteLine(dateTx.Hour + "." + dateTx.Minute + "." + dateTx.Second + ".." + dateTx.Millisecond + "\t> " + commande);
                        }
                        if (reponse != null)
                        {
                            sw.WriteLine(dateRx.Hour + "." + dateRx.Minute + "." + dateRx.Second + ".." + dateRx.Millisecond + "\t< " + reponse);
                        }
                        if ((reponse != null) && (handle >= 0))
                        {
                            sw.WriteLine("\t\t  --- cr: " + cr.ToString() + "   status: " + status.ToString("X4") + " ---");
                        }
                        sw.Close();
                    }
                }
                catch { }
            }
        }
        #region ======================== Conversion de chaînes ===============================

        /// <summary>
        /// Log texts are French only when the current thread's culture is exactly fr-FR; any other
        /// culture, including other French ones such as fr-CA, gets English.
        /// </summary>
        private void Langage()
        {
            logg1Str = "--- début de séssion de logging ---";
            logg2Str = "\t\t  --- numéro de driver: ";
            logg3Str = "   handle de ligne: ";

            if (Thread.CurrentThread.CurrentCulture.Name != "fr-FR")
            {
                logg1Str = "---- logging session beginning ----";
                logg2Str = "\t\t  --- driver number: ";
                logg3Str = "   line handle: ";
            }
        }

        #endregion


        #region ==============================  Moteur  ========================================


        protected override void Dispose(bool disposing)
        {
            // Runs on both paths, before the disposing test; it also lowers InstanceCount.
            _DestroyMiCom();
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }


        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }


        /// <summary>
        /// Translates a text command into one to three hex frames, sends them, and decodes the
        /// reply. Commands that need values from the module, such as the nominal value, speeds or
        /// EEPROM words, loop: each pass formats again from the original text, with typeReadParam
        /// saying which read is pending, until the real command is sent. Returns 0x0022 for an
        /// empty command, 0x0023 for text that is not understood and 0x00E8 for a reply that cannot
        /// be decoded; driver codes pass through.
        /// </summary>
        private int _DialogueMac(int hdrv, int handle, int type, string commande, ref string reponse, ref int status)
        {
            int cr;
            bool err;

            variablesClass p = new variablesClass();

            status = 0;
            reponse = "";

            string c;
            char[] trim = { ' ', '\x09' };
            c = commande.Trim(trim);

            p.typeReadParam = 0;
            p.rep = "";

            // Prefix type 1 (MAC23) or 2 (MAC34) becomes index 0 or 1; any other value is clamped
            // into that range.
            p.typeMac = type - 1;
            if (p.typeMac < TYPE_MAC23) p.typeMac = TYPE_MAC23;
            if (p.typeMac > TYPE_MAC34) p.typeMac = TYPE_MAC34;

            do
            {
                // cde is reset to the original text on each pass because Formatage consumes it.
                p.cde = c;
                p.cde1 = "";
                p.cde2 = "";
                p.cde3 = "";
                cr = 0;
                err = true;

                if (p.cde == "") return 0x0022;

                err = Formatage(p);
                if (!err) return 0x0023;
                if (p.cde1 == "") return 0x0022;
                p.rep1 = "";
                cr = __Dialogue(hdrv, handle, p.cde1, ref p.rep1, ref status);
                // A control character or an SO/SI frame is sent without any decoding of the reply.
                if (p.fCtrl) return cr;
                if (cr == 0 && p.cde2 != "")
                {
                    p.rep2 = "";
                    cr = __Dialogue(hdrv, handle, p.cde2, ref p.rep2, ref status);
                }
                if (cr == 0 && p.cde3 != "")
                {
                    p.rep3 = "";
                    cr = __Dialogue(hdrv, handle, p.cde3, ref p.rep3, ref status);
                }
                if (cr != 0) return cr;
                if (p.typeReadParam == 0) break;
                // AnalyseParam stores the value that was read; false, for a reply that could not
                // be parsed, leaves the loop with a read still pending, which gives 0x00E8.
                err = AnalyseParam(p);
            } while (err);

            if (p.typeReadParam != 0) return 0x00E8;

            err = Analyse(p);
            if (!err) return 0x00E8;
            reponse = p.rep;
            return cr;
        }
        /// <summary>
        /// Builds frames from the command text into cde1 to cde3 and returns false when the text is
        /// not understood. Outside expert mode each frame is the module address in two hex digits
        /// followed by twelve hex digits. For the G and W commands the second letter is matched
        /// exactly, and the lower-case forms use a factor of 3 or a percentage.
        /// </summary>
        private bool Formatage(variablesClass p)
        {
            char car, car1, car2;
            int addrMod;
            uint val = 0;
            uint bak;
            int val1;
            uint zero = 0;
            uint val2 = 0;
            uint facteur;
            bool form_ok = true;

            p.fCtrl = false;

            car = p.cde[0];
            // A single character is accepted only as a control character, which is sent raw.
            if (p.cde.Length < 2)
            {
                if (car < ' ')
                {
                    p.fCtrl = true;
                    p.cde1 = p.cde;
                    return (true);
                }
                else return (false);
            }

            // 'SO' and 'SI', in any case, send the single characters 0x0E and 0x0F.
            if (p.cde.Length == 2 && (car & 0xDF) == 'S')
            {
                car = p.cde[1];
                if ((car & 0xDF) == 'O')
                {
                    p.cde1 = "\x000E";
                    p.fCtrl = true;
                    return (true);
                }
                if ((car & 0xDF) == 'I')
                {
                    p.cde1 = "\x000F";
                    p.fCtrl = true;
                    return (true);
                }
            }

            p.fModeExpert = false;
            car = p.cde[0];
            // Expert mode is chosen by a leading 'F', or by a leading digit from 0 to 7 whose
            // first non-blank character from the third one on is 0, 1 or 2. The frame is then sent
            // as typed, with blanks removed and letters upper-cased: fourteen characters as they
            // are, or twelve with 'FF' in front, so '08 0000 0000 1A' becomes 'FF08000000001A'.
            if ((car & 0xDF) == 'F')
            {
                p.fModeExpert = true;
            }
            if (car >= '0' && car <= '7')
            {
                for (int i = 2; i < p.cde.Length; i++)
                {
                    // The first character after the second one that is not a blank decides.
                    car = p.cde[i];
                    if (car != ' ' && car != '\x09')
                    {
                        if (car < '0' || car > '2') break;
                        p.fModeExpert = true;
                        break;
                    }
                }
            }

            if (p.fModeExpert)
            {
                p.cde1 = p.cde.Replace(" ", "");
                p.cde1 = p.cde1.Replace("\x09", "");
                p.cde1 = p.cde1.ToUpper();
                if (p.cde1.Length == 14) return (true);
                p.cde1 = "FF" + p.cde1;
                if (p.cde1.Length == 14) return (true);
                return (false);
            }

            try
            {
                // The first two characters are read as a hex address, so '1A' gives 26 and is
                // written back as '1A'. If they are not hex, the whole text stays the command and
                // address FF is used.
                addrMod = int.Parse(p.cde.Substring(0, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                p.cde = p.cde.Substring(2);
            }
            catch
            {
                addrMod = 255;
            }
            if (p.cde.Length < 2) return (false);

            string reqParam = "";
            string valParam = "";
            p.reqDmac = null;
            char[] sep = { ' ', ':' };
            string[] strings;
            // Everything after the two command letters is split once on a blank or a colon: 'GT
            // 100 2000' gives reqParam '100' and valParam '2000'.
            strings = p.cde.Substring(2).Split(sep, 2, StringSplitOptions.RemoveEmptyEntries);
            if (strings.Length > 0) reqParam = strings[0];
            if (strings.Length > 1) valParam = strings[1];
            p.cdeDmac = reqParam.ToUpper();
            p.argDmac = valParam.ToUpper();
            // The word-command interpreter may replace cde with a short command such as 'ga 100',
            // in which case the arguments are taken again from the new text.
            form_ok = InterpreteurLangageDmac(p);
            if (form_ok)
            {
                strings = p.cde.Substring(2).Split(sep, 2, StringSplitOptions.RemoveEmptyEntries);
                if (strings.Length > 0) reqParam = strings[0];
                if (strings.Length > 1) valParam = strings[1];
            }
            // form_ok is reset because the interpreter's result only says whether cde was
            // rewritten.
            form_ok = true;

            car1 = p.cde[0];
            car2 = p.cde[1];
            p.cde = p.cde.Substring(2);
            p.fConv = false;
            facteur = 1;
            switch (car1 & 0xDF)
            {
                // 'AM' takes a hex argument from 0 to 7F; a missing argument is treated as 0x80
                // and refused.
                case 'A':
                    if ((car2 & 0xDF) == 'M')
                    {
                        try
                        {
                            val = uint.Parse(reqParam, System.Globalization.NumberStyles.AllowHexSpecifier);
                        }
                        catch
                        {
                            val = 0x80;
                        }
                        if (val > 0x7F)
                        {
                            form_ok = false;
                            break;
                        }
                        p.cde1 = addrMod.ToString("X2") + "0800000000" + val.ToString("X2");
                        break;
                    }
                    form_ok = false;
                    break;

                // 'BP' and 'BN' take a signed decimal from -0x40000000 to 0x3FFFFFFF, written as
                // eight hex digits, so -1 gives FFFFFFFF.
                case 'B':
                    p.cde1 = addrMod.ToString("X2") + "0900";
                    switch (car2 & 0xDF)
                    {
                        case 'N':
                            p.cde1 = addrMod.ToString("X2") + "0A00";
                            goto case 'P';
                        case 'P':
                            try
                            {
                                val1 = int.Parse(reqParam);
                            }
                            catch
                            {
                                form_ok = false;
                                break;
                            }
                            if (val1 > 0x3FFFFFFF)
                            {
                                form_ok = false;
                                break;
                            }
                            if (val1 < -0x40000000)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = p.cde1 + val1.ToString("X8");
                            break;

                        default:
                            form_ok = false;
                            break;
                    }
                    break;

                case 'D':
                    switch (car2 & 0xDF)
                    {
                        // Commands without an argument refuse any, since strings holds whatever
                        // text follows the two letters.
                        case 'I':
                            if (strings.Length > 0)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "0B0000000000";
                            break;

                        case 'G':
                            try
                            {
                                val = uint.Parse(reqParam);
                            }
                            catch
                            {
                                form_ok = false;
                                break;
                            }
                            // 'DG' values above FF are capped at FF rather than refused.
                            if (val > 0xFF) val = 0xFF;
                            p.cde1 = addrMod.ToString("X2") + "1C00000000" + val.ToString("X2");
                            break;

                        default:
                            form_ok = false;
                            break;
                    }
                    break;

                case 'E':
                    if ((car2 & 0xDF) == 'B')
                    {
                        if (strings.Length > 0)
                        {
                            form_ok = false;
                            break;
                        }
                        p.cde1 = addrMod.ToString("X2") + "1D0000000000";
                        break;
                    }
                    form_ok = false;
                    break;

                // The second letter is matched exactly here, so upper and lower case select
                // different commands.
                case 'G':
                    switch (car2)
                    {
                        case 'A':
                        case 'a':
                            try
                            {
                                val1 = int.Parse(reqParam);
                            }
                            catch
                            {
                                form_ok = false;
                                break;
                            }
                            if (val1 > 0x3FFFFFFF)
                            {
                                form_ok = false;
                                break;
                            }
                            if (val1 < -0x40000000)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "1300" + val1.ToString("X8");
                            break;

                        case 'E':
                        case 'e':
                            if (strings.Length > 0)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "170000000000";
                            break;

                        case 'f':
                            facteur = 3;
                            goto case 'F';
                        // Example, 'GF 1000' on MAC23: 8000000 / 1000 = 8000, which passes the
                        // floor of 390; 1000 × 10 = 10000; 16000000 / 10000 = 1600, halved to 800,
                        // which is 0320. 'gf 3000' gives the same frame through the factor 3. A
                        // negative value sets the F6 byte, and 0 sends 0000 without any check.
                        case 'F':
                            zero = 0;
                            try
                            {
                                val1 = int.Parse(reqParam);
                            }
                            catch
                            {
                                form_ok = false;
                                break;
                            }
                            if (val1 < 0) zero = 0xF6;
                            val = (uint)Math.Abs(val1);
                            if (val != 0)
                            {
                                // This test refuses speeds that are too high: above 20512 with
                                // factor 1, since 8000000 / 20513 = 389.
                                bak = facteur * 8000000 / val;
                                if (bak < 390)
                                {
                                    form_ok = false;
                                    break;
                                }
                                val *= Npas[p.typeMac];
                                val = facteur * 16000000U / val;
                                // Adding 2 to an odd value before halving rounds it up: 1601 gives
                                // 801.
                                if ((val & 1) != 0) val += 2;
                                val >>= 1;
                                if (val > 0xFFFF)
                                {
                                    form_ok = false;
                                    break;
                                }
                            }
                            p.cde1 = addrMod.ToString("X2") + "150000" + zero.ToString("X2") + val.ToString("X4");
                            break;

                        case 'H':
                        case 'h':
                            if (strings.Length > 0)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "140000000000";
                            break;

                        // 'GI' halves the value and caps it at 7F.
                        case 'I':
                            try
                            {
                                val = uint.Parse(reqParam);
                            }
                            catch
                            {
                                form_ok = false;
                                break;
                            }
                            val >>= 1;
                            if (val > 0x7F) val = 0x7F;
                            p.cde1 = addrMod.ToString("X2") + "0C00000000" + val.ToString("X2");
                            break;

                        // 'gi' is a percentage of the module's nominal value: on MAC34 it is read
                        // first with frame 2A40, and on MAC23 255 is used. Example, 'gi 50' with
                        // 255: 50 × 255 / 100 = 127, which is odd, so (127 + 2) / 2 = 64, frame
                        // value 40.
                        case 'i':
                            if (p.typeReadParam == 0)
                            {
                                if (p.typeMac == TYPE_MAC34)
                                {
                                    p.typeReadParam = N_READ_INOMINAL;
                                    p.cde1 = addrMod.ToString("X2") + "2A4000000000";
                                    break;
                                }
                                else
                                {
                                    p.ParamINominal = 255;
                                }
                            }
                            p.typeReadParam = 0;
                            try
                            {
                                val = uint.Parse(reqParam);
                            }
                            catch
                            {
                                form_ok = false;
                                break;
                            }
                            if (val > 100) val = 100;
                            val *= p.ParamINominal;
                            val /= 100;
                            if ((val & 1) != 0) val += 2;
                            val >>= 1;
                            p.cde1 = addrMod.ToString("X2") + "0C00000000" + val.ToString("X2");
                            break;

                        case 'M':
                        case 'm':
                            if (strings.Length > 0)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "190000000000";
                            break;

                        case 'R':
                        case 'r':
                            if (strings.Length > 0)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "1A0000000000";
                            break;

                        case 'S':
                        case 's':
                            if (strings.Length > 0)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "180000000000";
                            break;

                        case 't':
                            facteur = 3;
                            goto case 'T';
                        // 'GT position speed': the position must lie in -32768 to 32767 and is
                        // sent as four hex digits, so -1 gives FFFF; the speed is converted as for
                        // 'GF', and a speed of 0 is refused.
                        case 'T':
                            try
                            {
                                val1 = int.Parse(reqParam);
                                val2 = uint.Parse(valParam);
                            }
                            catch
                            {
                                form_ok = false;
                                break;
                            }
                            if ((val1 < -32768) || (val1 > 32767))
                            {
                                form_ok = false;
                                break;
                            }
                            val1 &= 0xFFFF;
                            if (val2 == 0)
                            {
                                form_ok = false;
                                break;
                            }
                            bak = facteur * 8000000 / val2;
                            if (bak < 390)
                            {
                                form_ok = false;
                                break;
                            }
                            val2 *= Npas[p.typeMac];
                            val2 = facteur * 16000000U / val2;
                            if ((val2 & 1) != 0) val2 += 2;
                            val2 >>= 1;
                            if (val2 > 0xFFFF)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "1600" + val1.ToString("X4") + val2.ToString("X4");
                            break;

                        default:
                            form_ok = false;
                            break;
                    }
                    break;

                case 'M':
                    switch (car2 & 0xDF)
                    {
                        case 'B':
                            // These commands start from eleven digits so that the option's one
                            // digit completes the twelve.
                            p.cde1 = addrMod.ToString("X2") + "03000000000";
                            if (strings.Length > 1)
                            {
                                form_ok = false;
                                break;
                            }
                            if (strings.Length == 1)
                            {
                                if (reqParam == "S" ||
                                    reqParam == "s")
                                {
                                    p.cde1 = p.cde1 + "8";
                                    break;
                                }
                                if (reqParam == "R" ||
                                    reqParam == "r")
                                {
                                    p.cde1 = p.cde1 + "1";
                                    break;
                                }
                                form_ok = false;
                                break;
                            }
                            p.cde1 = p.cde1 + "9";
                            break;

                        case 'N':
                            if (strings.Length > 0)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "030000000000";
                            break;

                        case 'R':
                            if (strings.Length > 1)
                            {
                                form_ok = false;
                                break;
                            }
                            if (strings.Length == 1)
                            {
                                if (reqParam == "Z" ||
                                    reqParam == "z")
                                {
                                    p.cde1 = addrMod.ToString("X2") + "010000000000";
                                    break;
                                }
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "000000000000";
                            break;

                        case 'S':
                            if (strings.Length != 1)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "02000000000";
                            if (reqParam == "N" ||
                                reqParam == "n")
                            {
                                p.cde1 = p.cde1 + "0";
                                break;
                            }
                            if (reqParam == "S" ||
                                reqParam == "s")
                            {
                                p.cde1 = p.cde1 + "1";
                                break;
                            }
                            form_ok = false;
                            break;

                        case 'Z':
                            if (strings.Length != 1)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "07000000000";
                            if (reqParam == "I" ||
                                reqParam == "i")
                            {
                                p.cde1 = p.cde1 + "0";
                                break;
                            }
                            if (reqParam == "A" ||
                                reqParam == "a")
                            {
                                p.cde1 = p.cde1 + "1";
                                break;
                            }
                            form_ok = false;
                            break;

                        default:
                            form_ok = false;
                            break;
                    }
                    break;

                case 'S':
                    switch (car2 & 0xDF)
                    {
                        case 'B':
                            if (strings.Length != 1)
                            {
                                form_ok = false;
                                break;
                            }
                            // Only the three listed rates are accepted, as the digits 1, 2 and 3.
                            p.cde1 = addrMod.ToString("X2") + "1B000000000";
                            if (reqParam == "9600")
                            {
                                p.cde1 = p.cde1 + "1";
                                break;
                            }
                            if (reqParam == "19200")
                            {
                                p.cde1 = p.cde1 + "2";
                                break;
                            }
                            if (reqParam == "38400")
                            {
                                p.cde1 = p.cde1 + "3";
                                break;
                            }
                            form_ok = false;
                            break;

                        case 'Y':
                            if (strings.Length > 0)
                            {
                                form_ok = false;
                                break;
                            }
                            // Always sent to address FF, whatever address was typed.
                            p.cde1 = "FF110000000000";
                            break;

                        default:
                            form_ok = false;
                            break;
                    }
                    break;

                // The second letter is matched exactly again, and the lower-case forms use a
                // factor of 3.
                case 'W':
                    switch (car2)
                    {
                        case 'a':
                            facteur = 3;
                            goto case 'A';
                        // 'WA time' needs the module's high-speed value: the first pass reads it
                        // with frame 25, and the second pass uses it as val and jumps to case '2',
                        // which puts the 0F frame into cde1 because cde1 was cleared for that
                        // pass.
                        case 'A':
                            if (p.typeReadParam == 0)
                            {
                                p.typeReadParam = N_READ_HIGH_SPEED;
                                p.cde1 = addrMod.ToString("X2") + "250000000000";
                                break;
                            }
                            p.typeReadParam = 0;
                            val = p.highSpeed;
                            try
                            {
                                val2 = uint.Parse(reqParam);
                            }
                            catch
                            {
                                form_ok = false;
                                break;
                            }
                            goto case '2';

                        case 'h':
                            facteur = 3;
                            goto case 'H';
                        // 'WH speed' reads the high-speed value, then the coefficient with frame
                        // 26, then recomputes the coefficient for the new speed. With a
                        // coefficient of 10 and an old value of 800: 10 × 800 × 120 / 4000 = 240.
                        // A new speed of 2000 gives the value 400 in case '1', and case '2' gives
                        // 240 × 8000 / (400 × 120) = 40, halved to 20, sent in cde2 after the 0D
                        // frame in cde1.
                        case 'H':
                            if (p.typeReadParam == 0)
                            {
                                p.typeReadParam = N_READ_HIGH_SPEED;
                                p.cde1 = addrMod.ToString("X2") + "250000000000";
                                break;
                            }
                            if (p.typeReadParam == N_READ_HIGH_SPEED)
                            {
                                p.typeReadParam = N_READ_COEFF_ACC;
                                p.cde1 = addrMod.ToString("X2") + "260000000000";
                                break;
                            }
                            p.typeReadParam = 0;
                            val2 = p.coeffAcc * p.highSpeed;
                            val2 *= KR[p.typeMac];
                            val2 /= 4000;
                            try
                            {
                                val = uint.Parse(reqParam);
                            }
                            catch
                            {
                                form_ok = false;
                                break;
                            }
                            goto case '1';

                        case 'l':
                            facteur = 3;
                            goto case 'L';
                        // Example, 'WL 25' on MAC23: 25 × 10 × 200 = 50000; 2000000 / 50000 = 40,
                        // halved to 20, which is 14. A value of 0, or a result of 0 or above FF,
                        // is refused.
                        case 'L':
                            try
                            {
                                val = uint.Parse(reqParam);
                            }
                            catch
                            {
                                form_ok = false;
                                break;
                            }
                            if (val == 0)
                            {
                                form_ok = false;
                                break;
                            }
                            val *= Npas[p.typeMac];
                            val *= KL[p.typeMac];
                            val = facteur * 2000000 / val;
                            if ((val & 1) != 0) val += 2;
                            val >>= 1;
                            if (val == 0 || val > 0xFF)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "0E000000" + val.ToString("X2") + "00";
                            break;

                        case 'S':
                        case 's':
                            if (strings.Length > 0)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "100000000000";
                            break;

                        case 'x':
                            facteur = 3;
                            goto case 'X';
                        // 'WX speed time' sets both values in one call: case '1' converts the
                        // speed into cde1 and case '2' converts the time into cde2.
                        case 'X':
                            try
                            {
                                val = uint.Parse(reqParam);
                                val2 = uint.Parse(valParam);
                            }
                            catch
                            {
                                form_ok = false;
                                break;
                            }
                            goto case '1';

                        // Same speed conversion as 'GF', sent with code 0D; here a result of zero
                        // is refused as well.
                        case '1':
                            if (val == 0)
                            {
                                form_ok = false;
                                break;
                            }
                            bak = facteur * 8000000 / val;
                            if (bak < 390)
                            {
                                form_ok = false;
                                break;
                            }
                            val *= Npas[p.typeMac];
                            val = facteur * 16000000U / val;
                            if ((val & 1) != 0) val += 2;
                            val >>= 1;
                            if (val == 0 || val > 0xFFFF)
                            {
                                form_ok = false;
                                break;
                            }
                            p.cde1 = addrMod.ToString("X2") + "0D000000" + val.ToString("X4");
                            goto case '2';

                        // Time value: val2 × 8000 / (speed value × 120), then rounded and halved.
                        // Example: time 240 with speed value 800 gives 1920000 / 96000 = 20,
                        // halved to 0A. Results above FF are refused.
                        case '2':
                            val2 *= 8000;
                            val2 /= val * KR[p.typeMac];
                            if ((val2 & 1) != 0) val2 += 2;
                            val2 >>= 1;
                            if (val2 > 0xFF)
                            {
                                form_ok = false;
                                break;
                            }
                            if (p.cde1 == "")
                            {
                                p.cde1 = addrMod.ToString("X2") + "0F00000000" + val2.ToString("X2");
                                break;
                            }
                            p.cde2 = addrMod.ToString("X2") + "0F00000000" + val2.ToString("X2");
                            break;

                        default:
                            form_ok = false;
                            break;
                    }
                    break;

                // Read commands. A lower-case 'q' or 'r' sets fConv, so Analyse answers in lower
                // case and converts some of the values; 'RB' and 'RL' send two frames whose
                // replies Analyse combines.
                case 'Q':
                    {
                        if (car1 == 'q') p.fConv = true;
                        goto case 'R';
                    }
                case 'R':
                    {
                        if (car1 == 'r') p.fConv = true;
                        if (strings.Length > 0)
                        {
                            form_ok = false;
                            break;
                        }
                        switch (car2 & 0xDF)
                        {
                            case 'A':
                                p.cde1 = addrMod.ToString("X2") + "270000000000";
                                break;

                            case 'B':
                                p.cde1 = addrMod.ToString("X2") + "230000000000";
                                p.cde2 = addrMod.ToString("X2") + "220000000000";
                                break;

                            case 'F':
                                p.cde1 = addrMod.ToString("X2") + "2B0000000000";
                                break;

                            // A converted 'rl' on MAC34 first reads the nominal value, which
                            // Analyse needs to convert the gain.
                            case 'L':
                                if (p.fConv && p.typeReadParam == 0)
                                {
                                    if (p.typeMac == TYPE_MAC34)
                                    {
                                        p.typeReadParam = N_READ_INOMINAL;
                                        p.cde1 = addrMod.ToString("X2") + "2A4000000000";
                                        break;
                                    }
                                    else
                                    {
                                        p.ParamINominal = 255;
                                    }
                                }
                                p.typeReadParam = 0;
                                p.cde1 = addrMod.ToString("X2") + "250000000000";
                                p.cde2 = addrMod.ToString("X2") + "260000000000";
                                break;

                            case 'P':
                                p.cde1 = addrMod.ToString("X2") + "200000000000";
                                break;

                            case 'X':
                                p.cde1 = addrMod.ToString("X2") + "210000000000";
                                break;

                            // EEPROM dump: the words at 2900, 2904 up to 293C (16 reads, 64
                            // characters), then on MAC34 the words at 2A00 up to 2A3C (16 more).
                            // Each reply adds four characters to rep2 in AnalyseParam, and the
                            // final pass sends frame 24. The order of the three ifs matters: the
                            // EEPROM2 test runs before the switch to EEPROM2, so the first read at
                            // 2A00 is not skipped.
                            case 'V':
                                bool readNextWord = false;
                                if (p.typeReadParam == N_READ_EEPROM2 && p.adrReadParam != 0x2A3C)
                                {
                                    p.adrReadParam += 4;
                                    readNextWord = true;
                                }
                                if (p.typeReadParam == N_READ_EEPROM1)
                                {
                                    if (p.adrReadParam != 0x293C)
                                    {
                                        p.adrReadParam += 4;
                                        readNextWord = true;
                                    }
                                    else if (p.typeMac == TYPE_MAC34)
                                    {
                                        readNextWord = true;
                                        p.typeReadParam = N_READ_EEPROM2;
                                        p.adrReadParam = 0x2A00;
                                    }
                                }
                                if (p.typeReadParam == 0)
                                {
                                    p.typeReadParam = N_READ_EEPROM1;
                                    readNextWord = true;
                                    p.adrReadParam = 0x2900;
                                }
                                if (readNextWord)
                                {
                                    p.cde1 = addrMod.ToString("X2") + p.adrReadParam.ToString("X4") + "00000000";
                                    break;
                                }
                                p.typeReadParam = 0;
                                p.cde1 = addrMod.ToString("X2") + "240000000000";
                                break;

                            default:
                                form_ok = false;
                                break;
                        }
                        break;
                    }
                default:
                    form_ok = (false);
                    break;
            }

            return (form_ok);
        }
        /// <summary>
        /// Turns the 11-character reply to cde1, and the reply to cde2 where two frames were sent,
        /// into text. The third character selects the decoding, and the first two are put in front
        /// of the result. Lower-case keywords mark a converted answer. A read by word command
        /// (reqDmac set) is answered with its name and the value as formatted by GesVar.
        /// </summary>
        private bool Analyse(variablesClass p)
        {
            int val1;
            int val2;
            int val3;
            int val4;
            uint zero;
            uint val;
            uint bak;
            uint val6;
            uint tempsAcc;
            uint gainI;
            string mode = "N ";
            string conv;

            // Expert replies are returned as received, with a blank put after the third character.
            if (p.fModeExpert)
            {
                try
                {
                    p.rep = p.rep1.Substring(0, 3) + " " + p.rep1.Substring(3);
                }
                catch { }
                return (true);
            }
            if (p.reqDmac != null) p.fConv = true;

            val6 = 1;
            if (p.fConv) val6 = 3;
            // No reply is not an error: the command succeeds with an empty text.
            if (p.rep1.Length == 0) return (true);
            if (p.rep1.Length != 11) return (false);

            switch (p.rep1[2])
            {
                // The eight hex digits are read as a signed int, so FFFFFFFF gives -1.
                case '0':
                    try
                    {
                        val1 = int.Parse(p.rep1.Substring(3, 8), System.Globalization.NumberStyles.AllowHexSpecifier);
                    }
                    catch
                    {
                        return (false);
                    }
                    if (p.reqDmac != null)
                    {
                        p.rep = p.rep1.Substring(0, 2) + p.reqDmac + GesVar(p.reqDmac, val1);
                        return (true);
                    }
                    string replyCode;
                    if (p.fConv) replyCode = "ep ";
                    else replyCode = "EP ";
                    p.rep = p.rep1.Substring(0, 2) + replyCode + val1.ToString();
                    return (true);

                case '1':
                    if (p.reqDmac != null)
                    {
                        try
                        {
                            val1 = int.Parse(p.rep1.Substring(3, 8), System.Globalization.NumberStyles.AllowHexSpecifier);
                        }
                        catch
                        {
                            return (false);
                        }
                        p.rep = p.rep1.Substring(0, 2) + p.reqDmac + GesVar(p.reqDmac, val1);
                        return (true);
                    }
                    if (p.fConv) replyCode = "ex ";
                    else replyCode = "EX ";
                    p.rep = p.rep1.Substring(0, 2) + replyCode + p.rep1.Substring(3, 8);
                    return (true);

                case '4':
                    if (p.fConv) replyCode = "ev ";
                    else replyCode = "EV ";
                    p.rep = p.rep1.Substring(0, 2) + replyCode + p.rep1.Substring(3, 8) + " " + p.rep2;
                    return (true);

                // Only the value reads below are decoded from this reply; any other word-command
                // read gives false.
                case '7':
                    if (p.reqDmac != null)
                    {
                        val6 = 10;
                        string cdeAnalyse = p.reqDmac.Substring(0, 4);
                        switch (cdeAnalyse)
                        {
                            // Example, byte 64 hex (100): #CTE with factor 10 gives 100 × 50 =
                            // 5000, halved to 2500, minus 2150 = 350; #TEM with factor 1 gives
                            // 500, halved to 250, minus 215 = 35.
                            case "#TEM":
                                val6 = 1;
                                goto case "#CTE";

                            case "#CTE":
                                try
                                {
                                    zero = uint.Parse(p.rep1.Substring(3, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                                }
                                catch
                                {
                                    return (false);
                                }
                                zero *= (5U * val6);
                                if ((zero & 1) != 0) zero += 2;
                                zero >>= 1;
                                val1 = (int)zero - 215 * (int)val6;
                                p.rep = p.rep1.Substring(0, 2) + p.reqDmac + GesVar(p.reqDmac, val1);
                                return (true);

                            // Example, byte 30 hex (48): 48 × 10000 / 48 = 10000.
                            case "#SVO":
                                try
                                {
                                    zero = uint.Parse(p.rep1.Substring(5, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                                }
                                catch
                                {
                                    return (false);
                                }
                                zero *= 10000;
                                zero /= 48;
                                val1 = (int)zero;
                                p.rep = p.rep1.Substring(0, 2) + p.reqDmac + GesVar(p.reqDmac, val1);
                                return (true);

                            case "#INP":
                                try
                                {
                                    zero = uint.Parse(p.rep1.Substring(7, 4), System.Globalization.NumberStyles.AllowHexSpecifier);
                                }
                                catch
                                {
                                    return (false);
                                }
                                zero &= 0x2060;
                                val1 = (int)zero;
                                p.rep = p.rep1.Substring(0, 2) + p.reqDmac + GesVar(p.reqDmac, val1);
                                return (true);

                            case "#OUT":
                                try
                                {
                                    zero = uint.Parse(p.rep1.Substring(7, 4), System.Globalization.NumberStyles.AllowHexSpecifier);
                                }
                                catch
                                {
                                    return (false);
                                }
                                zero &= 0x0800;
                                val1 = (int)zero;
                                p.rep = p.rep1.Substring(0, 2) + p.reqDmac + GesVar(p.reqDmac, val1);
                                return (true);
                        }
                        return (false);
                    }
                    if (p.fConv) replyCode = "ea ";
                    else replyCode = "EA ";
                    p.rep = p.rep1.Substring(0, 2) + replyCode + p.rep1.Substring(3, 8);
                    return (true);

                case 'B':
                    try
                    {
                        val1 = int.Parse(p.rep1.Substring(3, 8), System.Globalization.NumberStyles.AllowHexSpecifier);
                    }
                    catch
                    {
                        return (false);
                    }
                    if (p.fConv) replyCode = "ef ";
                    else replyCode = "EF ";
                    p.rep = p.rep1.Substring(0, 2) + replyCode + val1.ToString();
                    return (true);

                default:
                    // Codes 3 and 5 need a second reply of 11 characters.
                    if (p.rep2.Length != 11) return (false);
                    switch (p.rep1[2])
                    {
                        // Reply to 'RB': the value of the first reply is shown as BN and that of
                        // the second, which must carry code 2 and the same address echo, as BP.
                        case '3':
                            if (p.rep1.Substring(0, 2) != p.rep2.Substring(0, 2)) return (false);
                            if (p.rep2[2] != '2') return (false);
                            try
                            {
                                val1 = int.Parse(p.rep1.Substring(3, 8), System.Globalization.NumberStyles.AllowHexSpecifier);
                                val2 = int.Parse(p.rep2.Substring(3, 8), System.Globalization.NumberStyles.AllowHexSpecifier);
                            }
                            catch
                            {
                                return (false);
                            }
                            if (p.reqDmac != null)
                            {
                                string cdeAnalyse = p.reqDmac.Substring(0, 4);
                                switch (cdeAnalyse)
                                {
                                    case "#PEN":
                                        p.rep = p.rep1.Substring(0, 2) + p.reqDmac + GesVar(p.reqDmac, val2);
                                        return (true);

                                    case "#NEN":
                                        p.rep = p.rep1.Substring(0, 2) + p.reqDmac + GesVar(p.reqDmac, val1);
                                        return (true);
                                }
                                return (false);
                            }
                            if (p.fConv) p.rep = p.rep1.Substring(0, 2) + "eb bn:" + val1.ToString() + " bp:" + val2.ToString();
                            else p.rep = p.rep1.Substring(0, 2) + "EB BN:" + val1.ToString() + " BP:" + val2.ToString();
                            return (true);

                        // Reply to 'RL', decoded back to the units that 'WL', 'WH', 'WA' and 'gi'
                        // take, tripled for speeds when converted. On MAC23 a low byte of 14 hex
                        // (20) gives 20 × 10 × 200 = 40000, then 2000000 / 40000 = 50, halved to
                        // 25; a speed word of 0320 (800) gives 16000000 / 8000 = 2000, halved to
                        // 1000.
                        case '5':
                            try
                            {
                                val = uint.Parse(p.rep1.Substring(3, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                            }
                            catch
                            {
                                return (false);
                            }
                            if (val == 0) return (false);
                            val *= Npas[p.typeMac];
                            val *= KL[p.typeMac];
                            val = val6 * 2000000 / val;
                            if ((val & 1) != 0) val += 2;
                            val >>= 1;
                            try
                            {
                                bak = uint.Parse(p.rep1.Substring(7, 4), System.Globalization.NumberStyles.AllowHexSpecifier);
                            }
                            catch
                            {
                                return (false);
                            }
                            if (bak == 0) return (false);
                            try
                            {
                                tempsAcc = uint.Parse(p.rep2.Substring(3, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                                gainI = uint.Parse(p.rep2.Substring(5, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                                val3 = int.Parse(p.rep2.Substring(7, 1));
                                val4 = int.Parse(p.rep2.Substring(8, 1));
                                zero = uint.Parse(p.rep2.Substring(9, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                            }
                            catch
                            {
                                return (false);
                            }
                            // Example: a time byte of 0A with speed word 800 gives 10 × 800 × 120
                            // / 2000 = 480, halved to 240.
                            tempsAcc *= bak;
                            tempsAcc *= KR[p.typeMac];
                            tempsAcc /= 2000;
                            if ((tempsAcc & 1) != 0) tempsAcc += 2;
                            tempsAcc >>= 1;
                            bak *= Npas[p.typeMac];
                            bak = val6 * 16000000U / bak;
                            if ((bak & 1) != 0) bak += 2;
                            bak >>= 1;
                            // Example: a gain byte of 40 hex gives 128; converted with a nominal
                            // value of 255 it gives 128 × 200 / 255 = 100, halved to 50.
                            gainI *= 2;
                            if (p.fConv)
                            {
                                gainI *= 200;
                                if (p.ParamINominal == 0) return (false);
                                gainI /= p.ParamINominal;
                                if ((gainI & 1) != 0) gainI += 2;
                                gainI /= 2;
                            }
                            // The mode text comes from two digits of the second reply: a non-zero
                            // first digit gives 'S ', else 'N '; the second digit maps 1, 8 and 9
                            // to MBR, MBS and MB and anything else to MN, the same digits that the
                            // 'MS', 'MB' and 'MN' frames end with.
                            if (val3 != 0) mode = "S ";
                            switch (val4)
                            {
                                case 1:
                                    mode += "MBR";
                                    break;
                                case 8:
                                    mode += "MBS";
                                    break;
                                case 9:
                                    mode += "MB";
                                    break;
                                case 0:
                                default:
                                    mode += "MN";
                                    break;
                            }
                            if (p.reqDmac != null)
                            {
                                string cdeAnalyse = p.reqDmac.Substring(0, 4);
                                switch (cdeAnalyse)
                                {
                                    case "#LSP":
                                        p.rep = p.rep1.Substring(0, 2) + p.reqDmac + GesVar(p.reqDmac, (int)val);
                                        return (true);

                                    case "#HSP":
                                        p.rep = p.rep1.Substring(0, 2) + p.reqDmac + GesVar(p.reqDmac, (int)bak);
                                        return (true);

                                    case "#ATI":
                                        p.rep = p.rep1.Substring(0, 2) + p.reqDmac + GesVar(p.reqDmac, (int)tempsAcc);
                                        return (true);

                                    case "#TRA":
                                        p.rep = p.rep1.Substring(0, 2) + p.reqDmac + GesVar(p.reqDmac, (int)gainI);
                                        return (true);
                                }
                                return (false);
                            }
                            if (p.fConv)
                            {
                                conv = "el wl:" + val.ToString() + " wh:" + bak.ToString() + " wt:" + tempsAcc.ToString() + " gi:" + gainI.ToString() + " dg:" + zero.ToString() + " md:" + mode.ToLower();
                            }
                            else
                            {
                                conv = "EL WL:" + val.ToString() + " WH:" + bak.ToString() + " WT:" + tempsAcc.ToString() + " GI:" + gainI.ToString() + " DG:" + zero.ToString() + " MD:" + mode;
                            }
                            p.rep = p.rep1.Substring(0, 2) + conv;
                            break;

                        default:
                            return (false);
                    }
                    break;
            }

            return (true);
        }
        /// <summary>
        /// Stores the value a pending read asked for: the nominal value and the coefficient from
        /// the first byte, the high speed from the last four hex digits, and for EEPROM reads four
        /// bytes turned into four characters and appended to rep2, with a blank after the first 64.
        /// Returns false when the reply cannot be parsed.
        /// </summary>
        private bool AnalyseParam(variablesClass p)
        {
            int val1;
            int val2;
            int val3;
            int val4;

            switch (p.typeReadParam)
            {
                case N_READ_INOMINAL:
                    try
                    {
                        p.ParamINominal = uint.Parse(p.rep1.Substring(3, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                    }
                    catch
                    {
                        return (false);
                    }
                    return (true);
                case N_READ_HIGH_SPEED:
                    try
                    {
                        p.highSpeed = uint.Parse(p.rep1.Substring(7, 4), System.Globalization.NumberStyles.AllowHexSpecifier);
                    }

                    catch
                    {
                        return (false);
                    }
                    return (true);
                case N_READ_COEFF_ACC:
                    try
                    {
                        p.coeffAcc = uint.Parse(p.rep1.Substring(3, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                    }
                    catch
                    {
                        return (false);
                    }
                    return (true);

                case N_READ_EEPROM1:
                case N_READ_EEPROM2:
                    try
                    {
                        val1 = int.Parse(p.rep1.Substring(3, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                        val2 = int.Parse(p.rep1.Substring(5, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                        val3 = int.Parse(p.rep1.Substring(7, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                        val4 = int.Parse(p.rep1.Substring(9, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
                    }
                    catch
                    {
                        return (false);
                    }
                    char[] cc = new char[4];
                    cc[0] = (char)val1;
                    cc[1] = (char)val2;
                    cc[2] = (char)val3;
                    cc[3] = (char)val4;
                    p.rep1 = new string(cc);
                    if (p.rep2 == null) p.rep2 = p.rep1;
                    else
                    {
                        if (p.rep2.Length == 64) p.rep2 = p.rep2 + " ";
                        p.rep2 = p.rep2 + p.rep1;
                    }
                    return (true);

            }
            return (true);
        }
        /// <summary>
        /// Rewrites word commands into the two-letter commands that Formatage knows, and returns
        /// true when it did. The tests use the first letter, the next two letters and cdeDmac,
        /// which is the first token after two letters: 'MOVE_TO 100' gives cdeDmac 'VE_TO' and
        /// becomes 'ga 100'. Variable writes use '#NAME =value', so '#ATI =500' becomes 'wa 500'.
        /// Reads use 'READ #NAME', optionally 'READ H#POS' or 'READ B#POS', and set reqDmac for
        /// Analyse.
        /// </summary>
        private bool InterpreteurLangageDmac(variablesClass p)
        {
            char car;
            char arg1;
            char arg2;
            int val1;
            string cmdArg1 = null;
            char[] sep2 = new char[1];
            string[] strSep;

            if (p.cde.Length < 3) return (false);
            car = p.cde[0];
            arg1 = p.cde[1];
            arg2 = p.cde[2];
            // Other mappings, tested on the first three letters: HAL gives 'gs', POW gives 'gm' or
            // 'gr', STO gives 'ge', SAD and SBA give 'am' and 'sb' followed by the rest of the
            // text, SEN and SET give 'mn' or 'mbs', MRE gives 'mrz' or 'mr', and 'MON a b' gives
            // 'gt a b'.
            switch (car)
            {
                case 'H':
                case 'h':
                    switch (arg1 & 0xDF)
                    {
                        case 'A':
                            if ((arg2 & 0xDF) != 'L') break;
                            p.cde = "gs";
                            return (true);

                        case 'E':
                            if ((arg2 & 0xDF) != 'N') break;
                            // Only the exact word OFF, after upper-casing, selects the first form;
                            // any other argument, or none, selects the second.
                            if (p.argDmac == "OFF") p.cde = "mn";
                            else p.cde = "mbr";
                            return (true);
                    }
                    break;

                case 'M':
                case 'm':
                    switch (arg1 & 0xDF)
                    {
                        case 'O':
                            switch (p.cdeDmac)
                            {
                                case "N":
                                case "VE_ON":
                                    sep2[0] = ' ';
                                    strSep = p.argDmac.Split(sep2, 2, StringSplitOptions.RemoveEmptyEntries);
                                    if (strSep.Length > 0) cmdArg1 = GesArg(strSep[0], false);
                                    if (strSep.Length == 2) cmdArg1 = cmdArg1 + " " + GesArg(strSep[1], false);
                                    p.cde = "gt ";
                                    break;

                                case "VE_SPEED":
                                    p.cde = "gf ";
                                    cmdArg1 = GesArg(p.argDmac, false);
                                    break;

                                case "VE_TO":
                                    p.cde = "ga ";
                                    cmdArg1 = GesArg(p.argDmac, false);
                                    break;

                                case "Move_1":
                                    cmdArg1 = GesArg(p.argDmac, false);
                                    break;

                                case "Move_2":
                                    break;

                            }
                            if (cmdArg1 == null) break;
                            p.cde = p.cde + cmdArg1;
                            return (true);

                        case 'R':
                            if ((arg2 & 0xDF) != 'E') break;
                            if (p.argDmac == "ALL") p.cde = "mrz";
                            else p.cde = "mr";
                            return (true);

                        case 'S':
                            switch (p.cdeDmac)
                            {
                                case "P":
                                    cmdArg1 = GesArg(p.argDmac, false);
                                    if (cmdArg1 == null) break;
                                    p.cde = "gf " + cmdArg1;
                                    return (true);
                            }
                            break;

                        case 'T':
                            switch (p.cdeDmac)
                            {
                                case "O":
                                    cmdArg1 = GesArg(p.argDmac, false);
                                    if (cmdArg1 == null) break;
                                    p.cde = "ga " + cmdArg1;
                                    return (true);
                            }
                            break;
                    }
                    break;

                case 'P':
                case 'p':
                    if ((arg1 & 0xDF) != 'O') break;
                    if ((arg2 & 0xDF) != 'W') break;
                    if (p.argDmac == "ON") p.cde = "gm";
                    else p.cde = "gr";
                    return (true);

                case 'S':
                case 's':
                    switch (arg1 & 0xDF)
                    {
                        case 'A':
                            if ((arg2 & 0xDF) != 'D') break;
                            p.cde = "am" + p.cde.Substring(3);
                            return (true);

                        case 'B':
                            if ((arg2 & 0xDF) != 'A') break;
                            p.cde = "sb" + p.cde.Substring(3);
                            return (true);

                        case 'E':
                            switch (arg2 & 0xDF)
                            {
                                case 'N':
                                case 'T':
                                    if (p.argDmac == "OFF") p.cde = "mn";
                                    else p.cde = "mbs";
                                    return (true);
                            }
                            break;

                        case 'T':
                            if ((arg2 & 0xDF) != 'O') break;
                            p.cde = "ge";
                            return (true);

                        case 'Y':
                            if ((arg2 & 0xDF) != 'N') break;
                            if (p.argDmac == "TOP")
                            {
                                p.cde = "sy";
                                return (true);
                            }
                            if (p.argDmac == "ON")
                            {
                                p.cde = "ws";
                                return (true);
                            }
                            break;
                    }
                    break;

                // The value must follow '='; B and H prefixes give binary and hex, so '#LSP =H1F'
                // sends 'wl 31'. A value that cannot be read refuses the whole text.
                case '#':
                    cmdArg1 = GesArg(p.argDmac, true);
                    if (cmdArg1 == null) return (false);
                    switch (arg1 & 0xDF)
                    {
                        case 'A':
                            switch (p.cdeDmac)
                            {
                                case "TI":

                                case "CCEL_TIME":
                                    p.cde = "wa " + cmdArg1;
                                    return (true);
                            }
                            break;

                        case 'H':
                            switch (p.cdeDmac)
                            {
                                case "SP":

                                case "IGH_SPEED":
                                    p.cde = "wh " + cmdArg1;
                                    return (true);
                            }
                            break;

                        case 'L':
                            switch (p.cdeDmac)
                            {
                                case "SP":

                                case "OW_SPEED":
                                    p.cde = "wl " + cmdArg1;
                                    return (true);
                            }
                            break;

                        case 'N':
                            switch (p.cdeDmac)
                            {
                                case "EN":

                                case "EGATIVE_END":
                                    p.cde = "bn " + cmdArg1;
                                    return (true);
                            }
                            break;

                        case 'P':
                            switch (p.cdeDmac)
                            {
                                case "OS":

                                case "OSITION":
                                    // '#POS =0' becomes 'di'; any other position is refused.
                                    try
                                    {
                                        val1 = int.Parse(cmdArg1);
                                    }
                                    catch
                                    {
                                        break;
                                    }
                                    if (val1 != 0) break;
                                    p.cde = "di";
                                    return (true);

                                case "EN":

                                case "OSITIVE_END":
                                    p.cde = "bp " + cmdArg1;
                                    return (true);
                            }
                            break;

                        case 'T':
                            switch (p.cdeDmac)
                            {
                                case "RA":

                                case "ORQUE_RATIO":
                                    p.cde = "gi " + cmdArg1;
                                    return (true);
                            }
                            break;
                    }
                    break;

                case 'R':
                case 'r':
                    if ((arg1 & 0xDF) != 'E') break;
                    if ((arg2 & 0xDF) == 'F')
                    {
                        if (p.argDmac == "ON") p.cde = "mza";
                        else p.cde = "mzi";
                        return (true);
                    }
                    // Any other word starting with 'RE' must be READ or REA, and the variable name
                    // then follows.
                    if (p.cdeDmac != "A" && p.cdeDmac != "AD") break;

                    string resultFormat;
                    try
                    {
                        resultFormat = "";
                        cmdArg1 = p.argDmac;
                        char cteCar = cmdArg1[0];
                        switch (cteCar)
                        {
                            // argument de cde en binaire
                            case 'B':
                                resultFormat = "b";
                                cmdArg1 = cmdArg1.Substring(1);
                                break;

                            // argument de cde en hexa
                            case 'H':
                                resultFormat = "h";
                                cmdArg1 = cmdArg1.Substring(1);
                                break;
                            default:
                                //argument de cde en décimal
                                break;
                        }
                        // After the optional B or H, the name must start with '#'.
                        if (cmdArg1[0] != '#') return (false);
                        cmdArg1 = cmdArg1.Substring(1);
                        switch (cmdArg1)
                        {
                            case "POS":

                            case "POSITION":
                                p.cde = "qp";
                                p.reqDmac = "#POS=" + resultFormat;
                                return (true);
                            case "STA":

                            case "STATUS":
                                p.cde = "qx";
                                p.reqDmac = "#STA=" + resultFormat;
                                return (true);
                            case "LSP":

                            case "LOW_SPEED":
                                p.cde = "ql";
                                p.reqDmac = "#LSP=" + resultFormat;
                                return (true);
                            case "HSP":

                            case "HIGH_SPEED":
                                p.cde = "ql";
                                p.reqDmac = "#HSP=" + resultFormat;
                                return (true);
                            case "ATI":

                            case "ACCEL_TIME":
                                p.cde = "ql";
                                p.reqDmac = "#ATI=" + resultFormat;
                                return (true);
                            case "TRA":

                            case "TORQUE_RATIO":
                                p.cde = "ql";
                                p.reqDmac = "#TRA=" + resultFormat;
                                return (true);
                            case "PEN":

                            case "POSITIVE_END":
                                p.cde = "qb";
                                p.reqDmac = "#PEN=" + resultFormat;
                                return (true);
                            case "NEN":

                            case "NEGATIVE_END":
                                p.cde = "qb";
                                p.reqDmac = "#NEN=" + resultFormat;
                                return (true);
                            case "INP":

                            case "INPUT":
                                p.cde = "qa";
                                p.reqDmac = "#INP=" + resultFormat;
                                return (true);
                            case "OUT":

                            case "OUTPUT":
                                p.cde = "qa";
                                p.reqDmac = "#OUT=" + resultFormat;
                                return (true);

                            case "SVO":
                            case "SUPPLY_VOLTAGE":
                                p.cde = "qa";
                                p.reqDmac = "#SVO=" + resultFormat;
                                return (true);
                            case "CTE":
                            case "CPU_TEMPERATURE":
                                p.cde = "qa";
                                p.reqDmac = "#CTE=" + resultFormat;
                                return (true);
                            case "TEM":
                            case "TEMPERATURE":
                                p.cde = "qa";
                                p.reqDmac = "#TEM=" + resultFormat;
                                return (true);
                        }
                        // An unknown name returns true without rewriting anything, so Formatage
                        // goes on with the letters 'RE', sees arguments, and refuses the text.
                        return (true);
                    }
                    catch
                    {
                        break;
                    }
            }
            return (false);
        }


        /// <summary>
        /// Normalises a numeric argument to decimal. With f_settingVariable the text must start
        /// with '='. A leading 'B' is parsed as binary and 'H' as hex; empty or invalid text
        /// gives null.
        /// </summary>
        private string GesArg(string valStr, bool f_settingVariable)
        {
            char car;
            string str;

            try
            {
                if (f_settingVariable)
                {
                    if (valStr[0] != '=') return null;
                    valStr = valStr.Substring(1);
                }

                valStr = valStr.Trim();
                // Examples: '=B101' gives '5', '=H1F' gives '31', '=-12' gives '-12'; a value that
                // does not fit in an int is refused as well.
                car = valStr[0];
                switch (car)
                {
                    case 'B':
                        int valBin = Convert.ToInt32(valStr.Substring(1), 2);
                        valStr = valBin.ToString();
                        break;
                    case 'H':
                        int valHexa = int.Parse(valStr.Substring(1), System.Globalization.NumberStyles.AllowHexSpecifier);
                        valStr = valHexa.ToString();
                        break;
                    default:
                        valStr = int.Parse(valStr).ToString();
                        break;
                }
                str = valStr;
            }
            catch
            {
                str = null;
            }
            return str;
        }
        /// <summary>
        /// Formats val by the last letter of the request name: 'h' gives eight lower-case hex
        /// digits (255 gives 000000ff and -1 gives ffffffff), 'b' gives 32 binary digits, and
        /// anything else gives decimal.
        /// </summary>
        private string GesVar(string typeReq, int val)
        {
            char car;
            string str = "";

            try
            {
                car = typeReq[typeReq.Length - 1];
                switch (car)
                {
                    // resultat en hexa sur 8 caractères
                    case 'h':
                        string zero8Caract = "00000000";
                        str = Convert.ToString(val, 16);
                        str = zero8Caract.Substring(0, 8 - str.Length) + str;
                        break;
                    // resultat en binaire sur 32 caractères
                    case 'b':
                        string zero32Caract = "00000000000000000000000000000000";
                        str = Convert.ToString(val, 2);
                        str = zero32Caract.Substring(0, 32 - str.Length) + str;
                        break;
                    // resultat par defaut en decimal
                    default:
                        str = val.ToString();
                        break;
                }
            }
            catch { }
            return (str);
        }


        #endregion




        /// <summary>
        /// One open connection. hCom is the driver's handle without the driver bits and hDrv is the
        /// N_DRIVER_ value, so hCom + hDrv is the handle _Close expects. adrBase is the port's base
        /// address, nbr the number of modules using the pipe, and f_multi says whether other
        /// modules may be searched on it.
        /// </summary>
        class pipeClass
        {
            public int hCom;
            public int hDrv;
            public int adrBase;
            public int nbr;
            public bool f_multi;
            public string path;
            public string baudrate;
            public string protocole;
        }
        /// <summary>
        /// One configured module; a null field means any path, speed, protocol or type.
        /// </summary>
        class configClass
        {
            public int adresse;
            public string path;
            public string baudrate;
            public string protocole;
            public string type;
        }
        /// <summary>
        /// Runtime entry at the same index as its configuration. pipe is null when no connection
        /// found the module, and type is the text the module gave in its probe reply.
        /// </summary>
        class moduleClass
        {
            public int adresse;
            public string type;
            public pipeClass pipe;
        }
        /// <summary>
        /// Base address given to one port or to a whole transport, subtracted from module addresses
        /// on that port.
        /// </summary>
        class portAdresseClass
        {
            public string path;
            public int adrPort;
        }
        /// <summary>
        /// Prefix that _Open recorded for a combined handle and that Dialogue puts in front of each
        /// command.
        /// </summary>
        class prefixeClass
        {
            public int hCom;
            public string prefixe;
        }
        /// <summary>
        /// State of one _DialogueMac call, shared by Formatage, AnalyseParam, Analyse and the word
        /// interpreter: the command text, up to three frames and their replies, the pending read
        /// step, and the values read so far.
        /// </summary>
        class variablesClass
        {
            internal string cde;
            internal string rep;

            internal string cde1;
            internal string cde2;
            internal string cde3;

            internal string rep1;
            internal string rep2;
            internal string rep3;

            internal int typeReadParam;
            internal int typeMac;
            internal uint ParamINominal;
            internal bool fConv;
            internal bool fModeExpert;
            internal uint adrReadParam;
            internal string cdeDmac;
            internal string argDmac;
            internal string reqDmac;
            internal uint highSpeed;
            internal uint coeffAcc;
            internal bool fCtrl;
        }
    }
}

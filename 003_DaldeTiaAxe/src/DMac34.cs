/*
 * Defines the DMAC34 axis component: DMac17 plus two temperature indicators, two input indicators,
 * two settable outputs and a brake switch. Read-only indicators return "?" offline and refresh
 * from Process_Get online. The settable parameters write through Process_Set online and cache
 * locally offline. SetData seeds the output and brake defaults and replaces the inherited type
 * list with six DMAC34 names.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;
using System.Drawing;
 
namespace DaldeTia.Axe
{
    #region DMAC 34
    [ToolboxBitmap(typeof(DMac34), "Icones.dmac34.ico")]
    public class DMac34 : DMac17
    {
        #region Constructeurs
        public DMac34()
        {
            myConstructor();
        }
        public DMac34(IContainer container)
        {
            container.Add(this);
            myConstructor();
        }
        /// <summary>
        /// As in DMac23, the base DMac17 constructor already ran this class's SetData; this pass
        /// sets __dmac34__ and leaves MyType as "DMAC34-1".
        /// </summary>
        internal void myConstructor()
        {
            InitializeComponent();
            // Etiquette
            _IdentificationAxe = __dmac34__;
            MyType = "DMAC34";
            SetData(MyType);
            MyType = _infoType_Collector[0].ToString();
        }
        #endregion //Constructeurs
        #region Composants
        private IContainer components;
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
                components.Dispose();
            base.Dispose(disposing);
        }
        private void InitializeComponent()
        {
            components = new Container();
        }
        #endregion //Composants
        #region Methodes
        /// <summary>
        /// Outputs and brake are seeded before base.SetData adds the torque-ratio default; the
        /// Clear then drops DMac17's three names. The seeds match the DefaultValue attributes,
        /// which the property grid compares against to decide what counts as changed.
        /// </summary>
        internal override void SetData(String WhoIam)
        {
            MyOutputA1 = "+0";
            MyOutputA2 = "+0";
            MyBrake = OnOffOptions.OFF;
            base.SetData(WhoIam);
            _infoType_Collector.Clear();
            _infoType_Collector.Add("DMAC34-1");
            _infoType_Collector.Add("DMAC34-1-P");
            _infoType_Collector.Add("DMAC34-1-C");
            _infoType_Collector.Add("DMAC34-2");
            _infoType_Collector.Add("DMAC34-2-P");
            _infoType_Collector.Add("DMAC34-2-C");
        }
        #endregion //Methodes
        #region Parametres
        /// <summary>
        /// The temperature and input caches have no seed and stay null until a successful online
        /// read; the output and brake caches start from SetData.
        /// </summary>
        private String MyDriverTemperature;
        private String MyMotorTemperature;
        private String MyInputA1;
        private String MyInputA2;
        private String MyOutputA1;
        private String MyOutputA2;
        private OnOffOptions MyBrake;
        [Category("Indicators"),
        MiDescription("DRIVER_TEMPERATURE")]
        public String Driver_Temperature
        {
            get
            {
                // Offline this gives "?" whatever the cache holds; online, a failed read passes
                // CrProperty to GenereErreur and returns the previous reading, or null before the
                // first success.
                if (IsOnLine())
                {
                    if (Process_Get(1, "DTE", ref repProperty, ref CrProperty))
                        MyDriverTemperature = repProperty;
                    else
                        GenereErreur(CrProperty);
                    return MyDriverTemperature;
                }
                else
                    return "?";
            }
        }
        [Category("Indicators"),
        MiDescription("MOTOR_TEMPERATURE")]
        public String Motor_Temperature
        {
            get
            {
                // Reads MTE under the same offline "?" rule as Driver_Temperature.
                if (IsOnLine())
                {
                    if (Process_Get(1, "MTE", ref repProperty, ref CrProperty))
                        MyMotorTemperature = repProperty;
                    else
                        GenereErreur(CrProperty);
                    return MyMotorTemperature;
                }
                else
                    return "?";
            }
        }
        [Category("Logic && Analogic I/O"),
        MiDescription("INPUT_A1")]
        public String Input_A1
        {
            get
            {
                // Same read-only flow as the temperatures, using IA1; Input_A2 differs only by
                // using IA2.
                if (IsOnLine())
                {
                    if (Process_Get(1, "IA1", ref repProperty, ref CrProperty))
                        MyInputA1 = repProperty;
                    else
                        GenereErreur(CrProperty);
                    return MyInputA1;
                }
                else
                    return "?";
            }
        }
        [Category("Logic && Analogic I/O"),
        MiDescription("INPUT_A2")]
        public String Input_A2
        {
            get
            {
                if (IsOnLine())
                {
                    if (Process_Get(1, "IA2", ref repProperty, ref CrProperty))
                        MyInputA2 = repProperty;
                    else
                        GenereErreur(CrProperty);
                    return MyInputA2;
                }
                else
                    return "?";
            }
        }
        [Category("Logic && Analogic I/O"),
        DefaultValue("+0"),
        MiDescription("OUTPUT_A1")]
        public String Output_A1
        {
            get
            {
                // Unlike the indicators, offline reads return the cache, which holds either the +0
                // seed or a value set while offline.
                if (IsOnLine())
                {
                    if (Process_Get(1, "OA1", ref repProperty, ref CrProperty))
                        MyOutputA1 = repProperty;
                    else
                        GenereErreur(CrProperty);
                }
                return MyOutputA1;
            }
            set
            {
                // Both outputs share the OAx validation key but write through their own OA1 or OA2
                // command; the cache changes only when Process_Set succeeds, or directly when
                // offline.
                if (CheckForValue("OAx", value))
                {
                    if (IsOnLine())
                    {
                        if (Process_Set(1, "OA1", value, ref CrProperty))
                            MyOutputA1 = value;
                        else
                            GenereErreur(CrProperty);
                    }
                    else
                        MyOutputA1 = value;
                }
                else
                    SignalErreur(value, "OUTPUT_A1");
            }
        }
        [Category("Logic && Analogic I/O"),
        DefaultValue("+0"),
        MiDescription("OUTPUT_A2")]
        public String Output_A2
        {
            get
            {
                if (IsOnLine())
                {
                    if (Process_Get(1, "OA2", ref repProperty, ref CrProperty))
                        MyOutputA2 = repProperty;
                    else
                        GenereErreur(CrProperty);
                }
                return MyOutputA2;
            }
            set
            {
                if (CheckForValue("OAx", value))
                {
                    if (IsOnLine())
                    {
                        if (Process_Set(1, "OA2", value, ref CrProperty))
                            MyOutputA2 = value;
                        else
                            GenereErreur(CrProperty);
                    }
                    else
                        MyOutputA2 = value;
                }
                else
                    SignalErreur(value, "OUTPUT_A2");
            }
        }
        [Category("Moving ..."),
        DefaultValue(OnOffOptions.OFF),
        MiDescription("BRAKE")]
        public OnOffOptions Brake
        {
            get
            {                
                if (IsOnLine())
                {
                    // The brake state is read with a StatusAxe.Detail selector, and Enum.Parse
                    // needs the reply to be an OnOffOptions member name such as OFF; any other
                    // text makes it throw.
                    if (Process_Get(2, StatusAxe.Detail.brake, ref repProperty, ref CrProperty))
                        MyBrake = (OnOffOptions)Enum.Parse(typeof(OnOffOptions), repProperty);
                    else
                        GenereErreur(CrProperty);
                }
                return MyBrake;
            }
            set
            {
                // Sent as the member name through Enum.Format "g", so OFF goes out as "OFF";
                // unlike the string parameters, there is no CheckForValue step.
                if (IsOnLine())
                {
                    if (Process_Set(2, "BRA", Enum.Format(typeof(OnOffOptions), value, "g"), ref CrProperty))
                        MyBrake = value;
                    else
                        GenereErreur(CrProperty);
                }
                else
                    MyBrake = value;
            }
        }
        #endregion //Parametres
    }
    #endregion
}

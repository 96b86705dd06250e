/*
 * Defines the BMAC axis component and its BMAC-H variant, whose properties mirror axis parameters.
 * The parameter properties share one pattern: when IsOnLine is true, getters read through
 * Process_Get and cache the reply, and setters write through Process_Set and cache only on
 * success; offline, only the cached field is read or written. Construction sets an identification
 * and a type label, then the virtual SetData loads defaults and refills _infoType_Collector, and
 * MyType ends up as that list's first entry.
 */
using System;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;
using System.Resources;
using System.Drawing;
 
namespace DaldeTia.Axe
{
    #region BMAC
    [ToolboxBitmapAttribute(typeof(BMac), "Icones.bmac.ico")]
    public class BMac : xMac
    {
        #region Methodes
        /// <summary>
        /// Seeds this class's defaults, lets base.SetData do its part, then clears whatever names
        /// the base put in _infoType_Collector so the list holds only the four BMAC variants. The
        /// seeds must stay equal to the DefaultValue attributes of the matching properties, or the
        /// property grid treats the initial values as changed and the designer serializes them.
        /// </summary>
        internal override void SetData(String WhoIam)
        {
            MyCloseLoop = OnOffOptions.OFF;
            MyCurrentRatio = "+500";
            MyRatedCurrent = "+2500";
            MyEncoder = "+0";
            base.SetData(WhoIam);
            _infoType_Collector.Clear();
            _infoType_Collector.Add("BMAC");
            _infoType_Collector.Add("BMAC-C");
            _infoType_Collector.Add("BMAC-D");
            _infoType_Collector.Add("BMAC-CD");
        }
        #endregion //Methodes
        #region Constructeurs
        public BMac()
        {
            myConstructor();
        }
        /// <summary>
        /// The container takes this component, so disposing the container also disposes it.
        /// </summary>
        public BMac(IContainer container)
        {
            container.Add(this);
            myConstructor();
        }
        /// <summary>
        /// SetData is virtual, so this call reaches the most derived override: for a plain BMac the
        /// list's first entry is "BMAC", but for a BMac_H it is already "BMAC-H" when this runs.
        /// </summary>
        private void myConstructor()
        {
            InitializeComponent();
            // Etiquette
            _IdentificationAxe = __bmac__;
            MyType = "BMAC";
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
        #region Parametres
        /// <summary>
        /// Cached parameter values, returned offline or when a read fails; SetData seeds all of
        /// them except MyDriverTemperature, which stays null until a successful online read.
        /// </summary>
        private String MyCurrentRatio;
        private String MyRatedCurrent;
        private String MyEncoder;
        private OnOffOptions MyCloseLoop;
        private String MyDriverTemperature;
        [Category("Moving Parameters"),
        DefaultValue("+500"),
        MiDescription("CURRENT_RATIO")]
        public String Current_Ratio
        {
            // Online, a successful CRA read refreshes the cache; a failed read passes CrProperty
            // to GenereErreur and still returns the older cached value.
            get
            {
                if (IsOnLine())
                {
                    if (Process_Get(1, "CRA", ref repProperty, ref CrProperty))
                        MyCurrentRatio = repProperty;
                    else
                        GenereErreur(CrProperty);
                }
                return MyCurrentRatio;
            }
            set
            {
                // A value rejected by CheckForValue goes to SignalErreur with its resource key and
                // the cache keeps its old value; a valid value set offline is only cached and does
                // not go through Process_Set.
                if (CheckForValue("CRA", value))
                {
                    if (IsOnLine())
                    {
                        if (Process_Set(1, "CRA", value, ref CrProperty))
                            MyCurrentRatio = value;
                        else
                            GenereErreur(CrProperty);
                    }
                    else
                        MyCurrentRatio = value;
                }
                else
                    SignalErreur(value,"CURRENT_RATIO");
            }
        }
        [Category("Moving Parameters"),
        DefaultValue("+2500"),
        MiDescription("RATED_CURRENT")]
        public String Rated_Current
        {
            get
            {
                if (IsOnLine())
                {
                    if (Process_Get(1, "RCU", ref repProperty, ref CrProperty))
                        MyRatedCurrent = repProperty;
                    else
                        GenereErreur(CrProperty);
                }
                return MyRatedCurrent;
            }
            set
            {
                if (CheckForValue("RCU", value))
                {
                    if (IsOnLine())
                    {
                        if (Process_Set(1, "RCU", value, ref CrProperty))
                            MyRatedCurrent = value;
                        else
                            GenereErreur(CrProperty);
                    }
                    else
                        MyRatedCurrent = value;
                }
                else
                    SignalErreur(value,"RATED_CURRENT");
            }
        }
        [Category("Moving ..."),
        DefaultValue("+0"),
        MiDescription("ENCODER")]
        public String Encoder
        {
            get
            {
                if (IsOnLine())
                {
                    if (Process_Get(1, "ENC", ref repProperty, ref CrProperty))
                        MyEncoder = repProperty;
                    else
                        GenereErreur(CrProperty);
                }
                return MyEncoder;
            }
            set
            {
                if (CheckForValue("MVx", value))
                {
                    if (IsOnLine())
                    {
                        if (Process_Set(1, "ENC", value, ref CrProperty))
                            MyEncoder = value;
                        else
                            GenereErreur(CrProperty);
                    }
                    else
                        MyEncoder = value;
                }
                else
                    SignalErreur(value,"ENCODER");
            }
        }
        [Category("Moving Parameters"),
        DefaultValue(OnOffOptions.OFF),
        MiDescription("CLOSE_LOOP")]
        public OnOffOptions Close_Loop
        {
            get
            {                
                if (IsOnLine())
                {
                    // Closed-loop state is read with a StatusAxe.Detail selector rather than a
                    // command string, and the reply must be an OnOffOptions member name such as
                    // OFF, since Enum.Parse throws on any other text.
                    if (Process_Get(2, StatusAxe.Detail.closeloop, ref repProperty, ref CrProperty))
                        MyCloseLoop = (OnOffOptions)Enum.Parse(typeof(OnOffOptions), repProperty);
                    else
                        GenereErreur(CrProperty);
                }
                return MyCloseLoop;
            }
            set
            {
                // There is no CheckForValue step here; Enum.Format with "g" sends the member name,
                // so OnOffOptions.OFF goes out as "OFF".
                if (IsOnLine())
                {
                    if (Process_Set(2, "CLO", Enum.Format(typeof(OnOffOptions), value, "g"), ref CrProperty))
                        MyCloseLoop = value;
                    else
                        GenereErreur(CrProperty);
                }
                else
                    MyCloseLoop = value;
            }
        }
        [Category("Indicators"),
        MiDescription("DRIVER_TEMPERATURE")]
        public String Driver_Temperature
        {
            get
            {
                // Read-only indicator: offline it returns "?" rather than the cache, so an old
                // reading is never shown offline; online, a failed read returns the last good
                // reading, or null before the first one.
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
        #endregion //Parametres
    }
    #endregion //BMAC
    #region BMAC-H
    /// <summary>
    /// Inherits every BMAC parameter but hides Rated_Current with its own field and default; code
    /// holding a BMac reference still reaches the base property and the base field.
    /// </summary>
    [ToolboxBitmapAttribute(typeof(BMac_H), "Icones.bmac.ico")]
    public class BMac_H : BMac
    {
        #region Constructeurs
        public BMac_H()
        {
            myConstructor();
        }
        /// <summary>
        /// Chains implicitly to BMac(), not BMac(IContainer), so the component is added to the
        /// container only once, here.
        /// </summary>
        public BMac_H(IContainer container)
        {
            container.Add(this);
            myConstructor();
        }
        /// <summary>
        /// The base BMac constructor has already run its setup, with SetData dispatched to this
        /// class's override; this second pass sets the __bmacH__ identification, and MyType again
        /// becomes "BMAC-H".
        /// </summary>
        private void myConstructor()
        {
            InitializeComponent();
            // Etiquette
            _IdentificationAxe = __bmacH__;
            MyType = "BMAC-H";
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
        /// Sets the hiding MyRatedCurrent to +7000, then BMac.SetData seeds the base defaults,
        /// including +2500 in the base field, before the list is cut down to the single name
        /// BMAC-H.
        /// </summary>
        internal override void SetData(String WhoIam)
        {
            MyRatedCurrent = "+7000";
            base.SetData(WhoIam);
            _infoType_Collector.Clear();
            _infoType_Collector.Add("BMAC-H");
        }
        #endregion //Methodes
        #region Parametres
        /// <summary>
        /// Separate from BMac.MyRatedCurrent; both exist in every BMac_H, and only this one backs
        /// the new Rated_Current.
        /// </summary>
        private String MyRatedCurrent;
        [Category("Moving Parameters"),
        DefaultValue("+7000"),
        MiDescription("RATED_CURRENT_H")]
        public new String Rated_Current
        {
            get
            {
                if (IsOnLine())
                {
                    if (Process_Get(1, "RCU", ref repProperty, ref CrProperty))
                        MyRatedCurrent = repProperty;
                    else
                        GenereErreur(CrProperty);
                }
                return MyRatedCurrent;
            }
            set
            {
                // Validated with the RCU_H rule but written with the same RCU command as the base
                // property.
                if (CheckForValue("RCU_H", value))
                {
                    if (IsOnLine())
                    {
                        if (Process_Set(1, "RCU", value, ref CrProperty))
                            MyRatedCurrent = value;
                        else
                            GenereErreur(CrProperty);
                    }
                    else
                        MyRatedCurrent = value;
                }
                else
                    SignalErreur(value,"RATED_CURRENT");
            }
        }
        #endregion //Parametres
    }
    #endregion //BMAC-H
}

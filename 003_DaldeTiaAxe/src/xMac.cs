/*
 * Declares the rest of xMac's cached state, its motion commands and its interpolation, M, V and
 * timer properties. SetData resets the caches, including those used by the other part of the
 * class, and runs during construction. The command methods map each enum choice to fixed command
 * text sent through SendCommand or SendGlobal; for ALL they fall back to the parameterless Halt
 * and Stop. Every property follows one pattern: the setter checks the value with CheckForValue,
 * then either sends it with Process_Set when online and caches it on success, or only caches it
 * when offline, and the getter refreshes the cache through Process_Get when online.
 */
using System.ComponentModel;
using DaldeTia.Com;

namespace DaldeTia.Axe
{
        public abstract partial class xMac: MIAxe
    {

        #region Enumeration
        /// <summary>
        /// Choices for Halt and Stop: SEQ and MOUV each send their own text, while ALL has no case
        /// and falls through to the parameterless overload.
        /// </summary>
        public enum HaltStopOptions
        {
            ALL,
            SEQ,
            MOUV
        }

        /// <summary>
        /// INTERPOL and TOP go through SendGlobal and ON through SendCommand; OFF, having no case,
        /// reaches the final SendCommand("SYNCHRO OFF").
        /// </summary>
        public enum SynchroOptions
        {
            ON,
            OFF,
            TOP,
            INTERPOL
        }

        #endregion

        #region Variables

        /// <summary>
        /// Cached values for this part of the class. The M and V fields start at "0" here, but
        /// SetData replaces them with "+0" during construction.
        /// </summary>
        private string MyAccelerationTime;
        private string MyDecelerationTime;
        private string MyInterpolCount;
        private string MyInterpolFifoSize;
        private string MyInterpolMode;
        private string MyInterpolTime;
        private string MyM1;
        private string MyM2 = "0";
        private string MyM3 = "0";
        private string MyM4 = "0";
        private string MyM5 = "0";
        private string MyM6 = "0";
        private string MyM7 = "0";
        private string MyM8 = "0";
        private string MyOutputConfig;
        private string MyV1 = "0";
        private string MyV2 = "0";
        private string MyV3 = "0";
        private string MyV4 = "0";
        private string MyV5 = "0";
        private string MyV6 = "0";
        private string MyV7 = "0";
        private string MyV8 = "0";
        private string MyV9 = "0";
        private string MyV10 = "0";
        private string MyV11 = "0";
        private string MyV12 = "0";
        private string MyV13 = "0";
        private string MyV14 = "0";
        private string MyV15 = "0";
        private string MyV16 = "0";
        private string MyV17 = "0";
        private string MyV18 = "0";
        private string MyV19 = "0";
        private string MyV20 = "0";
        private string MyV21 = "0";
        private string MyV22 = "0";
        private string MyV23 = "0";
        private string MyV24 = "0";
        private string MyV25 = "0";
        private string MyV26 = "0";
        private string MyV27 = "0";
        private string MyV28 = "0";
        private string MyV29 = "0";
        private string MyV30 = "0";
        private string MyV31 = "0";
        private string MyV32 = "0";
        /// <summary>
        /// The three timer caches are not touched by SetData, so they keep the "0" from these
        /// initialisers, while their DefaultValue attributes say "+0".
        /// </summary>
        private string MyTimer_1 = "0";
        private string MyTimer_2 = "0";
        private string MyTimer_3 = "0";

        #endregion

        #region Constructor

        /// <summary>
        /// Runs base SetData first and then overwrites the caches, so any value the base assigns to
        /// MyAdresse is replaced by -1. Only local caches change and no device exchange happens
        /// here. MyCapture, MyCpuTemperature and the timers are left as they are.
        /// </summary>
        internal override void SetData(string WhoIam)
        {
            // Shared default for most numeric caches; the explicit values below differ: "+64" for
            // the FIFO size, "+100" for the interpolation time, "+1000" for both ramp times and
            // "+3" for the output config.
            string DefaultData = "+0";
            base.SetData(WhoIam);
            MyAdresse = -1;
            MyAccelerationTime = "+1000";
            MyDecelerationTime = "+1000";
            MyInterpolCount = DefaultData;
            MyInterpolFifoSize = "+64";
            MyInterpolMode = DefaultData;
            MyInterpolTime = "+100";
            MyM1 = DefaultData;
            MyM2 = DefaultData;
            MyM3 = DefaultData;
            MyM4 = DefaultData;
            MyM5 = DefaultData;
            MyM6 = DefaultData;
            MyM7 = DefaultData;
            MyM8 = DefaultData;
            // The three on/off caches declared in the other part of the class all start at OFF,
            // matching their DefaultValue attributes.
            MyOptimizedCurrent = MIAxe.OnOffOptions.OFF;
            MyOutputConfig = "+3";
            MyScurve = MIAxe.OnOffOptions.OFF;
            MyReference = MIAxe.OnOffOptions.OFF;
            MySpeed = DefaultData;
            // All 32 V caches receive the same "+0", so a fresh object shows every V property at
            // its DefaultValue.
            MyV1 = DefaultData;
            MyV2 = DefaultData;
            MyV3 = DefaultData;
            MyV4 = DefaultData;
            MyV5 = DefaultData;
            MyV6 = DefaultData;
            MyV7 = DefaultData;
            MyV8 = DefaultData;
            MyV9 = DefaultData;
            MyV10 = DefaultData;
            MyV11 = DefaultData;
            MyV12 = DefaultData;
            MyV13 = DefaultData;
            MyV14 = DefaultData;
            MyV15 = DefaultData;
            MyV16 = DefaultData;
            MyV17 = DefaultData;
            MyV18 = DefaultData;
            MyV19 = DefaultData;
            MyV20 = DefaultData;
            MyV21 = DefaultData;
            MyV22 = DefaultData;
            MyV23 = DefaultData;
            MyV24 = DefaultData;
            MyV25 = DefaultData;
            MyV26 = DefaultData;
            MyV27 = DefaultData;
            MyV28 = DefaultData;
            MyV29 = DefaultData;
            MyV30 = DefaultData;
            MyV31 = DefaultData;
            MyV32 = DefaultData;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Returns whatever SendCommand or the parameterless Halt returns. Example: Halt(SEQ) sends
        /// "HALT SEQ", while Halt(ALL) matches no case and calls Halt().
        /// </summary>
        public int Halt(HaltStopOptions WhatToDo)
        {
            switch (WhatToDo)
            {
                case HaltStopOptions.MOUV: return SendCommand("HALT MOUV");
                case HaltStopOptions.SEQ: return SendCommand("HALT SEQ");
            }
            return Halt();
        }

        /// <summary>
        /// Mirrors Halt with the STOP prefix: Stop(MOUV) sends "STOP MOUV", and Stop(ALL) defers to
        /// Stop().
        /// </summary>
        public int Stop(HaltStopOptions WhatToDo)
        {
            switch (WhatToDo)
            {
                case HaltStopOptions.MOUV: return SendCommand("STOP MOUV");
                case HaltStopOptions.SEQ: return SendCommand("STOP SEQ");
            }
            return Stop();
        }

        /// <summary>
        /// Builds the command text from the integer, so 3 gives "MOVE_INTERPOL 3"; int.ToString
        /// uses the current culture, which only affects the minus sign of negative values.
        /// </summary>
        public int Move_Interpol(int moveInterpolArg)
        {
            return SendCommand("MOVE_INTERPOL " + moveInterpolArg.ToString());
        }

        /// <summary>
        /// Synchro(TOP) sends "SYNCHRO TOP" through SendGlobal and Synchro(ON) sends "SYNCHRO ON"
        /// through SendCommand; the integer result of either call is passed straight back.
        /// </summary>
        public int Synchro(SynchroOptions WhatTodo)
        {
            switch (WhatTodo)
            {
                case SynchroOptions.INTERPOL: return SendGlobal("SYNCHRO INTERPOL");
                case SynchroOptions.ON: return SendCommand("SYNCHRO ON");
                case SynchroOptions.TOP: return SendGlobal("SYNCHRO TOP");
            }
            return SendCommand("SYNCHRO OFF");
        }
        
        #endregion

        #region Properties

        /// <summary>
        /// Read-only counter read through key "ICO"; it returns "?" offline rather than
        /// MyInterpolCount.
        /// </summary>
        [MiDescription("INTERPOL_COUNT")]
        [Category("Interpolation")]
        public string Interpol_Count
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "ICO", ref repProperty, ref CrProperty) == true)
                    {
                        MyInterpolCount = repProperty;
                    }
                    else GenereErreur(CrProperty);
                    // Online, a failed read still returns the cached value, which is "+0" until
                    // the first successful read.
                    return MyInterpolCount;
                }
                return "?";
            }
        }

		/// <summary>
		/// Unlike most settings, it uses the same key "IFI" for the value check and for the device
		/// exchange. Example: right after SetData, an offline read returns "+64".
		/// </summary>
		[MiDescription("INTERPOL_FIFOSIZE")]
        [Category("Interpolation")]
        [DefaultValue("+64")]
        public string Interpol_Fifosize
        {
            set
            {
                if (CheckForValue("IFI", value) == true)
                {
					if (IsOnLine() == true) 
					{
						if (Process_Set(1, "IFI", value, ref CrProperty) == true) 
						{
							MyInterpolFifoSize = value;
						}
						else GenereErreur(CrProperty);				
					}
					else MyInterpolFifoSize = value;
                }
                else SignalErreur(value, "INTERPOL_FIFOSIZE");
            }
            // Online, each read replaces MyInterpolFifoSize with the device reply, so an earlier
            // offline write is kept only if the device already held that value.
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "IFI", ref repProperty, ref CrProperty) == true)
                    {
                        MyInterpolFifoSize = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyInterpolFifoSize;
            }
        }


        /// <summary>
        /// Same pattern with key "IMO" for both the check and the device exchange; rejected values
        /// are reported as INTERPOL_MODE.
        /// </summary>
        [MiDescription("INTERPOL_MODE")]
        [Category("Interpolation")]
        [DefaultValue("+0")]
        public string Interpol_Mode
        {
            set
            {
                if (CheckForValue("IMO", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "IMO", value, ref CrProperty) == true)
                        {
                            MyInterpolMode = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyInterpolMode = value;
                }
                else SignalErreur(value, "INTERPOL_MODE");
            }
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "IMO", ref repProperty, ref CrProperty) == true)
                    {
                        MyInterpolMode = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyInterpolMode;
            }
        }


        /// <summary>
        /// Same pattern with key "ITI"; MyInterpolTime starts at "+100", matching DefaultValue.
        /// </summary>
        [MiDescription("INTERPOL_TIME")]
        [Category("Interpolation")]
        [DefaultValue("+100")]
        public string Interpol_Time
        {
            set
            {
                if (CheckForValue("ITI", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "ITI", value, ref CrProperty) == true)
                        {
                            MyInterpolTime = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyInterpolTime = value;
                }
                else SignalErreur(value, "INTERPOL_TIME");
            }
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "ITI", ref repProperty, ref CrProperty) == true)
                    {
                        MyInterpolTime = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyInterpolTime;
            }
        }



        /// <summary>
        /// M01 to M08 share the check key "MVx" with the V properties, while each uses its own
        /// device key, "M1" to "M8", and error label. Example of an online write: setting "+7",
        /// once CheckForValue accepts it, calls Process_Set(1, "M1", "+7", ...) and, on true,
        /// stores "+7" in MyM1.
        /// </summary>
        [MiDescription("M01_M08")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string M01
        {
            get
            {
                if (IsOnLine() == true)
                {
                    // An offline read skips the device and returns MyM1 as last cached, whether it
                    // came from SetData, an offline write or an earlier read.
                    if (Process_Get(1, "M1", ref repProperty, ref CrProperty) == true)
                    {
                        MyM1 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyM1;
            }
            set
            {
                // If CheckForValue rejects the value, SignalErreur gets the label "M1" and MyM1
                // keeps its value.
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "M1", value, ref CrProperty) == true)
                        {
                            MyM1 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyM1 = value;
                }
                else SignalErreur(value, "M1");
            }
        }

        /// <summary>
        /// M02 uses key "M2". When the device refuses an online write, Process_Set returns false,
        /// CrProperty goes to GenereErreur and MyM2 keeps its previous value.
        /// </summary>
        [MiDescription("M01_M08")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string M02
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "M2", ref repProperty, ref CrProperty) == true)
                    {
                        MyM2 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyM2;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "M2", value, ref CrProperty) == true)
                        {
                            MyM2 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyM2 = value;
                }
                else SignalErreur(value, "M2");
            }
        }

        /// <summary>
        /// M03 uses key "M3". After writing offline and then going online, the next read replaces
        /// the offline value in MyM3 with the device reply.
        /// </summary>
        [MiDescription("M01_M08")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string M03
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "M3", ref repProperty, ref CrProperty) == true)
                    {
                        MyM3 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyM3;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "M3", value, ref CrProperty) == true)
                        {
                            MyM3 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyM3 = value;
                }
                else SignalErreur(value, "M3");
            }
        }

        /// <summary>
        /// M04 uses key "M4". A set runs CheckForValue before IsOnLine, so only an accepted value
        /// reaches either the online or the offline branch.
        /// </summary>
        [MiDescription("M01_M08")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string M04
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "M4", ref repProperty, ref CrProperty) == true)
                    {
                        MyM4 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyM4;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "M4", value, ref CrProperty) == true)
                        {
                            MyM4 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyM4 = value;
                }
                else SignalErreur(value, "M4");
            }
        }

        /// <summary>
        /// M05 uses key "M5". MyM5 starts at "0" from its initialiser, SetData turns it into "+0",
        /// and DefaultValue is "+0", so a fresh object shows M05 as default.
        /// </summary>
        [MiDescription("M01_M08")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string M05
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "M5", ref repProperty, ref CrProperty) == true)
                    {
                        MyM5 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyM5;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "M5", value, ref CrProperty) == true)
                        {
                            MyM5 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyM5 = value;
                }
                else SignalErreur(value, "M5");
            }
        }

        /// <summary>
        /// M06 uses key "M6". The rejection label "M6" differs from the shared MiDescription
        /// "M01_M08", so the label, not the description, identifies which variable failed.
        /// </summary>
        [MiDescription("M01_M08")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string M06
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "M6", ref repProperty, ref CrProperty) == true)
                    {
                        MyM6 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyM6;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "M6", value, ref CrProperty) == true)
                        {
                            MyM6 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyM6 = value;
                }
                else SignalErreur(value, "M6");
            }
        }

        /// <summary>
        /// Unlike M01 to M06, M07 and M08 log each get and set through Debug before doing anything
        /// else.
        /// </summary>
        [MiDescription("M01_M08")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string M07
        {
            get
            {
                // The message is logged even when offline, so every read leaves a trace whether or
                // not the device is queried.
                Debug("get M7", true);
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "M7", ref repProperty, ref CrProperty) == true)
                    {
                        MyM7 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyM7;
            }
            set
            {
                // Logged before validation, so a rejected write still produces "set M7" ahead of
                // SignalErreur.
                Debug("set M7", true);
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "M7", value, ref CrProperty) == true)
                        {
                            MyM7 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyM7 = value;
                }
                else SignalErreur(value, "M7");
            }
        }

        /// <summary>
        /// M08 uses key "M8" and logs "get M8" and "set M8" in the same way as M07.
        /// </summary>
        [MiDescription("M01_M08")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string M08
        {
            get
            {
                Debug("get M8", true);
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "M8", ref repProperty, ref CrProperty) == true)
                    {
                        MyM8 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyM8;
            }
            set
            {
                Debug("set M8", true);
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "M8", value, ref CrProperty) == true)
                        {
                            MyM8 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyM8 = value;
                }
                else SignalErreur(value, "M8");
            }
        }


        /// <summary>
        /// V01 to V32 all validate with "MVx" and use device keys "V1" to "V32" without leading
        /// zeros, while the property names are padded (V01). The error label matches the device
        /// key, here "V1".
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V01
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V1", ref repProperty, ref CrProperty) == true)
                    {
                        MyV1 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV1;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V1", value, ref CrProperty) == true)
                        {
                            MyV1 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV1 = value;
                }
                else SignalErreur(value, "V1");
            }
        }

        /// <summary>
        /// V02 uses key "V2". Offline, setting "+15", once CheckForValue accepts it, only stores
        /// "+15" in MyV2; this setter sends nothing, and a later offline read returns "+15".
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V02
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V2", ref repProperty, ref CrProperty) == true)
                    {
                        MyV2 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV2;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V2", value, ref CrProperty) == true)
                        {
                            MyV2 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV2 = value;
                }
                else SignalErreur(value, "V2");
            }
        }

        /// <summary>
        /// V03 uses key "V3". Online success: set "-4", CheckForValue passes, Process_Set(1, "V3",
        /// "-4", ref CrProperty) returns true and MyV3 becomes "-4". A get right afterwards asks
        /// the device again rather than relying on the cache.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V03
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V3", ref repProperty, ref CrProperty) == true)
                    {
                        MyV3 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV3;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V3", value, ref CrProperty) == true)
                        {
                            MyV3 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV3 = value;
                }
                else SignalErreur(value, "V3");
            }
        }

        /// <summary>
        /// V04 uses key "V4". When Process_Set returns false online, MyV4 keeps its earlier value
        /// and the status left in CrProperty is handed to GenereErreur.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V04
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V4", ref repProperty, ref CrProperty) == true)
                    {
                        MyV4 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV4;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V4", value, ref CrProperty) == true)
                        {
                            MyV4 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV4 = value;
                }
                else SignalErreur(value, "V4");
            }
        }

        /// <summary>
        /// V05 uses key "V5". A value that CheckForValue rejects never reaches IsOnLine or the
        /// device; SignalErreur receives the value and the label "V5".
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V05
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V5", ref repProperty, ref CrProperty) == true)
                    {
                        MyV5 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV5;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V5", value, ref CrProperty) == true)
                        {
                            MyV5 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV5 = value;
                }
                else SignalErreur(value, "V5");
            }
        }

        /// <summary>
        /// V06 uses key "V6". An online read that succeeds copies repProperty into MyV6 and returns
        /// it, so the cache follows the device after each get.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V06
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V6", ref repProperty, ref CrProperty) == true)
                    {
                        MyV6 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV6;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V6", value, ref CrProperty) == true)
                        {
                            MyV6 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV6 = value;
                }
                else SignalErreur(value, "V6");
            }
        }

        /// <summary>
        /// V07 uses key "V7". An online read that fails reports CrProperty through GenereErreur
        /// and, if that returns, gives back the older MyV7, for example "+0" right after SetData.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V07
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V7", ref repProperty, ref CrProperty) == true)
                    {
                        MyV7 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV7;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V7", value, ref CrProperty) == true)
                        {
                            MyV7 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV7 = value;
                }
                else SignalErreur(value, "V7");
            }
        }

        /// <summary>
        /// V08 uses key "V8". Offline, the getter returns MyV8 without a device request; unlike
        /// Interpol_Count it does not turn into "?".
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V08
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V8", ref repProperty, ref CrProperty) == true)
                    {
                        MyV8 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV8;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V8", value, ref CrProperty) == true)
                        {
                            MyV8 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV8 = value;
                }
                else SignalErreur(value, "V8");
            }
        }

        /// <summary>
        /// V09 uses key "V9". The property name is padded to two digits but the key and the error
        /// label are not, so renaming the property does not change what goes to the device.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V09
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V9", ref repProperty, ref CrProperty) == true)
                    {
                        MyV9 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV9;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V9", value, ref CrProperty) == true)
                        {
                            MyV9 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV9 = value;
                }
                else SignalErreur(value, "V9");
            }
        }

        /// <summary>
        /// V10 uses key "V10". From here on, the property name and the device key read the same.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V10
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V10", ref repProperty, ref CrProperty) == true)
                    {
                        MyV10 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV10;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V10", value, ref CrProperty) == true)
                        {
                            MyV10 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV10 = value;
                }
                else SignalErreur(value, "V10");
            }
        }

        /// <summary>
        /// V11 uses key "V11". The setter validates first and only then asks IsOnLine, so a
        /// rejected value is reported the same way online and offline.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V11
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V11", ref repProperty, ref CrProperty) == true)
                    {
                        MyV11 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV11;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V11", value, ref CrProperty) == true)
                        {
                            MyV11 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV11 = value;
                }
                else SignalErreur(value, "V11");
            }
        }

        /// <summary>
        /// V12 uses key "V12". MyV12 starts at "0" from its initialiser and becomes "+0" when
        /// SetData runs during construction.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V12
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V12", ref repProperty, ref CrProperty) == true)
                    {
                        MyV12 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV12;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V12", value, ref CrProperty) == true)
                        {
                            MyV12 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV12 = value;
                }
                else SignalErreur(value, "V12");
            }
        }

        /// <summary>
        /// V13 uses key "V13". Both accessors pass 1 as the first argument of Process_Get and
        /// Process_Set, as every string property in the class does; the on/off properties pass 2.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V13
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V13", ref repProperty, ref CrProperty) == true)
                    {
                        MyV13 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV13;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V13", value, ref CrProperty) == true)
                        {
                            MyV13 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV13 = value;
                }
                else SignalErreur(value, "V13");
            }
        }

        /// <summary>
        /// V14 uses key "V14". Both accessors write MyV14 only on a true result, so a false result
        /// from either one leaves the cache as it was.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V14
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V14", ref repProperty, ref CrProperty) == true)
                    {
                        MyV14 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV14;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V14", value, ref CrProperty) == true)
                        {
                            MyV14 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV14 = value;
                }
                else SignalErreur(value, "V14");
            }
        }

        /// <summary>
        /// V15 uses key "V15". Sequence: set "+3" online and the device refuses, then an online get
        /// succeeds with "+1"; MyV15 ends at "+1".
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V15
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V15", ref repProperty, ref CrProperty) == true)
                    {
                        MyV15 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV15;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V15", value, ref CrProperty) == true)
                        {
                            MyV15 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV15 = value;
                }
                else SignalErreur(value, "V15");
            }
        }

        /// <summary>
        /// V16 uses key "V16". repProperty is copied only when Process_Get returns true; on false
        /// its content is ignored.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V16
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V16", ref repProperty, ref CrProperty) == true)
                    {
                        MyV16 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV16;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V16", value, ref CrProperty) == true)
                        {
                            MyV16 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV16 = value;
                }
                else SignalErreur(value, "V16");
            }
        }

        /// <summary>
        /// V17 uses key "V17". The DefaultValue "+0" matches what SetData puts in MyV17, so
        /// designer tooling that compares against DefaultValue sees an untouched V17 as default.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V17
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V17", ref repProperty, ref CrProperty) == true)
                    {
                        MyV17 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV17;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V17", value, ref CrProperty) == true)
                        {
                            MyV17 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV17 = value;
                }
                else SignalErreur(value, "V17");
            }
        }

        /// <summary>
        /// V18 uses key "V18" and logs nothing; only M07 and M08 call Debug on access.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V18
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V18", ref repProperty, ref CrProperty) == true)
                    {
                        MyV18 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV18;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V18", value, ref CrProperty) == true)
                        {
                            MyV18 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV18 = value;
                }
                else SignalErreur(value, "V18");
            }
        }

        /// <summary>
        /// V19 uses key "V19". This class does no parsing or range check of the reply, so the
        /// device text is cached and returned as received.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V19
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V19", ref repProperty, ref CrProperty) == true)
                    {
                        MyV19 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV19;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V19", value, ref CrProperty) == true)
                        {
                            MyV19 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV19 = value;
                }
                else SignalErreur(value, "V19");
            }
        }

        /// <summary>
        /// V20 uses key "V20". MiDescription "V01_V32" is shared by all 32 V properties, so only
        /// the key and the label tell V20 apart.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V20
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V20", ref repProperty, ref CrProperty) == true)
                    {
                        MyV20 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV20;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V20", value, ref CrProperty) == true)
                        {
                            MyV20 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV20 = value;
                }
                else SignalErreur(value, "V20");
            }
        }

        /// <summary>
        /// V21 uses key "V21". Offline writes get no device check, so offline only CheckForValue
        /// can refuse a value.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V21
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V21", ref repProperty, ref CrProperty) == true)
                    {
                        MyV21 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV21;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V21", value, ref CrProperty) == true)
                        {
                            MyV21 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV21 = value;
                }
                else SignalErreur(value, "V21");
            }
        }

        /// <summary>
        /// V22 uses key "V22". Each access makes its own device exchange when online, so two
        /// consecutive gets mean two Process_Get calls.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V22
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V22", ref repProperty, ref CrProperty) == true)
                    {
                        MyV22 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV22;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V22", value, ref CrProperty) == true)
                        {
                            MyV22 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV22 = value;
                }
                else SignalErreur(value, "V22");
            }
        }

        /// <summary>
        /// V23 uses key "V23". After a failed get followed by a successful one, the first leaves
        /// the old MyV23 and the second replaces it with the reply.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V23
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V23", ref repProperty, ref CrProperty) == true)
                    {
                        MyV23 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV23;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V23", value, ref CrProperty) == true)
                        {
                            MyV23 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV23 = value;
                }
                else SignalErreur(value, "V23");
            }
        }

        /// <summary>
        /// V24 uses key "V24". Category "Variables" groups it with the M, V and timer properties in
        /// a property grid.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V24
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V24", ref repProperty, ref CrProperty) == true)
                    {
                        MyV24 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV24;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V24", value, ref CrProperty) == true)
                        {
                            MyV24 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV24 = value;
                }
                else SignalErreur(value, "V24");
            }
        }

        /// <summary>
        /// V25 uses key "V25". The getter never calls CheckForValue, so a device reply that the
        /// setter would reject is still cached and returned.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V25
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V25", ref repProperty, ref CrProperty) == true)
                    {
                        MyV25 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV25;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V25", value, ref CrProperty) == true)
                        {
                            MyV25 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV25 = value;
                }
                else SignalErreur(value, "V25");
            }
        }

        /// <summary>
        /// V26 uses key "V26". A successful online write stores the caller's text in MyV26, not a
        /// reply from the device, so MyV26 holds the value as written until the next get.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V26
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V26", ref repProperty, ref CrProperty) == true)
                    {
                        MyV26 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV26;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V26", value, ref CrProperty) == true)
                        {
                            MyV26 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV26 = value;
                }
                else SignalErreur(value, "V26");
            }
        }

        /// <summary>
        /// V27 uses key "V27". An offline get after a failed online write returns the value cached
        /// before that write, since the failure left MyV27 unchanged.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V27
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V27", ref repProperty, ref CrProperty) == true)
                    {
                        MyV27 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV27;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V27", value, ref CrProperty) == true)
                        {
                            MyV27 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV27 = value;
                }
                else SignalErreur(value, "V27");
            }
        }

        /// <summary>
        /// V28 uses key "V28". Online, a write of the value already cached still goes to the
        /// device, because nothing compares the new value with MyV28 first.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V28
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V28", ref repProperty, ref CrProperty) == true)
                    {
                        MyV28 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV28;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V28", value, ref CrProperty) == true)
                        {
                            MyV28 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV28 = value;
                }
                else SignalErreur(value, "V28");
            }
        }

        /// <summary>
        /// V29 uses key "V29". Offline, two writes of "+1" then "+2" leave only "+2" in MyV29, and
        /// nothing records the first.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V29
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V29", ref repProperty, ref CrProperty) == true)
                    {
                        MyV29 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV29;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V29", value, ref CrProperty) == true)
                        {
                            MyV29 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV29 = value;
                }
                else SignalErreur(value, "V29");
            }
        }

        /// <summary>
        /// V30 uses key "V30". The getter returns only after Process_Get has returned, and its
        /// result decides whether MyV30 is refreshed.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V30
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V30", ref repProperty, ref CrProperty) == true)
                    {
                        MyV30 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV30;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V30", value, ref CrProperty) == true)
                        {
                            MyV30 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV30 = value;
                }
                else SignalErreur(value, "V30");
            }
        }

        /// <summary>
        /// V31 uses key "V31". The setter returns nothing, so the caller sees its outcome only
        /// through GenereErreur or SignalErreur, or by reading V31 back.
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string V31
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V31", ref repProperty, ref CrProperty) == true)
                    {
                        MyV31 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV31;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V31", value, ref CrProperty) == true)
                        {
                            MyV31 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV31 = value;
                }
                else SignalErreur(value, "V31");
            }
        }

        /// <summary>
        /// The only virtual property in the class, so a derived class can replace how V32 is read
        /// and written; the pattern here is the one used by V31, with key "V32".
        /// </summary>
        [MiDescription("V01_V32")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public virtual string V32
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "V32", ref repProperty, ref CrProperty) == true)
                    {
                        MyV32 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyV32;
            }
            set
            {
                if (CheckForValue("MVx", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "V32", value, ref CrProperty) == true)
                        {
                            MyV32 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyV32 = value;
                }
                else SignalErreur(value, "V32");
            }
        }


        /// <summary>
        /// Timer_1 to Timer_3 validate with "Tn", use device keys "T1" to "T3", and report rejected
        /// values with the labels TIMER_1 to TIMER_3.
        /// </summary>
        [MiDescription("T01_T03")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string Timer_1
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "T1", ref repProperty, ref CrProperty) == true)
                    {
                        MyTimer_1 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyTimer_1;
            }
            set
            {
                // A rejected value is reported under "TIMER_1", an uppercase label that differs
                // from the device key "T1".
                if (CheckForValue("Tn", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "T1", value, ref CrProperty) == true)
                        {
                            MyTimer_1 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyTimer_1 = value;
                }
                else SignalErreur(value, "TIMER_1");
            }
        }

        /// <summary>
        /// Timer_2 uses key "T2". Because SetData does not reset MyTimer_2, offline reads return
        /// "0" until the property is written or read from the device.
        /// </summary>
        [MiDescription("T01_T03")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string Timer_2
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "T2", ref repProperty, ref CrProperty) == true)
                    {
                        MyTimer_2 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyTimer_2;
            }
            set
            {
                if (CheckForValue("Tn", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "T2", value, ref CrProperty) == true)
                        {
                            MyTimer_2 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyTimer_2 = value;
                }
                else SignalErreur(value, "TIMER_2");
            }
        }

        /// <summary>
        /// Timer_3 uses key "T3". Online, an accepted value goes out through Process_Set(1, "T3",
        /// ...) and reaches MyTimer_3 only when that call returns true.
        /// </summary>
        [MiDescription("T01_T03")]
        [Category("Variables")]
        [DefaultValue("+0")]
        public string Timer_3
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "T3", ref repProperty, ref CrProperty) == true)
                    {
                        MyTimer_3 = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyTimer_3;
            }
            set
            {
                if (CheckForValue("Tn", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "T3", value, ref CrProperty) == true)
                        {
                            MyTimer_3 = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyTimer_3 = value;
                }
                else SignalErreur(value, "TIMER_3");
            }
        }

        #endregion
    }
}

/*
 * Builds an xMac component and exposes part of its device settings and indicators as
 * designer-visible string or on/off properties. Both constructors funnel into myConstructor, which
 * creates the component container, installs debug output, logs creation, then seeds every cached
 * value through SetData before replacing MyType. Each property keeps a private cached copy. When
 * IsOnLine is true, reads go through Process_Get and writes through Process_Set, with the shared
 * repProperty and CrProperty fields as reply and status buffers, and the cache changes only on
 * success. When offline, writes just update the cache.
 */
using System;
using System.ComponentModel;
using DaldeTia.Com;


namespace DaldeTia.Axe
{
    public abstract partial class xMac: MIAxe
    {
        #region Declarations

        /// <summary>
        /// Container created by InitializeComponent during construction and released in Dispose
        /// when disposing is true.
        /// </summary>
        private IContainer components;

        #endregion

        #region Constructor

        /// <summary>
        /// Used when the component is not hosted in a container; it runs the same setup as the
        /// container overload.
        /// </summary>
        protected xMac ()
            : base ()
        {
            myConstructor();
        }

        /// <summary>
        /// Registers this component in the given container before any setup runs, so it is already
        /// in the container if myConstructor throws; a null container throws at the Add call.
        /// </summary>
        protected xMac ( IContainer container )
            : base ()
        {
            container.Add( this );
            myConstructor();
        }

        /// <summary>
        /// Shared body of both constructors. The container is created first so Dispose has
        /// something to release, and debug output is installed before the creation message is
        /// logged.
        /// </summary>
        private void myConstructor ()
        {
            InitializeComponent();
			InstallDebugView();
			Debug ( "Composant Axe : création" );

			// MyType holds "AxeMi" while SetData and its base run, then is replaced by entry 0 of
			// _infoType_Collector, so after construction MyType is that entry's text, not "AxeMi".
			MyType = "AxeMi";
			// SetData resets the cached property values to their defaults (Output_Config to "+3",
			// for example) and sets MyAdresse to -1; the argument is handed on to the base
			// SetData.
			SetData("???");
			MyType = _infoType_Collector[0].ToString();

        }

        #endregion

        #region Methods


        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose ( bool disposing )
        {
            // Child components are released only on an explicit Dispose (disposing true); the
            // finalizer path skips them and goes straight to the base.
            if ( disposing && ( components != null ) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Code généré par le Concepteur de composants
        /// <summary>
        /// Only creates the empty container that Dispose later releases.
        /// </summary>
        private void InitializeComponent ()
        {
            this.components = new System.ComponentModel.Container();
        }
        #endregion

        #endregion

        #region variables
        /// <summary>
        /// Last known values behind the properties below; most get defaults from SetData, and
        /// getters overwrite them only after a successful Process_Get.
        /// </summary>
        private string MyCapture;
        private string MyCpuTemperature;
        private MIAxe.OnOffOptions MyOptimizedCurrent;
        private MIAxe.OnOffOptions MyScurve;
        private MIAxe.OnOffOptions MyReference;
        private string MySpeed;

        #endregion

        #region Properties

        /// <summary>
        /// Read-write setting whose device key for both directions is "OCO", while the setter
        /// validates with key "xxx" first. Example: setting "+5" offline, once CheckForValue
        /// accepts it, stores "+5" in MyOutputConfig with no device exchange, and a later online
        /// read replaces it with whatever the device replies.
        /// </summary>
        [MiDescription("OUTPUT_CONFIG")]
        [Category("Logic && Analogic I/O")]
        [DefaultValue("+3")]
        public string Output_Config
        {
            set
            {
                // A value rejected by CheckForValue goes to SignalErreur with the label
                // OUTPUT_CONFIG and leaves MyOutputConfig untouched.
                if (CheckForValue("xxx", value) == true)
                {
					if (IsOnLine() == true) 
					{
						// The cache changes only when Process_Set reports success; on failure the
						// status left in CrProperty goes to GenereErreur and the old value stays.
						if (Process_Set(1, "OCO", value, ref CrProperty) == true) 
						{
							MyOutputConfig = value;
						}
						else GenereErreur(CrProperty);				
					}
					else MyOutputConfig = value;
                }
                else SignalErreur(value, "OUTPUT_CONFIG");
            }
            get
            {
                if (IsOnLine() == true)
                {
                    // repProperty is shared by every property of the object, so its content is
                    // copied into the cache right after the call succeeds.
                    if (Process_Get(1, "OCO", ref repProperty, ref CrProperty) == true)
                    {
                        MyOutputConfig = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyOutputConfig;
            }
        }

        /// <summary>
        /// Read-only indicator: unlike the settings, it returns "?" when offline instead of the
        /// cached MySpeed, so the "+0" from SetData is never shown offline.
        /// </summary>
        [MiDescription("SPEED")]
        [Category("Moving ...")]
        public string Speed
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "SPE", ref repProperty, ref CrProperty) == true)
                    {
                        MySpeed = repProperty;
                    }
                    else GenereErreur(CrProperty);
                    // On a failed read this still returns the previous cached value once
                    // GenereErreur returns.
                    return MySpeed;
                }
                return "?";
            }
        }
		
		/// <summary>
		/// Same read-only shape as Speed, with key "CAP" and cache MyCapture; SetData does not set
		/// MyCapture, so a failed first online read returns null.
		/// </summary>
		[MiDescription("CAPTURE")]
        [Category("Indicators")]
        public string Capture
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "CAP", ref repProperty, ref CrProperty) == true)
                    {
                        MyCapture = repProperty;
                    }
                    else GenereErreur(CrProperty);
                    return MyCapture;
                }
                return "?";
            }
        }

        /// <summary>
        /// Reads key "CTE"; like Capture, its cache gets no default from SetData and offline reads
        /// give "?".
        /// </summary>
        [MiDescription("CPU_TEMPERATURE")]
        [Category("Indicators")]
        public string Cpu_Temperature
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "CTE", ref repProperty, ref CrProperty) == true)
                    {
                        MyCpuTemperature = repProperty;
                    }
                    else GenereErreur(CrProperty);
                    return MyCpuTemperature;
                }
                return "?";
            }
        }

        /// <summary>
        /// Acceleration and deceleration share the check key "xTI" but use different device keys,
        /// "ATI" and "DTI"; both caches start at "+1000" from SetData, matching DefaultValue.
        /// </summary>
        [MiDescription("ACCEL_TIME")]
        [Category("Moving Parameters")]
        [DefaultValue("+1000")]
        public string Accel_Time
        {
            set
            {
                if (CheckForValue("xTI", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "ATI", value, ref CrProperty) == true)
                        {
                            MyAccelerationTime = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyAccelerationTime = value;
                }
                else SignalErreur(value, "ACCEL_TIME");
            }
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "ATI", ref repProperty, ref CrProperty) == true)
                    {
                        MyAccelerationTime = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyAccelerationTime;
            }
        }

        /// <summary>
        /// Same flow as Accel_Time, but reads and writes MyDecelerationTime through "DTI"; rejected
        /// values are labelled DECEL_TIME.
        /// </summary>
        [MiDescription("DECEL_TIME")]
        [Category("Moving Parameters")]
        [DefaultValue("+1000")]
        public string Decel_Time
        {
            set
            {
                if (CheckForValue("xTI", value) == true)
                {
                    if (IsOnLine() == true)
                    {
                        if (Process_Set(1, "DTI", value, ref CrProperty) == true)
                        {
                            MyDecelerationTime = value;
                        }
                        else GenereErreur(CrProperty);
                    }
                    else MyDecelerationTime = value;
                }
                else SignalErreur(value, "DECEL_TIME");
            }
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(1, "DTI", ref repProperty, ref CrProperty) == true)
                    {
                        MyDecelerationTime = repProperty;
                    }
                    else GenereErreur(CrProperty);
                }
                return MyDecelerationTime;
            }
        }

        /// <summary>
        /// On/off setting. Reads pass 2 with a StatusAxe.Detail key, writes pass 2 with "OCU", and
        /// there is no CheckForValue step because the enum type already limits the input.
        /// </summary>
        [MiDescription("OPTIMIZED_CURRENT")]
        [Category("Moving Parameters")]
        [DefaultValue( MIAxe.OnOffOptions.OFF )]
        public MIAxe.OnOffOptions Optimized_Current
        {
            get
            {
                if ( IsOnLine() == true )
                {
					if (Process_Get(2, StatusAxe.Detail.optimizecurrent, ref repProperty, ref CrProperty) == true) 
					{
						// Enum.Parse needs the reply to be a member name such as "OFF" (matched
						// case-sensitively) or a number; any other text throws ArgumentException
						// before the cache changes.
						MyOptimizedCurrent = ( MIAxe.OnOffOptions )Enum.Parse( typeof( MIAxe.OnOffOptions ), repProperty );
					}
                    else GenereErreur( CrProperty );
				}
                return MyOptimizedCurrent;
            }
            set
            {
                if ( IsOnLine() == true )
                {
					// Enum.Format with "g" sends the member name, so OFF goes out as the text
					// "OFF".
					if (Process_Set(2, "OCU", Enum.Format(typeof(MIAxe.OnOffOptions), value, "g"), ref CrProperty) == true) 
					{
                        MyOptimizedCurrent = value;
                    }
                    else GenereErreur( CrProperty );					
				}
                else MyOptimizedCurrent = value;
            }
        }

        /// <summary>
        /// Same on/off flow as Optimized_Current, with StatusAxe.Detail.scurve for reads and "SCU"
        /// for writes; MyScurve starts at OFF from SetData.
        /// </summary>
        [MiDescription("S_CURVE")]
        [Category("Moving Parameters")]
        [DefaultValue( MIAxe.OnOffOptions.OFF )]
        public MIAxe.OnOffOptions S_Curve
        {
            get
            {
                if (IsOnLine() == true)
                {
                    if (Process_Get(2, StatusAxe.Detail.scurve, ref repProperty, ref CrProperty) == true)
                    {
                        MyScurve = (MIAxe.OnOffOptions)Enum.Parse(typeof(MIAxe.OnOffOptions), repProperty);
                    }
                    else GenereErreur(CrProperty);
                }
                return MyScurve;
            }
            set
            {
                if (IsOnLine() == true)
                {
                    if (Process_Set(2, "SCU", Enum.Format(typeof(MIAxe.OnOffOptions), value, "g"), ref CrProperty) == true)
                    {
                        MyScurve = value;
                    }
                    else GenereErreur(CrProperty);
                }
                else MyScurve = value;
            }
        }

       

        /// <summary>
        /// Same on/off flow again, with StatusAxe.Detail.reference for reads and "REF" for writes;
        /// offline, the setter only stores the enum value in MyReference.
        /// </summary>
        [MiDescription("REFERENCE")]
        [Category("Moving Parameters")]
        [DefaultValue( MIAxe.OnOffOptions.OFF )]
        public MIAxe.OnOffOptions Reference
        {
            get
            {
                if ( IsOnLine() == true )
                {
					if (Process_Get(2, StatusAxe.Detail.reference, ref repProperty, ref CrProperty) == true) 
					{
						MyReference = ( MIAxe.OnOffOptions )Enum.Parse( typeof( MIAxe.OnOffOptions ), repProperty );
					}
                    else GenereErreur( CrProperty );
				}
                return MyReference;
            }
            set
            {
                if ( IsOnLine() == true )
                {
					if (Process_Set(2, "REF", Enum.Format(typeof(MIAxe.OnOffOptions), value, "g"), ref CrProperty) == true) 
					{
                        MyReference = value;
                    }
                    else GenereErreur( CrProperty );
				}
                else MyReference = value;
            }
        }

		  
		#endregion
	}
}

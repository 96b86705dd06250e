/*
 * Models one motion axis module as a designer component that talks to the module through a MiCom
 * driver at an integer address. Nearly every device property follows one pattern: when IsOnLine()
 * confirms a driver, an online driver and an installed module, the getter sends a read command and
 * caches the reply text, and the setter sends a write command and caches the value only on
 * success; otherwise the cached field is used. Commands pass through Process_Get or Process_Set
 * into SendCommand, and failures surface through the OnError event or, for invalid arguments,
 * through thrown exceptions. The _Dialog property must be set before Address, which registers the
 * address with the driver; the address is released when the driver changes or on Dispose. A custom
 * type descriptor and several type converters shape what the property grid shows.
 */
using System ;

using System.Collections;
using System.ComponentModel ;
using System.Drawing.Design ;

namespace DaldeTia.Axe
{
	/// <summary>
	/// Abstract, so only derived types are instantiated. The constructor calls the virtual SetData
	/// and then reads _infoType_Collector[0], so by that point the list must hold at least one
	/// entry. Implementing ICustomTypeDescriptor lets the class choose which property descriptors
	/// TypeDescriptor reports for an instance.
	/// </summary>
	public abstract class MIAxe : System.ComponentModel.Component, ICustomTypeDescriptor 
	{
		/// <summary>
		/// Module_Reset(ModuleResetOptions) sends 'MRE ALL' for ALL; none falls back to the plain
		/// 'MRE' command.
		/// </summary>
		public enum ModuleResetOptions { ALL ,none } ;
		/// <summary>
		/// The member names of these option enums are written into commands with Enum.Format "g"
		/// and read back with Enum.Parse, so renaming a member changes the text sent to the module
		/// and stops status text that uses the old name from parsing.
		/// </summary>
		public enum HardEndsOptions { ALL, OFF, POS, NEG } ;
        /// <summary>
        /// Each member travels by name, for example 'IPO IN' or 'IPO OFF'.
        /// </summary>
        public enum PolarityOptions { ALL, OFF, IN, OUT} ;
        /// <summary>
        /// Used for Power, sent as 'POW ON' or 'POW OFF'.
        /// </summary>
        public enum OnOffOptions {ON, OFF } ;
        /// <summary>
        /// Soft_Ends type; Process_Set rewrites 'SEN ALL' into 'SEN ON' for every module
        /// identification.
        /// </summary>
        public enum AllOffOptions { ALL, OFF } ;
        /// <summary>
        /// Selects the branch of Com_AdrListe: Check searches the driver's address list, while Add
        /// and Del register or release one address.
        /// </summary>
        internal enum ComAdrListe_Action { Check, Add, Del } ;
        /// <summary>
        /// Selects the branch of Com_GetInfo; Last has no case there, so it returns false and
        /// leaves the info string unchanged.
        /// </summary>
        internal enum ComGetInfo_Action { Path, IsOnLine, RealType, ListAdress, Last } ;
		
        // *********************************************
        [Category("Assembly Information"),
         MiDescription("VERSION")]
        public string Version
            {
            // The first read fills my_ComponantVersion and sets the flag; every later read returns
            // the cached string without reflection.
            get
                {
                if (!Is_ComponantVersion_Set)
                    {
                    // !!!! need to refer to the « official » executing assembly !!! 
                        System.Reflection.Assembly MyAssembly;
                        // GetExecutingAssembly returns the assembly that contains this code, that
                        // is the library holding MIAxe, not the application that hosts the
                        // component.
                        MyAssembly = System.Reflection.Assembly.GetExecutingAssembly();

                        my_ComponantVersion = MyAssembly.GetName().Version.ToString();
                        Is_ComponantVersion_Set = true;
                        }
                return (my_ComponantVersion);
                }
            }

        [Category("Assembly Information"),
         MiDescription("FILENAME")]
        public string FileName
            {
            get
                {
                // Same lazy pattern as Version, with its own flag, so the two caches fill
                // independently.
                if (!Is_ComponantAssembly_Set)
                    {
                    // !!!! need to refer to the « official » executing assembly !!! 
                        System.Reflection.Assembly MyAssembly;
                        MyAssembly = System.Reflection.Assembly.GetExecutingAssembly();

                        // CodeBase is the location the assembly was loaded from, given as a URI
                        // string rather than a plain file path.
                        my_ComponantAssembly = MyAssembly.GetName().CodeBase.ToString();
                        Is_ComponantAssembly_Set = true;
                        }
                return (my_ComponantAssembly);
                }
            }

        // ********************************************************        
		
		internal string repProperty ;
		/// <summary>
		/// CrProperty, repProperty and boolProperty are scratch slots shared by all property
		/// accessors: each Process_Get or Process_Set call writes into them and the caller reads
		/// them right away, so their values are meaningful only within one accessor call.
		/// </summary>
		internal int CrProperty ;
		/// <summary>
		/// Receives the flag picked by the bool overload of Process_Get; a Detail with no case
		/// there leaves the previous value in place.
		/// </summary>
		private bool boolProperty ;
        /// <summary>
        /// Cache for the parameterless GetProperties, built on its first call and not rebuilt
        /// afterwards.
        /// </summary>
        private PropertyDescriptorCollection ListeMN;
        /// <summary>
        /// Overwritten by both GetProperties overloads with the unfiltered descriptor set they
        /// start from.
        /// </summary>
        private PropertyDescriptorCollection TheRef;

        /// <summary>
        /// -1 means no address is registered with the driver; the Address getter also forces it to
        /// -1 whenever drvMi is null.
        /// </summary>
        internal int MyAdresse;
        /// <summary>
        /// Compared only against __umac__ in this class: it narrows the SEQ range in CheckForValue
        /// and skips the HEN ALL rewrite in Process_Set.
        /// </summary>
        internal int _IdentificationAxe;
        /// <summary>
        /// Set by SendCommand just before each exchange and copied into every error argument, so
        /// handlers see the command text that failed.
        /// </summary>
        internal string LastCommande;

        /// <summary>
        /// The My... fields below hold the last value read from the module or the value set while
        /// offline; online getters overwrite them on each successful read, and offline accessors
        /// return them as they stand.
        /// </summary>
        private PolarityOptions MyInversePolarity;
        private string MyInput;
        private string MyInputAnalog;
        private string MyOutput;
        private OnOffOptions MyPower;
        private string MyProfileSpeed;
        private string MyPosition;
        internal string MyMoveSpeed;
        internal string MyMoveOn;
        internal string MyMoveTo;
        internal string MyPositiveEnd;
        internal string MyNegativeEnd;
        /// <summary>
        /// Refreshed only by the matching end-state getters while online; offline they keep their
        /// last value, false until the first read.
        /// </summary>
        internal bool MySoftPosEndState;
        internal bool MySoftNegEndState;
        internal bool MyHardPosEndState;
        internal bool MyHardNegEndState;
        internal string MyStartSeq;
        private string MyLine;
        private string MyOnReset;
        private string MyHighSpeed;
        private string MyLowSpeed;
        private string MyError;
        private string MyStatus;
        private string MySupplyVoltage;
        /// <summary>
        /// This initializer and SetData both give OFF, matching the DefaultValue attribute on
        /// Hard_Ends.
        /// </summary>
        private HardEndsOptions MyHardEnds = HardEndsOptions.OFF;
        private AllOffOptions MySoftEnds = AllOffOptions.OFF;

        #region bidouillage
        /// <summary>
        /// Cache for the Version property; empty until the first read.
        /// </summary>
        internal string my_ComponantVersion = "";
        internal string my_ComponantAssembly = "";
        /// <summary>
        /// Flags marking the two caches above as filled; nothing in this class clears them.
        /// </summary>
        internal bool Is_ComponantVersion_Set = false;
        internal bool Is_ComponantAssembly_Set = false;

        /// <summary>
        /// Backing store of DesignName. It starts empty, which the runtime getter replaces with
        /// 'unknown'.
        /// </summary>
        internal string MyDenomination = "";
        /// <summary>
        /// List of Type values that the Type setter accepts and the Type dropdown offers. The
        /// constructor reads entry 0 after SetData, so an empty list at that point throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        internal ArrayList _infoType_Collector = new ArrayList();
		#endregion bidouillage

		//*********************************************************************
		// composant part
		//*********************************************************************
		
		#region composant

		private System.ComponentModel.IContainer components ;
		
		/// <summary> 
		/// Méthode requise pour la prise en charge du concepteur - ne pas modifier 
		/// le contenu de cette méthode avec l'éditeur de code.
		/// </summary>
		private void InitializeComponent ()
		{
			// Creates the container that Dispose(true) disposes.
			this.components = new System.ComponentModel.Container () ;
		}
		#endregion
		
		#region  Com
			// ============================
			#region drvMi_part
			internal DaldeTia.Com.MiCom drvMi; 

			/// <summary>
			/// Com_Converter turns the name picked in the grid into the MiCom instance;
			/// RefreshProperties.Repaint redraws the grid so Address and the online values reflect
			/// the new driver.
			/// </summary>
			[Category("Axis definition"),
			MiDescription("DIALOG"),
			TypeConverter(typeof(Com_Converter)),
			RefreshProperties(RefreshProperties.Repaint)
			 ]
			public DaldeTia.Com.MiCom _Dialog 
			{
				get 
				{
					return(this.drvMi) ;
				}
				// The address is released only when an existing driver is replaced by null or by a
				// different instance; setting the same driver again, or a first driver, leaves
				// Address as it is.
				set
				{
                    bool Is_Work_To_Do = false ;
                    // With no driver, Address can hold only -1, because the Address setter throws
                    // for any other value, so nothing needs releasing here.
                    if (this.drvMi == null)
                        {
                        if (value != null)
                            {
                            }
                        }
                    else
                        {
                        if (value == null)
                            {
                            Is_Work_To_Do = true;
                            }
                        else
                            {
                            // Equals decides whether the new value is the same driver; an equal
                            // driver leaves the registration alone.
                            if (!this.drvMi.Equals(value))
                                {
                                Is_Work_To_Do = true;
                                }
                            }
                        }
                    if (Is_Work_To_Do)
                        {
                        // Runs before drvMi is replaced, so the Del request in the Address setter
                        // reaches the old driver, which holds the address. Swapping these two
                        // steps would send the release to the new driver instead.
                        this.Address = -1 ;
                        }
                    // Stored in every case, including null, which Com_Converter produces for
                    // '(none)' and for an unmatched name.
                    this.drvMi = value;
				}
			}

        /// <summary>
        /// SetData starts Address at -1, not -199, so the designer sees even the initial value as
        /// differing from this default.
        /// </summary>
        [Category("Axis definition"),MiDescription("ADDRESS"),
		    DefaultValue(-199),
			RefreshProperties(RefreshProperties.Repaint)]
            public int Address 
			{
				// Reading Address with no driver resets the stored field to -1, not just the
				// returned value.
				get
				{
                    if (this.drvMi==null) MyAdresse = -1;
					return MyAdresse;
				}
				
				// Trace: holding 3 and assigning 5 while the driver's list lacks 5 releases 3,
				// adds 5 and stores 5. Assigning an address already present in that list throws
				// through SignalAlreadyUsed and keeps the old one; with no driver, any value but
				// -1 throws through SignalDialogNotDefined.
				set
				{

                    int UnCompteRendu = 0;
                    // -1 is the unregister request; it works with or without a driver, because
                    // Com_AdrListe returns at once when drvMi is null.
                    if (value == -1)
                        {
                        if (MyAdresse != -1)
                            {   // pour del nécessaire
                            this.Com_AdrListe(ComAdrListe_Action.Del, MyAdresse, ref UnCompteRendu);
                        }
                        MyAdresse = value;
                        return;
                        }
                    if (this.drvMi != null)
                        {
                        // Check returns true when the address is present in the driver's
                        // configModules list, whichever component holds it.
                        if (!this.Com_AdrListe(ComAdrListe_Action.Check, value, ref UnCompteRendu))
                            {
                            // The old address is released before the new one is added, so this
                            // axis never has two addresses registered through this setter.
                            if (MyAdresse != -1)
                                {   // pour del nécessaire
                                this.Com_AdrListe(ComAdrListe_Action.Del, MyAdresse, ref UnCompteRendu);
                                }
                            // MyAdresse is updated after the Add request whatever code that
                            // request produced, so later commands use the new address.
                            this.Com_AdrListe(ComAdrListe_Action.Add, value, ref UnCompteRendu);
                            MyAdresse = value;
                            }
                        else
                            {
                            this.SignalAlreadyUsed();
                            }
                        }
                    else
                        {
                        this.SignalDialogNotDefined();
                        }
                    return;
                }
			}

			[Category("Axis definition"),
			 MiDescription("AXEONLINE")]
			public bool AxeOnLine 
			{
				// Each read is counted in callproperty and asks the driver whether a module is
				// installed at the address; the result is true only when that query returns 0, and
				// false with no driver.
				get
				{
					callproperty += 1;
                    bool result = Com_GetInfo(ComGetInfo_Action.IsOnLine, MyAdresse);

					return(result);
				}
			}
			[Category("Axis definition"),
			 MiDescription("IDENTITY")    ]
			public string Identity
			{
				get 
				{
					// Online, returns the raw reply to the 'RV' command; offline, a fixed text
					// instead.
					if (this.IsOnLine()) return(this.GetIdentity());
                    else return("no dial / com offline");
                   } 
			}
            /// <summary>
            /// Label is stored only locally; no command is ever sent for it.
            /// </summary>
            string MyLabel;
            [Category("Axis definition"),
             MiDescription("LABEL"),
             DefaultValue("")
            ]
            public  string Label
                {
                get
                    {
                    return (MyLabel);
                    }
                set
                    {
                    MyLabel = value;
                    }
            }
            /// <summary>
            /// Designer serialization hook: Label is written out unless null. SetData starts it as
            /// an empty string, so it is serialized unless later set to null.
            /// </summary>
            private bool ShouldSerializeLabel()
                {
                if (MyLabel == null)
                    {
                    return (false);
                    }
                return (true);
                }
            // *****************************************************************************
            [Browsable(false)]
            [Category("Axis definition"),
             DefaultValue("")
             ]
            public string DesignName
                {
                // In design mode the name comes from ToString(), which in design mode returns the
                // base Component text, so DesignName and ToString do not call each other in a
                // loop.
                get
                    {
                    // The design-time text overwrites MyDenomination each time it is read; at
                    // runtime an empty name becomes 'unknown' and is kept.
                    if (DesignMode) MyDenomination = this.ToString();
                    else if (MyDenomination.Length == 0) MyDenomination = "unknown";
                    return MyDenomination;
                    }
                set
                    {
                    // Null assignments are ignored, so MyDenomination never becomes null through
                    // this setter.
                    if (value != null)
                        {
                        MyDenomination = value;
                        }
                    }
            }

            [Category("Axis definition"),
             MiDescription("PATH")]
            public string Path
                {
                // Online only: the driver's installation reply is split on white space and its
                // first token is returned; offline or after a failed query, a fixed text.
                get
                {
                string result = "";
                if (this.IsOnLine())
                    {
                    if (Com_GetInfo(ComGetInfo_Action.Path, MyAdresse, ref result))
                        {
                        return (result);
                        }
                    }
                return("no dial / com offline");
                }
            }

            /// <summary>
            /// Starts as 'AxeMi' in the constructor and is then replaced by _infoType_Collector[0].
            /// </summary>
            internal string MyType;
            [
            Category("Axis definition"),
            TypeConverter(typeof(TypeAxe_PropertyConverter)),
            MiDescription("TYPE_DESIGN"),
            DisplayName("Type (design)")]
            
            public string Type
                {
                get
                    {
                    return (MyType);
                    }
				// Only values present in _infoType_Collector are accepted; any other, including
				// free text typed in the grid, throws an ArgumentException through SignalErreur.
				set
					{
					if (this._infoType_Collector.Contains(value))
						{
						MyType = value ;
						}
					else
						{
						this.SignalErreur (value, "Type") ;
						}
                    return;
                    }
            }
            [Category("Axis definition"),
             MiDescription("TYPE_REAL"),
             DisplayName("Type (real)")]
            public string Type_real
                {
                // Same query as Path, but returns the last whitespace-separated token of the
                // reply; for a reply 'a b c', Path gives 'a' and Type_real gives 'c'.
                get
                
                {
                string result = "";
                if (this.IsOnLine())
                    {
                    if (Com_GetInfo(ComGetInfo_Action.RealType, MyAdresse, ref result))
                        {
                        return (result);
                        }
                    }
                return("no dial / com offline");
                }
            }

            [Category("Axis definition"),
             MiDescription("ACTUALMAPPING"),
             DisplayName("Actual Address Map on _Dialog :")]
            public string AddressMap
                {
                // Does not test IsOnLine: with a driver it lists every integer address in the
                // driver's configModules, each followed by '__', so addresses 3 and 5 give
                // '3__5__'. With no driver it returns '???'.
                get
                    {
                    String result = "";
                    if (Com_GetInfo(ComGetInfo_Action.ListAdress, MyAdresse, ref result))
                        {
                        return (result);
                        }
                    return ("???");
                    }
                }

			/// <summary>
			/// Shared status decoder: each status read refills it from the latest 'REA #STA' reply,
			/// so its fields describe the last status read by any accessor.
			/// </summary>
			internal StatusAxe InternalStatus = new StatusAxe(0) ;
			#endregion drvMi_part
		#endregion Com

		
		#region MI_AXE_COMPONENT
		#region CTOR
			/// <summary>
			/// Both constructors end in myConstructor.
			/// </summary>
			protected  MIAxe(){myConstructor()   ;}
			protected  MIAxe(IContainer container) 
			{
				// Adding the axis to the container ties it to the container's lifetime, so
				// disposing the container disposes the axis and releases its address.
				container.Add(this);
				myConstructor();
			}
		#endregion CTOR
		// ************************************************
		#region DTordes

		//***********************************
		void MyPseudoDestructor () {
            int UnCompteRendu = 0;
			// The release is attempted only when a driver exists and an address is held; MyAdresse
			// itself is left unchanged.
			if ((drvMi != null) && (MyAdresse != -1))
				{
                Debug("from MyPseudoDestructor := DEL adresse from COM for " + MyDenomination + "  @="+this.MyAdresse);
                Com_AdrListe(ComAdrListe_Action.Del, MyAdresse, ref UnCompteRendu);
				}
			}
		#endregion DTordes
		// **************************************          
		protected override void Dispose (bool disposing) 
		{
			// The address is freed on an explicit Dispose only: at finalization the communication
			// component may already be finalized, and it must not be called from that thread.
			if (disposing)
			{
				// The address goes back to the driver before the child components are disposed.
				MyPseudoDestructor();            
				if (components != null)
				{
					components.Dispose ();
				}
			}
			base.Dispose (disposing);
		}
		#endregion MIAXE_COMPONENT   
		// **************************************    

        private void myConstructor()
        {
            // Order matters: SetData is virtual, so an override in a derived class runs here,
            // before that class's constructor body. Only after SetData returns is
            // _infoType_Collector[0] read to set MyType.
            InitializeComponent();
            InstallDebugView();
            Debug("Composant Axe : création");

            MyType = "AxeMi";
            SetData("???");
			// Throws if SetData left _infoType_Collector empty.
			MyType = this._infoType_Collector[0].ToString();

        }
        /// <summary>
        /// Resets every cached value to its offline default and sets MyAdresse to -1 without any
        /// Com_AdrListe call.
        /// </summary>
        internal virtual void SetData(String WhoIam) 
        	{
            string DefaultData = "+0";
            MyAdresse = -1;
            MyLabel = "";
            MyError = DefaultData;
            MyHardEnds = HardEndsOptions.OFF;
            // These strings equal the DefaultValue attributes on the matching properties
            // ('+60000', '+6000', '+100000', '-100000', '+0'), so the designer does not serialize
            // untouched values; changing one side alone makes untouched values look modified.
            MyHighSpeed = "+60000";
            MyInput = DefaultData;
            MyInputAnalog = DefaultData;
            MyInversePolarity = PolarityOptions.OFF;
            MyLine = DefaultData;
            MyLowSpeed = "+6000";
            MyMoveOn = DefaultData;
            MyMoveSpeed = DefaultData;
            MyMoveTo = DefaultData;
            MyNegativeEnd = "-100000";
            MyOnReset = DefaultData;
            MyOutput = DefaultData;
            MyPosition = DefaultData;
            MyPositiveEnd = "+100000";
            MyPower = OnOffOptions.OFF;
            MyProfileSpeed = DefaultData;
            MySoftEnds = AllOffOptions.OFF;
            MyStartSeq = DefaultData;
            MyStatus = DefaultData;
            MySupplyVoltage = DefaultData;
        }

        // ****************************************
        public override string ToString()
        {
            // At design time returns the base Component text, which DesignName then copies; at
            // runtime returns DesignName.
            if (DesignMode) return base.ToString();
            return DesignName;
        }

        /// <summary>
        /// The cheap checks come first; only when both pass does AxeOnLine send an installation
        /// query, so every online accessor costs one extra driver exchange before its own command.
        /// </summary>
        internal bool IsOnLine()
        {
            if (drvMi == null) return (false);
            if (!drvMi.isOnLine) return (false);
            return (AxeOnLine);
        }

        internal string Get_DesignName()
        {
            return DesignName;
        }

        // ****************************************
        internal UserInfo My_pv_MoveSpeed = new UserInfo(1000, false);
		/// <summary>
		/// Objects behind the *_pv properties. Their setters copy data into these same instances
		/// and raise start, which drops back to false only after the module accepts the command.
		/// </summary>
		internal UserInfo My_pv_MoveOn = new UserInfo(1000, false);
		internal UserInfo My_pv_MoveTo = new UserInfo(1000, false);
		internal UserInfo My_pv_StartSeq = new UserInfo(1, false);

        public string GetClassName()
        {
            // Passing true makes TypeDescriptor skip this ICustomTypeDescriptor and use the
            // class's own metadata; without it each call here would come back into these methods
            // and recurse. The following members use the same flag.
            return TypeDescriptor.GetClassName(this, true);
        }

        public System.ComponentModel.AttributeCollection GetAttributes()
        {
            return TypeDescriptor.GetAttributes(this, true);
        }

        public string GetComponentName()
        {
            return TypeDescriptor.GetComponentName(this, true);
        }

        public System.ComponentModel.TypeConverter GetConverter()
        {
            return TypeDescriptor.GetConverter(this, true);
        }

        //**********************************************
        public System.ComponentModel.EventDescriptor GetDefaultEvent()
        {
            return TypeDescriptor.GetDefaultEvent(this, true);
        }

        //*********************************************
        public System.ComponentModel.PropertyDescriptor GetDefaultProperty()
        {
            return TypeDescriptor.GetDefaultProperty(this, true);
        }

        //**********************************************
        public object GetEditor(Type editorBaseType)
        {
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }

        //************************************************
        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            return TypeDescriptor.GetEvents(this, attributes, true);
        }


        // ************************************************

        //****************
        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(this, true);
        }

        //**************
        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            // Every descriptor handed out by this class describes this instance's own properties,
            // so the instance itself is their owner.
            return this;
        }

        //*************************
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            // Filters the descriptors selected by the attributes, dropping each property whose
            // attributes match MiInitAttribute(true); unlike the parameterless overload, the
            // result is built fresh on every call and does not drop 'M22'.
            int count_ignore = 0;

            TheRef = TypeDescriptor.GetProperties(this, attributes, true);
            PropertyDescriptorCollection ListeFiltre = new PropertyDescriptorCollection(null);


            foreach (PropertyDescriptor MaPropDesc in TheRef)
            {
                AttributeCollection attributesP = MaPropDesc.Attributes;
                MiInitAttribute MyTestAttrib = new MiInitAttribute(true);
                // AttributeCollection.Matches is true when the property carries an attribute that
                // matches the probe.
                if (attributesP.Matches(MyTestAttrib))
                {
                    count_ignore++;
                }
                else
                {
                    ListeFiltre.Add(MaPropDesc);
                }


            }

            return ListeFiltre;
        }

        //*******************************************************
        public PropertyDescriptorCollection GetProperties()
        {
            // Built once and cached; GetProperties(attributes) builds its own collection.
            if (ListeMN == null)
            {


                // The full descriptor set of the class; only the property named 'M22' is left out.
                TheRef = TypeDescriptor.GetProperties(this, true);
                ListeMN = new PropertyDescriptorCollection(null);

                foreach (PropertyDescriptor MaPropDesc in TheRef)
                {
                    if (MaPropDesc.Name != "M22")
                    {
                        ListeMN.Add(MaPropDesc);
                    }
                }
            }

            return ListeMN;

        }
        //=============================
        //***********************************
        // External call events
		//***********************************
        #region Event handlers
			public event System.EventHandler<AxeOnErrorNotificationArgs> OnError;
		#endregion Event handlers
		
		// ************************************************************************************************
		#region properties

			[
				Category("Logic && Analogic I/O"),
				MiDescription("INVERSE_POLARITY"),
				DefaultValue(PolarityOptions.OFF)
			]
			public PolarityOptions Inverse_Polarity
			{
				// Reads the polarity by name from a full status read. Enum.Parse throws
				// ArgumentException if the status text is not one of the member names. After a
				// failed exchange OnError is raised and the cached value returned.
				get 
				{
                    if (this.IsOnLine())
                    {
                        if (Process_Get(2, StatusAxe.Detail.inversepolarity, ref repProperty, ref CrProperty))
                        {
                            MyInversePolarity = (PolarityOptions)Enum.Parse(typeof(PolarityOptions), repProperty);
                        }
                        else
                        {
                            GenereErreur(CrProperty);
                        }
                    }
                    return (MyInversePolarity);
				}
				// Online, sends for example 'IPO IN' and caches only on success; offline, caches
				// only, and nothing is sent later when the axis comes online.
				set
				{

                    if (this.IsOnLine())
                    {
                        if (this.Process_Set(2,
                                             "IPO",
                                             Enum.Format(typeof(PolarityOptions), value, "g"),
                                             ref CrProperty))
                        {
                            MyInversePolarity = value;
                        }
                        else
                        {
                            this.GenereErreur(CrProperty);
                        }
                    }
                    else
                    {
                        MyInversePolarity = value;
                    }

                    return;

                }
            }

        //********************************************
			[
				Category("Logic && Analogic I/O"),
			MiDescription("INPUT")
			]
			public string Input
			{
				get 
				{
                    // Read-only; offline it gives '?', not the cached value, unlike Output. After
                    // a failed read the value cached from the last success is returned.
                    if (this.IsOnLine())
                    {
                        if (Process_Get(1, "INP", ref repProperty, ref CrProperty))
                        {
                            MyInput = repProperty;
                            return (MyInput);
                        }
                        GenereErreur(CrProperty);
                        return (MyInput);
                    }
                    return ("?");


				}
			}

		//*******************************************
			[
				Category("Logic && Analogic I/O"),
				MiDescription("INPUT_ANALOG")
			]
			public string Input_Analog
			{
				get 
				{
                    if (this.IsOnLine())
                        {
                        // Same pattern as Input, with the 'IAN' register.
                        if (Process_Get(1, "IAN", ref repProperty, ref CrProperty))
                            {
                            MyInputAnalog = repProperty;
                            return(MyInputAnalog);
                            }
                        GenereErreur(CrProperty);
                        return (MyInputAnalog) ;
                        }
                    return("?");
				}
			}
        //****************************************
			[
				Category("Logic && Analogic I/O"),
				MiDescription("OUTPUT"),
				DefaultValue("+0")
			]
			public string Output
			{
				get 
				{
                    if (this.IsOnLine())
                        {
                        if (Process_Get(1, "OUT", ref repProperty, ref CrProperty))
                            {
                        MyOutput = repProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        }
                    return(MyOutput);
				}

				set
				{
                    // 'xxx' matches no case in CheckForValue, so any integer text, null or '?'
                    // passes; other text such as '12a' throws before any command is sent.
                    if (CheckForValue("xxx", value))
                        {
                        if (this.IsOnLine())
                            {
                            // Type 1 write: the command becomes '#OUT := ' followed by the value,
                            // for example '#OUT := +5'.
                            if (this.Process_Set(1, "OUT", value, ref CrProperty))
                                {
                                this.MyOutput = value;
                                }
                            else
                                {
                                this.GenereErreur(CrProperty);
                                }
                            }
                        else
                            {
                            this.MyOutput = value;
                            }
                        }
                    else
                        {
                        SignalErreur(value,"OUTPUT");
                        }
				}
			 }
		//*******************************************         
			[
				Category("Moving ..."),
				MiDescription("POWER"),
				DefaultValue(OnOffOptions.OFF)
			]
			public OnOffOptions Power
			{
				get 
				{
                    if (this.IsOnLine())
                    {
                        // Power comes from the status word, not from a register of its own; a
                        // status text other than 'ON' or 'OFF' makes Enum.Parse throw.
                        if (Process_Get(2, StatusAxe.Detail.power, ref repProperty, ref CrProperty))
                        {
                            MyPower = (OnOffOptions)Enum.Parse(typeof(OnOffOptions), repProperty);
                        }
                        else
                        {
                            GenereErreur(CrProperty);
                        }
                    }
                    return(MyPower);
				}

				set
				{
                    // Online sends 'POW ON' or 'POW OFF'; offline caches only.
                    if (this.IsOnLine())
                        {

                        if (this.Process_Set(2,
                                             "POW",
                                             Enum.Format(typeof(OnOffOptions), value, "g"),
                                             ref CrProperty))
                            {
                            this.MyPower = value;
                            }
                        else
                            {
                            this.GenereErreur(CrProperty);
                            }
                        }
                    else
                        {
                        this.MyPower = value;
                        }


				 }
			 }
			//***************************************
			[
				Category("Moving ..."),
				MiDescription("PROFILE_SPEED")
			]
			public string Profile_Speed
			{
				get 
				{
                    // Read-only; offline '?'. The return sits inside the online branch, so a
                    // failed read returns the cache.
                    if (this.IsOnLine())
                        {
                        if (Process_Get(1, "PSP", ref repProperty, ref CrProperty))
                            {
                            MyProfileSpeed = repProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        return(MyProfileSpeed);
                        }
                    return ("?");

				}
			}
            //********************************************
			[
				Category("Moving ..."),
				MiDescription("POSITION"),
				DefaultValue("+0")
            ]
			public string Position
			{
				get
				{
                    if (this.IsOnLine())
                        {
                        if (Process_Get(1, "POS", ref repProperty, ref CrProperty))
                            {
                            MyPosition = repProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        }
                    return(MyPosition);
				}

				set 
				{
                    // 'MVx' accepts any integer, so only non-numeric text is refused.
                    if (CheckForValue("MVx", value))
                        {
                        if (this.IsOnLine())
                            {
                            if (this.Process_Set(1, "POS", value, ref CrProperty))
                                {
                                this.MyPosition = value;
                                }
                            else
                                {
                                this.GenereErreur(CrProperty);
                                }
                            }
                        else
                            {
                            this.MyPosition = value;
                            }
                        }
                    else
                    {
                          SignalErreur(value,"POSITION");
                    }
				}
			}
			//*****************************************
			[
			Category("Moving ..."),
			MiDescription("MOVESPEED"),
			DisplayName("Move_Speed"),
			Editor(typeof(MoveInputEditor), typeof(System.Drawing.Design.UITypeEditor)),
			TypeConverter(typeof(UserInfo_Converter))
			]
			public UserInfo MoveSpeed_pv
			{
			// Returns the shared My_pv_MoveSpeed instance itself, so an editor that changes it in
			// place changes the field directly.
			get
				{
					return My_pv_MoveSpeed;
				}
			set
				{
                    // Copies only value.data into the existing object; start is raised first and
                    // cleared only when the 'MSP' command succeeds, so after a failure or offline
                    // it stays true. Offline nothing is sent and a message box appears; null is
                    // ignored.
                    if (value != null)
                        {

                        My_pv_MoveSpeed.start = true;
                        My_pv_MoveSpeed.data = value.data;

                        if (IsOnLine())
                            {
                            string unstr;
                        unstr = My_pv_MoveSpeed.data.ToString();
                        // Type 2 write with no range check: 'MSP ' followed by the text of data.
                        if (this.Process_Set(2, "MSP", unstr, ref CrProperty))
                        {
                            My_pv_MoveSpeed.start = false;
                        }
                        else
                        {
                            this.GenereErreur(CrProperty);
                        }

                    }
                    else
                    {
                        System.Windows.Forms.MessageBox.Show(" online mode only");
                    }

                        }

				 }
			 }
			[
				Category("Moving ..."),
				Browsable(false)
			]
			public string Move_Speed
			{
			get
				{
					// Hidden from the grid; in design mode returns a fixed text instead of the
					// cached value.
					if (this.DesignMode) return ("Online mode only");
                    return(MyMoveSpeed);
				}
				set 
				{
                    // Offline the value is dropped, not cached, unlike the property writes above;
                    // no CheckForValue is applied.
                    if (this.IsOnLine())
                        {
                        if (this.Process_Set(2, "MSP", value, ref CrProperty))
                        {
                            MyMoveSpeed = value;
                        }
                        else
                        {
                            this.GenereErreur(CrProperty);
                        }
                    }
                }
            }
		
		/// <summary>
		/// The designer never writes Move_Speed, so its setter runs only from code.
		/// </summary>
		private bool ShouldSerializeMove_Speed()
		{
			return(false);
		}
		//*******************************************************
			[
				Category("Moving ..."),
			MiDescription("MOVEON"),
			DisplayName("Move_On"),
			Editor(typeof(MoveInputEditor), typeof(System.Drawing.Design.UITypeEditor)),
			TypeConverter(typeof(UserInfo_Converter))
			]
			public UserInfo MoveOn_pv
			{
			get
				{
					return My_pv_MoveOn;
				}
			set
				{
                    // Same sequence as MoveSpeed_pv, with the 'MON' command.
                    if (value != null)
                        {
                        My_pv_MoveOn.start = true;
                        My_pv_MoveOn.data = value.data;

                        if (IsOnLine())
                            {
                            string unstr;

                            unstr = My_pv_MoveOn.data.ToString();
                        if (this.Process_Set(2, "MON", unstr, ref CrProperty))
                        {
                            My_pv_MoveOn.start = false;
                        }
                        else
                        {
                            this.GenereErreur(CrProperty);
                        }

                    }
                    else
                    {
                        System.Windows.Forms.MessageBox.Show(" online mode only");
                    }

                        }

				 }
			 }
			[
				Category("Moving ..."),
				Browsable(false)
			]
			public string Move_On
			{
				get
				{
                    if (this.DesignMode) return ("Online mode only");
                    return(MyMoveOn);
				}
				set
				{
					// Validated as any integer through 'xxx'; offline the value is neither sent
					// nor cached.
					if (CheckForValue("xxx",value))
						{
						if (this.IsOnLine())
							{

							if (this.Process_Set(2, "MON", value, ref CrProperty))
								{
								this.MyMoveOn = value;
								}
							else
								{
								this.GenereErreur(CrProperty);
								}
							}
						}
					else
						{
						SignalErreur(value,"MOVE_ON");
						}
					return ;
                }
            }

        private bool ShouldSerializeMove_On()
        {
            return (false);
        }

        //****************************************
			[
				Category("Moving ..."),
			MiDescription("MOVETO"),
			DisplayName("Move_To"),
			Editor(typeof(MoveInputEditor), typeof(System.Drawing.Design.UITypeEditor)),
			TypeConverter(typeof(UserInfo_Converter))
			]
			public UserInfo MoveTo_pv
			{
			get
				{
					return My_pv_MoveTo;
				}
			set
				{
                    // Same sequence as MoveSpeed_pv, with the 'MTO' command.
                    if (value != null)
                        {
                        My_pv_MoveTo.start = true;
                        My_pv_MoveTo.data = value.data;

                        if (IsOnLine())
                            {
                            string unstr;

                            unstr = My_pv_MoveTo.data.ToString();

                        if (this.Process_Set(2, "MTO", unstr, ref CrProperty))
                        {
                            My_pv_MoveTo.start = false;
                        }
                        else
                        {
                            this.GenereErreur(CrProperty);
                        }

                    }
                    else
                    {
                        System.Windows.Forms.MessageBox.Show(" online mode only");
                    }

                        }

				 }
			 }
			[
				Category("Moving ..."),
				Browsable(false)
			]
			public string Move_To
			{
				get
				{
                    if (this.DesignMode) return ("Online mode only");
                    return(MyMoveTo);
				}
				set
				{
					// Same as Move_On, with 'MTO'.
					if (CheckForValue("xxx",value))
						{
						if (this.IsOnLine())
							{

							if (this.Process_Set(2, "MTO", value, ref CrProperty))
								{
								this.MyMoveTo = value;
								}
							else
								{
								this.GenereErreur(CrProperty);
								}
							}
						}
					else
						{
						this.SignalErreur(value,"MOVE_TO");
						}
					return ;
                }
            }

        private bool ShouldSerializeMove_To()
        {
            return (false);
        }

        //************************************************
			[
				Category("Ends"),
				MiDescription("HARD_ENDS"),
				DefaultValue(HardEndsOptions.OFF)
			]
			public HardEndsOptions Hard_Ends
			{
				get 
				{
                    if (this.IsOnLine())
                    {
                        // Uses the string status overload: the hard-ends mode text is parsed into
                        // HardEndsOptions by name.
                        if (Process_Get(2, StatusAxe.Detail.hardendsmode, ref repProperty, ref CrProperty))
                        {
                            MyHardEnds = (HardEndsOptions)Enum.Parse(typeof(HardEndsOptions), repProperty);
                        }
                        else
                        {
                            GenereErreur(CrProperty);
                        }
                    }
                    return (MyHardEnds);
				}
				set
				{
                    // Online, ALL is sent as 'HEN ALL' only for the __umac__ identification; for
                    // any other identification Process_Set turns it into 'HEN ON'. Offline the
                    // enum is cached unchanged.
                    if (this.IsOnLine())
                    {
                        if (this.Process_Set(2,
                                             "HEN",
                                             Enum.Format(typeof(HardEndsOptions), value, "g"),
                                             ref CrProperty))
                        {
                            MyHardEnds = value;
                        }
                        else
                        {
                            this.GenereErreur(CrProperty);
                        }
                    }
                    else
                    {
                        MyHardEnds = value;
                    }
                }
            }

        //************************************************
			[
				Category("Ends"),
				MiDescription("SOFT_ENDS"),
				DefaultValue(AllOffOptions.OFF)
			]
			public AllOffOptions Soft_Ends
			{
				get 
				{
                    if (this.IsOnLine())
                    {
                        // Parsed by name like Hard_Ends; a text other than ALL or OFF makes
                        // Enum.Parse throw.
                        if (Process_Get(2, StatusAxe.Detail.softendsmode, ref repProperty, ref CrProperty))
                        {
                            MySoftEnds = (AllOffOptions)Enum.Parse(typeof(AllOffOptions), repProperty);
                        }
                        else
                        {
                            GenereErreur(CrProperty);
                        }
                    }
                    return (MySoftEnds);
				}
				set
				{
                    // ALL reaches the module as 'SEN ON' for every identification.
                    if (this.IsOnLine())
                    {
                        if (this.Process_Set(2,
                                             "SEN",
                                             Enum.Format(typeof(AllOffOptions), value, "g"),
                                             ref CrProperty))
                        {
                            MySoftEnds = value;
                        }
                        else
                        {
                            this.GenereErreur(CrProperty);
                        }
                    }
                    else
                    {
                        MySoftEnds = value;
                    }
                }
            }

        //************************************************
			[
				Category("Ends"),
				MiDescription("POSITIVE_END"),
				DefaultValue("+100000")
			]
			public string Positive_End
			{
				get
				{
                    if (this.IsOnLine())
                        {
                        // Type 1 read of the 'PEN' register, giving the text after the first '='
                        // of the reply.
                        if (Process_Get(1, "PEN", ref repProperty, ref CrProperty))
                            {
                            MyPositiveEnd = repProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        }
                    return(MyPositiveEnd);
				}

				set 
				{
                    // 'MVx' accepts any integer; Positive_End and Negative_End are checked
                    // independently of each other.
                    if (CheckForValue("MVx", value))
                        {
                        if (this.IsOnLine())
                            {
                            if (this.Process_Set(1, "PEN", value, ref CrProperty))
                                {
                                this.MyPositiveEnd = value;
                                }
                            else
                                {
                                this.GenereErreur(CrProperty);
                                }
                            }
                        else
                            {
                            this.MyPositiveEnd = value;
                            }
                        }
                    else
                        {
                        SignalErreur(value,"POSITIVE_END");
                        }
				}
			}

        //************************************************
			[
				Category("Ends"),
				MiDescription("NEGATIVE_END"),
				DefaultValue("-100000")
			]
			public string Negative_End
			{
				get
				{
                    if (this.IsOnLine())
                        {
                        // Mirrors Positive_End with the 'NEN' register.
                        if (Process_Get(1, "NEN", ref repProperty, ref CrProperty))
                            {
                            MyNegativeEnd = repProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        }
                    return(MyNegativeEnd);
				}

				set 
				{
                    if (CheckForValue("MVx", value))
                        {
                        if (this.IsOnLine())
                            {
                            if (this.Process_Set(1, "NEN", value, ref CrProperty))
                                {
                                this.MyNegativeEnd = value;
                                }
                            else
                                {
                                this.GenereErreur(CrProperty);
                                }
                            }
                        else
                            {
                            this.MyNegativeEnd = value;
                            }
                        }
                    else
                        {
                        SignalErreur(value,"NEGATIVE_END");
                        }
				}
			}

        //************************************************
			[
				Category("Ends"),
				MiDescription("SOFTPOSENDSTATE")
			]
			public bool SoftPosEndState
			{
				get
				{
                    if (this.IsOnLine())
                        {
                        // Each end-state read fetches and decodes the whole status word, then
                        // keeps one flag; the other flags stay in InternalStatus until the next
                        // status read.
                        if (Process_Get(2, StatusAxe.Detail.softposendstate, ref boolProperty, ref CrProperty))
                            {
                            MySoftPosEndState = boolProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        }
                    return(MySoftPosEndState);
				}
			}

			[
				Category("Ends"),
				MiDescription("SOFTNEGENDSTATE")
			]
			public bool SoftNegEndState
			{
				get
				{
                    if (this.IsOnLine())
                        {
                        // Same status path, keeping the soft negative end flag.
                        if (Process_Get(2, StatusAxe.Detail.softnegendstate, ref boolProperty, ref CrProperty))
                            {
                            MySoftNegEndState = boolProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        }
                    return(MySoftNegEndState);
				}
			}

			[
				Category("Ends"),
				MiDescription("HARDPOSENDSTATE")
			]
			public bool HardPosEndState
			{
				get
				{
                    if (this.IsOnLine())
                        {
                        // Same status path, keeping the hard positive end flag.
                        if (Process_Get(2, StatusAxe.Detail.hardposendstate, ref boolProperty, ref CrProperty))
                            {
                            MyHardPosEndState = boolProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        }
                    return(MyHardPosEndState);
				}
			}

			[
				Category("Ends"),
				MiDescription("HARDNEGENDSTATE")
			]
			public bool HardNegEndState
			{
				get
				{
                    if (this.IsOnLine())
                        {
                        // Same status path, keeping the hard negative end flag.
                        if (Process_Get(2, StatusAxe.Detail.hardnegendstate, ref boolProperty, ref CrProperty))
                            {
                            MyHardNegEndState = boolProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        }
                    return(MyHardNegEndState);
				}
			}

        //************************************************
			[
			Category("Function ..."),
			MiDescription("STARTSEQ"),
			DisplayName("Start_Seq"),
			Editor(typeof(MoveInputEditor), typeof(System.Drawing.Design.UITypeEditor)),
			TypeConverter(typeof(UserInfo_Converter))
			]
			public UserInfo StartSeq_pv
			{
			get
				{
					return My_pv_StartSeq;
				}
			set
				{
                    // Same sequence as MoveSpeed_pv, with 'SSE'; the data text is sent unchecked,
                    // while the SEQ range applies only to On_Reset.
                    if (value != null)
                        {
                        My_pv_StartSeq.start = true;
                        My_pv_StartSeq.data = value.data;

                        if (IsOnLine())
                            {
                            string unstr;

                            unstr = My_pv_StartSeq.data.ToString();
                            if (this.Process_Set(2, "SSE", unstr, ref CrProperty))
                                {
                                My_pv_StartSeq.start = false;
                                }
                            else
                                {
                                this.GenereErreur(CrProperty);
                                }
                            }
                        else
                            {
                            System.Windows.Forms.MessageBox.Show(" online mode only");
                            }
                        }
				 }
			 }
			[
				Category("Function ..."),
				Browsable(false)
			]
			public string Start_Seq
			{
				get
				{
                    return(MyStartSeq);
				}
				set
				{
                    // Hidden string form; offline the value is dropped and Start_Seq keeps its
                    // cached text.
                    if (this.IsOnLine())
                        {
                        if (this.Process_Set(2, "SSE", value, ref CrProperty))
                            {
                            MyStartSeq = value;
                            }
                        else
                            {
                            this.GenereErreur(CrProperty);
                            }
                        }
                }
            }

        /// <summary>
        /// Never serialized by the designer.
        /// </summary>
        private bool ShouldSerializeStart_Seq()
        {
            return (false);
        }

        //************************************************
			[
				Category("Function ..."),
				MiDescription("LINE")
			]
			public string Line
			{
				get 
				{
                    // Read-only; offline '?'.
                    if (this.IsOnLine())
                        {
                        if (Process_Get(1, "LIN", ref repProperty, ref CrProperty))
                            {
                            MyLine = repProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        return(MyLine);
                        }
                    return ("?");
				}
			}

			[
				Category("Function ..."),
				MiDescription("ON_RESET"),
				DefaultValue("+0")
			]
			public string On_Reset
			{
				get
				{
                    if (this.IsOnLine())
                        {
                        if (Process_Get(1, "ORE", ref repProperty, ref CrProperty))
                            {
                            MyOnReset = repProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        }
                    return(MyOnReset);
				}

				set 
				{
                    // Example: '120' passes when _IdentificationAxe is not __umac__ (limit 500)
                    // but throws for __umac__ (limit 50); negative values always throw.
                    if (CheckForValue("SEQ", value))
                        {
                        if (this.IsOnLine())
                            {
                            if (this.Process_Set(1, "ORE", value, ref CrProperty))
                                {
                                this.MyOnReset = value;
                                }
                            else
                                {
                                this.GenereErreur(CrProperty);
                                }
                            }
                        else
                            {
                            this.MyOnReset = value;
                            }
                        }
                    else
                        {
                        SignalErreur(value,"ON_RESET");
                        }
				}
			}

        //************************************************
        internal bool CheckForValue(string What, string valeur)
            {
            int UneValeur;

            // null and '?' count as valid before any parsing, so they pass every rule and are then
            // sent or cached as they are.
            if (valeur == null) return (true);
            if (valeur == "?") return (true);
            // int.TryParse accepts a leading sign and surrounding white space, so '+60000' is
            // valid; decimals or text outside the int range fail.
            if (!int.TryParse(valeur, out UneValeur)) return (false);

            // Bounds are inclusive; for 'xSP', 400000 passes and 400001 fails.
            switch (What)
                {
                case "xSP":
                    return ((UneValeur >= 0) && (UneValeur <= 400000));
                case "xTI":
                    return ((UneValeur >= 0) && (UneValeur <= 12000));
                case "uTI":
                    return ((UneValeur >= 1) && (UneValeur <= 12000));
                case "TRA":
                    return ((UneValeur >= 0) && (UneValeur <= 100));
                case "CRA":
                    return ((UneValeur >= 0) && (UneValeur <= 1000));
                case "RCU":
                    return ((UneValeur >= 0) && (UneValeur <= 2500));
                case "RCU_H":
                    return ((UneValeur >= 0) && (UneValeur <= 7000));
                case "MVx":
                    return (true);
                case "Tn":
                    return (UneValeur >= 0);
                case "SEQ":
                    // The SEQ upper bound depends on the identification: 50 for __umac__, 500
                    // otherwise.
                    return ((UneValeur >= 0)
                            && (UneValeur <= ((_IdentificationAxe == __umac__) ? 50 : 500)));
                case "ITI":
                    return ((UneValeur >= 2) && (UneValeur <= 138));
                case "IMO":
                    return ((UneValeur >= -1) && (UneValeur <= 0));
                case "IFI":
                    return ((UneValeur >= 1) && (UneValeur <= 64));
                }
            // A code with no case, such as 'xxx', accepts every integer.
            return (true);
            }

        //************************************************
			[
				Category("Moving Parameters"),
				MiDescription("HIGH_SPEED"),
				DefaultValue("+60000")
			]
			public string High_Speed
			{
				get
				{
                    // Process_Property performs the usual online read with a fallback to
                    // MyHighSpeed, which it updates through ref.
                    return (Process_Property(ref MyHighSpeed, 1, "HSP"));
				}
				set
				{
                    // Example: '+60000' passes, while '-1' fails the 0 to 400000 range and throws.
                    if (CheckForValue("xSP", value))
                        {
                        Process_Property(ref MyHighSpeed, 1, "HSP", value);
                        }
                    else
                        {
                        SignalErreur(value, "HIGH SPEED");
                        }
				}
			}

			[
				Category("Moving Parameters"),
				MiDescription("LOW_SPEED"),
				DefaultValue("+6000")
			]
			public string Low_Speed
			{
				get
				{
                    // Written out inline; same behaviour as High_Speed with the 'LSP' register.
                    if (this.IsOnLine())
                        {
                        if (Process_Get(1, "LSP", ref repProperty, ref CrProperty))
                            {
                            MyLowSpeed = repProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        }
                    return(MyLowSpeed);
				}

				set 
				{
                    if (CheckForValue("xSP", value))
                        {
                        if (this.IsOnLine())
                            {
                            if (this.Process_Set(1, "LSP", value, ref CrProperty))
                                {
                                this.MyLowSpeed = value;
                                }
                            else
                                {
                                this.GenereErreur(CrProperty);
                                }
                            }
                        else
                            {
                            this.MyLowSpeed = value;
                            }
                        }
                    else
                        {
                        SignalErreur(value,"LOW SPEED");
                        }
				}
			}

        //************************************************
			[
				Category("Indicators"),
				MiDescription("ERROR")
			]
			public string Error
			{
				get 
				{
                    if (this.IsOnLine())
                        {
                        // Read-only; offline '?'.
                        if (Process_Get(1, "ERR", ref repProperty, ref CrProperty))
                            {
                            MyError = repProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        return(MyError);
                        }
                    return ("?");
				}
			}

			[
				Category("Indicators"),
				MiDescription("STATUS")
			]
			public string Status
			{
				get 
				{
                    if (this.IsOnLine())
                        {
                        // Read-only; offline '?'.
                        if (Process_Get(1, "STA", ref repProperty, ref CrProperty))
                            {
                            MyStatus = repProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        return(MyStatus);
                        }
                    return ("?");
				}
			}

			[
				Category("Indicators"),
				MiDescription("SUPPLY_VOLTAGE")
			]
			public string Supply_Voltage
			{
				get 
				{
                    if (this.IsOnLine())
                        {
                        // Read-only; offline '?'.
                        if (Process_Get(1, "SVO", ref repProperty, ref CrProperty))
                            {
                            MySupplyVoltage = repProperty;
                            }
                        else
                            {
                            GenereErreur(CrProperty);
                            }
                        return(MySupplyVoltage);
                        }
                    return ("?");
				}
			}

        //************************************************
		internal void GenereErreur (int CodeErreur)
			{
            // Every call in this class follows a passing IsOnLine(), which guarantees drvMi is set
            // before GetLastErrorInfos. The driver's strings are joined with a leading '/' each,
            // so ['a','b'] gives '/a/b'.
            string[] Full;
            string FullInfo = "";

            Full = drvMi.GetLastErrorInfos();
            foreach (String str in Full)
                {
                FullInfo += "/" + str;
                }
            AxeOnErrorNotificationArgs MyArg = new AxeOnErrorNotificationArgs();
            MyArg.Init(CodeErreur,
                        this.Address, this.DesignName,
                        FullInfo, this.LastCommande);
            // When the failure came from SendCommand, RemonteeErreur has already raised OnError
            // there, so handlers receive the same failure twice. With no subscriber the error goes
            // nowhere.
            if (OnError != null)
                {
                OnError(this, MyArg);
                }
        }
		internal void RemonteeErreur (string texte)
		{
            // Text-only notification: code, address and name are 0, 0 and empty; only the last
            // command is added.
            AxeOnErrorNotificationArgs MyArg = new AxeOnErrorNotificationArgs();
            MyArg.Init(0,
                       0, "", texte, this.LastCommande);
            if (OnError != null)
            {
                OnError(this, MyArg);
            }
		}
		//************************************************
        internal void RemonteeErreur (string[] FullInfo, int cr, int adresse, string name, string cmd)
		{
            // Puts ' / ' before each string, so ['a','b'] gives ' / a / b', a different separator
            // from the '/a/b' of GenereErreur.
            string AllInfo = "";
            foreach(string onestring in FullInfo)
                {
                AllInfo += " / " + onestring;
                }

            AxeOnErrorNotificationArgs MyArg = new AxeOnErrorNotificationArgs();
            MyArg.Init(cr, adresse, name, AllInfo, cmd);
            if (OnError != null)
            {
                OnError(this, MyArg);
            }
        }


		//************************************************         
		internal void SignalErreur (string data, string complement)
		{
			// Example: SignalErreur("12a", "OUTPUT") throws ArgumentException with the message
			// "'12a' is not a valid OUTPUT argument". Every caller in this class calls it before
			// any command or cache write, so state is unchanged.
			throw new System.ArgumentException
					("'" + data + "'"
						+ " is not a valid " + complement + " argument");
		}
		internal void SignalErreurNotImplemented(string data)
		{
			throw new System.InvalidOperationException ("'" + data + "'" + " is not accessible") ;
		}
		internal void SignalDialogNotDefined ()
		{
			// Thrown by the Address setter for any value but -1 while no driver is set.
			throw new System.ArgumentException (
				"the Dialog property is not defined !!")
				;
		}
		internal void SignalAlreadyUsed ()
		{
			// Thrown by the Address setter when the requested address is already in the driver's
			// list.
			throw new System.ArgumentException (
				"this  Adress is already affected by another axis componants")
				;
		}
		//*************************************************
			// **********************************************************
			// catch Process
			// **********************************************************
			#region process _value_
			internal bool Process_Get (
				int _type,
				string _cmde,
				ref string _reponse,
				ref int _compterendu)                   // code erreur
			{

				// Register read. Type 1 sends 'REA #' plus the code, for example 'REA #POS'; any
				// other type sends 'MISTAKE' and returns false even when the exchange reports 0.
				bool _result = true;
				string _command = "";
				string _log = "";

				_command = "MISTAKE";
				if (_type == 1)
					{_command = "REA #" + _cmde;}
                int tmpRes = 0;
                tmpRes = SendCommand(_command, ref _log);

				_result = false;
				if (tmpRes == 0)
					{
					if (_type == 1)
						{
						// The value is the text after the first '='; if the reply has no '=',
						// IndexOf gives -1 and the whole reply is returned. With no driver
						// SendCommand returns 0 without sending, which would yield success with an
						// empty string; the property accessors call this only after IsOnLine().
						_reponse = _log.Substring(_log.IndexOf('=')+1);
						_result = true;
						}
					}
				else
					{
					// _compterendu is written only on a nonzero code; on success the caller's
					// variable keeps its earlier value.
					_compterendu = tmpRes ;
					}
				return _result;
                }
			#endregion process _value_
			
			// ********************************************
			#region process _status_
			internal bool Process_Get 
				(
				int _type, StatusAxe.Detail _what,
				ref bool _retour,
				ref int _compterendu                   // code erreur
				)
                {
                bool _result = true;
                string _command = "";
                string _log = "";

                _command = "MISTAKE";
                // Status read: type 2 sends 'REA #STA', the reply after the first '=' is decoded
                // into InternalStatus, and the requested flag is copied out.
                if (_type == 2)
                    { _command = "REA #STA"; }
                int tmpRes = 0;
                tmpRes = SendCommand(_command, ref _log);

                _result = false;
                if (tmpRes == 0)
                    {
                    if (_type == 2)
                        {
						_log = _log.Substring( _log.IndexOf('=') + 1);
						InternalStatus.Set(_log);
                        // Details without a case here, such as the string-valued ones, leave
                        // _retour as it was and still return true.
                        switch (_what)
                            {
							case StatusAxe.Detail.hardnegendmode:
								_retour = InternalStatus.EndHardNegMode;
								break;
							case StatusAxe.Detail.hardnegendstate:
								_retour = InternalStatus.EndHardNegState;
								break;
							case StatusAxe.Detail.hardposendmode:
								_retour = InternalStatus.EndHardPosMode;
								break;
							case StatusAxe.Detail.hardposendstate:
								_retour = InternalStatus.EndHardPosState;
								break;
							case StatusAxe.Detail._softendmode:
								_retour = InternalStatus.EndSoftMode;
								break;
							case StatusAxe.Detail.softnegendstate:
								_retour = InternalStatus.EndSoftNegState;
								break;
							case StatusAxe.Detail.softposendstate:
								_retour = InternalStatus.EndSoftPosState;
								break;
                            }
                        _result = true;
                        }
                    }
                else
                    {
                    _compterendu = tmpRes;
                    }

                return (_result);
                }
			internal bool Process_Get 
				(
				int _type, StatusAxe.Detail _what,
				ref string _retour,
				ref int _compterendu                   // code erreur
				)
                {
                bool _result = true;
                string _command = "";
                string _log = "";

                _command = "MISTAKE";
                if (_type == 2)
                    { _command = "REA #STA"; }

                int tmpRes = 0;
                tmpRes = SendCommand(_command, ref _log);
                _result = false;

                if (tmpRes == 0)
                    {
                    if (_type == 2)
                        {
						_log = _log.Substring( _log.IndexOf('=') + 1);
						InternalStatus.Set(_log);
						// Only the string-valued details; a flag such as softposendstate has no
						// case here, so _retour keeps its previous content while the result is
						// true.
						switch (_what)
                            {
							case StatusAxe.Detail.hardendsmode:
								_retour = InternalStatus.HardEnds ;
								break ;

							case StatusAxe.Detail.softendsmode:
								_retour = InternalStatus.SoftEnds ;
								break ;


							case StatusAxe.Detail.inversepolarity:
								_retour = InternalStatus.InversePolarity ;
								break ;

							case StatusAxe.Detail.optimizecurrent:
								_retour = InternalStatus.OptimizedCurrent ;
								break ;

							case StatusAxe.Detail.scurve:
								_retour = InternalStatus.S_curve ;
								break ;

							case StatusAxe.Detail.reference:
								_retour = InternalStatus.Reference ;
								break ;

							case StatusAxe.Detail.power:
								_retour = InternalStatus.Power ;
								break ;


							case StatusAxe.Detail.brake:
								_retour = InternalStatus.Brake ;
								break ;

							case StatusAxe.Detail.closeloop:
								_retour = InternalStatus.CloseLoop ;
								break ;

							case StatusAxe.Detail.endmove:
								_retour = InternalStatus.EndsMove ;
								break ;


							case StatusAxe.Detail.standby:
								_retour = InternalStatus.StandyMode ;
								break ;

                            }
                        _result = true;
                        }
                    }
                else
                    {
                    _compterendu = tmpRes;
                    }

                return (_result);
                }
			#endregion process _status_
			// ============================================
			
			#region process_set
			internal bool Process_Set(
                                      int _type,
                                      string _cmde,
                                      string _value,
                                      ref int _compterendu)
                {

                bool _result = true;
                string _command = "";
                string _log = "";

                _command = "MISTAKE";
                // Rewrites happen before the command is built: 'HEN ALL' becomes 'HEN ON' unless
                // the identification is __umac__, and 'SEN ALL' always becomes 'SEN ON'. The tests
                // look only at _cmde and _value, so they apply to type 1 and type 2 writes alike.
                if ((_cmde == "HEN") && (_value == "ALL"))
                    {
                        if (IsNeedAllConvert(_IdentificationAxe))
                            {
                            _value = "ON";
                            }
                    }

				if ((_cmde == "SEN") & (_value == "ALL"))
					{
					_value = "ON" ;
					}

                // Type 1 gives for example '#HSP := +60000', type 2 gives 'POW ON', and any other
                // type leaves 'MISTAKE' as the command.
                if (_type == 1)
                    {_command = "#" + _cmde + " := " + _value;}
                if (_type == 2)
                    {_command = _cmde + " " + _value;}
                // The result is true only for return code 0; the reply text is discarded.
                int tmpRes = SendCommand(_command, ref _log);

                _result = false;
                if (tmpRes == 0)
                    {
                    _result = true;
                    }
                else
                    {
                    _compterendu = tmpRes ;
                    }

                return (_result);
                }
                #endregion process_set
        #endregion properties

        // **************************************

        //***********************
        internal string GetIdentity()
            {
			string _log = "";
            // The return code is not examined here; on failure SendCommand has already raised
            // OnError and the result is whatever the driver left in _log.
            SendCommand("RV", ref _log);
            return(_log);
            }

        // ************************************
        public int Module_Reset()
            {
            // Returns the driver code: 0 on success, and also 0 when no driver is set, since
            // SendCommand then sends nothing.
            return(SendCommand("MRE"));
            }

        // *************************************
        public int Module_Reset(ModuleResetOptions WhatTodo)
            {

            // Only ALL differs; none sends the same plain 'MRE' as the parameterless overload.
            if ((WhatTodo == ModuleResetOptions.ALL) )
                {

                return(SendCommand("MRE ALL"));
                }
            return(Module_Reset());
            }

        // *************************************
        public int Halt()
            {
            return(SendCommand("HALT"));
            }

        // *********************************
        public int Stop()
            {
            return(SendCommand("STOP"));
            }

        // ***********************************
        public int Acquit_Error()
            {
            // Writes 0 to the error register with the type 1 write syntax.
            return(SendCommand("#ERROR := 0"));
            }

        // ***********************************
        public int SendCommand(string To_module, ref string From_module)
            {
                // No driver: returns the same 0 as a successful exchange, sends nothing, and
                // leaves From_module and LastCommande unchanged.
                if (drvMi == null) return(0);


                // Recorded before the exchange so error arguments built during or after it name
                // this command.
                LastCommande = To_module;
                string[] Full;
                // The reply comes back through From_module by ref; the return code alone decides
                // success.
                int cr = drvMi.DialogueModule(MyAdresse, To_module, ref From_module, false);
                if (cr != 0)
                    {
                    Full = drvMi.GetLastErrorInfos();
                    // Any nonzero code raises OnError with the driver's error strings, the address
                    // and the name before the code goes back to the caller.
                    RemonteeErreur(Full, cr, this.MyAdresse, this.DesignName, this.LastCommande);
                    }

            return(cr);
            }
        // ***********************************
        public int SendCommand(string To_module)
            {
            string nothing = "";
            // Sends and discards the reply.
            return(SendCommand(To_module, ref nothing));
            }
        // ***********************************
        internal int SendGlobal(string To_module)
            {
                // Broadcast through DialogueAllModules; its outcome is not kept, and 0 is returned
                // even when no driver is set.
                if (drvMi != null) drvMi.DialogueAllModules(To_module);
                return (0);
            }

		//***********************
        internal int[] Get_ComListeAdress()
            {
            // Dereferences the driver directly; both callers in this class test drvMi for null
            // first.
            string[] listeAd = drvMi.configModules;
            int num_ad;
            int inc = 0;
            // Only entries that parse as integers are kept; the table is cut to those.
            int[] table = new int[listeAd.Length];

            foreach (string str_ad in listeAd)
                {
                if (int.TryParse(str_ad, out num_ad))
                    {
                    table[inc] = num_ad;
                    inc++;
                    }
                }
            // Example: configModules {"3", "x", "5"} gives [3, 5].
            Array.Resize(ref table, inc);
            return(table);
            }

        // **************
        internal bool Com_AdrListe(
	      ComAdrListe_Action WhatToDo,
	      int Adresse,
          ref int UnCompteRendu)
            {

            // Check always reports this fixed constant in UnCompteRendu whatever it finds; its
            // answer is the return value.
            const int error = 4660;
            int res = 0;

            int[] ListeAd;
            bool AnswerStatus = false;

            // No driver: false, and UnCompteRendu is left untouched.
            if (drvMi == null) return(false);
            switch (WhatToDo)
                {

                // Add and Del always return false; their outcome is only the driver's return code
                // placed in UnCompteRendu.
                case ComAdrListe_Action.Add:
                        res = drvMi.SetModule(Adresse);
						break ;
					
                case ComAdrListe_Action.Del:
                    res = drvMi.ReleaseModule(Adresse);
					break ;

                case ComAdrListe_Action.Check:

                    ListeAd = this.Get_ComListeAdress();
						res = error;

                    // Linear scan over the parsed addresses; it does not stop at the first hit,
                    // which leaves the answer the same.
                    foreach(int item in ListeAd)
                        {
                        if (item == Adresse) AnswerStatus = true;
                        }
					break ;
            }
			UnCompteRendu = res ;
			return AnswerStatus ;
            }

        // ****************
        internal bool Com_GetInfo(
	      ComGetInfo_Action WhatToDo,
	      int Adresse)
            {
            // For queries whose answer is only success or failure; the info text is discarded.
            string dummy = "";
            return @Com_GetInfo(WhatToDo, Adresse, ref dummy);
            }

        // *************
        internal bool Com_GetInfo(
	      ComGetInfo_Action WhatToDo,
	      int Adresse,
          ref string Info)
            {
            string Myres = "";
            // No driver: false, and Info stays unchanged.
            if (drvMi == null) return(false);
            int compare;
            bool result_ok = false;
            switch (WhatToDo)
                {
                case ComGetInfo_Action.Path:
                    // 1er élément = path
                    // 2eme élément = ???
                    // 3eme élément = type
                    compare = drvMi.GetModuleInstalled(Adresse, ref Myres, false);
                    if (compare == 0)
                        {
                       string[] answer;
                       // String.Split() with no arguments splits on white space; for the reply 'p
                       // q r', Path gets 'p'.
                       answer = Myres.Split();
                        Info = answer[0];
                        result_ok = true;
                        }
                    break;

                case ComGetInfo_Action.IsOnLine :
                    // Only the return code matters: 0 means a module is installed at Adresse,
                    // which AxeOnLine reports as online.
                    compare = drvMi.GetModuleInstalled(Adresse, ref Myres, false);
                    if (compare == 0)
                        {
                        result_ok = true;
                        }
                    break;
                case ComGetInfo_Action.RealType :
                    compare = drvMi.GetModuleInstalled(Adresse, ref Myres, false);
                    if (compare == 0)
                        {
                        string[] answer;
                        answer = Myres.Split();
                        // Last token; for a single-token reply, Path and RealType give the same
                        // text.
                        Info = answer[answer.Length - 1];
                        result_ok = true;
                        }
                    break;
                // Ignores Adresse and succeeds whenever a driver exists, even with an empty list,
                // which gives an empty string.
                case ComGetInfo_Action.ListAdress :
                    int[] ListeAd;
                    ListeAd = this.Get_ComListeAdress();
                    foreach (int item in ListeAd)
                        {
                        Myres += item.ToString() + "__";
                        }
                    Info = Myres;
                    result_ok = true;
                    break;
                }

            return(result_ok);
            }
        // *********************************************************************
        // **************************************
        #region Devel zone

        	internal void Debug(string texte)
        		{
        		}
			// // **************************************
			#region Debug_zone

			static int debugcount = 0 ;
			/// <summary>
			/// The counter is static, so it is shared by all axes; the pre-increment makes the
			/// first prefixed message '[1] (name)text'. The message goes to Debug(string), whose
			/// body is empty, so nothing is output.
			/// </summary>
			internal void Debug (string texte, bool Prefix)
				{
					if (Prefix)
					{
						Debug("[" + (++debugcount) + "] (" + this.MyDenomination + ")" + texte);
					}
					else
					{
						this.Debug (texte);
					}
				}
			// **************************************
			#region debug
			internal void InstallDebugView ()
				{
				}

			/// <summary>
			/// Always returns 0.
			/// </summary>
			public static int GetDebug ()
				{
					return 0;
				}
			#endregion debug
			// **************************************
			// Converter
			class TypeAxe_PropertyConverter : System.ComponentModel.StringConverter 
			{
				//******************************************
				public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
				{ 
					// Standard values are supported, so the grid shows a dropdown of the edited
					// axis's _infoType_Collector.
					return true; 
				} 

				public override bool GetStandardValuesExclusive(System.ComponentModel.ITypeDescriptorContext context)
				{ 
					// Not exclusive, so the grid also accepts typed text, which the Type setter
					// then rejects unless it is in the list.
					return false; 
				} 
				//*********************************************
				public override bool CanConvertFrom( System.ComponentModel.ITypeDescriptorContext context, Type sourceType ) 
				{ 
					if( sourceType == typeof( string ) ) 
					{
						return true;
					}
					return base.CanConvertFrom( context, sourceType ); 
				}
				//*********************************************
				public override object ConvertFrom( System.ComponentModel.ITypeDescriptorContext context,
					System.Globalization.CultureInfo culture, object value ) 
				{ 
					// Strings pass through unchanged; validation happens in the Type setter.
					if(  value.GetType() == typeof(string) ) 
					{ 
						return value;
					} 
					return base.ConvertFrom( context, culture, value ); 
				}
				//------------------------------------------------------
				public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
				{
					// context.Instance is cast to MIAxe, so the list comes from the axis being
					// edited.
					MIAxe axe = (MIAxe) context.Instance;
					return new System.ComponentModel.TypeConverter.StandardValuesCollection(axe._infoType_Collector);
				}
			}

			//*********************************************
			internal class UserInfo_Converter : System.ComponentModel.TypeConverter
			{
				public override bool CanConvertFrom( System.ComponentModel.ITypeDescriptorContext context, Type sourceType ) 
				{ 
					if( sourceType == typeof( string ) ) 
					{
						return true;
					}
					return base.CanConvertFrom( context, sourceType ); 
				}

				public override object ConvertFrom( System.ComponentModel.ITypeDescriptorContext context,
					System.Globalization.CultureInfo culture, object value ) 
				{ 
					// A string must parse as an int before UserInfo(string) is called; '250' gives
					// a new UserInfo, while '2.5' or an exception from that constructor both end
					// in the same ArgumentException.
					if (value is string)
					{
						try
						{
							int UneValeur;
							if (int.TryParse((string)value, out UneValeur))
							{
								return new UserInfo((string)value);
							}
						}
						catch
						{
						}
						throw new System.ArgumentException("the arguments were not valid");
					}
					return base.ConvertFrom( context, culture, value ); 
				}

				public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context,
								 System.Globalization.CultureInfo culture,
								 object value,
								 System.Type destinationType)
				{
					if ((value is UserInfo) && (destinationType == typeof(string)))
					{
						// Shown as the text of data; ConvertFrom reverses this for integer text.
						return ((UserInfo)value).data.ToString();
					}
					return base.ConvertTo(context, culture, value, destinationType);
				}
			}
        #endregion Debug_zone
        #endregion Devel zone
        // *********************************************************************
        #region PM_X
			// amount of command by property
			private int callproperty ;
			#endregion PM_X
        // **************************************

        #region MySax
            internal bool IsNeedAllConvert(int MyIdentification)
                {
                    // Only __umac__ keeps 'HEN ALL' as given; every other identification has it
                    // converted to 'HEN ON'.
                    if (MyIdentification == __umac__) return(false);
                    return(true);
                }

			/// <summary>
			/// Identification values, each a single distinct bit; this class compares
			/// _IdentificationAxe with __umac__ by equality only.
			/// </summary>
			internal const int __dmac23__ 	=	0x00010000;
			internal const int __dmac17__	= 0x00020000;
			internal const int __dmac34__	= 0x00040000;

			internal const int __bmac__		=	0x00080000;
			internal const int __bmacH__	=	0x00100000;
			internal const int __umac__	=	0x00200000;
        #endregion Mysax

        #region UnShareInCom
			/// <summary>
			/// Shared read pattern: online, the type 1 or 2 read updates the caller's field through
			/// ref and the field is returned; a failed read raises OnError and returns the old
			/// field; offline, the field is returned as it is.
			/// </summary>
			internal string Process_Property (ref string _locale, int _typ, string _shortform)
				{
                if (this.IsOnLine())
                    {
                    if (Process_Get(_typ, _shortform, ref repProperty, ref CrProperty))
                    {
                        _locale = repProperty;
                    }
                    else
                    {
                        GenereErreur(CrProperty);
                    }
                }

                return (_locale);
                }
			/// <summary>
			/// Write counterpart: online, the field is updated only when the module accepts the
			/// value; offline it is set directly. No validation happens here, so callers check
			/// values first, as High_Speed does.
			/// </summary>
			internal void Process_Property (ref string _locale, int _typ, string _shortform, string _value)
				{
                    if (this.IsOnLine())
                        {
                        if (this.Process_Set(_typ, _shortform, _value, ref CrProperty))
                            {
                            _locale = _value;
                            }
                        else
                            {
                            this.GenereErreur(CrProperty);
                            }
                        }
                    else
                            _locale = _value;
                }

		#endregion UnShareInCom
        // **************************************
        #region PropComplement

//*********************************************
		internal class Com_Converter : StringConverter
		{
			public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
				{
					return(true);
				}

			public override bool GetStandardValuesExclusive(System.ComponentModel.ITypeDescriptorContext context)
				{
					// Exclusive: the grid offers a dropdown with no free text, so normally only
					// '(none)' or a listed name reaches ConvertFrom.
					return(true);
				}

			public override StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
				{
				// The converter is shared, and communication components may be added after the
				// first opening, so the list is built again at each call.
				ArrayList LaListe = new ArrayList();
				// '(none)' comes first and maps back to null in ConvertComMiFromString.
				LaListe.Add("(none)");

				foreach( System.ComponentModel.Component EachComponent in context.Container.Components)
				{
					// only communication components
					if (EachComponent.GetType().FullName.Contains("DaldeTia.Com"))
					  {
						LaListe.Add(((DaldeTia.Com.MiCom) EachComponent).DesignName);
					  }
				}
				return(new StandardValuesCollection(LaListe));
				}

			public override bool CanConvertTo(
								   System.ComponentModel.ITypeDescriptorContext context,
								   System.Type destinationType)
			{
				if (destinationType == typeof(string))
				{
					return (true);
				}
				return (base.CanConvertTo(context, destinationType));
			}

			public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context,
							 System.Globalization.CultureInfo culture,
							 object value,
							 System.Type destinationType)
			{
				if (destinationType == typeof(string))
				{
					if (value == null)
					{
						// null shows as '(none)', matching the first list entry.
						return ("(none)");
					}
					else
					{

						// ConvertComMiFromString looks drivers up by DesignName, so this ToString
						// text must equal that DesignName for the displayed value to convert back.
						return (value.ToString());
					}
				}

				return (base.ConvertTo(context, culture, value, destinationType));
			}

			public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context,
											Type sourceType)
			{
				if (sourceType == typeof(string))
				{
					return (true);
				}

				return (base.CanConvertFrom(context, sourceType));
			}

			public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context,
							   System.Globalization.CultureInfo culture,
							   object value)
			{

				if (value is string)
				{
					return (ConvertComMiFromString(context, (string)value));
				}

				return (base.ConvertFrom(context, culture, value));
			}

			public object ConvertComMiFromString(System.ComponentModel.ITypeDescriptorContext context,
													 string _name)
			{
				// '(none)' yields null, which makes the _Dialog setter release the current
				// address.
				if (_name.CompareTo("(none)") == 0) return (null);

				foreach (System.ComponentModel.Component EachComponent in context.Container.Components)
				{
					if (EachComponent.GetType().FullName.Contains("DaldeTia.Com"))
					{
						// A CompareTo result of 0 means equal names; the first matching component
						// in the container wins.
						if (((DaldeTia.Com.MiCom) EachComponent).DesignName.CompareTo(_name) == 0)
						{
							return (EachComponent);
						}
					}
				}

				// No match shows a message box and returns null, so the _Dialog setter handles it
				// like '(none)' and releases the address.
				System.Windows.Forms.MessageBox.Show("from com_converter : before bug (no matching)");
				return (null);
			}
		}
		#endregion PropComplement
    }
}

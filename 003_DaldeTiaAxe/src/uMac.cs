/*
 * Exposes the settings of one axis controller as property-grid properties on top of the MIAxe
 * base, each backed by a private cached field. When IsOnLine() is true, getters read the value
 * from the device through Process_Get and refresh the cache. Setters write through Process_Set and
 * update the cache only if that call succeeds; any failure passes CrProperty to GenereErreur.
 * Offline, most getters return the cached value and setters change only the cache. Setters first
 * check the text with CheckForValue and report rejected input through SignalErreur, while
 * construction loads defaults through SetData.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel.Design;
using System.Drawing.Design;
using DaldeTia.Com;
namespace DaldeTia.Axe
{
	/// <summary>
	/// The toolbox icon is looked up as a resource named relative to uMac's namespace, in uMac's
	/// assembly.
	/// </summary>
	[ToolboxBitmap(typeof(uMac),"Icones.bmac.ico")]
	public class uMac: MIAxe
	{
		#region MyProperties
		/// <summary>
		/// The member names are the literal protocol text: EndsMoveMode sends them via Enum.Format
		/// "g" and parses replies with Enum.Parse, so renaming STOP or HALT changes what is sent
		/// and accepted.
		/// </summary>
		public  enum EndsMoveModeOptions
		{
			STOP,
			HALT
		}

		#region Ends
		/// <summary>
		/// Positive_End and Negative_End hide the base properties with new only to attach grid
		/// attributes; reads and writes still go straight to the base implementation.
		/// </summary>
		[ // Properties
		Category("Ends"),
		DefaultValue("+20000"),
		MiDescription("POSITIVE_END")
		] 
		public new string Positive_End
		{
			get{return base.Positive_End;}
			set{base.Positive_End=value;}
		}
		[ // Properties
		Category("Ends"),
		DefaultValue("-20000"),
		MiDescription("NEGATIVE_END")
		] 
		public new string Negative_End
		{
			get{return base.Negative_End;}
			set{base.Negative_End=value;}
		}
		[ // Properties
		Category("Ends"),
		DefaultValue(EndsMoveModeOptions.STOP),
		MiDescription("ENDSMODE")
		] 
		public EndsMoveModeOptions EndsMoveMode
		{
			get
			{
				if (IsOnLine())
				{
					// This read passes a StatusAxe.Detail selector instead of a command string;
					// Enum.Parse throws ArgumentException if the reply is neither a member name
					// nor a number, and nothing here catches it.
					if ( Process_Get(2,StatusAxe.Detail.endmove,ref repProperty, ref CrProperty))
					{
						MyEndsMoveMode=(EndsMoveModeOptions)System.Enum.Parse(typeof(EndsMoveModeOptions),repProperty);
					}
					else
					{
						GenereErreur(CrProperty);
					}
				}
				// After a failed read, GenereErreur has run and the previous cached mode is still
				// returned.
				return MyEndsMoveMode;
			}
			set
			{
				if (IsOnLine())
				{
					// Enum.Format with "g" yields the member name, so HALT is sent as the text
					// "HALT" with command "HEN"; the cache moves only on success.
					if ( Process_Set(2,"HEN",System.Enum.Format(typeof(EndsMoveModeOptions),value,"g"),ref CrProperty) )
						MyEndsMoveMode=value;
					else
						GenereErreur(CrProperty);
				}
				else
					MyEndsMoveMode=value;
			}
		}
		
		#endregion

		#region Indicators

		[ // Properties
		MiDescription("TEMPERATURE"),
		Category("Indicators")
		]
		public string Temperature
		{
			get
			{
				// Temperature is read-only: offline it returns "?" instead of any cached reading,
				// while online a failed read returns the last good one.
				if (IsOnLine())
				{
					if ( Process_Get(1,"TEM",ref repProperty, ref CrProperty) )
						MyTemperature=repProperty;
					else
						GenereErreur(CrProperty);
					return MyTemperature;
				}
				return "?";
			}
		}
		#endregion

		#region Moving Parameters
		[ // Properties
		Category("Moving Parameters"),
		DefaultValue("+60000"),
		MiDescription("HIGH_SPEED")
		] 
		public string High_Speed
		{
			// High_Speed delegates to the base Process_Property helper, passing its cache field by
			// ref; the other moving parameters spell the same get and set steps out inline.
			get{ return Process_Property(ref MyHighSpeed,1,"HSP");}
			set{ 
				// "xSP" is the validation rule shared by High_Speed and Low_Speed.
				if (CheckForValue("xSP",value))
					Process_Property(ref MyHighSpeed,1,"HSP",value);
				else
					SignalErreur(value,"HIGH SPEED");
			}
		}
		[ // Properties
		Category("Moving Parameters"),
		DefaultValue("+6000"),
		MiDescription("LOW_SPEED")
		] 
		public string Low_Speed
		{
			get
			{
				if (IsOnLine()) 
				{
					if ( Process_Get(1,"LSP",ref repProperty, ref CrProperty) )
						MyLowSpeed=repProperty;
					else
						GenereErreur(CrProperty);
				}
				return MyLowSpeed;
			}
			set
			{
				if (CheckForValue("xSP",value)) 
				{
					if (IsOnLine()) 
					{
						if ( Process_Set(1,"LSP",value,ref CrProperty))
							MyLowSpeed=value;
						else
							GenereErreur(CrProperty);
					}
					else
						MyLowSpeed=value;
				}
				else
					SignalErreur(value,"LOW SPEED");
			}
		}
		[ // Properties
		Category("Moving Parameters"),
		DefaultValue("+1000"),
		MiDescription("ACCEL_TIME")
		] 
		public string Ramping_Time
		{
			get
			{
				if (IsOnLine()) 
				{
					if ( Process_Get(1,"RTI",ref repProperty, ref CrProperty) )
						MyRampingTime=repProperty;
					else
						GenereErreur(CrProperty);
				}
				return MyRampingTime;
			}
			set
			{
				// Ramping_Time is validated with the "uTI" rule before any device write.
				if (CheckForValue("uTI",value)) 
				{
					if (IsOnLine()) 
					{
						if (Process_Set(1,"RTI",value,ref CrProperty))
							MyRampingTime=value;
						else
							GenereErreur(CrProperty);
					}
					else
						MyRampingTime=value;
				}
				else
					SignalErreur(value,"RAMPING_TIME");
			}
		}
		[ // Properties
		Category("Moving Parameters"),
		DefaultValue("50"),
		MiDescription("TORQUE_RATIO")
		] 
		public string Torque_Ratio
		{
			get
			{
				if (IsOnLine()) 
				{
					if ( Process_Get(1,"TRA",ref repProperty, ref CrProperty) )
						MyTorqueRatio=repProperty;
					else
						GenereErreur(CrProperty);
				}
				return MyTorqueRatio;
			}
			set
			{
				// Torque_Ratio and Low_Torque share the "TRA" validation rule, although they write
				// different commands, "TRA" and "LTO".
				if (CheckForValue("TRA",value)) 
				{
					if (IsOnLine()) 
					{
						if (Process_Set(1,"TRA",value,ref CrProperty))
							MyTorqueRatio=value;
						else
							GenereErreur(CrProperty);
					}
					else
						MyTorqueRatio=value;
				}
				else
					SignalErreur(value,"TORQUE_RATIO");
			}
		}
		[ // Properties
		Category("Moving Parameters"),
		DefaultValue("20"),
		MiDescription("LOW_TORQUE")
		] 
		public string Low_Torque
		{
			get
			{
				if (IsOnLine()) 
				{
					if ( Process_Get(1,"LTO",ref repProperty, ref CrProperty) )
						MyLowTorque=repProperty;
					else
						GenereErreur(CrProperty);
				}
				return MyLowTorque;
			}
			set
			{
				if (CheckForValue("TRA",value)) 
				{
					if (IsOnLine()) 
					{
						if (Process_Set(1,"LTO",value,ref CrProperty))
							MyLowTorque=value;
						else
							GenereErreur(CrProperty);
					}
					else
						MyLowTorque=value;
				}
				else
					SignalErreur(value,"LOW_TORQUE");
			}
		}
		[ // Properties
		Category("Moving Parameters"),
		DefaultValue(MIAxe.OnOffOptions.OFF),
		MiDescription("STANDBY_MODE")
		]
		public MIAxe.OnOffOptions Standby_Mode
		{
			get
			{
				if (IsOnLine())
				{
					// The standby state is read through a status detail selector, with the same
					// Enum.Parse behaviour as EndsMoveMode.
					if ( Process_Get(2,StatusAxe.Detail.standby,ref repProperty, ref CrProperty))
					{
						MyStandbyMode=(MIAxe.OnOffOptions)System.Enum.Parse(typeof(MIAxe.OnOffOptions),repProperty);
					}
					else
					{
						GenereErreur(CrProperty);
					}
				}
				return MyStandbyMode;
			}
			set
			{
				if (IsOnLine())
				{
					// The OnOffOptions member name is sent with "SMO"; offline the value is only
					// cached.
					if ( Process_Set(2,"SMO",System.Enum.Format(typeof(MIAxe.OnOffOptions),value,"g"),ref CrProperty) )
						MyStandbyMode=value;
					else
						GenereErreur(CrProperty);
				}
				else
					MyStandbyMode=value;
			}
		}

		#endregion
		#region Functions
		/// <summary>
		/// DisplayName makes this object-valued property appear as Start_Seq in the grid, with
		/// editing done through MoveInputEditor and text display through UserInfo_Converter.
		/// </summary>
		[ // Properties
		DisplayName("Start_Seq"),
		Category("Function ..."),
		MiDescription("STARTSEQ"),
		Editor(typeof(MoveInputEditor), typeof(UITypeEditor)),
		TypeConverterAttribute(typeof(MIAxe.UserInfo_Converter))
		] 
		public UserInfo StartSeq_pv
		{
			get
			{
				// Returns the stored object itself; unlike the other getters it never queries the
				// device.
				return My_pv_StartSeq ;
			}
			set
			{
	
				// Assigning null is ignored, leaving the previous sequence data untouched.
				if (value != null)
				{
					// The start flag is raised before sending and cleared only after a successful
					// SSE write, so it stays true offline or when the write fails.
					My_pv_StartSeq.start = true;
					My_pv_StartSeq.data  = value.data;
					if (IsOnLine())
					{
						// The data object's ToString() defines the exact text sent with "SSE".
						string WriteParameters = My_pv_StartSeq.data.ToString();
						if ( Process_Set(2,"SSE",WriteParameters, ref CrProperty) )
						{                                   
							My_pv_StartSeq.start = false;      
						}                                   
						else                                
							GenereErreur(CrProperty);         
					}
					else
						MessageBox.Show(" online mode only");
				}
			}
		}
		
		
		/// <summary>
		/// By the ShouldSerialize naming convention, returning false stops the designer from
		/// writing Start_Seq into generated code.
		/// </summary>
		private  bool ShouldSerializeStart_Seq()
		{
			return false ;
		}
		/// <summary>
		/// Hidden from the grid, this is the raw-text route to the same "SSE" command used by
		/// StartSeq_pv.
		/// </summary>
		[Browsable(false),
		Category("Function ...")]
		public string Start_Seq
		{
			get
			{
				return MyStartSeq;
			}
			// Offline, the assigned text is dropped without any message, and the getter keeps
			// returning the last text that was sent successfully.
			set
			{
				// Permet de saisir directement la commande
				if ( IsOnLine() )
				{
					if ( Process_Set(2,"SSE",value, ref CrProperty) )
						MyStartSeq=value;
					else
						GenereErreur(CrProperty);
				}
			}
		}

		#endregion
		#region Variables
		/// <summary>
		/// M01 to M04 and V01 to V04 all follow one pattern: the "MVx" validation rule, commands
		/// "M1" to "V4", and one cache field each.
		/// </summary>
		[ // Properties
		Category("Variables"),
		DefaultValue("+0"),
		MiDescription("M01_M04")
		] 
		public string M01{
			get
			{
				if (IsOnLine()) 
				{
					if ( Process_Get(1,"M1",ref repProperty, ref CrProperty) )
						MyM1=repProperty;
					else
						GenereErreur(CrProperty);
				}
				return MyM1;
			}
			set
			{
				if (CheckForValue("MVx",value)) 
				{
					if (IsOnLine()) 
					{
						if (Process_Set(1,"M1",value,ref CrProperty))
							MyM1=value;
						else
							GenereErreur(CrProperty);
					}
					else
						MyM1=value;
				}
				else
					SignalErreur(value,"M1");
			}
		}
		[ // Properties
		Category("Variables"),
		DefaultValue("+0"),
		MiDescription("M01_M04")
		] 
		public string M02{
			get
			{
				if (IsOnLine()) 
				{
					if ( Process_Get(1,"M2",ref repProperty, ref CrProperty) )
						MyM2=repProperty;
					else
						GenereErreur(CrProperty);
				}
				return MyM2;
			}
			set
			{
				if (CheckForValue("MVx",value)) 
				{
					if (IsOnLine()) 
					{
						if (Process_Set(1,"M2",value,ref CrProperty))
							MyM2=value;
						else
							GenereErreur(CrProperty);
					}
					else
						MyM2=value;
				}
				else
					SignalErreur(value,"M2");
			}
		}
		[ // Properties
		Category("Variables"),
		DefaultValue("+0"),
		MiDescription("M01_M04")
		] 
		public string M03
		{
			get
			{
				if (IsOnLine()) 
				{
					if ( Process_Get(1,"M3",ref repProperty, ref CrProperty) )
						MyM3=repProperty;
					else
						GenereErreur(CrProperty);
				}
				return MyM3;
			}
			set
			{
				if (CheckForValue("MVx",value)) 
				{
					if (IsOnLine()) 
					{
						if (Process_Set(1,"M3",value,ref CrProperty))
							MyM3=value;
						else
							GenereErreur(CrProperty);
					}
					else
						MyM3=value;
				}
				else
					SignalErreur(value,"M3");
			}
		}
		[ // Properties
		Category("Variables"),
		DefaultValue("+0"),
		MiDescription("M01_M04")
		] 
		public string M04{
			get
			{
				if (IsOnLine()) 
				{
					if ( Process_Get(1,"M4",ref repProperty, ref CrProperty) )
						MyM4=repProperty;
					else
						GenereErreur(CrProperty);
				}
				return MyM4;
			}
			set
			{
				if (CheckForValue("MVx",value)) 
				{
					if (IsOnLine()) 
					{
						if (Process_Set(1,"M4",value,ref CrProperty))
							MyM4=value;
						else
							GenereErreur(CrProperty);
					}
					else
						MyM4=value;
				}
				else
					SignalErreur(value,"M4");
			}
		}

		[ // Properties
		Category("Variables"),
		DefaultValue("+0"),
		MiDescription("V01_V04")
		] 
		public string V01{
			get
			{
				if (IsOnLine()) 
				{
					if ( Process_Get(1,"V1",ref repProperty, ref CrProperty) )
						MyV1=repProperty;
					else
						GenereErreur(CrProperty);
				}
				return MyV1;
			}
			set
			{
				if (CheckForValue("MVx",value)) 
				{
					if (IsOnLine()) 
					{
						if (Process_Set(1,"V1",value,ref CrProperty))
							MyV1=value;
						else
							GenereErreur(CrProperty);
					}
					else
						MyV1=value;
				}
				else
					SignalErreur(value,"V1");
			}
		}
		[ // Properties
		Category("Variables"),
		DefaultValue("+0"),
		MiDescription("V01_V04")
		] 
		public string V02{
			get
			{
				if (IsOnLine()) 
				{
					if ( Process_Get(1,"V2",ref repProperty, ref CrProperty) )
						MyV2=repProperty;
					else
						GenereErreur(CrProperty);
				}
				return MyV2;
			}
			set
			{
				if (CheckForValue("MVx",value)) 
				{
					if (IsOnLine()) 
					{
						if (Process_Set(1,"V2",value,ref CrProperty))
							MyV2=value;
						else
							GenereErreur(CrProperty);
					}
					else
						MyV2=value;
				}
				else
					SignalErreur(value,"V2");
			}
		}
		[ // Properties
		Category("Variables"),
		DefaultValue("+0"),
		MiDescription("V01_V04")
		] 
		public string V03{
			get
			{
				if (IsOnLine()) 
				{
					if ( Process_Get(1,"V3",ref repProperty, ref CrProperty) )
						MyV3=repProperty;
					else
						GenereErreur(CrProperty);
				}
				return MyV3;
			}
			set
			{
				if (CheckForValue("MVx",value)) 
				{
					if (IsOnLine()) 
					{
						if (Process_Set(1,"V3",value,ref CrProperty))
							MyV3=value;
						else
							GenereErreur(CrProperty);
					}
					else
						MyV3=value;
				}
				else
					SignalErreur(value,"V3");
			}
		}
		[ // Properties
		Category("Variables"),
		DefaultValue("+0"),
		MiDescription("V01_V04")
		] 
		public string V04{
			get
			{
				if (IsOnLine()) 
				{
					if ( Process_Get(1,"V4",ref repProperty, ref CrProperty) )
						MyV4=repProperty;
					else
						GenereErreur(CrProperty);
				}
				return MyV4;
			}
			set
			{
				if (CheckForValue("MVx",value)) 
				{
					if (IsOnLine()) 
					{
						if (Process_Set(1,"V4",value,ref CrProperty))
							MyV4=value;
						else
							GenereErreur(CrProperty);
					}
					else
						MyV4=value;
				}
				else
					SignalErreur(value,"V4");
			}
		}
		
		#endregion
		#endregion
		#region Variables
		

		/// <summary>
		/// The cache fields below are what getters return offline or after a failed device call,
		/// and what setters change when offline.
		/// </summary>
		private EndsMoveModeOptions MyEndsMoveMode;

		#region Indicators
		private string MyTemperature;
		#endregion

		private string MyHighSpeed;
		private string MyLowSpeed;
		private string MyRampingTime;
		private string MyTorqueRatio;
		private string MyLowTorque;
		private MIAxe.OnOffOptions MyStandbyMode;
		/// <summary>
		/// Created by InitializeComponent and released in Dispose.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private string MyM1;
		/// <summary>
		/// These "0" initialisers are replaced by "+0" when the constructor runs SetData.
		/// </summary>
		private string MyM2="0";
		private string MyM3="0";
		private string MyM4="0";
		private string MyV1="0";
		private string MyV2="0";
		private string MyV3="0";
		private string MyV4="0";
		#endregion
		#region CONSTRUCTEURS
		public uMac():base()
		{
			myConstructor();
		}

		/// <summary>
		/// Adding itself to the container lets the designer's container dispose the component with
		/// the rest of the form.
		/// </summary>
		public uMac(IContainer container)
		{
			container.Add(this);
			myConstructor();
		}
		/// <summary>
		/// InitializeComponent runs first so components exists, and SetData must run before the
		/// collector is read, because index 0 exists only after SetData adds it.
		/// </summary>
		private void myConstructor()
		{

			InitializeComponent();
			_IdentificationAxe=__umac__;
			MyType="uMAC17";
			SetData( MyType);
			// After SetData the collector holds only "uMAC17", so MyType ends up with that same
			// text.
			MyType = _infoType_Collector[0].ToString();
		}
		internal override void SetData(string WhoIam )
		{
			// Defaults use the signed form, for example "+0" and "+60000", matching the
			// DefaultValue attributes on the variable and speed properties.
			string zero="+0";
			MyM1=zero;MyM2=zero;MyM3=zero;MyM4=zero;MyV1=zero;MyV2=zero;MyV3=zero;MyV4=zero;
			MyHighSpeed="+60000";MyLowSpeed="+6000";
			MyRampingTime = "1000";
			MyTorqueRatio="50";
			MyLowTorque="20";
			// The caches are set before the base call, but the end limits are assigned after it,
			// so "+20000" and "-20000" override anything the base call put in those fields.
			base.SetData(WhoIam );
			// defaut values
			MyPositiveEnd="+20000";
			MyNegativeEnd="-20000";
			
			// Clearing before adding leaves exactly one type entry, whatever the base call put
			// into the collector.
			_infoType_Collector.Clear();
			_infoType_Collector.Add("uMAC17");
		}
		#endregion
		#region Code généré par le Concepteur de composants

		/// <summary> 
		/// Libère les ressources système occupées par le composant.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// The container is disposed only on an explicit Dispose, not from a finalizer, and the
			// base class is always given its turn.
			if( disposing && components != null )
				components.Dispose();
			base.Dispose( disposing );
		}

		#region Code généré par le Concepteur de composants
		/// <summary>
		/// Méthode requise pour la prise en charge du concepteur - ne la modifiez pas
		/// le contenu de cette méthode avec l'éditeur de code.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
		#endregion

		#endregion //  Code généré par le Concepteur de composants


	}//fin Classe
}

namespace DaldeTia.Axe.Resources.En {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    // Cette classe a été générée automatiquement par la classe StronglyTypedResourceBuilder
    // à l'aide d'un outil, tel que ResGen ou Visual Studio.
    // Pour ajouter ou supprimer un membre, modifiez votre fichier .ResX, puis réexécutez ResGen
    // avec l'option /str ou régénérez votre projet VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class DataEng {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal DataEng() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("DaldeTia.Axe.Resources.En.DataEng", typeof(DataEng).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Remplace la propriété CurrentUICulture du thread actuel pour toutes
        ///   les recherches de ressources à l'aide de cette classe de ressource fortement typée.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à ACCELTIME.
        /// </summary>
        internal static string ACCEL_TIME {
            get {
                return ResourceManager.GetString("ACCEL_TIME", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à ACTUALMAPPING.
        /// </summary>
        internal static string ACTUALMAPPING {
            get {
                return ResourceManager.GetString("ACTUALMAPPING", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à ADDRESS.
        /// </summary>
        internal static string ADDRESS {
            get {
                return ResourceManager.GetString("ADDRESS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à AXEONLINE.
        /// </summary>
        internal static string AXEONLINE {
            get {
                return ResourceManager.GetString("AXEONLINE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à CAPTURE.
        /// </summary>
        internal static string CAPTURE {
            get {
                return ResourceManager.GetString("CAPTURE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à CLOSELOOP.
        /// </summary>
        internal static string CLOSE_LOOP {
            get {
                return ResourceManager.GetString("CLOSE_LOOP", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à CPUTEMPERATURE.
        /// </summary>
        internal static string CPU_TEMPERATURE {
            get {
                return ResourceManager.GetString("CPU_TEMPERATURE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à CURRENTRATIO.
        /// </summary>
        internal static string CURRENT_RATIO {
            get {
                return ResourceManager.GetString("CURRENT_RATIO", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à DECELTIME.
        /// </summary>
        internal static string DECEL_TIME {
            get {
                return ResourceManager.GetString("DECEL_TIME", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à DIALOG.
        /// </summary>
        internal static string DIALOG {
            get {
                return ResourceManager.GetString("DIALOG", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à ERROR.
        /// </summary>
        internal static string ERROR {
            get {
                return ResourceManager.GetString("ERROR", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à FILENAME.
        /// </summary>
        internal static string FILENAME {
            get {
                return ResourceManager.GetString("FILENAME", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à HARDENDS.
        /// </summary>
        internal static string HARD_ENDS {
            get {
                return ResourceManager.GetString("HARD_ENDS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à HARDNEGENDSTATE.
        /// </summary>
        internal static string HARDNEGENDSTATE {
            get {
                return ResourceManager.GetString("HARDNEGENDSTATE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à HARDPOSENDSTATE.
        /// </summary>
        internal static string HARDPOSENDSTATE {
            get {
                return ResourceManager.GetString("HARDPOSENDSTATE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à HIGHSPEEDCOUNTING.
        /// </summary>
        internal static string HIGH_SPEED {
            get {
                return ResourceManager.GetString("HIGH_SPEED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à IDENTITY.
        /// </summary>
        internal static string IDENTITY {
            get {
                return ResourceManager.GetString("IDENTITY", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à INPUTS.
        /// </summary>
        internal static string INPUT {
            get {
                return ResourceManager.GetString("INPUT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à INPUTANALOG.
        /// </summary>
        internal static string INPUT_ANALOG {
            get {
                return ResourceManager.GetString("INPUT_ANALOG", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à INVERSEPOLARITY.
        /// </summary>
        internal static string INVERSE_POLARITY {
            get {
                return ResourceManager.GetString("INVERSE_POLARITY", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à LABEL.
        /// </summary>
        internal static string LABEL {
            get {
                return ResourceManager.GetString("LABEL", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à LOWSPEEDCOUNTING.
        /// </summary>
        internal static string LOW_SPEED {
            get {
                return ResourceManager.GetString("LOW_SPEED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à M01_M08.
        /// </summary>
        internal static string M01_M08 {
            get {
                return ResourceManager.GetString("M01_M08", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à MOVEON.
        /// </summary>
        internal static string MOVEON {
            get {
                return ResourceManager.GetString("MOVEON", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à MOVESPEED.
        /// </summary>
        internal static string MOVESPEED {
            get {
                return ResourceManager.GetString("MOVESPEED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à MOVETO.
        /// </summary>
        internal static string MOVETO {
            get {
                return ResourceManager.GetString("MOVETO", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à NEGATIVEEND.
        /// </summary>
        internal static string NEGATIVE_END {
            get {
                return ResourceManager.GetString("NEGATIVE_END", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à OPTIMIZEDCURRENT.
        /// </summary>
        internal static string OPTIMIZED_CURRENT {
            get {
                return ResourceManager.GetString("OPTIMIZED_CURRENT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à OUTPUTS.
        /// </summary>
        internal static string OUTPUT {
            get {
                return ResourceManager.GetString("OUTPUT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à OUTPUTCONFIG.
        /// </summary>
        internal static string OUTPUT_CONFIG {
            get {
                return ResourceManager.GetString("OUTPUT_CONFIG", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à PATHFILENAME.
        /// </summary>
        internal static string PATH {
            get {
                return ResourceManager.GetString("PATH", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à POSITION.
        /// </summary>
        internal static string POSITION {
            get {
                return ResourceManager.GetString("POSITION", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à POSITIVEEND.
        /// </summary>
        internal static string POSITIVE_END {
            get {
                return ResourceManager.GetString("POSITIVE_END", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à POWER.
        /// </summary>
        internal static string POWER {
            get {
                return ResourceManager.GetString("POWER", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à PROFILSPEED.
        /// </summary>
        internal static string PROFILE_SPEED {
            get {
                return ResourceManager.GetString("PROFILE_SPEED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à RATEDCURRENT.
        /// </summary>
        internal static string RATED_CURRENT {
            get {
                return ResourceManager.GetString("RATED_CURRENT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à REFERENCE.
        /// </summary>
        internal static string REFERENCE {
            get {
                return ResourceManager.GetString("REFERENCE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à SCURVE.
        /// </summary>
        internal static string S_CURVE {
            get {
                return ResourceManager.GetString("S_CURVE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à SOFTENDS.
        /// </summary>
        internal static string SOFT_ENDS {
            get {
                return ResourceManager.GetString("SOFT_ENDS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à SOFTNEGENDSTATE.
        /// </summary>
        internal static string SOFTNEGENDSTATE {
            get {
                return ResourceManager.GetString("SOFTNEGENDSTATE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à SOFTPOSENDSTATE.
        /// </summary>
        internal static string SOFTPOSENDSTATE {
            get {
                return ResourceManager.GetString("SOFTPOSENDSTATE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à SPEED.
        /// </summary>
        internal static string SPEED {
            get {
                return ResourceManager.GetString("SPEED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à STATUS.
        /// </summary>
        internal static string STATUS {
            get {
                return ResourceManager.GetString("STATUS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à SUPPLYVOLTAGE.
        /// </summary>
        internal static string SUPPLY_VOLTAGE {
            get {
                return ResourceManager.GetString("SUPPLY_VOLTAGE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à T01_T03.
        /// </summary>
        internal static string T01_T03 {
            get {
                return ResourceManager.GetString("T01_T03", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à TORQUERATIO.
        /// </summary>
        internal static string TORQUE_RATIO {
            get {
                return ResourceManager.GetString("TORQUE_RATIO", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à TYPEDESIGN.
        /// </summary>
        internal static string TYPE_DESIGN {
            get {
                return ResourceManager.GetString("TYPE_DESIGN", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à TYPEREAL.
        /// </summary>
        internal static string TYPE_REAL {
            get {
                return ResourceManager.GetString("TYPE_REAL", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à V01_V32.
        /// </summary>
        internal static string V01_V32 {
            get {
                return ResourceManager.GetString("V01_V32", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à VERSION.
        /// </summary>
        internal static string VERSION {
            get {
                return ResourceManager.GetString("VERSION", resourceCulture);
            }
        }
    }
}

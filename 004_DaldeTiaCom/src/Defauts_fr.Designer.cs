namespace DaldeTia.Com {
    /// <summary>
    ///   Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    /// </summary>
    // Cette classe a été générée automatiquement par la classe StronglyTypedResourceBuilder
    // à l'aide d'un outil, tel que ResGen ou Visual Studio.
    // Pour ajouter ou supprimer un membre, modifiez votre fichier .ResX, puis réexécutez ResGen
    // avec l'option /str ou régénérez votre projet VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Defauts_fr {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Defauts_fr() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("DaldeTia.Com.Defauts_fr", typeof(Defauts_fr).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Remplace la propriété CurrentUICulture du thread actuel pour toutes
        ///   les recherches de ressource à l'aide de cette classe de ressource fortement typée.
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
        ///   Recherche une chaîne localisée semblable à &quot;UN message provenant d&apos;un module a été remarqué et NON prit en compte: {0}&quot;.
        /// </summary>
        internal static string str_ADRESSE_MODULE_UNEXPECTED {
            get {
                return ResourceManager.GetString("str_ADRESSE_MODULE_UNEXPECTED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Appareil dejà ouvert.&quot;.
        /// </summary>
        internal static string str_ALREADY_OPENED {
            get {
                return ResourceManager.GetString("str_ALREADY_OPENED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Appareil dejà utilisé.&quot;.
        /// </summary>
        internal static string str_ALREADY_USED {
            get {
                return ResourceManager.GetString("str_ALREADY_USED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Fichier de configuration non défini&quot;.
        /// </summary>
        internal static string str_CONFIG_FILE_IS_NOT_DEFINE {
            get {
                return ResourceManager.GetString("str_CONFIG_FILE_IS_NOT_DEFINE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Fichier de configuration {0} non existant&quot;.
        /// </summary>
        internal static string str_CONFIG_FILE_IS_NOT_EXISTING {
            get {
                return ResourceManager.GetString("str_CONFIG_FILE_IS_NOT_EXISTING", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Erreur sur le fichier de configuration: {0}&quot;.
        /// </summary>
        internal static string str_CONFIG_FILE_IS_ON_ERROR {
            get {
                return ResourceManager.GetString("str_CONFIG_FILE_IS_ON_ERROR", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;UN message provenant d&apos;un module a été remarqué et NON prit en compte: {0}&quot;.
        /// </summary>
        internal static string str_CONFIG_MODULE_UNEXPECTED {
            get {
                return ResourceManager.GetString("str_CONFIG_MODULE_UNEXPECTED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;&lt;Pas d&apos;installation&gt;&quot;.
        /// </summary>
        internal static string str_DEFAULT {
            get {
                return ResourceManager.GetString("str_DEFAULT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Appareil déconnecté&quot;.
        /// </summary>
        internal static string str_DEVICE_DISCONNECTED {
            get {
                return ResourceManager.GetString("str_DEVICE_DISCONNECTED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Emission impossible&quot;.
        /// </summary>
        internal static string str_EMISS_IMPOSSIBLE {
            get {
                return ResourceManager.GetString("str_EMISS_IMPOSSIBLE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Fichier non défini&quot;.
        /// </summary>
        internal static string str_FILE_IS_NOT_DEFINE {
            get {
                return ResourceManager.GetString("str_FILE_IS_NOT_DEFINE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Fichier {0} non existant&quot;.
        /// </summary>
        internal static string str_FILE_IS_NOT_EXISTING {
            get {
                return ResourceManager.GetString("str_FILE_IS_NOT_EXISTING", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Erreur sur le fichier: {0}&quot;.
        /// </summary>
        internal static string str_FILE_IS_ON_ERROR {
            get {
                return ResourceManager.GetString("str_FILE_IS_ON_ERROR", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Erreur générale d&apos;entrée/sortie&quot;.
        /// </summary>
        internal static string str_IO_EXEPTION {
            get {
                return ResourceManager.GetString("str_IO_EXEPTION", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Message vide&quot;.
        /// </summary>
        internal static string str_MESSAGE_EMPTY {
            get {
                return ResourceManager.GetString("str_MESSAGE_EMPTY", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Message en erreur de syntaxe&quot;.
        /// </summary>
        internal static string str_MESSAGE_SYNTAXE {
            get {
                return ResourceManager.GetString("str_MESSAGE_SYNTAXE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Message trop long&quot;.
        /// </summary>
        internal static string str_MESSAGE_TO_LONG {
            get {
                return ResourceManager.GetString("str_MESSAGE_TO_LONG", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Module non configuré&quot;.
        /// </summary>
        internal static string str_MODULE_IS_NOT_CONFIGURATED {
            get {
                return ResourceManager.GetString("str_MODULE_IS_NOT_CONFIGURATED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Module non détecté&quot;.
        /// </summary>
        internal static string str_MODULE_IS_NOT_DETECTED {
            get {
                return ResourceManager.GetString("str_MODULE_IS_NOT_DETECTED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Module non installé&quot;.
        /// </summary>
        internal static string str_MODULE_IS_NOT_INSTALLED {
            get {
                return ResourceManager.GetString("str_MODULE_IS_NOT_INSTALLED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Appareil non ouvert.&quot;.
        /// </summary>
        internal static string str_NOT_OPENED {
            get {
                return ResourceManager.GetString("str_NOT_OPENED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Emission année : {0}&quot;.
        /// </summary>
        internal static string str_ON_EMISS {
            get {
                return ResourceManager.GetString("str_ON_EMISS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Handle année: {0}&quot;.
        /// </summary>
        internal static string str_ON_HANDLE {
            get {
                return ResourceManager.GetString("str_ON_HANDLE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Ouverture année sur le port : {0}&quot;.
        /// </summary>
        internal static string str_ON_OPEN {
            get {
                return ResourceManager.GetString("str_ON_OPEN", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Paramètres : {0}&quot;.
        /// </summary>
        internal static string str_ON_PARAM_BAUD {
            get {
                return ResourceManager.GetString("str_ON_PARAM_BAUD", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Chemin trouvé : {0}&quot;.
        /// </summary>
        internal static string str_ON_PATH {
            get {
                return ResourceManager.GetString("str_ON_PATH", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Réception année : {0}&quot;.
        /// </summary>
        internal static string str_ON_REC {
            get {
                return ResourceManager.GetString("str_ON_REC", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Réception année : {0}&quot;.
        /// </summary>
        internal static string str_ON_REC_ACK {
            get {
                return ResourceManager.GetString("str_ON_REC_ACK", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Communication année : {0}&quot;.
        /// </summary>
        internal static string str_ON_REC_CHKS {
            get {
                return ResourceManager.GetString("str_ON_REC_CHKS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Réception année : {0}&quot;.
        /// </summary>
        internal static string str_ON_REC_ETX {
            get {
                return ResourceManager.GetString("str_ON_REC_ETX", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Message de longueur incorrecte année : {0}&quot;.
        /// </summary>
        internal static string str_ON_REC_LONG {
            get {
                return ResourceManager.GetString("str_ON_REC_LONG", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Réception année : {0}&quot;.
        /// </summary>
        internal static string str_ON_REC_NAK {
            get {
                return ResourceManager.GetString("str_ON_REC_NAK", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Message incorrect, erreur de syntaxe: {0}&quot;.
        /// </summary>
        internal static string str_ON_REC_SYNTAXE {
            get {
                return ResourceManager.GetString("str_ON_REC_SYNTAXE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Réception année : {0}&quot;.
        /// </summary>
        internal static string str_ON_REC_XERR {
            get {
                return ResourceManager.GetString("str_ON_REC_XERR", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Réception année : {0}&quot;.
        /// </summary>
        internal static string str_ON_REC_XOFF {
            get {
                return ResourceManager.GetString("str_ON_REC_XOFF", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Réception impossible&quot;.
        /// </summary>
        internal static string str_REC_IMPOSSIBLE {
            get {
                return ResourceManager.GetString("str_REC_IMPOSSIBLE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Le fichier de sauvegarde de la configuration n&apos;es pas créé&quot;.
        /// </summary>
        internal static string str_SAVE_CONFIG_FILE_IS_NOT_CREATED {
            get {
                return ResourceManager.GetString("str_SAVE_CONFIG_FILE_IS_NOT_CREATED", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Le nom du fichier de sauvegarde de la configuration n&apos;est pas défini&quot;.
        /// </summary>
        internal static string str_SAVE_CONFIG_FILE_IS_NOT_DEFINE {
            get {
                return ResourceManager.GetString("str_SAVE_CONFIG_FILE_IS_NOT_DEFINE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Emission impossible&quot;.
        /// </summary>
        internal static string str_TO_EMISS {
            get {
                return ResourceManager.GetString("str_TO_EMISS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Délai de réception déppassé&quot;.
        /// </summary>
        internal static string str_TO_REC {
            get {
                return ResourceManager.GetString("str_TO_REC", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Délai d&apos;attente acquitement dépassé&quot;.
        /// </summary>
        internal static string str_TO_REC_ACK {
            get {
                return ResourceManager.GetString("str_TO_REC_ACK", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Délai d&apos;attente terminateur dépassé&quot;.
        /// </summary>
        internal static string str_TO_REC_ETX {
            get {
                return ResourceManager.GetString("str_TO_REC_ETX", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Unexpected handle&quot;.
        /// </summary>
        internal static string str_UNEXPECTED_HANDLE {
            get {
                return ResourceManager.GetString("str_UNEXPECTED_HANDLE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Appareil déconnecté&quot;.
        /// </summary>
        internal static string str_VCP_DISCONNECTED {
            get {
                return ResourceManager.GetString("str_VCP_DISCONNECTED", resourceCulture);
            }
        }
    }
}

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
    internal class PropertiesAttributes {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal PropertiesAttributes() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("DaldeTia.Com.PropertiesAttributes", typeof(PropertiesAttributes).Assembly);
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
        ///   Recherche une chaîne localisée semblable à Réception d&apos;erreurs.
        /// </summary>
        internal static string Category_error {
            get {
                return ResourceManager.GetString("Category_error", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Fichier de configuration.
        /// </summary>
        internal static string Category_fichier_configuration {
            get {
                return ResourceManager.GetString("Category_fichier_configuration", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Paramètres de communication.
        /// </summary>
        internal static string Category_parametres_communication {
            get {
                return ResourceManager.GetString("Category_parametres_communication", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Paramètres de logging.
        /// </summary>
        internal static string Category_parametres_logging {
            get {
                return ResourceManager.GetString("Category_parametres_logging", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Périodes de rafraichissement.
        /// </summary>
        internal static string Category_rafraichissement {
            get {
                return ResourceManager.GetString("Category_rafraichissement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Les baudrates possibles en mode CAN.
        /// </summary>
        internal static string Description_baudratesCanEnabled {
            get {
                return ResourceManager.GetString("Description_baudratesCanEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Les baudrates possibles en mode série.
        /// </summary>
        internal static string Description_baudratesEnabled {
            get {
                return ResourceManager.GetString("Description_baudratesEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le nom de fichier de sauvegarde de la configuration du protocole..
        /// </summary>
        internal static string Description_configFileName {
            get {
                return ResourceManager.GetString("Description_configFileName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à 
        /// Le nom du fichier de doivent des adresses ouvers en mode &quot;série&quot;.
        /// 
        /// Si le nom du fichier se tourve dans le répertoire courant il apparaitra sous la forme &quot;ports.txt&quot;.
        /// Sinon il apparaitra sous la forme &quot;D:/2009/ports.txt&quot; ou &quot;../../ports.txt&quot;.
        ///.
        /// </summary>
        internal static string Description_configFileReport {
            get {
                return ResourceManager.GetString("Description_configFileReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Définie le fichier de configuration contenant les données associées au modules de l&apos;ensemble monitoring/commande..
        /// </summary>
        internal static string Description_configModules {
            get {
                return ResourceManager.GetString("Description_configModules", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à 
        /// Le nom de fichier de sauvegarde du rapport d&apos;incident.
        /// 
        /// Les incidents sont sauvegardés si le flag &quot;canLoggingEnabled&quot; est à &quot;true&quot; (valeur par défaut).
        /// 
        /// Si le nom du fichier se tourve dans le répertoire courant il apparaitra sous la forme &quot;canCommunication.log&quot;.
        /// Sinon il apparaitra complèt
        ///.
        /// </summary>
        internal static string Description_configSaveFileName {
            get {
                return ResourceManager.GetString("Description_configSaveFileName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Définie l&apos;adresse du groupe qui est associé à tous les modules au sein d&apos;un même Btree..
        /// </summary>
        internal static string Description_groupAddress {
            get {
                return ResourceManager.GetString("Description_groupAddress", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Commutateur en ligne / hors ligne..
        /// </summary>
        internal static string Description_isOnLine {
            get {
                return ResourceManager.GetString("Description_isOnLine", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Charge la configuration stockée dans le fichier de sauvegarde du protocole. La lecture de cette propriété charge la config..
        /// </summary>
        internal static string Description_loadConfigFromConfigFile {
            get {
                return ResourceManager.GetString("Description_loadConfigFromConfigFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Charger la configuration stockée dans le fichier de sauvegarde du protocole après un passage entre le mode  &quot;offline&quot; au mode &quot;online&quot;..
        /// </summary>
        internal static string Description_loadConfigOnSetOnLine {
            get {
                return ResourceManager.GetString("Description_loadConfigOnSetOnLine", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Active la sauvegarde dans un fichier textes des incidents de communication..
        /// </summary>
        internal static string Description_loggingEnabled {
            get {
                return ResourceManager.GetString("Description_loggingEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le texte associé à l&apos;erreur sur la méthode &quot;${m}&quot;..
        /// </summary>
        internal static string Description_OnErrorOnUseMethode {
            get {
                return ResourceManager.GetString("Description_OnErrorOnUseMethode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le texte associé à l&apos;erreur sur la méthode &quot;${p}&quot;..
        /// </summary>
        internal static string Description_OnErrorOnWriteProperty {
            get {
                return ResourceManager.GetString("Description_OnErrorOnWriteProperty", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à 
        /// Le nom du fichier de doivent des adresses ouvers en mode &quot;série&quot;.
        /// 
        /// Si le nom du fichier se tourve dans le répertoire courant il apparaitra sous la forme &quot;ports.txt&quot;.
        /// Sinon il apparaitra sous la forme &quot;D:/2009/ports.txt&quot; ou &quot;../../ports.txt&quot;.
        ///.
        /// </summary>
        internal static string Description_portsAddress {
            get {
                return ResourceManager.GetString("Description_portsAddress", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Liste des adresses &quot;série&quot; qui ne pourront pas être ouvertes..
        /// </summary>
        internal static string Description_portsDisabled {
            get {
                return ResourceManager.GetString("Description_portsDisabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Liste des adresses &quot;série&quot; qui pourront être ouvertes. Défault &quot;all&quot;..
        /// </summary>
        internal static string Description_portsEnabled {
            get {
                return ResourceManager.GetString("Description_portsEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à les protocoles qui sont disponibles..
        /// </summary>
        internal static string Description_protocolesEnabled {
            get {
                return ResourceManager.GetString("Description_protocolesEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sauvegarde la config actuelle dans le fichier de sauvegarde du protocole..
        /// </summary>
        internal static string Description_saveConfigToConfigFile {
            get {
                return ResourceManager.GetString("Description_saveConfigToConfigFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à La liste des produits actuellement disponible &quot;BTREE&quot;, &quot;RTPLC&quot;,  &quot;COMTYPING&quot;, ...
        /// </summary>
        internal static string Description_typesModuleEnabled {
            get {
                return ResourceManager.GetString("Description_typesModuleEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Renvoi la version du protocole sous la forme x.y.z.w..
        /// </summary>
        internal static string Description_version {
            get {
                return ResourceManager.GetString("Description_version", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à 
        /// Définie le temps de rafraichissement des données en mode &quot;asynchronous&quot;.
        /// Attention ce temps ne peut pas être inférieur à 100ms..
        /// </summary>
        internal static string Description_visualComponentsRefreshPeriod {
            get {
                return ResourceManager.GetString("Description_visualComponentsRefreshPeriod", resourceCulture);
            }
        }
    }
}

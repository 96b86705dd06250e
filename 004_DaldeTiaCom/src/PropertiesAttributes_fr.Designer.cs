namespace DaldeTia.Com {
    using System;
    
    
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
    internal class PropertiesAttributes_fr {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal PropertiesAttributes_fr() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("DaldeTia.Com.PropertiesAttributes_fr", typeof(PropertiesAttributes_fr).Assembly);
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
        ///   Recherche une chaîne localisée semblable à &quot;Erreurs&quot;.
        /// </summary>
        internal static string Category_error {
            get {
                return ResourceManager.GetString("Category_error", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Fichier de configuration&quot;.
        /// </summary>
        internal static string Category_fichier_configuration {
            get {
                return ResourceManager.GetString("Category_fichier_configuration", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Paramètres de communication&quot;.
        /// </summary>
        internal static string Category_parametres_communication {
            get {
                return ResourceManager.GetString("Category_parametres_communication", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Sauvegarde de la configuration courante&quot;.
        /// </summary>
        internal static string Category_parametres_logging {
            get {
                return ResourceManager.GetString("Category_parametres_logging", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Fréquence de rafraichissement&quot;.
        /// </summary>
        internal static string Category_rafraichissement {
            get {
                return ResourceManager.GetString("Category_rafraichissement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Choix des vitesses de communication possibles&quot;.
        /// </summary>
        internal static string Description_baudratesCanEnabled {
            get {
                return ResourceManager.GetString("Description_baudratesCanEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Choix des vitesses de communication possibles&quot;.
        /// </summary>
        internal static string Description_baudratesEnabled {
            get {
                return ResourceManager.GetString("Description_baudratesEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Nom du fichier de configuration &quot;.
        /// </summary>
        internal static string Description_configFileName {
            get {
                return ResourceManager.GetString("Description_configFileName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Erreur de lecture du fichier de configuration&quot;.
        /// </summary>
        internal static string Description_configFileReport {
            get {
                return ResourceManager.GetString("Description_configFileReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Chaine décrivant la configuration courante et l&apos;état des modules&quot;.
        /// </summary>
        internal static string Description_configModules {
            get {
                return ResourceManager.GetString("Description_configModules", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Le nom du fichier de configuration dans lequel doit être sauvegardée la configuration courante&quot;.
        /// </summary>
        internal static string Description_configSaveFileName {
            get {
                return ResourceManager.GetString("Description_configSaveFileName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Adresse de groupe communes à tous les modules&quot;.
        /// </summary>
        internal static string Description_groupAddress {
            get {
                return ResourceManager.GetString("Description_groupAddress", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Indique si le VCP est actif ou non. Non actif par défaut&quot;.
        /// </summary>
        internal static string Description_isOnLine {
            get {
                return ResourceManager.GetString("Description_isOnLine", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Indique si la configuration doit être chargée à l&apos;activation du VCP&quot;.
        /// </summary>
        internal static string Description_loadConfigFromConfigFile {
            get {
                return ResourceManager.GetString("Description_loadConfigFromConfigFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Indique si la configuration doit être chargée à l&apos;activation du VCP&quot;.
        /// </summary>
        internal static string Description_loadConfigOnSetOnLine {
            get {
                return ResourceManager.GetString("Description_loadConfigOnSetOnLine", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Indique si la configuration doit être sauvegardée à la désactivation du VCP&quot;.
        /// </summary>
        internal static string Description_loggingEnabled {
            get {
                return ResourceManager.GetString("Description_loggingEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Liste des messages d&apos;erreur générer par le VCP&quot;.
        /// </summary>
        internal static string Description_OnErrorOnUseMethode {
            get {
                return ResourceManager.GetString("Description_OnErrorOnUseMethode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Liste des messages d&apos;erreur générer par le VCP&quot;.
        /// </summary>
        internal static string Description_OnErrorOnWriteProperty {
            get {
                return ResourceManager.GetString("Description_OnErrorOnWriteProperty", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Le port pour la communication, PC (nom du port)&quot;.
        /// </summary>
        internal static string Description_portsAddress {
            get {
                return ResourceManager.GetString("Description_portsAddress", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Choix de(s) port(s) interdit(s)&quot;.
        /// </summary>
        internal static string Description_portsDisabled {
            get {
                return ResourceManager.GetString("Description_portsDisabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Choix de(s) port(s) autorisé(s)&quot;.
        /// </summary>
        internal static string Description_portsEnabled {
            get {
                return ResourceManager.GetString("Description_portsEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Choix des protocoles autorisés&quot;.
        /// </summary>
        internal static string Description_protocolesEnabled {
            get {
                return ResourceManager.GetString("Description_protocolesEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Indique si la configuration doit être sauvegardée à la désactivation du VCP&quot;.
        /// </summary>
        internal static string Description_saveConfigToConfigFile {
            get {
                return ResourceManager.GetString("Description_saveConfigToConfigFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Choix des dispositifs supportés&quot;.
        /// </summary>
        internal static string Description_typesModuleEnabled {
            get {
                return ResourceManager.GetString("Description_typesModuleEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Version du VCP&quot;.
        /// </summary>
        internal static string Description_version {
            get {
                return ResourceManager.GetString("Description_version", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Fréquence de rafraichisement des composants visuels&quot;.
        /// </summary>
        internal static string Description_visualComponentsRefreshPeriod {
            get {
                return ResourceManager.GetString("Description_visualComponentsRefreshPeriod", resourceCulture);
            }
        }
    }
}

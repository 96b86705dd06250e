namespace DaldeTia.Com {
    /// <summary>
    ///   Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    /// </summary>
    // Cette classe a été générée automatiquement par la classe StronglyTypedResourceBuilder
    // à l'aide d'un outil, tel que ResGen ou Visual Studio.
    // Pour ajouter ou supprimer un membre, modifiez le fichier .ResX, puis exécutez ResGen
    // avec l'option /str ou régénérez votre projet VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class DefautsProperties {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal DefautsProperties() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("DaldeTia.Com.DefautsProperties", typeof(DefautsProperties).Assembly);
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
        
        internal static string str_baudratesCanEnabled_0 {
            get {
                return ResourceManager.GetString("str_baudratesCanEnabled_0", resourceCulture);
            }
        }
        
        internal static string str_baudratesCanEnabled_1 {
            get {
                return ResourceManager.GetString("str_baudratesCanEnabled_1", resourceCulture);
            }
        }
        
        internal static string str_baudratesCanEnabled_2 {
            get {
                return ResourceManager.GetString("str_baudratesCanEnabled_2", resourceCulture);
            }
        }
        
        internal static string str_baudratesCanEnabled_3 {
            get {
                return ResourceManager.GetString("str_baudratesCanEnabled_3", resourceCulture);
            }
        }
        
        internal static string str_baudratesEnabled_0 {
            get {
                return ResourceManager.GetString("str_baudratesEnabled_0", resourceCulture);
            }
        }
        
        internal static string str_baudratesEnabled_1 {
            get {
                return ResourceManager.GetString("str_baudratesEnabled_1", resourceCulture);
            }
        }
        
        internal static string str_baudratesEnabled_2 {
            get {
                return ResourceManager.GetString("str_baudratesEnabled_2", resourceCulture);
            }
        }
        
        internal static string str_baudratesEnabled_3 {
            get {
                return ResourceManager.GetString("str_baudratesEnabled_3", resourceCulture);
            }
        }
        
        internal static string str_configFileName_0 {
            get {
                return ResourceManager.GetString("str_configFileName_0", resourceCulture);
            }
        }
        
        internal static string str_configFileName_1 {
            get {
                return ResourceManager.GetString("str_configFileName_1", resourceCulture);
            }
        }
        
        internal static string str_configFileName_2 {
            get {
                return ResourceManager.GetString("str_configFileName_2", resourceCulture);
            }
        }
        
        internal static string str_configFileName_3 {
            get {
                return ResourceManager.GetString("str_configFileName_3", resourceCulture);
            }
        }
        
        internal static string str_configModules_0 {
            get {
                return ResourceManager.GetString("str_configModules_0", resourceCulture);
            }
        }
        
        internal static string str_configModules_1 {
            get {
                return ResourceManager.GetString("str_configModules_1", resourceCulture);
            }
        }
        
        internal static string str_configModules_2 {
            get {
                return ResourceManager.GetString("str_configModules_2", resourceCulture);
            }
        }
        
        internal static string str_configModules_3 {
            get {
                return ResourceManager.GetString("str_configModules_3", resourceCulture);
            }
        }
        
        internal static string str_configSaveFileName_0 {
            get {
                return ResourceManager.GetString("str_configSaveFileName_0", resourceCulture);
            }
        }
        
        internal static string str_configSaveFileName_1 {
            get {
                return ResourceManager.GetString("str_configSaveFileName_1", resourceCulture);
            }
        }
        
        internal static string str_configSaveFileName_2 {
            get {
                return ResourceManager.GetString("str_configSaveFileName_2", resourceCulture);
            }
        }
        
        internal static string str_configSaveFileName_3 {
            get {
                return ResourceManager.GetString("str_configSaveFileName_3", resourceCulture);
            }
        }
        
        internal static string str_groupAddress_0 {
            get {
                return ResourceManager.GetString("str_groupAddress_0", resourceCulture);
            }
        }
        
        internal static string str_groupAddress_1 {
            get {
                return ResourceManager.GetString("str_groupAddress_1", resourceCulture);
            }
        }
        
        internal static string str_groupAddress_2 {
            get {
                return ResourceManager.GetString("str_groupAddress_2", resourceCulture);
            }
        }
        
        internal static string str_groupAddress_3 {
            get {
                return ResourceManager.GetString("str_groupAddress_3", resourceCulture);
            }
        }
        
        internal static string str_loadConfigFromConfigFile1_0 {
            get {
                return ResourceManager.GetString("str_loadConfigFromConfigFile1_0", resourceCulture);
            }
        }
        
        internal static string str_loadConfigFromConfigFile1_1 {
            get {
                return ResourceManager.GetString("str_loadConfigFromConfigFile1_1", resourceCulture);
            }
        }
        
        internal static string str_loadConfigFromConfigFile1_2 {
            get {
                return ResourceManager.GetString("str_loadConfigFromConfigFile1_2", resourceCulture);
            }
        }
        
        internal static string str_loadConfigFromConfigFile1_3 {
            get {
                return ResourceManager.GetString("str_loadConfigFromConfigFile1_3", resourceCulture);
            }
        }
        
        internal static string str_loadConfigFromConfigFile2_0 {
            get {
                return ResourceManager.GetString("str_loadConfigFromConfigFile2_0", resourceCulture);
            }
        }
        
        internal static string str_loadConfigFromConfigFile2_1 {
            get {
                return ResourceManager.GetString("str_loadConfigFromConfigFile2_1", resourceCulture);
            }
        }
        
        internal static string str_loadConfigFromConfigFile2_2 {
            get {
                return ResourceManager.GetString("str_loadConfigFromConfigFile2_2", resourceCulture);
            }
        }
        
        internal static string str_loadConfigFromConfigFile2_3 {
            get {
                return ResourceManager.GetString("str_loadConfigFromConfigFile2_3", resourceCulture);
            }
        }
        
        internal static string str_portsAddress_0 {
            get {
                return ResourceManager.GetString("str_portsAddress_0", resourceCulture);
            }
        }
        
        internal static string str_portsAddress_1 {
            get {
                return ResourceManager.GetString("str_portsAddress_1", resourceCulture);
            }
        }
        
        internal static string str_portsAddress_2 {
            get {
                return ResourceManager.GetString("str_portsAddress_2", resourceCulture);
            }
        }
        
        internal static string str_portsAddress_3 {
            get {
                return ResourceManager.GetString("str_portsAddress_3", resourceCulture);
            }
        }
        
        internal static string str_portsDisabled_0 {
            get {
                return ResourceManager.GetString("str_portsDisabled_0", resourceCulture);
            }
        }
        
        internal static string str_portsDisabled_1 {
            get {
                return ResourceManager.GetString("str_portsDisabled_1", resourceCulture);
            }
        }
        
        internal static string str_portsDisabled_2 {
            get {
                return ResourceManager.GetString("str_portsDisabled_2", resourceCulture);
            }
        }
        
        internal static string str_portsDisabled_3 {
            get {
                return ResourceManager.GetString("str_portsDisabled_3", resourceCulture);
            }
        }
        
        internal static string str_portsEnabled_0 {
            get {
                return ResourceManager.GetString("str_portsEnabled_0", resourceCulture);
            }
        }
        
        internal static string str_portsEnabled_1 {
            get {
                return ResourceManager.GetString("str_portsEnabled_1", resourceCulture);
            }
        }
        
        internal static string str_portsEnabled_2 {
            get {
                return ResourceManager.GetString("str_portsEnabled_2", resourceCulture);
            }
        }
        
        internal static string str_portsEnabled_3 {
            get {
                return ResourceManager.GetString("str_portsEnabled_3", resourceCulture);
            }
        }
        
        internal static string str_protocolesEnabled_0 {
            get {
                return ResourceManager.GetString("str_protocolesEnabled_0", resourceCulture);
            }
        }
        
        internal static string str_protocolesEnabled_1 {
            get {
                return ResourceManager.GetString("str_protocolesEnabled_1", resourceCulture);
            }
        }
        
        internal static string str_protocolesEnabled_2 {
            get {
                return ResourceManager.GetString("str_protocolesEnabled_2", resourceCulture);
            }
        }
        
        internal static string str_protocolesEnabled_3 {
            get {
                return ResourceManager.GetString("str_protocolesEnabled_3", resourceCulture);
            }
        }
        
        internal static string str_saveConfigToConfigFile_0 {
            get {
                return ResourceManager.GetString("str_saveConfigToConfigFile_0", resourceCulture);
            }
        }
        
        internal static string str_saveConfigToConfigFile_1 {
            get {
                return ResourceManager.GetString("str_saveConfigToConfigFile_1", resourceCulture);
            }
        }
        
        internal static string str_saveConfigToConfigFile_2 {
            get {
                return ResourceManager.GetString("str_saveConfigToConfigFile_2", resourceCulture);
            }
        }
        
        internal static string str_saveConfigToConfigFile_3 {
            get {
                return ResourceManager.GetString("str_saveConfigToConfigFile_3", resourceCulture);
            }
        }
        
        internal static string str_typesModuleEnabled_0 {
            get {
                return ResourceManager.GetString("str_typesModuleEnabled_0", resourceCulture);
            }
        }
        
        internal static string str_typesModuleEnabled_1 {
            get {
                return ResourceManager.GetString("str_typesModuleEnabled_1", resourceCulture);
            }
        }
        
        internal static string str_typesModuleEnabled_2 {
            get {
                return ResourceManager.GetString("str_typesModuleEnabled_2", resourceCulture);
            }
        }
        
        internal static string str_typesModuleEnabled_3 {
            get {
                return ResourceManager.GetString("str_typesModuleEnabled_3", resourceCulture);
            }
        }
        
        internal static string str_visualComponentsRefreshPeriod_0 {
            get {
                return ResourceManager.GetString("str_visualComponentsRefreshPeriod_0", resourceCulture);
            }
        }
        
        internal static string str_visualComponentsRefreshPeriod_1 {
            get {
                return ResourceManager.GetString("str_visualComponentsRefreshPeriod_1", resourceCulture);
            }
        }
        
        internal static string str_visualComponentsRefreshPeriod_2 {
            get {
                return ResourceManager.GetString("str_visualComponentsRefreshPeriod_2", resourceCulture);
            }
        }
        
        internal static string str_visualComponentsRefreshPeriod_3 {
            get {
                return ResourceManager.GetString("str_visualComponentsRefreshPeriod_3", resourceCulture);
            }
        }
    }
}

/*
 * Turns a numeric message code into a group of four localized strings. The caller passes one of
 * the public code constants to GetString. GetString checks the name of the current thread's
 * culture and picks a string source: the DefautsProperties_fr properties when the name is "fr-FR",
 * and the resource-backed DefautsProperties properties for every other culture. In both sources
 * each code maps to the four strings whose names share one stem and end in _0 through _3.
 */
using System.Threading;

namespace DaldeTia.Com
{
    /// <summary>
    /// Holds the code constants and the lookup method. GetString is static and keeps no state, so
    /// the class needs no instance.
    /// </summary>
    public class DefautProperties
    {
        #region error code variables

        /// <summary>
        /// Codes run from 1 to 15 with no gaps, and each is used as a case label in both branches
        /// of GetString. Values must stay distinct, because a duplicated value would produce
        /// duplicate case labels that do not compile. A new code needs a matching case in both
        /// branches, or it returns four empty strings.
        /// </summary>
        public const int N_baudratesEnabled = 1;
        public const int N_baudratesCanEnabled = 2;
        public const int N_protocolesEnabled = 3;
        public const int N_typesModuleEnabled = 4;
        public const int N_portsEnabled = 5;
        public const int N_portsDisabled = 6;
        public const int N_portsAddress = 7;
        public const int N_groupAddress = 8;
        public const int N_configModules = 9;
        public const int N_configFileName = 10;
        public const int N_configSaveFileName = 11;
        /// <summary>
        /// The two load codes each have their own string group, selected by the 1 or 2 before the
        /// _0 to _3 suffix.
        /// </summary>
        public const int N_loadConfigFromConfigFile1 = 12;
        public const int N_loadConfigFromConfigFile2 = 13;
        public const int N_saveConfigToConfigFile = 14;
        public const int N_visualComponentsRefreshPeriod = 15;

        #endregion

        #region methods

        /// <summary>
        /// Returns a new four-element array on every call, so a caller may change it freely. The
        /// array is never null, whatever num_err is. For example, num_err 7 under culture "en-US"
        /// goes to the default branch and returns DefautsProperties.str_portsAddress_0 through
        /// str_portsAddress_3, in that order.
        /// </summary>
        internal static string[] GetString(int num_err)
        {
            // The match is an exact string comparison on CurrentCulture.Name. Only "fr-FR" selects
            // French text, while "fr-CA", "fr-BE" and the invariant culture (whose name is empty)
            // all go to the default branch. The test uses CurrentCulture, not CurrentUICulture.
            switch (System.Threading.Thread.CurrentThread.CurrentCulture.Name)
            {
                case "fr-FR":

                    // Every case in this inner switch returns, including its default. That is why
                    // the "fr-FR" section can end without a break. A case added here that does not
                    // return would make the section fall through, which C# rejects at compile
                    // time.
                    switch (num_err)
                    {
                        #region erreurs

                        case N_baudratesEnabled:

                            // Index 0 to 3 in the returned array always matches the _0 to _3
                            // suffix of the property read, and the French and default branches
                            // keep the same order for each code.
                            return new string[4] { DefautsProperties_fr.str_baudratesEnabled_0, DefautsProperties_fr.str_baudratesEnabled_1, DefautsProperties_fr.str_baudratesEnabled_2, DefautsProperties_fr.str_baudratesEnabled_3 };

                        case N_baudratesCanEnabled:

                            return new string[4] { DefautsProperties_fr.str_baudratesCanEnabled_0, DefautsProperties_fr.str_baudratesCanEnabled_1, DefautsProperties_fr.str_baudratesCanEnabled_2, DefautsProperties_fr.str_baudratesCanEnabled_3 };

                        case N_protocolesEnabled:

                            return new string[4] { DefautsProperties_fr.str_protocolesEnabled_0, DefautsProperties_fr.str_protocolesEnabled_1, DefautsProperties_fr.str_protocolesEnabled_2, DefautsProperties_fr.str_protocolesEnabled_3 };

                        case N_typesModuleEnabled:

                            return new string[4] { DefautsProperties_fr.str_typesModuleEnabled_0, DefautsProperties_fr.str_typesModuleEnabled_1, DefautsProperties_fr.str_typesModuleEnabled_2, DefautsProperties_fr.str_typesModuleEnabled_3 };

                        case N_portsEnabled:

                            return new string[4] { DefautsProperties_fr.str_portsEnabled_0, DefautsProperties_fr.str_portsEnabled_1, DefautsProperties_fr.str_portsEnabled_2, DefautsProperties_fr.str_portsEnabled_3 };

                        case N_portsDisabled:

                            return new string[4] { DefautsProperties_fr.str_portsDisabled_0, DefautsProperties_fr.str_portsDisabled_1, DefautsProperties_fr.str_portsDisabled_2, DefautsProperties_fr.str_portsDisabled_3 };

                        case N_portsAddress:

                            return new string[4] { DefautsProperties_fr.str_portsAddress_0, DefautsProperties_fr.str_portsAddress_1, DefautsProperties_fr.str_portsAddress_2, DefautsProperties_fr.str_portsAddress_3 };

                        case N_groupAddress:

                            return new string[4] { DefautsProperties_fr.str_groupAddress_0, DefautsProperties_fr.str_groupAddress_1, DefautsProperties_fr.str_groupAddress_2, DefautsProperties_fr.str_groupAddress_3 };

                        case N_configModules:

                            return new string[4] { DefautsProperties_fr.str_configModules_0, DefautsProperties_fr.str_configModules_1, DefautsProperties_fr.str_configModules_2, DefautsProperties_fr.str_configModules_3 };

                        case N_configFileName:

                            return new string[4] { DefautsProperties_fr.str_configFileName_0, DefautsProperties_fr.str_configFileName_1, DefautsProperties_fr.str_configFileName_2, DefautsProperties_fr.str_configFileName_3 };

                        case N_configSaveFileName:

                            return new string[4] { DefautsProperties_fr.str_configSaveFileName_0, DefautsProperties_fr.str_configSaveFileName_1, DefautsProperties_fr.str_configSaveFileName_2, DefautsProperties_fr.str_configSaveFileName_3 };

                        case N_loadConfigFromConfigFile1:

                            return new string[4] { DefautsProperties_fr.str_loadConfigFromConfigFile1_0, DefautsProperties_fr.str_loadConfigFromConfigFile1_1, DefautsProperties_fr.str_loadConfigFromConfigFile1_2, DefautsProperties_fr.str_loadConfigFromConfigFile1_3 };

                        case N_loadConfigFromConfigFile2:

                            return new string[4] { DefautsProperties_fr.str_loadConfigFromConfigFile2_0, DefautsProperties_fr.str_loadConfigFromConfigFile2_1, DefautsProperties_fr.str_loadConfigFromConfigFile2_2, DefautsProperties_fr.str_loadConfigFromConfigFile2_3 };

                        case N_saveConfigToConfigFile:

                            return new string[4] { DefautsProperties_fr.str_saveConfigToConfigFile_0, DefautsProperties_fr.str_saveConfigToConfigFile_1, DefautsProperties_fr.str_saveConfigToConfigFile_2, DefautsProperties_fr.str_saveConfigToConfigFile_3 };

                        case N_visualComponentsRefreshPeriod:

                            return new string[4] { DefautsProperties_fr.str_visualComponentsRefreshPeriod_0, DefautsProperties_fr.str_visualComponentsRefreshPeriod_1, DefautsProperties_fr.str_visualComponentsRefreshPeriod_2, DefautsProperties_fr.str_visualComponentsRefreshPeriod_3 };

                        // Codes outside 1 to 15, such as 0, negatives or 16, return four empty
                        // strings instead of throwing. A caller cannot tell an unknown code from
                        // empty text by the result alone.
                        default:
                            return new string[4] { "", "", "", "" };

                            #endregion
                    }
                // Each DefautsProperties getter reads from its ResourceManager using the class's
                // Culture value. When that value is null, the ResourceManager falls back to the
                // thread's CurrentUICulture. So the language of the text here can differ from the
                // culture tested above. Example: CurrentCulture "de-DE" with CurrentUICulture
                // "fr-FR" takes this branch, yet any French satellite resources would still be
                // used.
                default:

                    // This switch mirrors the French one case for case, and every path in it
                    // returns as well. Keep the two lists in step when adding or renaming codes.
                    switch (num_err)
                    {
                        #region erreurs

                        case N_baudratesEnabled:

                            // ResourceManager.GetString returns null for a key it cannot find. An
                            // element of the returned array can therefore be null even though the
                            // array itself is not.
                            return new string[4] { DefautsProperties.str_baudratesEnabled_0, DefautsProperties.str_baudratesEnabled_1, DefautsProperties.str_baudratesEnabled_2, DefautsProperties.str_baudratesEnabled_3 };

                        case N_baudratesCanEnabled:

                            return new string[4] { DefautsProperties.str_baudratesCanEnabled_0, DefautsProperties.str_baudratesCanEnabled_1, DefautsProperties.str_baudratesCanEnabled_2, DefautsProperties.str_baudratesCanEnabled_3 };

                        case N_protocolesEnabled:

                            return new string[4] { DefautsProperties.str_protocolesEnabled_0, DefautsProperties.str_protocolesEnabled_1, DefautsProperties.str_protocolesEnabled_2, DefautsProperties.str_protocolesEnabled_3 };

                        case N_typesModuleEnabled:

                            return new string[4] { DefautsProperties.str_typesModuleEnabled_0, DefautsProperties.str_typesModuleEnabled_1, DefautsProperties.str_typesModuleEnabled_2, DefautsProperties.str_typesModuleEnabled_3 };

                        case N_portsEnabled:

                            return new string[4] { DefautsProperties.str_portsEnabled_0, DefautsProperties.str_portsEnabled_1, DefautsProperties.str_portsEnabled_2, DefautsProperties.str_portsEnabled_3 };

                        case N_portsDisabled:

                            return new string[4] { DefautsProperties.str_portsDisabled_0, DefautsProperties.str_portsDisabled_1, DefautsProperties.str_portsDisabled_2, DefautsProperties.str_portsDisabled_3 };

                        case N_portsAddress:

                            return new string[4] { DefautsProperties.str_portsAddress_0, DefautsProperties.str_portsAddress_1, DefautsProperties.str_portsAddress_2, DefautsProperties.str_portsAddress_3 };

                        case N_groupAddress:

                            return new string[4] { DefautsProperties.str_groupAddress_0, DefautsProperties.str_groupAddress_1, DefautsProperties.str_groupAddress_2, DefautsProperties.str_groupAddress_3 };

                        case N_configModules:

                            return new string[4] { DefautsProperties.str_configModules_0, DefautsProperties.str_configModules_1, DefautsProperties.str_configModules_2, DefautsProperties.str_configModules_3 };

                        case N_configFileName:

                            return new string[4] { DefautsProperties.str_configFileName_0, DefautsProperties.str_configFileName_1, DefautsProperties.str_configFileName_2, DefautsProperties.str_configFileName_3 };

                        case N_configSaveFileName:

                            return new string[4] { DefautsProperties.str_configSaveFileName_0, DefautsProperties.str_configSaveFileName_1, DefautsProperties.str_configSaveFileName_2, DefautsProperties.str_configSaveFileName_3 };

                        case N_loadConfigFromConfigFile1:

                            return new string[4] { DefautsProperties.str_loadConfigFromConfigFile1_0, DefautsProperties.str_loadConfigFromConfigFile1_1, DefautsProperties.str_loadConfigFromConfigFile1_2, DefautsProperties.str_loadConfigFromConfigFile1_3 };

                        case N_loadConfigFromConfigFile2:

                            return new string[4] { DefautsProperties.str_loadConfigFromConfigFile2_0, DefautsProperties.str_loadConfigFromConfigFile2_1, DefautsProperties.str_loadConfigFromConfigFile2_2, DefautsProperties.str_loadConfigFromConfigFile2_3 };

                        case N_saveConfigToConfigFile:

                            return new string[4] { DefautsProperties.str_saveConfigToConfigFile_0, DefautsProperties.str_saveConfigToConfigFile_1, DefautsProperties.str_saveConfigToConfigFile_2, DefautsProperties.str_saveConfigToConfigFile_3 };

                        case N_visualComponentsRefreshPeriod:

                            // Code 15 is the highest defined value, so any larger number reaches
                            // the default below.
                            return new string[4] { DefautsProperties.str_visualComponentsRefreshPeriod_0, DefautsProperties.str_visualComponentsRefreshPeriod_1, DefautsProperties.str_visualComponentsRefreshPeriod_2, DefautsProperties.str_visualComponentsRefreshPeriod_3 };

                        default:
                            // Same fallback as in the French branch: four empty strings, and never
                            // null elements.
                            return new string[4] { "", "", "", "" };


                            #endregion
                    }
            }
        }

        #endregion
    }
}

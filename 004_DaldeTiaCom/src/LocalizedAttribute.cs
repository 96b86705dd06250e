/*
 * Resolves category and description text for properties from resource keys, reading the French
 * resource set only when the current thread culture name is exactly fr-FR, and the default set
 * otherwise.
 */
using System;
using System.Threading;
using System.ComponentModel;

namespace DaldeTia.Com
{
    [AttributeUsage(AttributeTargets.All)]
    class LocalizedCategoryAttribute : CategoryAttribute
    {
        public LocalizedCategoryAttribute(string key)
            : base(key)
        {
        }

        /// <summary>
        /// Receives the key given to the constructor; a key absent from the chosen set makes
        /// GetString return null.
        /// </summary>
        protected override string GetLocalizedString(string value)
        {
            if (Thread.CurrentThread.CurrentCulture.Name == "fr-FR")
                return PropertiesAttributes_fr.ResourceManager.GetString(value);
            else
                return PropertiesAttributes.ResourceManager.GetString(value);
        }

    }

    [AttributeUsage(AttributeTargets.All)]
    class LocalizedDescriptionAttribute : DescriptionAttribute
    {
        public LocalizedDescriptionAttribute(string key)
            : base(Localize(key))
        {
        }

        /// <summary>
        /// Evaluated before the base constructor runs, so the culture at attribute creation fixes
        /// the description text.
        /// </summary>
        static string Localize(string key)
        {
            if (Thread.CurrentThread.CurrentCulture.Name == "fr-FR")
                return PropertiesAttributes_fr.ResourceManager.GetString(key);
            else
                return PropertiesAttributes.ResourceManager.GetString(key);
        }
    }
}

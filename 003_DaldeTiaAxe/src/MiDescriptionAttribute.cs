/*
 * Supplies property descriptions in French or English: each use of the attribute builds resource
 * managers for both languages and stores the text found under the given key, chosen by the current
 * UI culture.
 */
using System;
using System.Text;
using System.ComponentModel;
using System.Resources;
using System.Reflection;
using System.Globalization;
using System.Threading;
 
namespace DaldeTia.Axe
{
    [AttributeUsage(AttributeTargets.All, Inherited = false, AllowMultiple = true)]
    internal class MiDescriptionAttribute : DescriptionAttribute
    {
        static ResourceManager rm_fr;
        static ResourceManager rm_en;
        public MiDescriptionAttribute(string text)
        {
            rm_fr = new ResourceManager("DaldeTia.Axe.Resources.Fr.DataFr", Assembly.GetExecutingAssembly());
            rm_en = new ResourceManager("DaldeTia.Axe.Resources.En.DataEng", Assembly.GetExecutingAssembly());
            DescriptionValue = Localize(text);
        }

        private string Localize(string text)
        {
            CultureInfo cur = Thread.CurrentThread.CurrentUICulture;

            // Every culture other than French falls back to English; a key missing from the chosen
            // resources makes GetString return null.
            if (cur.TwoLetterISOLanguageName == "fr")
                return rm_fr.GetString(text);
            else
                return rm_en.GetString(text);
        }
    }
}

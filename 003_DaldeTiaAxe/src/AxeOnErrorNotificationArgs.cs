/*
 * Carries the details of one axis error to event subscribers: an error code, the axis name and
 * address, an error text and the last command. Only this assembly can create or fill an instance,
 * through the internal constructor and Init, while outside code sees read-only properties.
 */
using System;
 
namespace DaldeTia.Axe
{
    #region AxeOnErrorNotification
    public class AxeOnErrorNotificationArgs : System.EventArgs
    {
        private Int32 _code;
        private Int32 _adresse;
        private String _name;
        private String _erreur;
        private String _lastcmde;
        #region Accesseurs
        public Int32 ErrorCode { get { return _code; } }
        public String AxeName { get { return _name; } }
        public Int32 Address { get { return _adresse; } }
        public String ErrorString { get { return _erreur; } }
        public String LastCmde { get { return _lastcmde; } }
        #endregion //Accesseurs
        internal void Init(Int32 code_, Int32 adresse_, String name_, String erreur_, String lastcmde_)
        {
            _code = code_;
            _adresse = adresse_;
            _name = name_;
            _erreur = erreur_;
            _lastcmde = lastcmde_;
        }
        /// <summary>
        /// Starts with zero code and address and empty strings, so no property returns null before
        /// Init is called again.
        /// </summary>
        internal AxeOnErrorNotificationArgs()
        {
            Init(0, 0, "", "", "");
        }
    }
    #endregion //AxeOnErrorNotification
}

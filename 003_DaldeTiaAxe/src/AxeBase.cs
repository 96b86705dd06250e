/*
 * Holds small data types: event arguments carrying a fixed debug text, and two mutable movement
 * records that pair an integer value with a start flag, the second also stamped with the local
 * time it was created.
 */
using System;
using System.Windows.Forms;


namespace DaldeTia.Axe
    {
    /// <summary>
    /// Arguments d'une notification de débogage
    /// </summary>
    public class AxeDebugNotificationArgs : EventArgs
        {
        private string _texte;
        public string Texte { get { return _texte; } }
        /// <summary>
        /// Internal, so only this assembly can create these arguments; with no setter, the text is
        /// fixed once built.
        /// </summary>
        internal AxeDebugNotificationArgs(string texte_) { _texte = texte_; }
        }
    /// <summary>
    /// Classe permettant de gérer une information de mouvement
    /// </summary>
    public class MouvementInfo
        {
        private int _value = 0;
        private bool _start = false;

        public MouvementInfo(int value_, bool start_)
            {
            _value = value_;
            _start = start_;
            }
        public int Valeur { get { return _value; } set { _value = value; } }
        public bool Start { get { return _start; } set { _start = value; } }
        }
    /// <summary>
    /// Classe permettant de gérer une information de mouvement daté
    /// </summary>
    public class MouvementInfoDate
        {
        private int _value = 0;
        private bool _start = false;

        /// <summary>
        /// The constructor overwrites this with a fresh DateTime.Now, so the stamp is the local
        /// time of construction.
        /// </summary>
        private DateTime _dt = DateTime.Now;

        public MouvementInfoDate(int value_, bool start_)
            {
            _value = value_;
            _start = start_;
            _dt = DateTime.Now;
            }
        public int Valeur { get { return _value; } set { _value = value; } }
        public bool Start { get { return _start; } set { _start = value; } }

        /// <summary>
        /// Settable, so a caller can replace the creation stamp.
        /// </summary>
        public DateTime Ref { get { return _dt; } set { _dt = value; } }
        }
    }

/*
 * Defines the DMAC23 axis component, which keeps DMac17's torque-ratio parameter and changes only
 * the identification and the list of accepted type names.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;
using System.Drawing;

namespace DaldeTia.Axe
{
    #region DMAC 23
    [ToolboxBitmapAttribute(typeof(DMac23), "Icones.dmac23.ico")]
    public class DMac23 : DMac17
    {
        #region Constructeurs
        /// <summary>
        /// The implicit DMac17() base constructor has already tagged the axis and, through virtual
        /// dispatch, run this class's SetData once; myConstructor repeats that to set __dmac23__.
        /// </summary>
        public DMac23()
        {
            
            myConstructor();
            MyAdresse = 0;
        }
        public DMac23(IContainer container)
        {
            container.Add(this);
            myConstructor();
        }
        internal void myConstructor()
        {
            InitializeComponent();
            // Etiquette
            _IdentificationAxe = __dmac23__;
            MyType = "DMAC23";
            SetData(MyType);
            // MyType is "DMAC23" only for the SetData call, then becomes the list's first entry,
            // "DMAC23-1".
            MyType = _infoType_Collector[0].ToString();
        }
        #endregion //Constructeurs
        #region Composants
        private IContainer components;
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
                components.Dispose();
            base.Dispose(disposing);
        }
        private void InitializeComponent()
        {
            components = new Container();
        }
        #endregion //Composants
        #region Methodes
        /// <summary>
        /// DMac17.SetData seeds the torque ratio and adds its own names; the Clear drops those, so
        /// only the six DMAC23 variants remain.
        /// </summary>
        internal override void SetData(String WhoIam)
        {
            base.SetData(WhoIam);
            _infoType_Collector.Clear();
            _infoType_Collector.Add("DMAC23-1");
            _infoType_Collector.Add("DMAC23-1-C");
            _infoType_Collector.Add("DMAC23-1-P");
            _infoType_Collector.Add("DMAC23-2");
            _infoType_Collector.Add("DMAC23-2-C");
            _infoType_Collector.Add("DMAC23-2-P");
        }
        #endregion //Methodes
    }
    #endregion
}

/*
 * Defines the DMAC17 axis component, which adds a torque-ratio parameter to the shared axis base
 * and serves as the base of DMac23 and DMac34. Construction tags the axis, runs the virtual
 * SetData chain and takes MyType from the first accepted type name.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;
using System.Drawing;
 
namespace DaldeTia.Axe
{
    #region DMAC 17
    [ToolboxBitmapAttribute(typeof(DMac17), "Icones.dmac17.ico")]
    public class DMac17 : xMac
    {
        #region Constructeurs
        public DMac17()
        {
            myConstructor();
        }
        public DMac17(IContainer container)
        {
            container.Add(this);
            myConstructor();
        }
        /// <summary>
        /// For a DMac23 or DMac34, the SetData call here already reaches their override, so after
        /// this constructor MyType is their first name, not DMAC17.
        /// </summary>
        private void myConstructor()
        {
            InitializeComponent();
            // Etiquette
            _IdentificationAxe = __dmac17__;
            MyType = "DMAC17";
            SetData(MyType);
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
        /// Seeds the torque ratio before base.SetData, then replaces the base list with the three
        /// DMAC17 names; in DMac23 and DMac34 this runs as their base.SetData call, and they clear
        /// this list again.
        /// </summary>
        internal override void SetData(String WhoIam)
        {
            MyTorqueRatio = "+50";
            base.SetData(WhoIam);
            _infoType_Collector.Clear();
            _infoType_Collector.Add("DMAC17");
            _infoType_Collector.Add("DMAC17-C");
            _infoType_Collector.Add("DMAC17-P");
        }
        #endregion //Methodes
        #region Parametres
        private String MyTorqueRatio;
        [Category("Moving Parameters"),
        DefaultValue("+50"),
        MiDescription("TORQUE_RATIO")]
        public String Torque_Ratio
        {
            get
            {
                if (IsOnLine())
                {
                    if (Process_Get(1, "TRA", ref repProperty, ref CrProperty))
                        MyTorqueRatio = repProperty;
                    else
                        GenereErreur(CrProperty);
                }
                return MyTorqueRatio;
            }
            set
            {
                // Invalid values go to SignalErreur and leave the cache unchanged; valid values
                // are written through Process_Set online, or only cached offline.
                if (CheckForValue("TRA", value))
                {
                    if (IsOnLine())
                    {
                        if (Process_Set(1, "TRA", value, ref CrProperty))
                            MyTorqueRatio = value;
                        else
                            GenereErreur(CrProperty);
                    }
                    else
                        MyTorqueRatio = value;
                }
                else
                    SignalErreur(value,"TORQUE_RATIO");
            }
        }
        #endregion //Parametres
    }
    #endregion
}

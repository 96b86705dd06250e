namespace DaldeTia.Axe {
    using System.Drawing;
    using System.ComponentModel;

    #region BMAC_H

    [ToolboxBitmap(typeof(BMAC_H),  @"Icones.bmac.ico")]
    public class BMAC_H : BMac {
        #region Construction
        public BMAC_H() {
            myConstructor();
        }

        public BMAC_H(IContainer container) {
            container.Add(this);
            myConstructor();
        }

        private void myConstructor() {
            InitializeComponent();
            MyType = "BMAC-H";
            SetData(MyType);
            MyType=this._infoType_Collector[0].ToString() ;
        }
        #endregion


        #region Composants générés par le Concepteur de composants
        /// <summary> 
        /// Variable nécessaire au concepteur.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Nettoyage des ressources utilisées.
        /// </summary>
        protected override void Dispose( bool disposing ) {
            if( disposing ) {
                if(components!=null ) {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        /// <summary> 
        /// Méthode requise pour la prise en charge du concepteur - ne modifiez pas 
        /// le contenu de cette méthode avec l'éditeur de code.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
        }
        #endregion

        #region Ma réserve

        string MyRatedCurrent;

        internal override void SetData(string WhoIam){
            MyRatedCurrent="+7000";

            base.SetData(WhoIam);

            _infoType_Collector.Clear();
            _infoType_Collector.Add("BMAC-H");
        }
        #endregion
        #region Mes Accesseurs

        [MiDescription("RATED_CURRENT")]
		[DefaultValue("+7000")]
        [Category("Moving Parameters")]
		public string Rated_Current{
			get {//"RCU" 
				if (IsOnLine()){
					if (Process_Get(1,"RCU",ref repProperty,ref CrProperty)){
                        MyRatedCurrent = repProperty;
					}else {
						GenereErreur(CrProperty);
					}
				}
                return MyRatedCurrent;
			}
			set	{
                if (CheckForValue("RCU_H", value)) {
                    if (IsOnLine()) {
                        if (Process_Set(1, "RCU", value, ref CrProperty)) {
                            MyRatedCurrent = value;
                        }
                        else {
                            GenereErreur(CrProperty);
                        }
                    }
                    else {
                        MyRatedCurrent = value;
                    }
                }
                else {
                    SignalErreur(value, "RATED_CURRENT");
                }
			}
		}
        #endregion
    }
    #endregion
}

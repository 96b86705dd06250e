/*
 * Decodes an axis status word held as one Int32. Bit masks pick single flags, boolean properties
 * test them, and string properties turn one or two flags into option words such as OFF, ON, POS,
 * NEG, ALL, IN, OUT, STOP or HALT. Set accepts the word as a number or as decimal text. The Detail
 * enum names status items as selectors, as used by the axis classes' Process_Get calls.
 */
using System;
 
namespace DaldeTia.Axe
{
    #region Classe StatusAxe
    internal class StatusAxe
    {
        /// <summary>
        /// Members are numbered from 0 in declaration order, so busy is 0, brake 15, closeloop 16
        /// and last 19; inserting a member renumbers every one after it.
        /// </summary>
        internal enum Detail
        {
            busy = 0,
            _softendmode,
            hardposendmode,
            hardnegendmode,
            softposendstate,
            softnegendstate,
            hardposendstate,
            hardnegendstate,
            hardendsmode,
            inversepolarity,
            optimizecurrent,
            scurve,
            reference,
            power,
            softendsmode,
            brake,
            closeloop,
            endmove,
            standby,
            last
        }
        // Description binaire
        internal const Int32 b_reference = 0x20000000;
        /// <summary>
        /// Each mask holds exactly one bit, for example b_closeloop is bit 27 and b_standbymode bit
        /// 0; the flag properties test (_statut &amp; mask) != 0, so only that bit counts.
        /// </summary>
        internal const Int32 b_closeloop = 0x08000000;
        internal const Int32 b_power = 0x01000000;
        internal const Int32 b_brake = 0x00100000;
        internal const Int32 b_endsoftnegstate = 0x00080000;
        internal const Int32 b_endsoftposstate = 0x00040000;
        internal const Int32 b_endhardnegstate = 0x00020000;
        internal const Int32 b_endhardposstate = 0x00010000;
        internal const Int32 b_outputpolarity = 0x2000;
        internal const Int32 b_inputpolarity = 0x1000;
        internal const Int32 b_scurve = 0x0800;
        internal const Int32 b_endmove = 0x0100;
        internal const Int32 b_endsoftmode = 0x0040;
        internal const Int32 b_endhardnegmode = 0x0020;
        internal const Int32 b_endhardposmode = 0x0010;
        internal const Int32 b_optimizedcurrent = 0x0008;
        internal const Int32 b_standbymode = 0x0001;
        /// <summary>
        /// The raw status word; every property below is recomputed from it on each read, and
        /// nothing derived is stored.
        /// </summary>
        private Int32 _statut;
        #region Chaines
        /// <summary>
        /// Option word tables indexed by flag combinations; their order must match the index
        /// arithmetic in HardEnds, InversePolarity, SoftEnds, EndsMove and the ON/OFF properties.
        /// </summary>
        internal String[] _hardendsarg = { "OFF", "POS", "NEG", "ALL" };
        internal String[] _polarityarg = { "OFF", "IN", "OUT", "ALL" };
        internal String[] _onoffarg = { "OFF", "ON" };
        internal String[] _alloffarg = { "OFF", "ALL" };
        internal String[] _endsmovearg = { "STOP", "HALT" };
        #endregion //Chaines
        #region Constructeurs
        internal StatusAxe(Int32 status_)
        {
            Set(status_);
        }
        #endregion //Constructeurs
        #region Methodes
        /// <summary>
        /// Replaces the whole status word, so no bit of the previous value survives.
        /// </summary>
        internal void Set(Int32 value)
        {
            _statut = value;
            Scan();
        }
        /// <summary>
        /// Accepts only decimal integer text within Int32 range, for example "256" sets the
        /// end-move bit. Hex such as "0x100", empty or null text, or an overflowing number leaves
        /// the current status unchanged.
        /// </summary>
        internal void Set(String value)
        {
            Int32 tmp;
            if (Int32.TryParse(value, out tmp) == true)
            {
                Set(tmp);
                Scan();
            }
        }
        #endregion //Methodes
        #region Accesseurs
        /// <summary>
        /// The highest mask is bit 29, so the sign bit of a negative status never changes any
        /// result.
        /// </summary>
        internal bool PowerMode
        {
            get
            {
                return ((_statut & b_power) != 0 ? true : false);
            }
        }
        internal bool CloseLoopMode
        {
            get
            {
                return ((_statut & b_closeloop) != 0 ? true : false);
            }
        }
        internal bool BrakeMode
        {
            get
            {
                return ((_statut & b_brake) != 0 ? true : false);
            }
        }
        internal bool EndSoftMode
        {
            get
            {
                return ((_statut & b_endsoftmode) != 0 ? true : false);
            }
        }
        internal bool EndHardNegMode
        {
            get
            {
                return ((_statut & b_endhardnegmode) != 0 ? true : false);
            }
        }
        internal bool EndHardPosMode
        {
            get
            {
                return ((_statut & b_endhardposmode) != 0 ? true : false);
            }
        }
        internal bool EndSoftNegState
        {
            get
            {
                return ((_statut & b_endsoftnegstate) != 0 ? true : false);
            }
        }
        internal bool EndSoftPosState
        {
            get
            {
                return ((_statut & b_endsoftposstate) != 0 ? true : false);
            }
        }
        internal bool EndHardNegState
        {
            get
            {
                return ((_statut & b_endhardnegstate) != 0 ? true : false);
            }
        }
        internal bool EndHardPosState
        {
            get
            {
                return ((_statut & b_endhardposstate) != 0 ? true : false);
            }
        }
        internal bool PolarityOutput
        {
            get
            {
                return ((_statut & b_outputpolarity) != 0 ? true : false);
            }
        }
        internal bool PolarityInput
        {
            get
            {
                return ((_statut & b_inputpolarity) != 0 ? true : false);
            }
        }
        internal bool OptimizeCurrent
        {
            get
            {
                return ((_statut & b_optimizedcurrent) != 0 ? true : false);
            }
        }
        internal bool Scurve
        {
            get
            {
                return ((_statut & b_scurve) != 0 ? true : false);
            }
        }
        internal bool ReferenceMode
        {
            get
            {
                return ((_statut & b_reference) != 0 ? true : false);
            }
        }
        internal bool StandBy
        {
            get
            {
                return ((_statut & b_standbymode) != 0 ? true : false);
            }
        }
        internal bool EndsMode_
        {
            get
            {
                return ((_statut & b_endmove) != 0 ? true : false);
            }
        }
        internal String HardEnds
        {
            get
            {
                // The negative limit counts 2 and the positive 1: status 0x30 sets both mode bits,
                // giving index 3 and "ALL"; 0x10 alone gives 1 and "POS"; neither gives "OFF".
                return _hardendsarg[(EndHardNegMode ? 2 : 0) + (EndHardPosMode ? 1 : 0)];
            }
        }
        internal String SoftEnds
        {
            get
            {
                // Only the soft-end mode bit is read, so the result is OFF or ALL and never a
                // one-sided value.
                return _alloffarg[(EndSoftMode ? 1 : 0)];
            }
        }
        internal String InversePolarity
        {
            get
            {
                // Output counts 2 and input 1, so 0x2000 gives "OUT", 0x1000 gives "IN" and 0x3000
                // gives "ALL".
                return _polarityarg[(PolarityOutput ? 2 : 0) + (PolarityInput ? 1 : 0)];
            }
        }
        /// <summary>
        /// These ON/OFF properties each index _onoffarg with one flag: a clear bit gives "OFF" and
        /// a set bit gives "ON".
        /// </summary>
        internal String OptimizedCurrent
        {
            get
            {
                return _onoffarg[(OptimizeCurrent ? 1 : 0)];
            }
        }
        internal String S_curve
        {
            get
            {
                return _onoffarg[(Scurve ? 1 : 0)];
            }
        }
        internal String Reference
        {
            get
            {
                return _onoffarg[(ReferenceMode ? 1 : 0)];
            }
        }
        internal String Power
        {
            get
            {
                return _onoffarg[(PowerMode ? 1 : 0)];
            }
        }
        internal String Brake
        {
            get
            {
                return _onoffarg[(BrakeMode ? 1 : 0)];
            }
        }
        internal String CloseLoop
        {
            get
            {
                return _onoffarg[(CloseLoopMode ? 1 : 0)];
            }
        }
        internal String StandyMode
        {
            get
            {
                return _onoffarg[(StandBy ? 1 : 0)];
            }
        }
        /// <summary>
        /// The end-move bit selects HALT when set and STOP when clear.
        /// </summary>
        internal String EndsMove
        {
            get
            {
                return _endsmovearg[(EndsMode_ ? 1 : 0)];
            }
        }
        #endregion //Accesseurs
        private void Scan()
        {
        }
    }
    #endregion //Classe StatusAxe
}

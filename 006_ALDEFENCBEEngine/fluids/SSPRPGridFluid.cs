using System;
using ALDEFEN.Fluids.SSPRP_Grid;

namespace ALDEFEN.Fluids
{
    /// <summary>
    /// Fluid for stepwise marches: its state is set by the Content/H/P setters, and
    /// TDFRICHT_CHARGEFACTOR evaluates friction, heat transfer and stretching factor of one channel
    /// (mass flow MassFlow) at that state. Channel(m) gives a copy for one channel of flow m.
    /// </summary>
    public class SSPRPGridFluid : Fluid
    {
        private double h = double.NaN, p = double.NaN;

        public SSPRPGridFluid(string name) : base(name) { }
        public SSPRPGridFluid(string name, double concentration) : base(name, concentration) { }
        private SSPRPGridFluid(SSPRPGridFluid source) : base(source) { Content = source.Content; h = source.h; p = source.p; }

        /// <summary>Which pair the H and P setters describe (HP: enthalpy J/kg and pressure Pa).</summary>
        public PVContentEnum Content { get; set; }

        /// <summary>Enthalpy of the next state, J/kg.</summary>
        public double H
        {
            set { h = value; if (!double.IsNaN(p)) HP(h, p); }
        }

        /// <summary>Pressure of the next state, Pa; the state is set once both values are known.</summary>
        public double P
        {
            set { p = value; if (!double.IsNaN(h)) HP(h, p); }
        }

        /// <summary>Saturated vapour (dew point) at the current pressure.</summary>
        public FluidState DryState
        {
            get
            {
                if (!CanBoil) return new FluidState(Temperature, Pressure, Enthalpy, 0);
                return new FluidState(DewTemperature(Pressure), Pressure, VapourEnthalpy(Pressure), 1.0);
            }
        }

        /// <summary>Saturated liquid (bubble point) at the current pressure.</summary>
        public FluidState FluidKit
        {
            get { return new FluidState(BubbleTemperature(Pressure), Pressure, LiquidEnthalpy(Pressure), 0.0); }
        }

        /// <summary>Smallest viscosity of the fluid at the current pressure (saturated vapour), Pa s.</summary>
        public double DynamicViscosityMin
        {
            get
            {
                if (!CanBoil || Pressure >= CriticalPressure) return GenGrid[GPropConstants.PROP_MU];
                return model.Mu(DewTemperature(Pressure), Pressure, false);
            }
        }

        /// <summary>The two-phase view of the state (the same object as TwoPhaseKit).</summary>
        public Fluid Primary { get { return TwoPhaseKit; } }

        /// <summary>
        /// Friction, heat transfer and stretching ("charge") factor of one channel at the current state;
        /// a single-phase state is evaluated at the given mean temperature.
        /// </summary>
        public void TDFRICHT_CHARGEFACTOR(double meantemperature)
        {
            if (PhaseID != FluidPhaseEnum.TwoPhaseWetSaturated && meantemperature > 0 && !double.IsNaN(meantemperature))
                SetAtTemperature(meantemperature);
            Evaluate(MassFlow);
        }

        /// <summary>A copy of this fluid carrying mass flow massflow (one channel).</summary>
        public Fluid Channel(double massflow)
        {
            SSPRPGridFluid c = new SSPRPGridFluid(this);
            c.MassFlow = massflow;
            return c;
        }
    }
}

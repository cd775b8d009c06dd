using System;

namespace ALDEFEN.Fluids
{
    /// <summary>
    /// Saturated two-phase view of a Fluid: the saturation pressure, the dew-point (DryState) and
    /// bubble-point (WetState) states at that pressure, and the McAdams mixture viscosity.
    /// </summary>
    public class TwoPhaseFluid : Fluid
    {
        private FluidState drystate = new FluidState();
        private FluidState wetstate = new FluidState();
        private double viscosityaverage;

        internal TwoPhaseFluid(Fluid source) : base(source) { Refresh(source); }

        internal void Refresh(Fluid source)
        {
            model = source.model;
            temperature = source.Temperature; pressure = source.Pressure; enthalpy = source.Enthalpy;
            quality = source.Quality; phase = source.PhaseID;
            MassFlow = source.MassFlow;
            if (model.CanBoil && pressure < model.Pcrit)
            {
                SatProps sp = Saturation(pressure);
                drystate = new FluidState(sp.TD, pressure, sp.HV, 1.0);
                wetstate = new FluidState(sp.TB, pressure, sp.HL, 0.0);
            }
            else
            {
                drystate = new FluidState(temperature, pressure, enthalpy, quality);
                wetstate = new FluidState(temperature, pressure, enthalpy, quality);
            }
            UpdateGrid();
        }

        /// <summary>Saturated vapour (dew point) at the current pressure.</summary>
        public FluidState DryState { get { return drystate; } }
        /// <summary>Saturated liquid (bubble point) at the current pressure.</summary>
        public FluidState WetState { get { return wetstate; } }
        /// <summary>Lower bound the caller allows for the averaged two-phase viscosity, Pa s.</summary>
        public double DynamicViscosityAverage { get { return viscosityaverage; } set { viscosityaverage = value; } }

        /// <summary>
        /// The state moved onto the saturation dome at its pressure: subcooled liquid becomes saturated
        /// liquid, superheated vapour saturated vapour; its Pressure is the saturation pressure at the
        /// state's temperature for liquids and vapours (so it can be used in a temperature search).
        /// </summary>
        public TwoPhaseFluid StabilizedTwoPhaseFluid()
        {
            TwoPhaseFluid s = new TwoPhaseFluid(this);
            if (!model.CanBoil) return s;
            if (phase == FluidPhaseEnum.Supercritical) return s;
            double x = Math.Max(0.0, Math.Min(1.0, quality));
            if (phase == FluidPhaseEnum.TwoPhaseWetSaturated) s.PQ(pressure, x);
            else s.TQ(temperature, x);
            s.Refresh(s);
            if (viscosityaverage > 0 && s.DynamicViscosity < viscosityaverage) s.DynamicViscosity = viscosityaverage;
            s.viscosityaverage = viscosityaverage;
            return s;
        }
    }
}

using System;
using ALDEFEN.Fluids;

namespace ALDEFEN.CBEEngine.GENERAL
{
    /// <summary>
    /// Property set of one state in engine units: density kg/m³, viscosity Pa s, specific heat
    /// J/(kg K), conductivity W/(m K), enthalpy J/kg.
    /// </summary>
    internal struct FluidProps
    {
        public double Rho, Mu, Cp, Lam, Pr, H;
    }

    /// <summary>
    /// The engine's calculations work in °C (CBESPC, CBEREF); the fluid layer in K and Pa. These
    /// helpers set a state of a Fluid and read its properties back.
    /// </summary>
    internal static class FluidAccess
    {
        public const double Kelvin = 273.15;
        public const double Atmosphere = 101325.0;

        internal static FluidProps Read(Fluid f)
        {
            FluidProps p = new FluidProps();
            p.Rho = f.DensityMass; p.Mu = f.DynamicViscosity; p.Cp = f.SpecificHeat;
            p.Lam = f.ThermalConductivity; p.Pr = f.PrandtlNumber; p.H = f.Enthalpy;
            return p;
        }

        /// <summary>Single-phase state at tc °C and pressure p Pa (p &lt;= 0 keeps the fluid's pressure).</summary>
        internal static FluidProps SinglePhase(Fluid f, double tc, double p)
        {
            double pp = p > 0 ? p : (f.Pressure > 0 ? f.Pressure : Atmosphere);
            f.TP(tc + Kelvin, pp);
            return Read(f);
        }

        /// <summary>Single-phase liquid of a secondary fluid at tc °C (liquid models only; a boiling fluid is compressed above its saturation pressure).</summary>
        internal static FluidProps Liquid(Fluid f, double tc)
        {
            double p = f.CanBoil ? Math.Max(f.BubblePressure(tc + Kelvin) * 1.5, Atmosphere) : Atmosphere;
            return SinglePhase(f, tc, p);
        }

        /// <summary>Saturated liquid (bubble point) at pressure p Pa.</summary>
        internal static FluidProps SatLiquid(Fluid f, double p)
        {
            f.PQ(p, 0.0);
            return Read(f);
        }

        /// <summary>Saturated vapour (dew point) at pressure p Pa; cp and conductivity taken just above the dew point.</summary>
        internal static FluidProps SatVapour(Fluid f, double p)
        {
            f.TP(f.DewTemperature(p) + 0.05, p);
            FluidProps v = Read(f);
            v.H = f.VapourEnthalpy(p);
            return v;
        }

        /// <summary>
        /// Temperature (°C) at which the liquid of Liquid(f, t) has enthalpy h J/kg (Newton steps on
        /// its specific heat, starting from tguess °C).
        /// </summary>
        internal static double LiquidTemperature(Fluid f, double h, double tguess)
        {
            double t = tguess;
            for (int i = 0; i < 50; i++)
            {
                FluidProps p = Liquid(f, t);
                double step = (p.H - h) / Math.Max(p.Cp, 100.0);
                t -= Math.Max(-30.0, Math.Min(30.0, step));
                if (Math.Abs(step) < 1e-7) break;
            }
            return t;
        }

        /// <summary>Temperature (°C) of a state of enthalpy h J/kg at p Pa; leaves the fluid at that state.</summary>
        internal static double TemperatureAt(Fluid f, double h, double p)
        {
            f.HP(h, p);
            return f.Temperature - Kelvin;
        }
    }
}

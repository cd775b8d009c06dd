using System;
using ALDEFEN.Fluids.SSPRP_Grid;

namespace ALDEFEN.Fluids
{
    /// <summary>
    /// One stream of a heat exchanger: a fluid (water, ethylene glycol solution, refrigerant or blend),
    /// its current state and mass flow, and the channel results of the last TDmdot* call.
    /// All values are SI: K, Pa, J/kg, kg/s, kg/m³, Pa s, W/(m² K).
    /// </summary>
    public class Fluid
    {
        #region Fields
        internal FluidModel model;
        private double concentration;
        protected double temperature, pressure, enthalpy, quality;
        protected FluidPhaseEnum phase;
        private double massflow;
        private double heatflux;
        private double viscosityoverride = double.NaN;
        private ChannelGeometry geometry = ChannelGeometry.DefaultPlate();
        private ChannelResult result = new ChannelResult();
        private double[] gengrid = new double[GPropConstants.COUNT];
        private TwoPhaseFluid twophasekit;
        #endregion

        #region Constructors
        /// <summary>Creates a fluid by name at 20 °C and 1 atm.</summary>
        public Fluid(string name) : this(name, 0.0) { }

        /// <summary>Creates a fluid by name; concentration is the glycol mass fraction of "EG".</summary>
        public Fluid(string name, double concentration)
        {
            this.model = FluidLibrary.Get(name, concentration);
            this.concentration = concentration;
            if (model.CanBoil) TQ(293.15, 0.0);
            else TP(293.15, 101325.0);
        }

        internal Fluid(Fluid source)
        {
            model = source.model;
            concentration = source.concentration;
            temperature = source.temperature; pressure = source.pressure; enthalpy = source.enthalpy;
            quality = source.quality; phase = source.phase; massflow = source.massflow; heatflux = source.heatflux;
            geometry = source.geometry.Copy();
            UpdateGrid();
        }
        #endregion

        #region Fluid constants and saturation
        public string Name { get { return model.Name; } }
        public double Concentration { get { return concentration; } }
        public bool CanBoil { get { return model.CanBoil; } }
        public double CriticalTemperature { get { return model.Tcrit; } }
        public double CriticalPressure { get { return model.Pcrit; } }
        public double MinimumTemperature { get { return model.Tmin; } }
        public double MaximumTemperature { get { return model.Tmax; } }
        /// <summary>Freezing point of a secondary liquid, K (NaN for refrigerants).</summary>
        public double FreezingTemperature { get { return model.Tfreeze; } }

        public double BubbleTemperature(double p) { return model.BubbleT(p); }
        public double DewTemperature(double p) { return model.DewT(p); }
        public double BubblePressure(double t) { return model.BubbleP(t); }
        public double DewPressure(double t) { return model.DewP(t); }
        /// <summary>Temperature glide (dew minus bubble) at pressure p, K.</summary>
        public double Glide(double p) { return model.DewT(p) - model.BubbleT(p); }
        /// <summary>Saturated-liquid enthalpy at pressure p, J/kg.</summary>
        public double LiquidEnthalpy(double p) { return model.H(model.BubbleT(p), p, true); }
        /// <summary>Saturated-vapour enthalpy at pressure p, J/kg.</summary>
        public double VapourEnthalpy(double p) { return model.CanBoil ? model.H(model.DewT(p), p, false) : double.NaN; }
        /// <summary>Latent heat from bubble liquid to dew vapour at pressure p, J/kg.</summary>
        public double LatentHeat(double p) { return VapourEnthalpy(p) - LiquidEnthalpy(p); }
        /// <summary>Saturated-liquid enthalpy at the current pressure, J/kg.</summary>
        public double HL() { return LiquidEnthalpy(pressure); }
        /// <summary>Saturated-vapour enthalpy at the current pressure, J/kg.</summary>
        public double HVAP() { return VapourEnthalpy(pressure); }
        #endregion

        #region State setters
        /// <summary>State by temperature and pressure (single phase; a liquid model stays liquid).</summary>
        public void TP(double t, double p)
        {
            temperature = t; pressure = p;
            if (!model.CanBoil) { SetSingle(true); return; }
            if (p >= model.Pcrit) { phase = FluidPhaseEnum.Supercritical; enthalpy = model.H(t, p, t < model.Tcrit); quality = t < model.Tcrit ? -1 : 2; UpdateGrid(); return; }
            double tb = model.BubbleT(p), td = model.DewT(p);
            if (t <= tb) SetSingle(true);
            else if (t >= td) SetSingle(false);
            else { SetTwoPhase(p, (t - tb) / (td - tb)); temperature = t; }
        }

        /// <summary>State by temperature and mass quality on the saturation dome (glide for blends).</summary>
        public void TQ(double t, double x)
        {
            if (!model.CanBoil) { temperature = t; SetSingle(true); return; }
            // Above the critical temperature there is no dome: the state stays supercritical.
            if (t >= model.Tcrit) { TP(t, Math.Max(pressure, model.Pcrit)); return; }
            x = Math.Max(0.0, Math.Min(1.0, x));
            double p = (1 - x) * model.BubbleP(t) + x * model.DewP(t);
            for (int i = 0; i < 20; i++)
            {
                double f = TwoPhaseT(p, x) - t;
                if (Math.Abs(f) < 1e-7) break;
                double dp = p * 1e-4;
                double df = (TwoPhaseT(p + dp, x) - TwoPhaseT(p, x)) / dp;
                if (df <= 0) break;
                p = Math.Max(0.5 * p, Math.Min(2.0 * p, p - f / df));
            }
            SetTwoPhase(p, x);
        }

        /// <summary>State by pressure and mass quality.</summary>
        public void PQ(double p, double x)
        {
            if (!model.CanBoil) { pressure = p; SetSingle(true); return; }
            if (p >= model.Pcrit) { TP(Math.Max(temperature, model.Tcrit), p); return; }
            SetTwoPhase(p, Math.Max(0.0, Math.Min(1.0, x)));
        }

        /// <summary>State by enthalpy and pressure, with the stream's mass flow.</summary>
        public void hpmdot(double h, double p, double mdot)
        {
            massflow = mdot;
            HP(h, p);
        }

        /// <summary>State by enthalpy and pressure.</summary>
        public void HP(double h, double p)
        {
            pressure = p;
            if (!model.CanBoil || p >= model.Pcrit)
            {
                bool liq = !model.CanBoil;
                temperature = SolveT(h, p, liq, model.CanBoil ? model.Tcrit : 300.0);
                if (model.CanBoil) { TP(temperature, p); return; }
                SetSingle(true); return;
            }
            double hl = LiquidEnthalpy(p), hv = VapourEnthalpy(p);
            if (h <= hl) { temperature = SolveT(h, p, true, model.BubbleT(p)); SetSingle(true); }
            else if (h >= hv) { temperature = SolveT(h, p, false, model.DewT(p)); SetSingle(false); }
            else SetTwoPhase(p, (h - hl) / (hv - hl));
        }

        /// <summary>
        /// New pressure at the current temperature: liquid and vapour states stay on their side of the
        /// dome (compressed or expanded), a two-phase state keeps its quality.
        /// </summary>
        public void VaryPC(double p)
        {
            if (!model.CanBoil) { pressure = p; SetSingle(true); return; }
            if (phase == FluidPhaseEnum.TwoPhaseWetSaturated && quality > 0 && quality < 1) { SetTwoPhase(p, quality); return; }
            bool liq = quality <= 0.5;
            pressure = p;
            SetSingle(liq);
        }

        private double TwoPhaseT(double p, double x)
        {
            double tb = model.BubbleT(p);
            return tb + x * (model.DewT(p) - tb);
        }

        private void SetTwoPhase(double p, double x)
        {
            pressure = p; quality = x;
            temperature = TwoPhaseT(p, x);
            enthalpy = (1 - x) * LiquidEnthalpy(p) + x * VapourEnthalpy(p);
            phase = FluidPhaseEnum.TwoPhaseWetSaturated;
            viscosityoverride = double.NaN;
            UpdateGrid();
        }

        private void SetSingle(bool liquid)
        {
            enthalpy = model.H(temperature, pressure, liquid);
            quality = liquid ? 0.0 : 1.0;
            if (model.CanBoil && pressure < model.Pcrit)
            {
                if (liquid && temperature < model.BubbleT(pressure) - 1e-6) quality = -1;
                if (!liquid && temperature > model.DewT(pressure) + 1e-6) quality = 2;
            }
            phase = liquid ? FluidPhaseEnum.SubcooledLiquid : FluidPhaseEnum.SuperheatedVapour;
            if (model.CanBoil && pressure >= model.Pcrit) phase = FluidPhaseEnum.Supercritical;
            viscosityoverride = double.NaN;
            UpdateGrid();
        }

        private double SolveT(double h, double p, bool liquid, double tguess)
        {
            double t = tguess;
            for (int i = 0; i < 60; i++)
            {
                double f = model.H(t, p, liquid) - h;
                if (Math.Abs(f) < 1e-3) break;
                double cp = Math.Max(model.Cp(t, p, liquid), 100.0);
                double step = f / cp;
                step = Math.Max(-30, Math.Min(30, step));
                t -= step;
                t = Math.Max(model.Tmin * 0.8, Math.Min(t, model.Tmax * 1.5));
            }
            return t;
        }
        #endregion

        #region Properties of the current state
        public double Temperature { get { return temperature; } }
        public double Pressure { get { return pressure; } }
        public double Enthalpy { get { return enthalpy; } }
        /// <summary>Mass quality: 0..1 on the dome, -1 subcooled, 2 superheated (0 for liquid models).</summary>
        public double Quality { get { return quality; } }
        public FluidPhaseEnum PhaseID { get { return phase; } }
        /// <summary>Mass flow of the stream (or of one channel), kg/s.</summary>
        public double MassFlow { get { return massflow; } set { massflow = value; } }
        /// <summary>Wall heat flux into the fluid, W/m² (positive: evaporating, negative: condensing).</summary>
        public double HeatFlux { get { return heatflux; } set { heatflux = value; } }

        /// <summary>Density, kg/m³ (homogeneous on the dome).</summary>
        public double DensityMass { get { return gengrid[GPropConstants.PROP_RHO]; } }
        /// <summary>Dynamic viscosity, Pa s (McAdams mean on the dome). A set value holds until the next state change.</summary>
        public double DynamicViscosity
        {
            get { return double.IsNaN(viscosityoverride) ? gengrid[GPropConstants.PROP_MU] : viscosityoverride; }
            set { viscosityoverride = value; }
        }
        /// <summary>Kinematic viscosity, m²/s.</summary>
        public double nu { get { return gengrid[GPropConstants.PROP_KV]; } }
        public double SpecificHeat { get { return gengrid[GPropConstants.PROP_CP]; } }
        public double ThermalConductivity { get { return gengrid[GPropConstants.PROP_LAMBDA]; } }
        public double PrandtlNumber { get { return gengrid[GPropConstants.PROP_PR]; } }
        /// <summary>Saturation (vapour) pressure at the current temperature, Pa.</summary>
        public double HeadPressure
        {
            get
            {
                if (model.CanBoil && temperature >= model.Tcrit) return pressure;
                return model.BubbleP(temperature);
            }
        }
        /// <summary>Property vector of the current state, indexed by GPropConstants.</summary>
        public double[] GenGrid { get { return gengrid; } }

        /// <summary>Saturated two-phase view of the current state (refreshed on each read).</summary>
        public TwoPhaseFluid TwoPhaseKit
        {
            get
            {
                if (twophasekit == null) twophasekit = new TwoPhaseFluid(this);
                else twophasekit.Refresh(this);
                return twophasekit;
            }
        }

        internal void UpdateGrid()
        {
            double rho, mu, cp, lam;
            Properties(out rho, out mu, out cp, out lam);
            gengrid[GPropConstants.PROP_RHO] = rho;
            gengrid[GPropConstants.PROP_MU] = mu;
            gengrid[GPropConstants.PROP_KV] = mu / rho;
            gengrid[GPropConstants.PROP_CP] = cp;
            gengrid[GPropConstants.PROP_LAMBDA] = lam;
            gengrid[GPropConstants.PROP_PR] = mu * cp / lam;
        }

        private void Properties(out double rho, out double mu, out double cp, out double lam)
        {
            if (phase == FluidPhaseEnum.TwoPhaseWetSaturated)
            {
                SatProps sp = Saturation(pressure);
                double x = quality;
                rho = 1 / (x / sp.RhoV + (1 - x) / sp.RhoL);
                mu = 1 / (x / sp.MuV + (1 - x) / sp.MuL);
                cp = (1 - x) * sp.CpL + x * sp.CpV;
                lam = (1 - x) * sp.LamL + x * sp.LamV;
                return;
            }
            bool liq = phase == FluidPhaseEnum.SubcooledLiquid || (phase == FluidPhaseEnum.Supercritical && temperature < model.Tcrit);
            rho = model.Rho(temperature, pressure, liq);
            mu = model.Mu(temperature, pressure, liq);
            cp = model.Cp(temperature, pressure, liq);
            lam = model.Lambda(temperature, pressure, liq);
        }

        internal struct SatProps { public double P, TB, TD, HL, HV, RhoL, RhoV, MuL, MuV, CpL, LamL, CpV, LamV; }

        internal SatProps Saturation(double p)
        {
            SatProps s = new SatProps();
            s.P = p;
            s.TB = model.BubbleT(p); s.TD = model.DewT(p);
            s.HL = model.H(s.TB, p, true); s.HV = model.H(s.TD, p, false);
            s.RhoL = model.Rho(s.TB, p, true); s.RhoV = model.Rho(s.TD, p, false);
            s.MuL = model.Mu(s.TB, p, true); s.MuV = model.Mu(s.TD, p, false);
            s.CpL = model.Cp(s.TB, p, true); s.LamL = model.Lambda(s.TB, p, true);
            if (model.CanBoil) { s.CpV = model.Cp(s.TD, p, false); s.LamV = model.Lambda(s.TD, p, false); }
            else { s.CpV = s.CpL; s.LamV = s.LamL; }
            return s;
        }
        #endregion

        #region Channel correlations
        /// <summary>Geometry the TDmdot/TDFRICHT calls use (plate channel unless a tube call set another).</summary>
        public ChannelGeometry Geometry { get { return geometry; } set { geometry = value ?? ChannelGeometry.DefaultPlate(); } }

        /// <summary>Channel calculation at temperature t and mass flow mdot in the current geometry.</summary>
        public void TDmdot(double t, double mdot)
        {
            SetAtTemperature(t);
            massflow = mdot;
            Evaluate(mdot);
        }

        /// <summary>Chevron plate channel; hpratio is the share of high-angle plates, n the channels in parallel.</summary>
        public void TDmdotdpdxChevron(double t, double mdot, double hpratio, int n)
        {
            SetAtTemperature(t);
            massflow = mdot;
            if (geometry.Kind != ChannelKind.Plate) geometry = ChannelGeometry.DefaultPlate();
            geometry.HPRatio = hpratio;
            Evaluate(mdot / Math.Max(1, n));
        }

        /// <summary>
        /// Dimpled ("CBE") tube: dimple pitch, bore d, dimple depth, Reynolds number above which the dimples
        /// act, circuits in parallel and length dx, all in m.
        /// </summary>
        public void TDmdotdpdxCBE(double t, double mdot, double pitch, double d, double dimpledepth, double reenhanced, double circuits, double dx)
        {
            SetAtTemperature(t);
            massflow = mdot;
            geometry = ChannelGeometry.Tube(d, dx);
            geometry.DimplePitch = pitch; geometry.DimpleDepth = dimpledepth; geometry.EnhancementRe = reenhanced;
            Evaluate(mdot / Math.Max(1.0, circuits));
        }

        /// <summary>One-sided rifled tube of bore d, circuits in parallel, length dx.</summary>
        public void TDmdotdpdxCBETube(double t, double mdot, double d, double circuits, double dx)
        {
            SetAtTemperature(t);
            massflow = mdot;
            geometry = ChannelGeometry.Tube(d, dx);
            geometry.Rifled = true;
            Evaluate(mdot / Math.Max(1.0, circuits));
        }

        /// <summary>Smooth tube of bore d and length dx.</summary>
        public void TDmdotdpdxTube(double t, double mdot, double d, double dx)
        {
            SetAtTemperature(t);
            massflow = mdot;
            geometry = ChannelGeometry.Tube(d, dx);
            Evaluate(mdot);
        }

        /// <summary>Moves the state to temperature t: a two-phase state keeps its quality, others their pressure.</summary>
        protected void SetAtTemperature(double t)
        {
            if (Math.Abs(t - temperature) < 1e-9) return;
            if (model.CanBoil && phase == FluidPhaseEnum.TwoPhaseWetSaturated) TQ(t, quality);
            else TP(t, pressure);
        }

        /// <summary>Runs the correlations of the current geometry for the per-channel mass flow at the current state.</summary>
        protected void Evaluate(double channelflow)
        {
            SatProps sp = new SatProps();
            if (phase == FluidPhaseEnum.TwoPhaseWetSaturated) sp = Saturation(pressure);
            result = ChannelCorrelations.Calculate(geometry, channelflow, phase == FluidPhaseEnum.TwoPhaseWetSaturated, quality,
                DensityMass, DynamicViscosity, SpecificHeat, ThermalConductivity, sp, heatflux, model.Pcrit, model.MolarMass);
            gengrid[GPropConstants.PROP_NU] = result.Nusselt;
        }

        public double ReynoldsNumber { get { return result.Reynolds; } }
        /// <summary>Forced-convection heat transfer coefficient of the channel, W/(m² K).</summary>
        public double HTCForced { get { return result.HTC; } }
        /// <summary>Coefficient of a smooth tube of the same hydraulic diameter at the same flow (reference), W/(m² K).</summary>
        public double HTCIs { get { return result.HTCSmooth; } }
        /// <summary>Frictional (static) pressure drop over the channel length, Pa.</summary>
        public double DPStatic { get { return result.DPFriction; } }
        /// <summary>Kinetic pressure drop (one velocity head plus two-phase acceleration), Pa.</summary>
        public double DPKinetic { get { return result.DPKinetic; } }
        /// <summary>Surface stretching (area enlargement) factor of the channel wall.</summary>
        public double ChargeFactor { get { return result.StretchFactor; } }
        /// <summary>Mass flux in the channel, kg/(m² s).</summary>
        public double MassFlux { get { return result.MassFlux; } }

        /// <summary>Friction factor: n = 1 Fanning, 3 Darcy (four times Fanning).</summary>
        public double FricFactorMulti(int n)
        {
            return n == 1 ? result.Fanning : 4 * result.Fanning;
        }
        #endregion
    }
}

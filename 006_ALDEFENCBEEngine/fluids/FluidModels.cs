/*
 * Supplies the thermophysical property models behind fluids in SI units, and a library that hands
 * them out by name. FluidModel is the shared contract: saturation pressures and temperatures, plus
 * single-phase enthalpy, density, viscosity and conductivity, with Cp taken numerically from H
 * unless a model overrides it. LiquidModel evaluates closed-form correlations for water and
 * ethylene glycol solution and never boils. CubicModel builds Peng-Robinson parameters for a pure
 * refrigerant or a blend in its constructor, then finds saturation states by iteration and
 * memoises them in a locked dictionary. FluidLibrary normalises a name, builds the matching model
 * on first request and returns that same instance afterwards.
 */
using System;
using System.Collections.Generic;

namespace ALDEFEN.Fluids
{
    /// <summary>
    /// Property model behind a Fluid. Every value is SI: K, Pa, J/kg, kg/m³, Pa s, W/(m K), J/(kg K).
    /// </summary>
    internal abstract class FluidModel
    {
        /// <summary>
        /// Universal gas constant, J/(mol K); the cubic model scales its molar quantities by it.
        /// </summary>
        internal const double R = 8.314462618;

        public string Name { get; protected set; }
        /// <summary>Molar mass, kg/mol.</summary>
        public double MolarMass { get; protected set; }
        /// <summary>True when the model has a vapour phase (refrigerants); liquids stay liquid.</summary>
        public abstract bool CanBoil { get; }
        /// <summary>
        /// For a CubicModel blend these are mole-fraction-weighted averages of the component
        /// values, not a true mixture critical point.
        /// </summary>
        public abstract double Tcrit { get; }
        public abstract double Pcrit { get; }
        /// <summary>Lowest and highest temperature the model is meant for, K.</summary>
        public abstract double Tmin { get; }
        public abstract double Tmax { get; }

        /// <summary>
        /// Bubble and dew pressure at T, with their inverses below; they coincide for one component
        /// and for LiquidModel, and differ for a blend, which gives the glide.
        /// </summary>
        public abstract double BubbleP(double T);
        public abstract double DewP(double T);
        public abstract double BubbleT(double P);
        public abstract double DewT(double P);

        /// <summary>Single-phase properties; liquid selects the liquid root below the critical point.</summary>
        public abstract double H(double T, double P, bool liquid);
        public abstract double Rho(double T, double P, bool liquid);
        public abstract double Mu(double T, double P, bool liquid);
        public abstract double Lambda(double T, double P, bool liquid);

        /// <summary>
        /// Central difference of H over ±0.25 K: Cp(300) = (H(300.25) − H(299.75)) / 0.5.
        /// LiquidModel replaces it with the exact derivative of its enthalpy fit.
        /// </summary>
        public virtual double Cp(double T, double P, bool liquid)
        {
            double dT = 0.25;
            return (H(T + dT, P, liquid) - H(T - dT, P, liquid)) / (2 * dT);
        }

        /// <summary>Freezing point of a liquid (secondary fluids), K; NaN where not modelled.</summary>
        public virtual double Tfreeze { get { return double.NaN; } }
    }

    /// <summary>
    /// Water and aqueous ethylene glycol (mass fraction 0..0.6) as incompressible liquids, from
    /// smooth fits of handbook-type data (0..100 °C for water, -35..80 °C for the glycol).
    /// Enthalpy is 0 J/kg at 0 °C. Vapour pressure (Antoine, Raoult for the solution) serves as
    /// saturation pressure; the liquid never changes phase here.
    /// </summary>
    internal sealed class LiquidModel : FluidModel
    {
        /// <summary>
        /// Every property below mixes water and glycol terms through this fraction; 0 gives plain
        /// water.
        /// </summary>
        private readonly double w;   // glycol mass fraction

        public LiquidModel(string name, double glycolMassFraction)
        {
            Name = name;
            // Out-of-range fractions are clamped, not rejected: 0.8 becomes 0.6 and −0.1 becomes
            // 0.
            w = Math.Max(0.0, Math.Min(0.6, glycolMassFraction));
            // Converts the mass fraction to a glycol mole fraction with 0.06207 and 0.018015
            // kg/mol as the molar masses. For w = 0.3, xg = 4.833 / (4.833 + 38.856) ≈ 0.1106, so
            // MolarMass ≈ 0.02289 kg/mol.
            double xg = (w / 0.06207) / (w / 0.06207 + (1 - w) / 0.018015);
            MolarMass = xg * 0.06207 + (1 - xg) * 0.018015;
        }

        public override bool CanBoil { get { return false; } }
        public override double Tcrit { get { return 647.096; } }
        public override double Pcrit { get { return 22.064e6; } }
        /// <summary>
        /// Tmin is the freezing point, so the lower limit falls as glycol is added.
        /// </summary>
        public override double Tmin { get { return Tfreeze; } }
        public override double Tmax { get { return 373.15; } }
        /// <summary>
        /// Quadratic freezing-point depression: for w = 0.3 it is 17·0.3 + 110·0.09 = 15 K, so
        /// Tfreeze = 258.15 K.
        /// </summary>
        public override double Tfreeze { get { return 273.15 - (17.0 * w + 110.0 * w * w); } }

        private static double RhoWater(double t)
        {
            // Takes °C. The squared factor vanishes at t = 3.9863, where density is exactly 1000
            // kg/m³; the subtracted term is non-negative for t > −68.13, so the density is lower
            // on either side.
            return 1000.0 * (1.0 - (t + 288.9414) * (t - 3.9863) * (t - 3.9863) / (508929.2 * (t + 68.12963)));
        }
        private static double CpWater(double t) { return 4217.0 - 1.5767 * t + 0.015667 * t * t; }
        /// <summary>
        /// Integral of CpWater from 0 °C, so water enthalpy is 0 at 0 °C and CpWater is its exact
        /// derivative.
        /// </summary>
        private static double HWater(double t) { return 4217.0 * t - 1.5767 * t * t / 2 + 0.015667 * t * t * t / 3; }
        /// <summary>
        /// Takes kelvin, unlike the other fits. At 293.15 K, 247.8/153.15 ≈ 1.618, which gives
        /// about 1.0e-3 Pa s.
        /// </summary>
        private static double MuWater(double T) { return 2.414e-5 * Math.Pow(10.0, 247.8 / (T - 140.0)); }
        private static double LambdaWater(double t) { return 0.5610 + 0.00193 * t - 7.5e-6 * t * t; }

        /// <summary>
        /// Only water counts as volatile, so this fraction alone scales the vapour pressure under
        /// Raoult's law.
        /// </summary>
        private double MoleFractionWater()
        {
            double nw = (1 - w) / 0.018015, ng = w / 0.06207;
            return nw / (nw + ng);
        }

        public override double BubbleP(double T)
        {
            // Antoine for water (mmHg, °C), valid 1..100 °C; Raoult's law for the glycol solution.
            double t = T - 273.15;
            // Converts mmHg to Pa by 133.322. At 100 °C the exponent is 8.07131 − 1730.63/333.426
            // ≈ 2.881, giving about 760 mmHg, or 101.3 kPa for pure water.
            double p = Math.Pow(10.0, 8.07131 - 1730.63 / (233.426 + t)) * 133.322;
            return p * MoleFractionWater();
        }
        public override double DewP(double T) { return BubbleP(T); }
        public override double BubbleT(double P)
        {
            // Divides out the water mole fraction first and then inverts Antoine in mmHg, so
            // BubbleT(BubbleP(T)) returns T.
            double p = P / MoleFractionWater() / 133.322;
            return 1730.63 / (8.07131 - Math.Log10(p)) - 233.426 + 273.15;
        }
        public override double DewT(double P) { return BubbleT(P); }

        public override double H(double T, double P, bool liquid)
        {
            double t = T - 273.15;
            // Mass-weighted sum of the water fit and a glycol term 2400 t + 2 t². Both are zero at
            // 0 °C, so the reference holds at every concentration; pressure and the phase flag are
            // ignored.
            return (1 - w) * HWater(t) + w * (2400.0 * t + 2.0 * t * t);
        }
        public override double Cp(double T, double P, bool liquid)
        {
            double t = T - 273.15;
            // Exact derivative of H, so no finite difference is needed.
            return (1 - w) * CpWater(t) + w * (2400.0 + 4.0 * t);
        }
        public override double Rho(double T, double P, bool liquid)
        {
            double t = T - 273.15;
            // Water density plus a glycol correction that is linear in t and quadratic in w;
            // pressure has no effect.
            return RhoWater(t) + w * (170.0 - 0.5 * t) - 60.0 * w * w;
        }
        public override double Mu(double T, double P, bool liquid)
        {
            // Glycol scales viscosity by exp(w(2.4 + 0.9w)); for w = 0.3 that factor is exp(0.801)
            // ≈ 2.23.
            return MuWater(T) * Math.Exp(w * (2.4 + 0.9 * w));
        }
        public override double Lambda(double T, double P, bool liquid)
        {
            // Conductivity falls linearly with glycol: at w = 0.3, 83.5 % of the water value
            // remains.
            return LambdaWater(T - 273.15) * (1.0 - 0.55 * w);
        }
    }

    /// <summary>Constants of one refrigerant component.</summary>
    internal sealed class Component
    {
        public string Name;
        /// <summary>
        /// The constructor converts Pc from MPa to Pa and M from g/mol to kg/mol.
        /// </summary>
        public double Tc, Pc, Omega, M;          // K, Pa, -, kg/mol
        public double Cp300, dCp;                // ideal-gas cp = Cp300 + dCp (T - 300), J/(mol K)
        /// <summary>
        /// When this is NaN, CubicModel uses the estimate 0.29056 − 0.08775 ω instead.
        /// </summary>
        public double Zra = double.NaN;          // Rackett parameter where the acentric-factor estimate is poor
        /// <summary>
        /// CubicModel mole-averages LamF − 1 over the components, so 1.0 leaves a component
        /// unscaled.
        /// </summary>
        public double LamF = 1.0;                // liquid conductivity over the Sato-Riedel estimate where that is poor

        public Component(string name, double tc, double pcMPa, double omega, double mgmol, double cp300, double dcp)
        {
            Name = name; Tc = tc; Pc = pcMPa * 1e6; Omega = omega; M = mgmol / 1000.0; Cp300 = cp300; dCp = dcp;
        }
    }

    /// <summary>
    /// Refrigerants and zeotropic blends on the Peng-Robinson equation of state (van der Waals mixing,
    /// no interaction parameters) with linear ideal-gas heat capacities. Saturation of blends by
    /// bubble and dew point iterations (fugacity equality), so blends show their glide. Liquid density
    /// by the Rackett equation, transport properties by corresponding states (Letsou-Stiel and
    /// Yoon-Thodos viscosity, Sato-Riedel and modified Eucken conductivity). Sato-Riedel is low for
    /// hydrogen-bonded ammonia and for CO2 (no liquid at 1 atm): their liquid conductivity is scaled
    /// (LamF) to the saturated liquid at 0 °C. Enthalpy reference: 200 kJ/kg for saturated liquid at 0 °C.
    /// </summary>
    internal sealed class CubicModel : FluidModel
    {
        /// <summary>
        /// Order matches z, ac, bi and kappa index by index.
        /// </summary>
        private readonly Component[] comp;
        private readonly double[] z;             // overall mole fractions
        /// <summary>
        /// Per-component Peng-Robinson attraction at Tc, covolume and alpha-function slope,
        /// computed once in the constructor.
        /// </summary>
        private readonly double[] ac, bi, kappa;
        /// <summary>
        /// Mole-fraction-weighted pseudo-critical temperature, pressure, acentric factor, Rackett
        /// parameter and conductivity correction. tb is the bubble temperature at 101325 Pa, used
        /// by the liquid conductivity.
        /// </summary>
        private readonly double tcm, pcm, omm, zra, tb, lamf;
        /// <summary>
        /// Shift added by H so that saturated liquid at 0 °C reads 200000 J/kg.
        /// </summary>
        private double hoffset;
        /// <summary>
        /// Saturation results keyed by kind and rounded argument, shared by all callers of this
        /// model and guarded by locking on the dictionary itself.
        /// </summary>
        private readonly Dictionary<long, double> cache = new Dictionary<long, double>();

        public CubicModel(string name, Component[] components, double[] massFractions)
        {
            Name = name;
            comp = components;
            int n = comp.Length;
            z = new double[n];
            double s = 0;
            // Mass fractions become moles per unit mass. For R410A at 0.5/0.5 that gives 9.612 and
            // 4.166, which the next loop normalises to z ≈ 0.698 and 0.302.
            for (int i = 0; i < n; i++) { z[i] = massFractions[i] / comp[i].M; s += z[i]; }
            ac = new double[n]; bi = new double[n]; kappa = new double[n];
            for (int i = 0; i < n; i++)
            {
                z[i] /= s;
                ac[i] = 0.45724 * R * R * comp[i].Tc * comp[i].Tc / comp[i].Pc;
                bi[i] = 0.07780 * R * comp[i].Tc / comp[i].Pc;
                double w = comp[i].Omega;
                kappa[i] = 0.37464 + 1.54226 * w - 0.26992 * w * w;
                MolarMass += z[i] * comp[i].M;
                // For R410A these give tcm ≈ 0.698·351.26 + 0.302·339.17 ≈ 347.6 K and MolarMass ≈
                // 0.0726 kg/mol.
                tcm += z[i] * comp[i].Tc; pcm += z[i] * comp[i].Pc; omm += z[i] * comp[i].Omega;
                zra += z[i] * (double.IsNaN(comp[i].Zra) ? 0.29056 - 0.08775 * comp[i].Omega : comp[i].Zra);
                lamf += z[i] * (comp[i].LamF - 1);
            }
            // Must follow the loop, because BubbleT reads tcm and pcm.
            tb = BubbleT(101325.0);
            hoffset = 0;
            // hoffset is zeroed first because H adds it. H is then taken on the liquid root at a
            // pressure nudged just above the 273.15 K bubble pressure, and the gap to 200000 J/kg
            // becomes the offset.
            hoffset = 200000.0 - H(273.15, BubbleP(273.15) * 1.0000001, true);
        }

        public override bool CanBoil { get { return true; } }
        public override double Tcrit { get { return tcm; } }
        public override double Pcrit { get { return pcm; } }
        public override double Tmin { get { return 0.45 * tcm; } }
        public override double Tmax { get { return 1.6 * tcm; } }

        #region Equation of state
        /// <summary>
        /// Mixture a, b and da/dT at T for composition x, with geometric-mean cross terms. When
        /// sumAij is supplied it also fills Σ x_j a_ij per component, which LnPhi needs.
        /// </summary>
        private void MixParams(double T, double[] x, out double a, out double b, out double dadT, double[] sumAij)
        {
            int n = comp.Length;
            double[] ai = new double[n], dai = new double[n];
            for (int i = 0; i < n; i++)
            {
                // Equals 1 at T = Tc, so ai equals ac there.
                double sq = 1 + kappa[i] * (1 - Math.Sqrt(T / comp[i].Tc));
                ai[i] = ac[i] * sq * sq;
                dai[i] = -ac[i] * kappa[i] * sq / Math.Sqrt(T * comp[i].Tc);
            }
            a = 0; b = 0; dadT = 0;
            for (int i = 0; i < n; i++)
            {
                b += x[i] * bi[i];
                double si = 0;
                for (int j = 0; j < n; j++)
                {
                    double aij = Math.Sqrt(ai[i] * ai[j]);
                    si += x[j] * aij;
                    a += x[i] * x[j] * aij;
                    // Chain-rule derivative of √(ai aj); only the enthalpy departure uses dadT.
                    dadT += x[i] * x[j] * (dai[i] * ai[j] + ai[i] * dai[j]) / (2 * aij);
                }
                if (sumAij != null) sumAij[i] = si;
            }
        }

        /// <summary>Compressibility factor; liquid picks the smallest real root, vapour the largest.</summary>
        private static double SolveZ(double A, double B, bool liquid)
        {
            // Writes the Peng-Robinson cubic as Z³ + c2 Z² + c1 Z + c0 = 0 and solves it in closed
            // form.
            double c2 = -(1 - B), c1 = A - 3 * B * B - 2 * B, c0 = -(A * B - B * B - B * B * B);
            double q = (3 * c1 - c2 * c2) / 9, r = (9 * c2 * c1 - 27 * c0 - 2 * c2 * c2 * c2) / 54;
            double d = q * q * q + r * r;
            double zr;
            // A positive discriminant means one real root, found by Cardano's formula; otherwise
            // the trigonometric form gives three real roots.
            if (d > 0)
            {
                double sd = Math.Sqrt(d);
                zr = Cbrt(r + sd) + Cbrt(r - sd) - c2 / 3;
            }
            else
            {
                double th = Math.Acos(Math.Max(-1, Math.Min(1, r / Math.Sqrt(-q * q * q))));
                double m = 2 * Math.Sqrt(-q);
                double z1 = m * Math.Cos(th / 3) - c2 / 3;
                double z2 = m * Math.Cos((th + 2 * Math.PI) / 3) - c2 / 3;
                double z3 = m * Math.Cos((th + 4 * Math.PI) / 3) - c2 / 3;
                double zmin = double.MaxValue, zmax = double.MinValue;
                foreach (double zz in new[] { z1, z2, z3 })
                {
                    // Roots at or below B are dropped, since ln(Z − B) in the fugacity and
                    // departure formulas needs Z > B.
                    if (zz <= B) continue;
                    zmin = Math.Min(zmin, zz); zmax = Math.Max(zmax, zz);
                }
                zr = liquid ? zmin : zmax;
            }
            return Math.Max(zr, B * 1.000001);
        }
        /// <summary>
        /// Sign-preserving cube root, because Math.Pow returns NaN for a negative base with a
        /// fractional exponent.
        /// </summary>
        private static double Cbrt(double v) { return v < 0 ? -Math.Pow(-v, 1.0 / 3) : Math.Pow(v, 1.0 / 3); }

        private double[] LnPhi(double T, double P, double[] x, bool liquid, out double Z)
        {
            int n = comp.Length;
            double a, b, dadT; double[] s = new double[n];
            MixParams(T, x, out a, out b, out dadT, s);
            double A = a * P / (R * R * T * T), B = b * P / (R * T);
            Z = SolveZ(A, B, liquid);
            // The constants are 1 + √2 and √2 − 1; 2.828427125 below is 2√2.
            double l = Math.Log((Z + 2.414213562 * B) / (Z - 0.414213562 * B));
            double[] lp = new double[n];
            for (int i = 0; i < n; i++)
                lp[i] = bi[i] / b * (Z - 1) - Math.Log(Z - B) - A / (2.828427125 * B) * (2 * s[i] / a - bi[i] / b) * l;
            return lp;
        }
        #endregion

        #region Saturation
        /// <summary>
        /// Wilson saturation estimate averaged over the overall composition; it rises with T, which
        /// the bisection in SatT relies on.
        /// </summary>
        private double WilsonP(double T)
        {
            double p = 0;
            for (int i = 0; i < comp.Length; i++)
                p += z[i] * comp[i].Pc * Math.Exp(5.373 * (1 + comp[i].Omega) * (1 - comp[i].Tc / T));
            return p;
        }

        /// <summary>Bubble (dew=false) or dew (dew=true) pressure at T by successive substitution.</summary>
        private double SatP(double T, bool dew)
        {
            // A temperature at or above tcm returns the value for 0.9999 tcm.
            if (T >= tcm) T = tcm * 0.9999;
            int n = comp.Length;
            double P = WilsonP(T);
            if (dew)
            {
                double sp = 0;
                // For a dew point, the start pressure becomes 1/Σ(z_i/Psat_i), replacing the
                // Wilson bubble estimate above.
                for (int i = 0; i < n; i++) sp += z[i] / (comp[i].Pc * Math.Exp(5.373 * (1 + comp[i].Omega) * (1 - comp[i].Tc / T)));
                P = 1 / sp;
            }
            double[] other = new double[n];
            for (int i = 0; i < n; i++)
            {
                double K = comp[i].Pc / P * Math.Exp(5.373 * (1 + comp[i].Omega) * (1 - comp[i].Tc / T));
                // Seeds the incipient phase: vapour z·K for a bubble point, liquid z/K for a dew
                // point.
                other[i] = dew ? z[i] / K : z[i] * K;
            }
            Normalise(other);
            for (int it = 0; it < 200; it++)
            {
                double zl, zv;
                // z stays in the phase that is fully present; only the incipient phase's
                // composition is updated.
                double[] liq = dew ? other : z, vap = dew ? z : other;
                double[] fl = LnPhi(T, P, liq, true, out zl);
                double[] fv = LnPhi(T, P, vap, false, out zv);
                double S = 0;
                double[] nw = new double[n];
                for (int i = 0; i < n; i++)
                {
                    double K = Math.Exp(fl[i] - fv[i]);
                    nw[i] = dew ? z[i] / K : z[i] * K;
                    S += nw[i];
                }
                // S is Σ z K or Σ z/K; scaling P by S (bubble) or 1/S (dew) drives S toward 1,
                // where fugacities match.
                P = dew ? P / S : P * S;
                for (int i = 0; i < n; i++) other[i] = nw[i] / S;
                // After 200 passes the last pressure is returned even if the tolerance was not
                // met.
                if (Math.Abs(S - 1) < 1e-9) break;
            }
            return P;
        }

        private static void Normalise(double[] v)
        {
            double s = 0; foreach (double d in v) s += d;
            for (int i = 0; i < v.Length; i++) v[i] /= s;
        }

        private double Cached(int kind, double v, Func<double, double> f)
        {
            // Kind goes in the top bits, XORed with the argument rounded to 6 decimals, so
            // arguments within that rounding share an entry.
            long key = ((long)kind << 60) ^ BitConverter.DoubleToInt64Bits(Math.Round(v, 6));
            double r;
            // The lock is released while f runs, so two threads may compute the same key; both
            // store the same value.
            lock (cache) { if (cache.TryGetValue(key, out r)) return r; }
            r = f(v);
            lock (cache)
            {
                // Drops the whole memo once it exceeds 20000 entries, rather than evicting single
                // entries.
                if (cache.Count > 20000) cache.Clear();
                cache[key] = r;
            }
            return r;
        }

        public override double BubbleP(double T) { return Cached(1, T, t => SatP(t, false)); }
        /// <summary>
        /// A single component has no glide, so dew reuses the bubble path and its cache.
        /// </summary>
        public override double DewP(double T) { return comp.Length == 1 ? BubbleP(T) : Cached(2, T, t => SatP(t, true)); }
        public override double BubbleT(double P) { return Cached(3, P, p => SatT(p, false)); }
        public override double DewT(double P) { return comp.Length == 1 ? BubbleT(P) : Cached(4, P, p => SatT(p, true)); }

        /// <summary>Saturation temperature at P by secant iteration on ln P against 1/T.</summary>
        private double SatT(double P, bool dew)
        {
            // At or above the pseudo-critical pressure, tcm is returned directly.
            if (P >= pcm) return tcm;
            // Wilson start: invert the mole-fraction-averaged estimate by bisection.
            double lo = 0.3 * tcm, hi = tcm * 0.9999;
            // Sixty halvings of [0.3, 0.9999]·tcm locate where WilsonP equals P; this is the
            // secant's starting temperature.
            for (int i = 0; i < 60; i++) { double m = 0.5 * (lo + hi); if (WilsonP(m) > P) hi = m; else lo = m; }
            double T1 = 0.5 * (lo + hi), T0 = T1 * 0.98;
            // The second start point is 2 % lower, giving two distinct points. The residual
            // ln(Psat/P) is close to linear in 1/T, so the secant works in 1/T.
            double f0 = Math.Log(SatP(T0, dew) / P), f1 = Math.Log(SatP(T1, dew) / P);
            for (int it = 0; it < 40 && Math.Abs(f1) > 1e-10; it++)
            {
                double x0 = 1 / T0, x1 = 1 / T1;
                double x2 = x1 - f1 * (x1 - x0) / (f1 - f0);
                // Each new temperature is clamped to 0.2–0.9999 tcm.
                double T2 = Math.Min(tcm * 0.9999, Math.Max(0.2 * tcm, 1 / x2));
                T0 = T1; f0 = f1; T1 = T2; f1 = Math.Log(SatP(T1, dew) / P);
                // Equal residuals would divide by zero in the next step, so the loop stops with
                // T1.
                if (f1 == f0) break;
            }
            return T1;
        }
        #endregion

        #region Single-phase properties
        /// <summary>
        /// Ideal-gas molar enthalpy relative to 300 K, integrated from Cp300 + dCp (T − 300);
        /// hoffset fixes the absolute level.
        /// </summary>
        private double IdealH(double T)
        {
            double h = 0;
            for (int i = 0; i < comp.Length; i++)
                h += z[i] * (comp[i].Cp300 * (T - 300) + comp[i].dCp / 2 * (T - 300) * (T - 300));
            return h;
        }
        private double IdealCp(double T)
        {
            double c = 0;
            for (int i = 0; i < comp.Length; i++) c += z[i] * (comp[i].Cp300 + comp[i].dCp * (T - 300));
            return c;
        }

        /// <summary>
        /// At or above pcm or tcm the caller's flag is overridden and the liquid root is taken
        /// exactly when T &lt; tcm, e.g. compressed liquid at P &gt; pcm and T &lt; tcm.
        /// </summary>
        private bool RootIsLiquid(double T, double P, bool liquid)
        {
            if (P >= pcm || T >= tcm) return T < tcm;
            return liquid;
        }

        public override double H(double T, double P, bool liquid)
        {
            double a, b, dadT;
            MixParams(T, z, out a, out b, out dadT, null);
            double A = a * P / (R * R * T * T), B = b * P / (R * T);
            double Z = SolveZ(A, B, RootIsLiquid(T, P, liquid));
            // Peng-Robinson residual enthalpy per mole, using dadT from MixParams; it vanishes as
            // Z → 1 and B → 0.
            double hdep = R * T * (Z - 1) + (T * dadT - a) / (2.828427125 * b) * Math.Log((Z + 2.414213562 * B) / (Z - 0.414213562 * B));
            return (IdealH(T) + hdep) / MolarMass + hoffset;
        }

        public override double Rho(double T, double P, bool liquid)
        {
            if (RootIsLiquid(T, P, liquid))
            {
                // Rackett liquid volume from the pseudo-critical constants, ignoring pressure. Tr
                // is capped at 0.999, so hotter liquid reads the density at 0.999 tcm.
                double tr = Math.Min(T / tcm, 0.999);
                double v = R * tcm / pcm * Math.Pow(zra, 1 + Math.Pow(1 - tr, 2.0 / 7.0));
                return MolarMass / v;
            }
            double a, b, dadT;
            MixParams(T, z, out a, out b, out dadT, null);
            double Z = SolveZ(a * P / (R * R * T * T), b * P / (R * T), false);
            // Real-gas density, P·M/(Z R T), with Z from the vapour root.
            return P * MolarMass / (Z * R * T);
        }

        public override double Mu(double T, double P, bool liquid)
        {
            // The correlations below take molar mass in g/mol.
            double m = MolarMass * 1000;
            if (RootIsLiquid(T, P, liquid))
            {
                // Reduced temperature is clamped to 0.45–0.98, so outside that band the liquid
                // viscosity stays at the band-edge value.
                double tr = Math.Max(0.45, Math.Min(T / tcm, 0.98));
                double xi = 2173.424 * Math.Pow(tcm, 1.0 / 6) / (Math.Sqrt(m) * Math.Pow(pcm, 2.0 / 3));
                double mx = (1.5174 - 2.135 * tr + 0.75 * tr * tr) * 1e-5 + omm * (4.2552 - 7.674 * tr + 3.4 * tr * tr) * 1e-5;
                // Letsou-Stiel: simple-fluid and ω-weighted polynomials in Tr, divided by the
                // scaling parameter xi.
                return mx / xi;
            }
            double trv = T / tcm;
            double xiv = Math.Pow(tcm, 1.0 / 6) / Math.Sqrt(m) / Math.Pow(pcm / 101325.0, 2.0 / 3);
            double mp = (4.61 * Math.Pow(trv, 0.618) - 2.04 * Math.Exp(-0.449 * trv) + 1.94 * Math.Exp(-4.058 * trv) + 0.1) / xiv;
            // Yoon-Thodos; the factor 1e-7 converts the correlation's result to Pa s.
            return mp * 1e-7;
        }

        public override double Lambda(double T, double P, bool liquid)
        {
            if (RootIsLiquid(T, P, liquid))
            {
                // Sato-Riedel anchored at tb. At T = tb the temperature ratio is 1, so λ = (1 +
                // lamf)·1.11/√M; for R134a with M = 102.03 g/mol that is about 0.11 W/(m K).
                double tr = Math.Min(T / tcm, 0.99), tbr = tb / tcm;
                return (1 + lamf) * 1.11 / Math.Sqrt(MolarMass * 1000) * (3 + 20 * Math.Pow(1 - tr, 2.0 / 3)) / (3 + 20 * Math.Pow(1 - tbr, 2.0 / 3));
            }
            // Modified Eucken form with ideal-gas molar cv = cp − R; dividing μ by MolarMass puts
            // it on a molar basis.
            double cv = IdealCp(T) - R;
            return Mu(T, P, false) / MolarMass * cv * (1.32 + 1.77 * R / cv);
        }
        #endregion
    }

    /// <summary>The fluids the layer knows, by name (case-insensitive).</summary>
    internal static class FluidLibrary
    {
        /// <summary>
        /// Keyed case-insensitively; blends below reuse these same Component instances by name.
        /// </summary>
        private static readonly Dictionary<string, Component> pure = new Dictionary<string, Component>(StringComparer.OrdinalIgnoreCase)
        {
            // name, Tc K, Pc MPa, acentric factor, M g/mol, ideal-gas cp at 300 K J/(mol K), slope J/(mol K²)
            { "R134A",   new Component("R134A",   374.21, 4.0593, 0.3268, 102.03, 87.0, 0.20) },
            { "R32",     new Component("R32",     351.26, 5.7820, 0.2769,  52.02, 43.0, 0.10) },
            { "R125",    new Component("R125",    339.17, 3.6177, 0.3052, 120.02, 95.0, 0.22) },
            { "R143A",   new Component("R143A",   345.86, 3.7610, 0.2615,  84.04, 79.0, 0.19) },
            { "R22",     new Component("R22",     369.30, 4.9900, 0.2208,  86.47, 57.0, 0.12) },
            { "R744",    new Component("R744",    304.13, 7.3773, 0.2239,  44.01, 37.1, 0.040) { LamF = 1.22 } },
            { "R717",    new Component("R717",    405.40, 11.333, 0.2560,  17.03, 35.6, 0.035) { Zra = 0.2465, LamF = 2.25 } },
            { "R290",    new Component("R290",    369.89, 4.2512, 0.1521,  44.10, 73.6, 0.21) },
            { "R1234YF", new Component("R1234YF", 367.85, 3.3822, 0.2760, 114.04, 99.0, 0.20) },
            { "R1234ZE", new Component("R1234ZE", 382.51, 3.6349, 0.3130, 114.04, 98.0, 0.20) },
        };

        // Blends by mass fraction.
        private static readonly Dictionary<string, KeyValuePair<string[], double[]>> blends = new Dictionary<string, KeyValuePair<string[], double[]>>(StringComparer.OrdinalIgnoreCase)
        {
            { "R404A", new KeyValuePair<string[], double[]>(new[] { "R125", "R143A", "R134A" }, new[] { 0.44, 0.52, 0.04 }) },
            { "R407C", new KeyValuePair<string[], double[]>(new[] { "R32", "R125", "R134A" }, new[] { 0.23, 0.25, 0.52 }) },
            { "R410A", new KeyValuePair<string[], double[]>(new[] { "R32", "R125" }, new[] { 0.50, 0.50 }) },
            { "R507A", new KeyValuePair<string[], double[]>(new[] { "R125", "R143A" }, new[] { 0.50, 0.50 }) },
            { "R448A", new KeyValuePair<string[], double[]>(new[] { "R32", "R125", "R1234YF", "R134A", "R1234ZE" }, new[] { 0.26, 0.26, 0.20, 0.21, 0.07 }) },
        };

        /// <summary>
        /// One model per normalised id, created on first request and shared afterwards by every
        /// caller.
        /// </summary>
        private static readonly Dictionary<string, FluidModel> models = new Dictionary<string, FluidModel>(StringComparer.OrdinalIgnoreCase);

        /// <summary>
        /// Model for a name: WATER, EG (ethylene glycol solution; concentration = mass fraction,
        /// default 0.3), a pure refrigerant (R134a, R32, R125, R143a, R22, R744, R717, R290,
        /// R1234yf, R1234ze) or a blend (R404A, R407C, R410A, R507A, R448A).
        /// </summary>
        internal static FluidModel Get(string name, double concentration)
        {
            if (name == null) throw new ArgumentNullException("name");
            // Upper-cases, then strips hyphens and "(E)", so "R-1234ze(E)" and "r1234ze" both
            // become R1234ZE.
            string key = name.Trim().ToUpperInvariant().Replace("-", "").Replace("(E)", "");
            if (key == "WATER" || key == "H2O") key = "WATER";
            if (key == "EG" || key.StartsWith("GLYCOL") || key.StartsWith("ETHYLENEGLYCOL") || key == "MEG") key = "EG";
            if (key == "CO2") key = "R744";
            if (key == "NH3" || key == "AMMONIA") key = "R717";
            if (key == "PROPANE") key = "R290";
            // Glycol is cached per concentration via the round-trip format, so "EG:0" and "EG:0.3"
            // are separate entries even though both build a 0.3 solution. Other fluids ignore
            // concentration.
            string id = key == "EG" ? key + ":" + concentration.ToString("R") : key;
            // Models are built inside the lock, so a first CubicModel request, whose constructor
            // runs saturation iterations, blocks other lookups until it finishes.
            lock (models)
            {
                FluidModel m;
                if (models.TryGetValue(id, out m)) return m;
                if (key == "WATER") m = new LiquidModel("WATER", 0.0);
                else if (key == "EG") m = new LiquidModel("EG", concentration > 0 ? concentration : 0.3);
                else if (pure.ContainsKey(key)) m = new CubicModel(key, new[] { pure[key] }, new[] { 1.0 });
                else if (blends.ContainsKey(key))
                {
                    KeyValuePair<string[], double[]> b = blends[key];
                    Component[] c = new Component[b.Key.Length];
                    // Each blend component is taken from pure by name, in the same order as the
                    // mass fractions.
                    for (int i = 0; i < c.Length; i++) c[i] = pure[b.Key[i]];
                    m = new CubicModel(key, c, b.Value);
                }
                else throw new ArgumentException("Unknown fluid: " + name, "name");
                // Stored under id, not key, so each glycol concentration keeps its own instance.
                models[id] = m;
                return m;
            }
        }
    }
}

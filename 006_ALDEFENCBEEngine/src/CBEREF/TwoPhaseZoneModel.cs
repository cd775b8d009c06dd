using System;
using System.Collections.Generic;
using ALDEFEN.Fluids;
using ALDEFEN.CBEEngine.GENERAL;

namespace ALDEFEN.CBEEngine.CBEREF
{
    /// <summary>
    /// One zone of a refrigerant circuit (liquid, two-phase or vapour) against the secondary:
    /// duty W, temperatures °C at the zone's start and end along the refrigerant flow, film
    /// coefficients W/(m² K), areas m², refrigerant pressure drop Pa.
    /// </summary>
    internal class TPZone
    {
        public bool TwoPhase;
        public double Q, HIn, HOut, TrIn, TrOut, T2AtIn, T2AtOut, XIn, XOut;
        public double AlphaRef, AlphaSec, Uclean, U, LMTD, Aclean, Areq, DPRef, DPdx, HeatFlux;
        public double[] X, Alpha;
    }

    /// <summary>
    /// A refrigerant circuit against a single-phase secondary in a plate pack: the inputs (SI,
    /// temperatures °C) and the results of TwoPhaseZoneModel.Evaluate.
    /// </summary>
    internal class TPCircuit
    {
        public Fluid Ref, Sec;
        public double P, MRef, M2, HRefIn, HRefOut, T2In;
        public bool Evaporating, CounterCurrent;
        public double ChRef, ChSec, AreaAvailable, Rf, NuCorr = 1.0, CoCurrFactor = 1.0;
        public List<TPZone> Zones = new List<TPZone>();
        public double Q, Areq, Aclean, T2Out, TRefIn, TRefOut, XIn, XOut;
        public double DPRef, DPSec, PortDPRef, PortDPSec, RhoRefIn, RhoRefOut;
        public double DTeff, UClean, URequired, PortVelocityRef, PortVelocitySec, ReSec, AlphaSecMean;
    }

    /// <summary>
    /// Zone model shared by the evaporator and the condenser: the refrigerant path from HRefIn to
    /// HRefOut at pressure P is split at the saturation enthalpies; each zone gets its duty, the
    /// secondary temperatures at its ends (counter- or parallel flow), the log-mean difference, the
    /// film coefficients (single phase from the channel correlations of the calculation, two phase
    /// from the fluid layer's plate correlations averaged over the zone's quality range) and the
    /// area it needs. Pressure drops: channel friction over each zone's share of the plate length,
    /// two-phase acceleration, and 1.5 velocity heads per port.
    /// </summary>
    internal static class TwoPhaseZoneModel
    {
        internal static void Evaluate<T>(TwoPhaseCalculation<T> c, TPCircuit k) where T : new()
        {
            double hl = k.Ref.LiquidEnthalpy(k.P), hv = k.Ref.VapourEnthalpy(k.P);
            double hmin = Math.Min(k.HRefIn, k.HRefOut), hmax = Math.Max(k.HRefIn, k.HRefOut);
            // Zone boundaries along the refrigerant flow.
            List<double> b = new List<double> { k.HRefIn };
            double[] cuts = k.HRefIn < k.HRefOut ? new[] { hl, hv } : new[] { hv, hl };
            foreach (double h in cuts) if (h > hmin + 1e-6 && h < hmax - 1e-6) b.Add(h);
            b.Add(k.HRefOut);
            k.Q = k.MRef * Math.Abs(k.HRefOut - k.HRefIn);
            k.Zones.Clear();
            for (int z = 0; z + 1 < b.Count; z++)
            {
                TPZone zone = new TPZone();
                zone.HIn = b[z]; zone.HOut = b[z + 1];
                zone.Q = k.MRef * Math.Abs(zone.HOut - zone.HIn);
                double hm = (zone.HIn + zone.HOut) / 2.0;
                zone.TwoPhase = hm > hl && hm < hv;
                zone.TrIn = FluidAccess.TemperatureAt(k.Ref, zone.HIn, k.P);
                zone.XIn = (zone.HIn - hl) / (hv - hl);
                zone.TrOut = FluidAccess.TemperatureAt(k.Ref, zone.HOut, k.P);
                zone.XOut = (zone.HOut - hl) / (hv - hl);
                k.Zones.Add(zone);
            }
            k.TRefIn = k.Zones[0].TrIn; k.TRefOut = k.Zones[k.Zones.Count - 1].TrOut;
            k.XIn = k.Zones[0].XIn; k.XOut = k.Zones[k.Zones.Count - 1].XOut;

            // Secondary enthalpy at each boundary: it enters at the refrigerant outlet end in
            // counter-current flow, at the inlet end in parallel flow; it takes up the heat the
            // refrigerant gives off (condenser) or gives off what it takes up (evaporator).
            double sign = k.Evaporating ? -1.0 : 1.0;
            double h2in = FluidAccess.Liquid(k.Sec, k.T2In).H;
            int n = k.Zones.Count;
            double[] h2 = new double[n + 1];
            if (k.CounterCurrent)
            {
                h2[n] = h2in;
                for (int z = n - 1; z >= 0; z--) h2[z] = h2[z + 1] + sign * k.Zones[z].Q / k.M2;
            }
            else
            {
                h2[0] = h2in;
                for (int z = 0; z < n; z++) h2[z + 1] = h2[z] + sign * k.Zones[z].Q / k.M2;
            }
            double[] t2 = new double[n + 1];
            for (int i = 0; i <= n; i++)
                t2[i] = (k.CounterCurrent ? i == n : i == 0) ? k.T2In : FluidAccess.LiquidTemperature(k.Sec, h2[i], k.T2In);
            k.T2Out = k.CounterCurrent ? t2[0] : t2[n];

            // Per-channel flows and the secondary film coefficient at each zone's mean temperature.
            double gref = k.MRef / c.MAX(1.0, k.ChRef) / c.Ah, gsec = k.M2 / c.MAX(1.0, k.ChSec) / c.Ah;
            k.Areq = 0; k.Aclean = 0; k.AlphaSecMean = 0;
            double sumq_lmtd = 0;
            for (int z = 0; z < n; z++)
            {
                TPZone zone = k.Zones[z];
                zone.T2AtIn = t2[z]; zone.T2AtOut = t2[z + 1];
                zone.LMTD = c.LMTD(zone.TrIn, zone.TrOut, zone.T2AtIn, zone.T2AtOut);
                double t2m = (zone.T2AtIn + zone.T2AtOut) / 2.0, trm = (zone.TrIn + zone.TrOut) / 2.0;
                double tw = (t2m + trm) / 2.0;
                FluidProps s = FluidAccess.Liquid(k.Sec, t2m);
                double muw = FluidAccess.Liquid(k.Sec, tw).Mu;
                double resec = c.f_Re(gsec / s.Rho, c.Dh, s.Mu, s.Rho);
                zone.AlphaSec = c.Nu(resec, s.Pr, 1) * c.PHIis(s.Mu, muw, resec) * s.Lam / c.Dh;
                k.ReSec = resec;
                if (zone.TwoPhase)
                {
                    // Heat flux from the zone's own duty and area, found by repeating the zone.
                    zone.HeatFlux = 5000.0;
                    for (int it = 0; it < 4; it++)
                    {
                        TwoPhaseAlpha(c, k, zone, gref);
                        Combine(c, k, zone);
                        zone.HeatFlux = zone.Areq > 0 ? zone.Q / zone.Areq : zone.HeatFlux;
                    }
                }
                else
                {
                    FluidProps r = FluidAccess.SinglePhase(k.Ref, trm, k.P);
                    double reref = c.f_Re(gref / r.Rho, c.Dh, r.Mu, r.Rho);
                    zone.AlphaRef = c.Nu(reref, r.Pr, 0) * r.Lam / c.Dh;
                    Combine(c, k, zone);
                }
                k.Areq += zone.Areq; k.Aclean += zone.Aclean;
                k.AlphaSecMean += zone.AlphaSec * zone.Q / k.Q;
                if (zone.LMTD > 0) sumq_lmtd += zone.Q / zone.LMTD;
            }
            // Effective temperature difference: duty over the sum of zone duty per log-mean.
            k.DTeff = sumq_lmtd > 0 ? k.Q / sumq_lmtd : 0;
            k.UClean = k.Aclean > 0 && k.DTeff > 0 ? k.Q / (k.Aclean * k.DTeff) : 0;
            k.URequired = k.AreaAvailable > 0 && k.DTeff > 0 ? k.Q / (k.AreaAvailable * k.DTeff) : 0;

            // Pressure drops. Each zone covers its share of the plate length.
            k.DPRef = 0;
            foreach (TPZone zone in k.Zones)
            {
                double length = c.Lp * (k.Areq > 0 ? zone.Areq / k.Areq : 0);
                if (zone.TwoPhase)
                {
                    double rin = TwoPhaseDensity(k.Ref, k.P, zone.XIn), rout = TwoPhaseDensity(k.Ref, k.P, zone.XOut);
                    zone.DPRef = gref * gref * Math.Abs(1.0 / rout - 1.0 / rin) + zone.DPdx * length;
                }
                else
                {
                    FluidProps r = FluidAccess.SinglePhase(k.Ref, (zone.TrIn + zone.TrOut) / 2.0, k.P);
                    double reref = gref * c.Dh / r.Mu;
                    zone.DPRef = c.Fp(reref, 0) * (length / c.Dh) * gref * gref / (2 * r.Rho);
                }
                k.DPRef += zone.DPRef;
            }
            FluidProps sm = FluidAccess.Liquid(k.Sec, (k.T2In + k.T2Out) / 2.0);
            double resm = gsec * c.Dh / sm.Mu;
            k.DPSec = c.Fp(resm, 1) * (c.Lp / c.Dh) * gsec * gsec / (2 * sm.Rho);
            k.RhoRefIn = StateDensity(k.Ref, k.HRefIn, k.P);
            k.RhoRefOut = StateDensity(k.Ref, k.HRefOut, k.P);
            double dref = c.Dpo != null && c.Dpo.Length > 0 ? c.Dpo[0] : 0, dsec = c.Dpo != null && c.Dpo.Length > 1 ? c.Dpo[1] : 0;
            k.PortDPRef = 0; k.PortDPSec = 0; k.PortVelocityRef = 0; k.PortVelocitySec = 0;
            if (dref > 0)
            {
                double gp = k.MRef / (Math.PI * dref * dref / 4.0);
                k.PortDPRef = 1.5 * gp * gp / 2.0 * (1.0 / k.RhoRefIn + 1.0 / k.RhoRefOut);
                k.PortVelocityRef = gp / k.RhoRefOut;
            }
            if (dsec > 0)
            {
                double gp = k.M2 / (Math.PI * dsec * dsec / 4.0);
                k.PortDPSec = 2 * 1.5 * gp * gp / (2.0 * sm.Rho);
                k.PortVelocitySec = gp / sm.Rho;
            }
        }

        /// <summary>
        /// Fluid data at the saturation temperature tsat and the secondary's mean temperature, and the
        /// film coefficients, Reynolds numbers and port data of both sides; the secondary's lowest wall
        /// temperature lies between tsat and its coldest temperature t2cold.
        /// </summary>
        internal static void Extra<T>(TwoPhaseCalculation<T> c, TPCircuit k, double tsat, double t2m, double t2cold,
            out FluidInfoType fi, out ExtraInfoType x) where T : new()
        {
            fi = new FluidInfoType();
            fi.ReferenceTemp = new double[] { tsat, t2m };
            fi.Viscosity = new SideType { RefLiquid = c.MUf(0, tsat, 0), RefVapor = c.MUg(0, tsat), Side2 = c.MU(t2m) };
            fi.Density = new SideType { RefLiquid = c.RHOf(0, tsat), RefVapor = c.RHOg(0, tsat, k.P), Side2 = c.RHO(t2m) };
            fi.SpecificHeat = new SideType { RefLiquid = c.CPf(0, tsat), RefVapor = c.CPg(0, tsat, k.P), Side2 = c.CP(t2m) };
            fi.Conductivity = new SideType { RefLiquid = c.LAMf(0, tsat), RefVapor = c.LAMg(0, tsat), Side2 = c.LAM(t2m) };
            fi.LatentHeat = c.Hfg(0, tsat);
            x = new ExtraInfoType();
            double alpharef = 0;
            foreach (TPZone z in k.Zones) alpharef += z.AlphaRef * z.Q / k.Q;
            x.ReferenceTemp = new double[] { tsat, t2m };
            x.FilmCoefficient = new double[] { alpharef, k.AlphaSecMean };
            double gref = k.MRef / c.MAX(1.0, k.ChRef) / c.Ah, gsec = k.M2 / c.MAX(1.0, k.ChSec) / c.Ah;
            x.ReynoldsNumber = new double[] { c.f_Re(gref / fi.Density.RefLiquid, c.Dh, fi.Viscosity.RefLiquid, fi.Density.RefLiquid), k.ReSec };
            x.PortPressureDrop = new double[] { k.PortDPRef / 1000.0, k.PortDPSec / 1000.0 };
            x.PortVelocity = new double[] { k.PortVelocityRef, k.PortVelocitySec };
            x.ChannelVelocity = new double[] { gref / fi.Density.RefVapor, gsec / fi.Density.Side2 };
            x.MeanWallTemp = new double[] { (tsat + t2m) / 2.0, (tsat + t2m) / 2.0 };
            x.MinWallTempSecondary = tsat + (t2cold - tsat) * k.AlphaSecMean / (k.AlphaSecMean + alpharef);
        }

        /// <summary>
        /// Graph of the two-phase zone: local quality (x), film coefficient (y1) and clean overall
        /// coefficient (y2), W/(m² K); null when the circuit has no two-phase zone.
        /// </summary>
        internal static void Graph<T>(TwoPhaseCalculation<T> c, TPCircuit k, out double[] x, out double[] y1, out double[] y2) where T : new()
        {
            x = null; y1 = null; y2 = null;
            foreach (TPZone z in k.Zones)
            {
                if (!z.TwoPhase || z.X == null) continue;
                x = (double[])z.X.Clone();
                y1 = (double[])z.Alpha.Clone();
                y2 = new double[z.X.Length];
                for (int i = 0; i < z.X.Length; i++) y2[i] = 1.0 / (1.0 / z.Alpha[i] + 1.0 / z.AlphaSec + c.Rt);
            }
        }

        /// <summary>Clean and fouled overall coefficients and the areas of a zone.</summary>
        private static void Combine<T>(TwoPhaseCalculation<T> c, TPCircuit k, TPZone zone) where T : new()
        {
            zone.Uclean = 1.0 / (1.0 / zone.AlphaRef + 1.0 / zone.AlphaSec + c.Rt);
            if (!k.CounterCurrent && k.CoCurrFactor > 0) zone.Uclean *= k.CoCurrFactor;
            zone.U = 1.0 / (1.0 / zone.Uclean + k.Rf);
            zone.Aclean = zone.LMTD > 0 ? zone.Q / (zone.Uclean * zone.LMTD) : double.PositiveInfinity;
            zone.Areq = zone.LMTD > 0 ? zone.Q / (zone.U * zone.LMTD) : double.PositiveInfinity;
        }

        /// <summary>
        /// Two-phase film coefficient of a zone: the fluid layer's plate-channel correlation at five
        /// qualities between the zone's ends (with the zone's heat flux, positive for evaporation),
        /// averaged with Simpson's rule; the friction gradient likewise.
        /// </summary>
        private static void TwoPhaseAlpha<T>(TwoPhaseCalculation<T> c, TPCircuit k, TPZone zone, double gref) where T : new()
        {
            Fluid f = k.Ref;
            f.Geometry = ChannelGeometry.Plate(c.Dh, c.Wp, 1.0);
            f.HeatFlux = (k.Evaporating ? 1.0 : -1.0) * zone.HeatFlux;
            int m = 5;
            zone.X = new double[m]; zone.Alpha = new double[m];
            double[] dp = new double[m];
            for (int i = 0; i < m; i++)
            {
                double x = zone.XIn + (zone.XOut - zone.XIn) * i / (m - 1);
                x = c.MAX(0.005, c.MIN(0.995, x));
                f.PQ(k.P, x);
                f.TDmdot(f.Temperature, gref * f.Geometry.FlowArea);
                zone.X[i] = x;
                zone.Alpha[i] = f.HTCForced * f.ChargeFactor * k.NuCorr;
                dp[i] = f.DPStatic;
            }
            zone.AlphaRef = c.MEAN(zone.Alpha, zone.X);
            zone.DPdx = c.MEAN(dp, zone.X);
        }

        private static double TwoPhaseDensity(Fluid f, double p, double x)
        {
            f.PQ(p, Math.Max(0.0, Math.Min(1.0, x)));
            return f.DensityMass;
        }

        private static double StateDensity(Fluid f, double h, double p)
        {
            f.HP(h, p);
            return f.DensityMass;
        }
    }
}

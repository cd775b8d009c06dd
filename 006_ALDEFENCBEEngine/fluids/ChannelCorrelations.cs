using System;

namespace ALDEFEN.Fluids
{
    public enum ChannelKind { Plate, Tube }

    /// <summary>Channel a fluid flows in (lengths in m, angles in degrees).</summary>
    public class ChannelGeometry
    {
        public ChannelKind Kind { get; set; }
        /// <summary>Hydraulic diameter: twice the plate gap, or the tube bore.</summary>
        public double Dh { get; set; }
        /// <summary>Plate channel width (plates only).</summary>
        public double Width { get; set; }
        /// <summary>Flow length over which the friction drop is taken.</summary>
        public double Length { get; set; }
        /// <summary>Corrugation angles against the flow direction of high- and low-angle plates.</summary>
        public double AngleHigh { get; set; }
        public double AngleLow { get; set; }
        /// <summary>Share of high-angle plates (0..1).</summary>
        public double HPRatio { get; set; }
        /// <summary>Corrugation wavelength of the plate, m.</summary>
        public double CorrugationPitch { get; set; }
        public double DimplePitch { get; set; }
        public double DimpleDepth { get; set; }
        public double EnhancementRe { get; set; }
        public bool Rifled { get; set; }

        public static ChannelGeometry DefaultPlate()
        {
            return new ChannelGeometry { Kind = ChannelKind.Plate, Dh = 0.004, Width = 0.11, Length = 0.5, AngleHigh = 65, AngleLow = 30, HPRatio = 0.5, CorrugationPitch = 0.008 };
        }
        public static ChannelGeometry Plate(double dh, double width, double length)
        {
            ChannelGeometry g = DefaultPlate();
            g.Dh = dh; g.Width = width; g.Length = length; g.CorrugationPitch = 2.0 * dh;
            return g;
        }
        public static ChannelGeometry Tube(double d, double length)
        {
            return new ChannelGeometry { Kind = ChannelKind.Tube, Dh = d, Width = 0, Length = length, HPRatio = 0 };
        }
        public ChannelGeometry Copy() { return (ChannelGeometry)MemberwiseClone(); }

        /// <summary>Mean corrugation angle, rad.</summary>
        public double Phi { get { return (HPRatio * AngleHigh + (1 - HPRatio) * AngleLow) * Math.PI / 180.0; } }
        /// <summary>Flow cross-section of one channel, m².</summary>
        public double FlowArea { get { return Kind == ChannelKind.Plate ? Dh / 2.0 * Width : Math.PI * Dh * Dh / 4.0; } }
    }

    internal class ChannelResult
    {
        public double Reynolds, MassFlux, HTC, HTCSmooth, Nusselt, Fanning, DPFriction, DPKinetic, StretchFactor = 1.0;
    }

    /// <summary>
    /// Channel correlations. Single phase: Martin (VDI) for chevron plates, Gnielinski / laminar for tubes.
    /// Two phase in plates: Yan-Lin type equivalent-Reynolds correlations, condensation
    /// Nu = 4.118 Re_eq^0.4 Pr_l^(1/3), evaporation (positive heat flux)
    /// Nu = 1.926 Pr_l^(1/3) Bo_eq^0.3 Re^0.5 [(1-x)+x(rho_l/rho_v)^0.5], not below the Cooper pool-boiling value;
    /// friction from the homogeneous model (McAdams viscosity) with the single-phase friction factor.
    /// </summary>
    internal static class ChannelCorrelations
    {
        internal static ChannelResult Calculate(ChannelGeometry g, double mdot, bool twophase, double x,
            double rho, double mu, double cp, double lam, Fluid.SatProps sp, double q, double pcrit, double molarmass)
        {
            ChannelResult r = new ChannelResult();
            double area = g.FlowArea;
            double G = Math.Abs(mdot) / area;
            r.MassFlux = G;
            double dh = g.Dh;
            double Re = Math.Max(G * dh / mu, 1e-6);
            r.Reynolds = Re;
            double fD = g.Kind == ChannelKind.Plate ? MartinXi(Re, g.Phi) : TubeDarcy(Re, g);
            r.Fanning = fD / 4.0;
            r.DPFriction = fD * g.Length / dh * G * G / (2 * rho);
            r.DPKinetic = G * G / (2 * rho);
            r.StretchFactor = g.Kind == ChannelKind.Plate ? Stretch(dh / 2.0, g.CorrugationPitch)
                : (g.DimpleDepth > 0 ? 1 + 2 * g.DimpleDepth / g.Dh : (g.Rifled ? 1.3 : 1.0));

            if (!twophase)
            {
                double pr = mu * cp / lam;
                double nu = g.Kind == ChannelKind.Plate ? MartinNu(Re, pr, fD, g.Phi) : TubeNu(Re, pr, g) * TubeEnhancement(Re, g);
                r.Nusselt = nu;
                r.HTC = nu * lam / dh;
                r.HTCSmooth = TubeNu(Re, pr, ChannelGeometry.Tube(dh, g.Length)) * lam / dh;
                return r;
            }

            double xs = Math.Max(0.0, Math.Min(1.0, x));
            double prl = sp.MuL * sp.CpL / sp.LamL;
            double ratio = Math.Sqrt(sp.RhoL / sp.RhoV);
            double Geq = G * ((1 - xs) + xs * ratio);
            double Reeq = Math.Max(Geq * dh / sp.MuL, 1e-6);
            double Rel = Math.Max(G * dh / sp.MuL, 1e-6);
            double nuc = 4.118 * Math.Pow(Reeq, 0.4) * Math.Pow(prl, 1.0 / 3);
            double htc = nuc * sp.LamL / dh;
            if (q > 0)
            {
                double hfg = Math.Max(sp.HV - sp.HL, 1.0);
                double bo = q / (Geq * hfg);
                double nue = 1.926 * Math.Pow(prl, 1.0 / 3) * Math.Pow(bo, 0.3) * Math.Sqrt(Rel) * ((1 - xs) + xs * ratio);
                double pr = Math.Max(1e-4, Math.Min(0.9, sp.P / pcrit));
                double cooper = 55.0 * Math.Pow(pr, 0.12) * Math.Pow(-Math.Log10(pr), -0.55) * Math.Pow(molarmass * 1000, -0.5) * Math.Pow(q, 0.67);
                htc = Math.Max(nue * sp.LamL / dh, cooper);
            }
            if (g.Kind == ChannelKind.Tube) htc *= TubeEnhancement(Reeq, g);
            r.HTC = htc;
            r.Nusselt = htc * dh / sp.LamL;
            r.HTCSmooth = TubeNu(Reeq, prl, ChannelGeometry.Tube(dh, g.Length)) * sp.LamL / dh;
            return r;
        }

        /// <summary>Martin's friction factor (Darcy convention) of a chevron channel.</summary>
        internal static double MartinXi(double re, double phi)
        {
            double xi0, xi1;
            if (re < 2000) { xi0 = 64 / re; xi1 = 597 / re + 3.85; }
            else { xi0 = Math.Pow(1.8 * Math.Log10(re) - 1.5, -2); xi1 = 39 / Math.Pow(re, 0.289); }
            double c = Math.Cos(phi);
            double inv = c / Math.Sqrt(0.18 * Math.Tan(phi) + 0.36 * Math.Sin(phi) + xi0 / c) + (1 - c) / Math.Sqrt(3.8 * xi1);
            return 1 / (inv * inv);
        }

        internal static double MartinNu(double re, double pr, double xi, double phi)
        {
            return 0.122 * Math.Pow(pr, 1.0 / 3) * Math.Pow(xi * re * re * Math.Sin(2 * phi), 0.374);
        }

        /// <summary>Darcy friction factor of a tube: 64/Re laminar, Filonenko turbulent, blended 2300..4000.</summary>
        internal static double TubeDarcy(double re, ChannelGeometry g)
        {
            double f;
            if (re <= 2300) f = 64 / Math.Max(re, 1e-6);
            else if (re >= 4000) f = Math.Pow(0.79 * Math.Log(re) - 1.64, -2);
            else f = (64 / 2300.0) * (1 - (re - 2300) / 1700) + Math.Pow(0.79 * Math.Log(4000) - 1.64, -2) * (re - 2300) / 1700;
            if (g.DimpleDepth > 0 && re > g.EnhancementRe) f *= 1 + 8 * Math.Sqrt(g.DimpleDepth * g.DimpleDepth / (g.DimplePitch * g.Dh));
            if (g.Rifled && re > 2300) f *= 1.4;
            return f;
        }

        /// <summary>Nusselt number of a smooth tube: laminar developing flow, Gnielinski, blended 2300..4000.</summary>
        internal static double TubeNu(double re, double pr, ChannelGeometry g)
        {
            double lam = Math.Pow(Math.Pow(3.66, 3) + Math.Pow(1.615, 3) * Math.Min(re, 2300) * pr * g.Dh / Math.Max(g.Length, 1e-6), 1.0 / 3);
            if (re <= 2300) return lam;
            double re4 = Math.Max(re, 4000);
            double f = Math.Pow(0.79 * Math.Log(re4) - 1.64, -2);
            double turb = (f / 8) * (re4 - 1000) * pr / (1 + 12.7 * Math.Sqrt(f / 8) * (Math.Pow(pr, 2.0 / 3) - 1));
            if (re >= 4000) return turb;
            double gam = (re - 2300) / 1700;
            return (1 - gam) * lam + gam * turb;
        }

        private static double TubeEnhancement(double re, ChannelGeometry g)
        {
            if (g.Kind != ChannelKind.Tube) return 1.0;
            if (g.DimpleDepth > 0 && re > g.EnhancementRe) return 1 + 3.5 * Math.Sqrt(g.DimpleDepth * g.DimpleDepth / (g.DimplePitch * g.Dh));
            if (g.Rifled && re > 2300) return 1.8;
            return 1.0;
        }

        /// <summary>Martin's area enlargement of a sinusoidal corrugation of amplitude b/2 and wavelength pitch.</summary>
        internal static double Stretch(double b, double pitch)
        {
            if (pitch <= 0) return 1.0;
            double X = Math.PI * b / pitch;
            return (1 + Math.Sqrt(1 + X * X) + 4 * Math.Sqrt(1 + X * X / 2)) / 6;
        }
    }
}

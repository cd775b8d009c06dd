using System;
using ALDEFEN.Fluids;
using ALDEFEN.CBEEngine.GENERAL;

namespace ALDEFEN.CBEEngine.CBESPC
{
    /// <summary>
    /// State of one side of a single-phase plate exchanger: temperatures °C, mass flow kg/s,
    /// properties at the mean temperature (SI), channel results (Re, W/(m² K), Pa, m/s).
    /// </summary>
    internal class SPCSide
    {
        public double Tin, Tout, M;
        public FluidProps Mean;
        public double MuWall, Tmean, Twall;
        public int Channels, Passes;
        public double Re, G, Velocity, Alpha, Xi, DPChannel, DPPort, PortVelocity, ShearStress;
        public double DPTotal { get { return DPChannel + DPPort; } }
        public double C { get { return M * Mean.Cp; } }
    }

    /// <summary>
    /// Channel model shared by clsSPC and clsSPCStepWise. Geometry in m (flow width W, hydraulic
    /// diameter Dh, plate length, thickness, port diameters), plate area m² per plate. The channel
    /// gap is Dh·φ/2 (φ the area enlargement); Nu = GetNuPr(Re)·Pr^(1/3)·(μ/μw)^0.17 and the
    /// channel drop ξ(Re)·(L/Dh)·G²/(2ρ) per pass, ξ = GetFp(Re); ports lose 1.5 velocity heads per pass.
    /// </summary>
    internal static class SPCChannelModel
    {
        internal static double ChannelArea(CBEInfoType cbe)
        {
            double phi = cbe.AreaEnlargement > 0 ? cbe.AreaEnlargement : 1.0;
            return cbe.W * cbe.Dh * phi / 2.0;
        }

        /// <summary>Channel of a side: ChannelObjects[side], or the first one when only one is given.</summary>
        internal static ChannelInfoType Channel(CBEInfoType cbe, int side)
        {
            ChannelInfoType[] ch = cbe.ChannelObjects;
            return ch[Math.Min(side, ch.Length - 1)];
        }

        /// <summary>Film coefficient, friction and pressure drops of a side for one channel type.</summary>
        internal static void Evaluate(SPCSide s, CBEInfoType cbe, ChannelInfoType ch)
        {
            int intPerPass = Math.Max(1, s.Channels / Math.Max(1, s.Passes));
            double dblArea = ChannelArea(cbe);
            s.G = s.M / intPerPass / dblArea;
            s.Re = s.G * cbe.Dh / s.Mean.Mu;
            s.Velocity = s.G / s.Mean.Rho;
            double dblNu = ch.GetNuPr(s.Re) * Math.Pow(s.Mean.Pr, 1.0 / 3.0) * Math.Pow(s.Mean.Mu / (s.MuWall > 0 ? s.MuWall : s.Mean.Mu), 0.17);
            s.Alpha = dblNu * s.Mean.Lam / cbe.Dh;
            s.Xi = ch.GetFp(s.Re);
            s.DPChannel = s.Passes * s.Xi * (cbe.PlateLength / cbe.Dh) * s.G * s.G / (2 * s.Mean.Rho);
            s.ShearStress = s.Xi / 4.0 * s.G * s.G / (2 * s.Mean.Rho);
            double dblPort = ch.PortDiameter;
            if (dblPort > 0)
            {
                double dblGp = s.M / (Math.PI * dblPort * dblPort / 4.0);
                s.PortVelocity = dblGp / s.Mean.Rho;
                s.DPPort = 1.5 * s.Passes * dblGp * dblGp / (2 * s.Mean.Rho);
            }
            else { s.PortVelocity = 0; s.DPPort = 0; }
        }

        /// <summary>Mean properties of a side at the mean of its temperatures, and the wall viscosity at tw °C.</summary>
        internal static void SetProperties(SPCSide s, Fluid f, double tw)
        {
            s.Tmean = (s.Tin + s.Tout) / 2.0;
            s.Mean = FluidAccess.Liquid(f, s.Tmean);
            s.Twall = tw;
            s.MuWall = FluidAccess.Liquid(f, tw).Mu;
        }

        /// <summary>Log-mean temperature difference, side 0 against side 1 (absolute value).</summary>
        internal static double LMTD(double t0in, double t0out, double t1in, double t1out, bool countercurrent)
        {
            double dt1 = countercurrent ? t0in - t1out : t0in - t1in;
            double dt2 = countercurrent ? t0out - t1in : t0out - t1out;
            dt1 = Math.Abs(dt1); dt2 = Math.Abs(dt2);
            if (dt1 <= 0 || dt2 <= 0) return 0;
            if (Math.Abs(dt1 - dt2) < 1e-9 * Math.Max(dt1, 1)) return dt1;
            return (dt1 - dt2) / Math.Log(dt1 / dt2);
        }

        /// <summary>Effectiveness of a counter- or parallel-flow exchanger.</summary>
        internal static double Effectiveness(double ntu, double cr, bool countercurrent)
        {
            if (!countercurrent) return (1 - Math.Exp(-ntu * (1 + cr))) / (1 + cr);
            if (Math.Abs(1 - cr) < 1e-9) return ntu / (1 + ntu);
            double e = Math.Exp(-ntu * (1 - cr));
            return (1 - e) / (1 - cr * e);
        }
    }
}

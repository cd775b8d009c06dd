using System;
using System.Runtime.CompilerServices;
using ALDEFEN.CBEEngine.GENERAL;

namespace ALDEFEN.CBEEngine.STEPWISE
{
    /// <summary>How the V-channel (distributor) flow fractions of a cascade are found.</summary>
    public enum VChannelOptionType
    {
        /// <summary>Fractions from the V-ring distributor model.</summary>
        AssignFlowFractions,
        /// <summary>Fractions from the previous pass and the vringinfo coefficients.</summary>
        VaryFlowFractions
    }

    /// <summary>Wall corrections of the cascade step coefficients.</summary>
    public static class LMTDEngine
    {
        /// <summary>
        /// Corrects the coefficients of an annular (concentric) step. htc holds one row per side:
        /// column 0 the weight (1), column 1 the coefficient in W/(m² K), which is replaced by the
        /// coefficient seen from the wall middle: the film in series with half the wall
        /// (thickness / conductivity) and half the slit resistance. A positive flowfraction is the
        /// ratio of the current to the previous primary flow and scales the primary row (row 1) by
        /// flowfraction^0.8 (turbulent film); -1 (or a non-finite ratio) leaves the flow as it was.
        /// The cascade calls it for concentric steps only, whose table has just these two columns.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void AnnularTubeML1(double[,] htc, double thickness, double conductivity, double slitresistance, double flowfraction, bool allcolumns)
        {
            int rows = htc.GetLength(0);
            double dblHalfWall = (conductivity > 0 ? thickness / conductivity : 0.0) / 2.0 + slitresistance / 2.0;
            for (int r = 0; r < rows; r++)
            {
                double dblH = htc[r, 1];
                if (dblH <= 0 || double.IsNaN(dblH) || double.IsInfinity(dblH)) continue;
                if (r == 1 && flowfraction > 0 && !double.IsInfinity(flowfraction))
                    dblH *= Math.Pow(flowfraction, 0.8);
                double dblWeight = htc[r, 0] > 0 ? htc[r, 0] : 1.0;
                dblH = dblWeight / (dblWeight / dblH + dblHalfWall);
                htc[r, 1] = dblH;
            }
        }
    }

    /// <summary>Inputs of the cascade rating that the constructor does not take (SI units, K, Pa, kg/s).</summary>
    public partial class CascadeInputType
    {
        private XSectionType orientation = XSectionType.Circular;
        private VChannelOptionType vchanneloption = VChannelOptionType.AssignFlowFractions;
        private double primaryflux = 1.0;
        private double vchannelflowfractionout = 1.0;
        private double secondarychannelflowfractionout = 1.0;

        public XSectionType Orientation { get { return orientation; } set { orientation = value; } }
        public VChannelOptionType VChannelOption { get { return vchanneloption; } set { vchanneloption = value; } }
        /// <summary>Scale of the primary film term in the wall temperature (falpha); 1 by default.</summary>
        public double PrimaryFlux { get { return primaryflux; } set { primaryflux = value; } }
        /// <summary>Wall heat flux of the primary (cold, evaporating) side, W/m²; set by the rating when 0.</summary>
        public double Primaryheatflux { get; set; }
        /// <summary>Wall heat flux of the secondary (hot, condensing) side, W/m² (negative); set by the rating when 0.</summary>
        public double Backsideheatflux { get; set; }
        /// <summary>Primary inlet temperature, K; set by the rating from TLiqExp/Tvap when 0.</summary>
        public double PrimaryInletTemperature { get; set; }
        /// <summary>Primary inlet pressure, Pa; the dew pressure at Tvap when 0.</summary>
        public double PrimaryInletPressure { get; set; }
        /// <summary>Secondary inlet pressure, Pa; the dew pressure at Tcon when 0.</summary>
        public double SecondaryInletPressure { get; set; }
        /// <summary>Primary mass flow, kg/s; from Flow1 or the heat balance when 0.</summary>
        public double PrimaryInletFlow { get; set; }
        /// <summary>Secondary mass flow, kg/s; from Flow2 or the heat balance when 0.</summary>
        public double SecondaryInletFlow { get; set; }
        /// <summary>Flow fraction leaving the V-channel (distributor), 0..MaxK; 1 by default.</summary>
        public double VChannelFlowFractionOut { get { return vchannelflowfractionout; } set { vchannelflowfractionout = value; } }
        public double SecondaryChannelFlowFractionOut { get { return secondarychannelflowfractionout; } set { secondarychannelflowfractionout = value; } }
        /// <summary>True for a complex (COM) calculation, which suppresses the friction warnings.</summary>
        public bool COMCalc { get; set; }
        /// <summary>Mean heat flux of the hot side, W/m²; set by the rating when 0.</summary>
        public double HotInletFlux { get; set; }
        /// <summary>Effective heat-transfer area of one plate, m².</summary>
        public double PlateEffectiveArea { get; set; }
        /// <summary>V-ring and compressor-side pressure drops to report when none is computed, Pa.</summary>
        public double dpvRingDefault { get; set; }
        public double dpCompressDefault { get; set; }
    }

    /// <summary>Flow direction of a step and its per-channel split.</summary>
    public partial class ChannelStep
    {
        private bool countercurrent;
        private ChannelItem[] channelitems;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public ChannelStep(FluidElement fluidelementprimary, FluidElement fluidelementsecondary, WallElement wall, bool countercurrent)
            : this(fluidelementprimary, fluidelementsecondary, wall)
        {
            this.countercurrent = countercurrent;
        }

        /// <summary>Channel items of the step: [0] the primary channel, [1] the secondary, each with two half-channel elements.</summary>
        public ChannelItem[] ChannelItems
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return channelitems; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { channelitems = value; }
        }
    }

    /// <summary>One channel of a step, split into half-channel elements.</summary>
    public class ChannelItem
    {
        public ChannelItemElement[] FluidElements;

        public ChannelItem()
        {
            FluidElements = new[] { new ChannelItemElement(), new ChannelItemElement() };
        }
    }

    /// <summary>Coefficients of one half channel, W/(m² K).</summary>
    public class ChannelItemElement
    {
        public double Alpha;
        public double HTCClean;
    }
}

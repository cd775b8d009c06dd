using System;
using System.Collections;
using ALDEFEN.Fluids;
using ALDEFEN.CBEEngine.CBEREF;

namespace ALDEFEN.CBEEngine.EVALTYPES
{
    /// <summary>
    /// Model data of the two-phase test points (VAP, CON) from the data link: the plate record and
    /// the channel records of CBEREF. The channel table carries no correlation constants, so each
    /// channel's Nu/Pr^(1/3) and friction-factor power laws are fitted to the fluid layer's chevron
    /// correlation at the channel's share of high-angle plates (HPRatio), for water at 20 °C, at
    /// Re = 50, 400, 2000 and 10000 (ranges from 0, 400 and 2000).
    /// </summary>
    internal static class TestPointChannels
    {
        private static readonly double[] ReynoldsPoints = { 50, 400, 2000, 10000 };

        internal static CBEInfoType CreateCBEInfo(General.CBEGeometry geo)
        {
            Func<string, double> d = c => geo.PlateRow.Table.Columns.Contains(c) ? General.DataExchange.ConvertToDouble(geo.PlateRow[c]) : 0.0;
            VRingType vring = new VRingType();
            vring.VRingID = (int)d("VRingID");
            bool dual = geo.PlateRow.Table.Columns.Contains("Dual") && string.Equals(Convert.ToString(geo.PlateRow["Dual"]), "True", StringComparison.OrdinalIgnoreCase);
            return new CBEInfoType(d("COCurrHTCFactor"), geo.PlateThickness, geo.Enlargement, geo.FlowWidth, geo.Dh, geo.PlateArea,
                geo.FlowLength, d("MinDT"), 0, 0, 0, 0, Math.Max(geo.NoOfPlates, (int)d("MaxPlates")), dual, geo.ModelName,
                Convert.ToString(geo.PlateRow["Specification"]), vring);
        }

        internal static Ref_ChannelInfoType[] CreateChannelObjects(General.CBEGeometry geo)
        {
            Ref_ChannelInfoType[] channels = new Ref_ChannelInfoType[2];
            double phi = geo.Enlargement > 0 ? geo.Enlargement : 1.0;
            double area = geo.FlowWidth * geo.Dh * phi / 2.0;
            for (int i = 0; i < 2; i++)
            {
                System.Data.DataRow dr = geo.ChannelRows[i];
                Fluid water = new Fluid("WATER");
                water.TP(293.15, 101325.0);
                ChannelGeometry g = ChannelGeometry.Plate(geo.Dh, geo.FlowWidth, geo.FlowLength);
                g.HPRatio = General.DataExchange.ConvertToDouble(dr["HPRatio"]);
                water.Geometry = g;
                double mu = water.DynamicViscosity, rho = water.DensityMass, lam = water.ThermalConductivity, pr = water.PrandtlNumber;
                int n = ReynoldsPoints.Length;
                double[] nupr = new double[n], xi = new double[n];
                for (int k = 0; k < n; k++)
                {
                    double gm = ReynoldsPoints[k] * mu / geo.Dh;
                    water.TDmdot(293.15, gm * area);
                    nupr[k] = water.HTCForced * water.ChargeFactor * geo.Dh / lam / Math.Pow(pr, 1.0 / 3.0);
                    xi[k] = water.DPStatic * 2 * rho * geo.Dh / (geo.FlowLength * gm * gm);
                }
                double[] crit = new double[n - 1], xnu = new double[n - 1], xfp = new double[n - 1];
                for (int k = 0; k < n - 1; k++)
                {
                    crit[k] = k == 0 ? 0 : ReynoldsPoints[k];
                    double span = Math.Log(ReynoldsPoints[k + 1] / ReynoldsPoints[k]);
                    xnu[k] = Math.Log(nupr[k + 1] / nupr[k]) / span;
                    xfp[k] = Math.Log(xi[k + 1] / xi[k]) / span;
                }
                double cnu = nupr[0] / Math.Pow(ReynoldsPoints[0], xnu[0]);
                double cfp = xi[0] / Math.Pow(ReynoldsPoints[0], xfp[0]);
                channels[i] = new Ref_ChannelInfoType(geo.ChannelIDs[i], n - 1, n - 1, Convert.ToString(dr["ChannelName"]),
                    General.DataExchange.ConvertToDouble(dr["SlitResistance"]), General.DataExchange.ConvertToDouble(dr["PortDiaDown"]),
                    General.DataExchange.ConvertToDouble(dr["PortDiaUp"]), cnu, cfp, crit, xnu, (double[])crit.Clone(), xfp, false);
            }
            return channels;
        }

        /// <summary>No fluid-specific correction of the fitted channel correlations.</summary>
        internal static ChannelFluidFactorsType CreateCorrectionFactors(General.CBEGeometry geo)
        {
            ChannelFluidFactorsType f = new ChannelFluidFactorsType();
            f.cNuCorr = 1.0; f.xNuCorr = 0.0; f.cNuNoPCorr = 1.0; f.cNuNoPRef = geo.NoOfPlates; f.cNuMaxNoP = geo.NoOfPlates;
            return f;
        }

        /// <summary>A value of the thermal input, or the default when the key is absent.</summary>
        internal static double Input(Hashtable input, string key, double dflt)
        {
            return input.ContainsKey(key) && input[key] != null ? General.DataExchange.ConvertToDouble(input[key]) : dflt;
        }
    }
}

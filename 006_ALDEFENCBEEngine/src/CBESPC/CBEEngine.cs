/*
 * Rates a single-phase plate exchanger at one test point. ConstructChannel splits the plate pack
 * into hot and cold channel groups read from the geometry's channel rows. CoreCalculate takes
 * those groups, fills in their per-channel flow, and fixes each fluid's inlet state. It then
 * iterates a duty guess: outlet enthalpies, chevron film coefficients at the mean temperature,
 * overall U, effectiveness-NTU, and a damped new duty. A final pass per side recomputes the
 * hydraulics at the converged duty and fills the result. The passed Fluid objects hold state
 * between steps, so their state and geometry change with every call.
 */
using System;
using System.Collections.Generic;
using System.Data;
using ALDEFEN.Fluids;
using ALDEFEN.CBEEngine.EVALTYPES;
using ALDEFEN.CBEEngine.GENERAL;

namespace ALDEFEN.CBEEngine.CBESPC
{
    /// <summary>
    /// Single-phase rating of a plate heat exchanger at a test point: the channel groups of a model
    /// and their thermal and hydraulic results. Side 0 is hot, side 1 cold; SI units (K, Pa, W, kg/s).
    /// </summary>
    internal static class CBEEngine
    {
        /// <summary>
        /// Cap on the damped duty iterations; if the loop runs out, the last duty is used as the
        /// result.
        /// </summary>
        private const int MaxIterations = 50;

        /// <summary>
        /// The hot [0] and cold [1] channel groups of the model: N plates give N-1 channels, the hot
        /// side taking the larger half.
        /// </summary>
        internal static ChannelInfoType[] ConstructChannel(General.CBEGeometry geometry, HeatExchanger hx)
        {
            // Example: 21 plates give 20 channels. One plate or fewer still gives one channel.
            int intChannels = Math.Max(1, geometry.NoOfPlates - 1);
            ChannelInfoType[] objChannels = new ChannelInfoType[2];
            for (int i = 0; i < 2; i++)
            {
                // ChannelRows and ChannelIDs are indexed by side, so both need at least two
                // entries.
                DataRow dr = geometry.ChannelRows[i];
                objChannels[i] = new ChannelInfoType(geometry.ChannelIDs[i], false, 0, 0, Convert.ToString(dr["ChannelName"]),
                    General.DataExchange.ConvertToDouble(dr["SlitResistance"]),
                    General.DataExchange.ConvertToDouble(dr["PortDiaDown"]), General.DataExchange.ConvertToDouble(dr["PortDiaUp"]),
                    General.DataExchange.ConvertToDouble(dr["ChannelVolume"]), 0, 0, new double[0], new double[0], new double[0], new double[0]);
                // Example: 20 channels split 10 hot and 10 cold; 21 channels split 11 hot and 10
                // cold. A single channel leaves the cold side with 0, which CoreCalculate counts
                // as one through Math.Max.
                objChannels[i].nChannels = i == 0 ? (intChannels + 1) / 2 : intChannels / 2;
                objChannels[i].LengthPerCircuit = General.DataExchange.ConvertToDouble(dr["LengthPerCircuit"]);
                // The pitch is taken as twice the hydraulic diameter.
                objChannels[i].Pitch = 2.0 * geometry.Dh;
            }
            return objChannels;
        }

        /// <summary>
        /// Rates the exchanger hx for the fluids (their MassFlow set, kg/s) at the inlet temperatures and
        /// pressures of hx.CreateConfiguration: effectiveness-NTU with Martin's chevron correlations,
        /// iterated on the mean temperatures. complexconcentric marks the result as a concentric rating.
        /// The fluids are left at their outlet states.
        /// </summary>
        internal static OutputSPCType CoreCalculate(Fluid[] fluids, HeatExchanger hx, ChannelInfoType[] channels, bool complexconcentric)
        {
            if (fluids == null || fluids.Length < 2) throw new ArgumentException("Two fluids (hot, cold) are needed.", "fluids");
            General.CBEGeometry geo = hx.Geometry;
            double[] dblTin = { hx.HotInletTemperature, hx.ColdInletTemperature };
            // A non-positive inlet pressure falls back to 101325 Pa.
            double[] dblPin = { hx.HotInletPressure > 0 ? hx.HotInletPressure : 101325.0, hx.ColdInletPressure > 0 ? hx.ColdInletPressure : 101325.0 };
            double[] dblM = { fluids[0].MassFlow, fluids[1].MassFlow };
            if (dblM[0] <= 0 || dblM[1] <= 0) throw new ArgumentException("Both fluids need a positive MassFlow.", "fluids");
            if (dblTin[0] <= dblTin[1]) throw new ArgumentException("The hot inlet must be warmer than the cold inlet.");
            bool blnCounter = hx.CounterCurrent;
            double dblArea = geo.HeatTransferArea;
            // Wall resistance is thickness over conductivity, in m² K/W; it is zero when no
            // conductivity is given.
            double dblWall = geo.WallConductivity > 0 ? geo.PlateThickness / geo.WallConductivity : 0.0;
            // Both slit resistances add in series with the films and the wall when U is formed.
            double dblSlit = channels[0].SlitResistance + channels[1].SlitResistance;

            double[] dblHin = new double[2], dblRhoIn = new double[2], dblHPratio = new double[2];
            for (int i = 0; i < 2; i++)
            {
                // Inlet enthalpy and density are read here, because the iteration later overwrites
                // the fluid state.
                fluids[i].TP(dblTin[i], dblPin[i]);
                dblHin[i] = fluids[i].Enthalpy;
                dblRhoIn[i] = fluids[i].DensityMass;
                dblHPratio[i] = General.DataExchange.ConvertToDouble(geo.ChannelRows[i]["HPRatio"]);
                // This writes into the caller's channel objects.
                channels[i].PerChannelFlow = dblM[i] / Math.Max(1, channels[i].nChannels);
            }

            // Start from half the largest possible duty.
            double dblQmax = Math.Min(dblM[0] * (dblHin[0] - Enthalpy(fluids[0], dblTin[1], dblPin[0])),
                                      dblM[1] * (Enthalpy(fluids[1], dblTin[0], dblPin[1]) - dblHin[1]));
            // The largest duty is the smaller of two cases: the hot side cooled to the cold inlet,
            // or the cold side heated to the hot inlet. Enthalpy uses a separate Fluid for this.
            // Example: Qmax 100 kW gives a start of 50 kW.
            double dblQ = 0.5 * dblQmax, dblQprev = 0, dblU = 0, dblNTU = 0;
            double[] dblTout = new double[2], dblC = new double[2], dblAlpha = new double[2];
            for (int it = 0; it < MaxIterations; it++)
            {
                for (int i = 0; i < 2; i++)
                {
                    // The hot side loses the duty and the cold side gains it.
                    double dblHout = dblHin[i] + (i == 0 ? -dblQ : dblQ) / dblM[i];
                    fluids[i].HP(dblHout, dblPin[i]);
                    dblTout[i] = fluids[i].Temperature;
                    double dT = Math.Abs(dblTin[i] - dblTout[i]);
                    // The effective capacity rate comes from the real enthalpy change. It falls
                    // back to m·cp when the temperature change is near zero, e.g. at a duty near
                    // zero.
                    dblC[i] = dT > 1e-6 ? Math.Abs(dblQ) / dT : dblM[i] * fluids[i].SpecificHeat;
                    SetChannel(fluids[i], geo, dblHPratio[i]);
                    fluids[i].TDmdotdpdxChevron(0.5 * (dblTin[i] + dblTout[i]), dblM[i], dblHPratio[i], Math.Max(1, channels[i].nChannels));
                    dblAlpha[i] = fluids[i].HTCForced * fluids[i].ChargeFactor;
                }
                dblU = 1.0 / (1.0 / dblAlpha[0] + 1.0 / dblAlpha[1] + dblWall + dblSlit);
                double dblCmin = Math.Min(dblC[0], dblC[1]), dblCr = dblCmin / Math.Max(dblC[0], dblC[1]);
                dblNTU = dblU * dblArea / dblCmin;
                double dblEps = SPCChannelModel.Effectiveness(dblNTU, dblCr, blnCounter);
                dblQprev = dblQ;
                // The new duty is damped half and half with the old one. Example: 50 kW old and 70
                // kW from ε·Cmin·ΔTmax give 60 kW.
                dblQ = 0.5 * dblQ + 0.5 * dblEps * dblCmin * (dblTin[0] - dblTin[1]);
                // The loop stops on a relative change below 1e-7; below 1 W of duty the test
                // becomes absolute.
                if (Math.Abs(dblQ - dblQprev) < 1e-7 * Math.Max(1.0, dblQ)) break;
            }

            // Final outlet states and hydraulics.
            OutputSPCType objOut = new OutputSPCType();
            objOut.Channel = new SPCChannelResult[2];
            for (int i = 0; i < 2; i++)
            {
                // The fluid state left by the loop belongs to the duty before the last update, so
                // the outlet is recomputed from the final duty.
                double dblHout = dblHin[i] + (i == 0 ? -dblQ : dblQ) / dblM[i];
                fluids[i].HP(dblHout, dblPin[i]);
                dblTout[i] = fluids[i].Temperature;
                // Outlet density is taken before the channel call moves the state to the mean
                // temperature.
                double dblRhoOut = fluids[i].DensityMass;
                SetChannel(fluids[i], geo, dblHPratio[i]);
                fluids[i].TDmdotdpdxChevron(0.5 * (dblTin[i] + dblTout[i]), dblM[i], dblHPratio[i], Math.Max(1, channels[i].nChannels));
                double dblRho = fluids[i].DensityMass;
                // Both sides use geo.PortDiameter. A zero diameter gives zero port velocity and
                // zero port loss.
                double dblPortArea = Math.PI * geo.PortDiameter * geo.PortDiameter / 4.0;
                double dblPortVelocity = dblPortArea > 0 ? dblM[i] / (dblRho * dblPortArea) : 0.0;
                // Port loss of 1.4 velocity heads (Shah and Focke) and the channel drops.
                double dblDpPort = 1.4 * dblRho * dblPortVelocity * dblPortVelocity / 2.0;
                double dblDpChannel = fluids[i].DPStatic + fluids[i].DPKinetic;
                double dblDpTotal = dblDpChannel + dblDpPort;

                SPCChannelResult r = new SPCChannelResult();
                r.TemperatureOut = new FluidState(dblTout[i], dblPin[i] - dblDpTotal, fluids[i].Enthalpy, fluids[i].Quality);
                r.ReynoldsMean = fluids[i].ReynoldsNumber;
                r.MassVelocityMean = fluids[i].MassFlux;
                r.NTU = dblU * dblArea / dblC[i];
                r.FanningFrictionFactor = fluids[i].FricFactorMulti(1);
                // The static drop is divided by the total, port loss included.
                r.ForcedToTotalPD = dblDpTotal > 0 ? fluids[i].DPStatic / dblDpTotal : 0.0;
                r.HydraulicDiameter = geo.Dh;
                r.TotalPressureDrop = dblDpTotal;
                // Regime bands: below Re 200 laminar, below 2000 transition, otherwise turbulent.
                r.FlowRegime = r.ReynoldsMean < 200 ? General.FlowRegimesType.Laminar : r.ReynoldsMean < 2000 ? General.FlowRegimesType.Transition : General.FlowRegimesType.Turbulent;
                r.HeatTransferCoefficient = dblAlpha[i];
                r.PressureOut = dblPin[i] - dblDpTotal;
                r.DensityIn = dblRhoIn[i];
                r.DensityOut = dblRhoOut;
                // Share of the flow lost by the channel farthest from the inlet when the ports take
                // dblDpPort of the drop (channels in parallel with a common port manifold).
                r.Maldistribution = 1.0 - Math.Sqrt(dblDpChannel / Math.Max(dblDpChannel + dblDpPort, 1e-12));
                // Volume flow times total drop, using the mean-temperature density.
                r.FrictionPower = dblM[i] * dblDpTotal / dblRho;
                r.HeatRate = i == 0 ? -dblQ : dblQ;
                r.MassRate = dblM[i];
                // VelocityMean holds the port velocity, not the channel velocity.
                r.VelocityMean = dblPortVelocity;
                objOut.Channel[i] = r;
                // The channel calculation ran at the mean temperature; the fluid ends at its outlet state.
                fluids[i].HP(dblHout, r.PressureOut);
            }
            // With a given HeatFlow the difference is relative to it; otherwise it is the last
            // iteration step relative to the duty.
            objOut.THERMALCALC_Primary = new SPCThermalCalcResult
            {
                TotalHeatDuty = dblQ,
                IterationDifference = hx.HeatFlow > 0 ? (dblQ - hx.HeatFlow) / hx.HeatFlow : (dblQ - dblQprev) / Math.Max(dblQ, 1e-12),
                PlateHTC = dblU
            };
            // U times the largest temperature difference, the two inlet temperatures.
            objOut.COMMAXCALC_Primary = dblU * (dblTin[0] - dblTin[1]);
            objOut.COMPLEXCONCENTRIC_Primary = complexconcentric;
            objOut.DPOrifice = 0.0;
            objOut.DPVRing = 0.0;
            return objOut;
        }

        private static void SetChannel(Fluid f, General.CBEGeometry geo, double hpratio)
        {
            // Builds a plate channel from Dh, flow width and flow length, and carries the side's
            // high-angle plate share.
            ChannelGeometry g = ChannelGeometry.Plate(geo.Dh, geo.FlowWidth, geo.FlowLength);
            g.HPRatio = hpratio;
            f.Geometry = g;
        }

        private static double Enthalpy(Fluid f, double t, double p)
        {
            // A new Fluid of the same name and concentration, so the caller's fluid keeps its
            // state.
            Fluid objTmp = new Fluid(f.Name, f.Concentration);
            objTmp.TP(t, p);
            return objTmp.Enthalpy;
        }
    }
}

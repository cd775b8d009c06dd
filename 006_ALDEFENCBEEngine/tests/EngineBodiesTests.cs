/*
 * Runs the single-phase, stepwise, evaporator, condenser and test-point calculators on shared
 * plate descriptions and checks their results against heat balances recomputed independently with
 * Fluid. The builder helpers supply the same plate and channel data to the single-phase and
 * refrigerant engines, and a small enthalpy helper turns a temperature in °C into J/kg. Each test
 * checks that the duty given matches mass flow times enthalpy change on both sides, that outlet
 * temperatures lie between the inlets, and that pressure drops are positive. Several tests then
 * change the program so the two sides' temperatures cross and assert that no design results.
 */
using System;
using System.Collections;
using System.Linq;
using ALDEFEN.CBEEngine.CBEREF;
using ALDEFEN.CBEEngine.CBESPC;
using ALDEFEN.CBEEngine.Example;
using ALDEFEN.CBEEngine.EVALTYPES;
using ALDEFEN.CBEEngine.STEPWISE;
using ALDEFEN.Fluids;
using Xunit;
using SPCInfo = ALDEFEN.CBEEngine.CBESPC.CBEInfoType;
using REFInfo = ALDEFEN.CBEEngine.CBEREF.CBEInfoType;
using CalcOptionEnum = ALDEFEN.CBEEngine.CBESPC.CalcOptionEnum;

namespace ALDEFEN.CBEEngine.Tests
{
    /// <summary>Design and rating of single-phase, evaporator and condenser plate packs.</summary>
    public class EngineBodiesTests
    {
        /// <summary>
        /// Offset from °C to K: program inputs here are in °C, while Fluid state calls and the
        /// test-point hashtables take kelvin.
        /// </summary>
        private const double K = 273.15;

        // A brazed plate: 0.11 m wide, Dh 4 mm, 0.05 m² and 0.5 m per plate; chevron-like power laws
        // Nu/Pr^(1/3) = 0.35 Re^0.65 (Re < 400) then ^0.75, friction 2.5 Re^-0.3 then ^-0.15.
        private static SPCInfo SpcPlate()
        {
            Func<int, ChannelInfoType> ch = id => new ChannelInfoType(id, false, 2, 2, "H", 0, 0.03, 0.03, 0.0001, 0.35, 2.5,
                new double[] { 0, 400 }, new double[] { 0.65, 0.75 }, new double[] { 0, 400 }, new double[] { -0.3, -0.15 });
            return new SPCInfo(new[] { ch(1), ch(2) }, 1, "", 0.11, 0.004, 0.0004, 0.05, 3, 0.5, 1.15, 0.9, 300, 3, 0, 0, 0, false, "Normal", 15);
        }

        private static Ref_ChannelInfoType RefChannel(int id)
        {
            return new Ref_ChannelInfoType(id, 2, 2, "H", 0, 0.03, 0.03, 0.35, 2.5, new double[] { 0, 400 }, new double[] { 0.65, 0.75 },
                new double[] { 0, 400 }, new double[] { -0.3, -0.15 }, false);
        }

        private static REFInfo RefPlate()
        {
            return new REFInfo(0.9, 0.0004, 1.15, 0.11, 0.004, 0.05, 0.5, 3, 0, 0, 0, 0, 300, false, "", "", new VRingType());
        }

        /// <summary>
        /// Enthalpy at tc °C and pressure p, 101325 by default. A new Fluid on each call keeps the
        /// state of one call from carrying into the next.
        /// </summary>
        private static double H(string fluid, double tc, double p = 101325)
        {
            Fluid f = new Fluid(fluid);
            f.TP(tc + K, p);
            return f.Enthalpy;
        }

        // Water 60 -> 40 °C heats 1 kg/s of 30 % glycol from 20 °C.
        private static InputSPCType SpcProgram(double kw)
        {
            TempProgramType tp = new TempProgramType(kw, 0, 0, new double[] { 60, 20 }, new double[] { 40, 0 }, new double[] { 0, 1.0 },
                new double[] { 50, 50 }, 1, 1, null, null, null, true, false, false, false, false, new[] { true, true }, new[] { true, false },
                new[] { false, true }, new[] { true, true }, null, null);
            return new InputSPCType(tp, true, CalcOptionEnum.PP);
        }

        private static OutputSPCType DesignSpc(double kw)
        {
            return new clsSPC(SpcPlate(), new[] { new Fluid("WATER"), new Fluid("EG", 0.3) }, SpcProgram(kw)).Calculate();
        }

        [Fact]
        public void SinglePhaseDesign_BalancesHeatMeetsLimitsAndGrowsWithLoad()
        {
            OutputSPCType a = DesignSpc(30.0), b = DesignSpc(60.0);
            foreach (OutputSPCType o in new[] { a, b })
            {
                Assert.Equal(0, o.Message.Number);
                // HeatLoad comes back in kW (the program took 30 or 60), so it is scaled to W to
                // compare with mass flow times J/kg.
                double q = o.HeatLoad * 1000;
                Fluid eg = new Fluid("EG", 0.3);
                // The same Fluid is used twice: first at the glycol outlet to capture hout, then
                // reset to the 20 °C inlet so that eg.Enthalpy on the check below is the inlet
                // value. Swapping these two lines would break the glycol balance.
                eg.TP(o.OutletTemp[1] + K, 101325); double hout = eg.Enthalpy;
                eg.TP(20 + K, 101325);
                // The water side runs a fixed 60 → 40 °C, so its mass flux has to scale with the
                // load. The 0 precision compares to the nearest whole watt.
                Assert.Equal(q, o.MassFlux[0] * (H("WATER", 60) - H("WATER", 40)), 0);
                Assert.Equal(q, o.MassFlux[1] * (hout - eg.Enthalpy), 0);
                Assert.InRange(o.OutletTemp[1], 20, 60);
                Assert.True(o.PressureDrop.All(dp => dp > 0 && dp <= 50) && o.OverSurface >= 0 && o.Kpredicted >= o.Krequired);
            }
            // Doubling the duty from 30 to 60 kW must take both more plates and more area.
            Assert.True(b.NoOfPlates > a.NoOfPlates && b.HeatTransferArea > a.HeatTransferArea);
            // 200 kW would heat the glycol past the water's inlet: no pack, and no result.
            OutputSPCType none = DesignSpc(200.0);
            Assert.False(none.Exist);
            Assert.NotEqual(0, none.Message.Number);
        }

        [Fact]
        public void StepwiseSections_ShareTheDutyAndMatchTheSinglePassArea()
        {
            const double kw = 40.0; const int sections = 8;
            // With 8 sections the 40 kW duty should split into 5000 W per step, which is what the
            // loop below asserts on each side.
            clsSPCStepWise sw = new clsSPCStepWise(SpcPlate(), new[] { new Fluid("WATER"), new Fluid("EG", 0.3) }, SpcProgram(kw), sections);
            OutputSPCType o = sw.Calculate();
            GeneralOutputType g = sw.Output;
            ChannelStep[] steps = g.Topology.ChannelSteps;
            Assert.Equal(sections, steps.Length);
            // The total required area must equal the sum of the step areas to within 1e-9.
            Assert.Equal(g.AreaRequired, steps.Sum(s => s.AreaRequired), 9);
            OutputSPCType single = DesignSpc(kw);
            // HeatTransferArea includes the OverSurface margin in percent. Dividing by 1 +
            // OverSurface/100 recovers the required area; for example, 1.2 m² at 20 % gives 1.0
            // m².
            double singlereq = single.HeatTransferArea / (1 + single.OverSurface / 100);
            // The stepwise area must stay within ±5 % of the single-pass design and must not
            // exceed the area the pack offers.
            Assert.InRange(g.AreaRequired, 0.95 * singlereq, Math.Min(1.05 * singlereq, g.AreaAvailable));
            foreach (ChannelStep s in steps)
            {
                // p is the primary (water, cooled, so its inlet node is hotter) and c is the
                // secondary (glycol, heated, so its outlet node is hotter).
                FluidElement p = s.FluidElements[0], c = s.FluidElements[1];
                Assert.Equal(kw * 1000 / sections, o.MassFlux[0] * (p.InNode.Enthalpy - p.OutNode.Enthalpy), 3);
                Assert.Equal(kw * 1000 / sections, o.MassFlux[1] * (c.OutNode.Enthalpy - c.InNode.Enthalpy), 3);
                Assert.True(p.InNode.Temperature > p.OutNode.Temperature && c.OutNode.Temperature > c.InNode.Temperature);
                Assert.True(p.OutNode.Pressure < p.InNode.Pressure && s.LMTD > 0);
            }
            Assert.True(g.PressureDropPrimary > 0 && g.PressureDropSecondary > 0 && g.AlphaPrimary > g.AlphaSecondary);
        }

        // R134a evaporating at 2 °C (dew), liquid from 30 °C, 5 K superheat, chilling water 12 -> 7 °C.
        [Theory]
        [InlineData(30.0, false)]
        [InlineData(60.0, true)]
        public void Evaporator_BalancesBothSidesIncludingTheTrueDual(double kw, bool dual)
        {
            VAPTempProgramType tp = new VAPTempProgramType(kw, true, 0, false, 1, false, 2, true, 5, true, new double[] { 0, 0 }, new[] { false, false },
                30, true, 12, true, 7, true, new double[] { 80, 60 }, new[] { true, true }, 10, true, 0, false, 0, false, false, 1, 1, 0, 0, 0);
            Fluid r134a = new Fluid("R134a");
            r134a.TQ(30 + K, 0); double hin = r134a.Enthalpy;
            double p = r134a.DewPressure(2 + K);
            r134a.TP(7 + K, p); double hout = r134a.Enthalpy;
            // Duty in W over Δh in J/kg gives kg/s; the factor 3600 converts to kg/h, the unit the
            // engine reports MassFlow in (the water check below divides by 3600 again).
            double mref = kw * 1000 / (hout - hin) * 3600, mw = kw * 1000 / (H("WATER", 12) - H("WATER", 7)) * 3600;
            // In the true-dual case the refrigerant flow is split in halves between two circuits,
            // so the flow check adds MassFlow[0] and MassFlow[2].
            VAPTempProgramTrueDualType td = dual ? new VAPTempProgramTrueDualType(new double[] { 30, 30 }, new double[] { 5, 5 }, 7, new[] { mref / 2, mref / 2 }, mw) : null;
            InputVAPType input = new InputVAPType(tp, td, "All", true, RefPlate(), new PortInfoType(), new[] { RefChannel(1), RefChannel(2) },
                new[] { new Fluid("R134a"), new Fluid("WATER"), new Fluid("R134a") }, 15, null, null);
            OutputVAPType o = new clsVAP().CalculateVAP(input);

            Assert.True(o.Exist, o.Message.Info);
            Assert.Equal(kw, o.HeatLoad, 3);
            Assert.Equal(mref, dual ? o.MassFlow[0] + o.MassFlow[2] : o.MassFlow[0], 1);
            Assert.Equal(kw * 1000, o.MassFlow[1] / 3600 * (H("WATER", o.InletTemp[1]) - H("WATER", o.OutletTemp[1])), 0);
            Assert.Equal(7.0, o.OutletTemp[1], 2);
            // 7 °C is the 2 °C dew temperature plus 5 K superheat; the refrigerant outlet sits at
            // index 2 in the dual case and at index 0 otherwise.
            Assert.Equal(7.0, o.OutletTemp[dual ? 2 : 0], 2);
            // VapPressure is compared in kPa, so the dew pressure from Fluid is divided by 1000.
            Assert.Equal(p / 1000, o.VapPressure, 3);
            Assert.True(o.OverSurface >= 10 && o.PressureDrop[0] > 0 && o.PressureDrop[1] > 0 && o.U_clean > o.U_Required);
            tp.SuperHeating = 12;   // refrigerant out at 14 °C against water in at 12 °C: crossed, no design
            if (!dual) Assert.False(new clsVAP().CalculateVAP(input).Exist);
        }

        // R134a gas at 70 °C condensing at 40 °C, 3 K subcooled, against water 25 -> 30 °C.
        [Fact]
        public void Condenser_BalancesBothSidesAndSubcools()
        {
            const double kw = 30.0;
            CONTempProgramType tp = new CONTempProgramType(kw, 0, 1, 0, 3, 40, 70, 25, 30, 0, 0, 0, 0, 0, new double[] { 0, 0 }, new double[] { 80, 60 },
                0, 1, 1, true, false, false, true, true, true, true, true, false, false, false, false, new[] { false, false }, new[] { true, true });
            OutputCONType o = new clsCOND().CalculateCON(new InputCONType(new[] { RefChannel(1), RefChannel(2) },
                new[] { new Fluid("R134a"), new Fluid("WATER"), null }, tp, RefPlate(), new PortInfoType(), null, true, 15));

            Assert.True(o.Exist, o.Message.Info);
            Fluid r134a = new Fluid("R134a");
            double p = r134a.DewPressure(40 + K);
            r134a.TP(70 + K, p); double hin = r134a.Enthalpy;
            // The outlet state is liquid at the bubble temperature of the condensing pressure
            // minus the 3 K subcooling; the condenser's duty has to match this enthalpy drop.
            r134a.TP(r134a.BubbleTemperature(p) - 3, p); double hout = r134a.Enthalpy;
            Assert.Equal(kw * 1000, o.MassFlow[0] / 3600 * (hin - hout), 0);
            Assert.Equal(kw * 1000, o.MassFlow[1] / 3600 * (H("WATER", 30) - H("WATER", 25)), 0);
            Assert.Equal(3.0, o.SubCooling, 2);
            Assert.InRange(o.OutletTemp[0], 30, 40);
            // A positive refrigerant pressure drop must put the outlet pressure, in kPa, below the
            // dew pressure at 40 °C.
            Assert.True(o.OverSurface >= 0 && o.PressureDrop[0] > 0 && o.PressureDrop[1] > 0 && o.CondensingPressureOut < p / 1000);
            tp.SubCooling = 12; tp.EWT = 30; tp.LWT = 35;   // liquid out at 28 °C against water in at 30 °C: crossed, no design
            Assert.False(new clsCOND().CalculateCON(new InputCONType(new[] { RefChannel(1), RefChannel(2) },
                new[] { new Fluid("R134a"), new Fluid("WATER"), null }, tp, RefPlate(), new PortInfoType(), null, true, 15)).Exist);
        }

        // Model 1 of the example tables (30 plates) as evaporator: R134a at 2 °C, 0.5 kg/s water from 12 °C.
        [Fact]
        public void EvaporatorTestPoint_RatesTheModelAtTheDuty()
        {
            const double w = 5000.0;
            Hashtable input = new Hashtable
            {
                { "HeatFlow", w }, { "HotInletTemperature", 12 + K }, { "ColdInletTemperature", 30 + K }, { "EvaporatingTemperature", 2 + K }, { "SuperHeat", 5.0 },
                { "HotInletPressure", 2.0 }, { "HotOutletPressure", 1.8 }, { "ColdInletPressure", 3.0 }, { "ColdOutletPressure", 2.9 }
            };
            // The water side is given 0.5 kg/s up front, and the hashtable temperatures are in
            // kelvin; the engine works out the outlet temperatures and the refrigerant flow.
            Hashtable r = new VAPTestPointRateType(1, ExampleData.ModelTables(), input, new[] { new Fluid("R134a"), new Fluid("WATER") { MassFlow = 0.5 } }).CoreCalculate();

            double thout = (double)r["HotOutletTemperature"];
            Assert.InRange(thout, 2 + K, 12 + K);
            // 5000 W taken from 0.5 kg/s of water at about 4.19 kJ/(kg·K) is a drop of about 2.4
            // K, so the outlet lands near 9.6 °C.
            Assert.Equal(w, 0.5 * (H("WATER", 12) - H("WATER", thout - K)), 0);
            Fluid r134a = new Fluid("R134a");
            r134a.TQ(30 + K, 0);
            // The refrigerant enters as saturated liquid at 30 °C, so its duty is the cold mass
            // flow times the rise from that enthalpy.
            Assert.Equal(w, (double)r["ColdMassFlow"] * ((double)r["ColdEnthalpyOut"] - r134a.Enthalpy), 0);
            Assert.True((double)r["HotpDMean"] > 0 && (double)r["ColdpDMean"] > 0 && (double)r["AreaRequired"] > 0);
            // OverSurface is in percent: AreaAvailable/AreaRequired − 1. A ratio of 1.1 reads as
            // 10.
            Assert.Equal((double)r["AreaAvailable"] / (double)r["AreaRequired"] - 1, (double)r["OverSurface"] / 100, 6);
        }

        // Model 1 as condenser: R134a gas at 70 °C condensing at 40 °C, 1 kg/s water from 25 °C.
        [Fact]
        public void CondenserTestPoint_RatesTheModelAtTheDuty()
        {
            const double w = 10000.0;
            Hashtable input = new Hashtable
            {
                { "HeatFlow", w }, { "HotInletTemperature", 70 + K }, { "ColdInletTemperature", 25 + K }, { "CondensingTemperature", 40 + K }, { "SubCooling", 3.0 },
                { "HotInletPressure", 10.0 }, { "HotOutletPressure", 9.9 }, { "ColdInletPressure", 3.0 }, { "ColdOutletPressure", 2.5 }
            };
            Hashtable r = new CONTestPointRateType(1, ExampleData.ModelTables(), input, new[] { new Fluid("R134a"), new Fluid("WATER") { MassFlow = 1.0 } }).CoreCalculate();

            double tcout = (double)r["ColdOutletTemperature"];
            Assert.InRange(tcout, 25 + K, 40 + K);
            // 10000 W into 1 kg/s of water raises it by about 2.4 K, to roughly 27.4 °C, inside
            // the 25–40 °C range asserted above.
            Assert.Equal(w, 1.0 * (H("WATER", tcout - K) - H("WATER", 25)), 0);
            Fluid r134a = new Fluid("R134a");
            double p = r134a.DewPressure(40 + K);
            r134a.TP(70 + K, p);
            Assert.Equal(w, (double)r["HotMassFlow"] * (r134a.Enthalpy - (double)r["HotEnthalpyOut"]), 0);
            // The hot outlet must sit at the 40 °C condensing temperature minus the 3 K
            // subcooling, 310.15 K.
            Assert.Equal(40 + K - 3, (double)r["HotOutletTemperature"], 2);
            Assert.True((double)r["HotpDMean"] > 0 && (double)r["ColdpDMean"] > 0 && (double)r["PlateAvgHTC"] > 0);
        }
    }
}

using System;
using System.Collections;
using System.Data;
using System.Linq;
using ALDEFEN.CBEEngine.CBESPC;
using ALDEFEN.CBEEngine.Example;
using ALDEFEN.CBEEngine.EVALTYPES;
using ALDEFEN.CBEEngine.STEPWISE;
using ALDEFEN.Fluids;
using Xunit;

namespace ALDEFEN.CBEEngine.Tests
{
    public class EngineJobTests
    {
        private const double K = 273.15;

        // Cascade rating of an NH3 (evaporating, primary) / CO2 (condensing, secondary) exchanger.
        [Fact]
        public void CascadeRating_DutyMatchesBothCircuitHeatBalances()
        {
            clsCascade cascade = ExampleData.Cascade(100000.0);
            cascade.CalculateRating();

            var o = cascade.OutputCascade;
            Assert.Equal(100000.0, o["HeatLoad"], 6);
            // Circuit 1: saturated liquid at TLiqExp 30 °C expanded to -10 °C, leaving 5 K superheated.
            var nh3 = new Fluid("R717");
            nh3.TQ(30 + K, 0); double h1in = nh3.Enthalpy;
            double p1 = nh3.DewPressure(-10 + K);
            nh3.TP(nh3.DewTemperature(p1) + 5, p1); double h1out = nh3.Enthalpy;
            Assert.Equal(100000.0, o["PrimaryMassFlow"] * (h1out - h1in), 0);
            nh3.TQ(K, 0); Assert.InRange(nh3.ThermalConductivity, 0.52, 0.56);   // saturated liquid at 0 °C
            // Circuit 2: CO2 gas at 20 °C condensing at -5 °C, 2 K subcooled.
            var co2 = new Fluid("R744");
            double p2 = co2.DewPressure(-5 + K);
            co2.TP(20 + K, p2); double h2in = co2.Enthalpy;
            co2.TP(co2.BubbleTemperature(p2) - 2, p2); double h2out = co2.Enthalpy;
            Assert.Equal(100000.0, o["SecondaryMassFlow"] * (h2in - h2out), 0);
            co2.TQ(K, 0); Assert.InRange(co2.ThermalConductivity, 0.10, 0.12);
            Assert.True(o["AreaRequired"] > 0 && o["HTCHot"] > 500 && o["HTCCold"] > 500);
            // Every step sees a positive mean temperature difference between its nodes.
            foreach (ChannelStep step in cascade.CascadeTopology.ChannelSteps)
                Assert.InRange(step.LMTD, 0.1, 40.0);
            // A warning for each step and side whose friction per plate area (0.25 m²) exceeds Max_Avg_Friction (1000).
            Assert.Equal(o.Count(kv => kv.Key.Contains("_AvgFriction_Step_") && kv.Value / 0.25 > 1000.0), cascade.CascadeWarnings.Count);
            Assert.NotEmpty(cascade.CascadeWarnings);
            // Ammonia evaporating at 0 °C cannot cool CO2 condensing at -5 °C: no area does it.
            clsCascade crossed = ExampleData.Cascade(100000.0, 0.0);
            crossed.CalculateRating();
            Assert.Equal(double.PositiveInfinity, crossed.OutputCascade["AreaRequired"]);
        }

        [Fact]
        public void CascadeWithoutLoadOrFlow_IsNotRatedAndSaysWhy()
        {
            clsCascade cascade = ExampleData.Cascade(0.0);
            cascade.CalculateRating();
            Assert.Empty(cascade.OutputCascade);
            Assert.Contains("heat load", cascade.CMessage.DetailedInformation);
        }

        // Single-phase test point of a water/water plate exchanger from the model tables.
        [Fact]
        public void SinglePhaseTestPoint_HotLossEqualsColdGainAndOutletsBetweenInlets()
        {
            Fluid hot = new Fluid("WATER") { MassFlow = 0.8 };
            Fluid cold = new Fluid("WATER") { MassFlow = 1.0 };
            Hashtable input = new Hashtable
            {
                { "HeatFlow", 60000.0 }, { "HotInletTemperature", 60 + K }, { "ColdInletTemperature", 20 + K },
                { "HotInletPressure", 3.0 }, { "HotOutletPressure", 2.5 }, { "ColdInletPressure", 3.0 }, { "ColdOutletPressure", 2.5 }
            };
            Hashtable r = new SPTestPointRateType(1, ExampleData.ModelTables(), input, new[] { hot, cold }).CoreCalculate();

            double thout = (double)r["HotOutletTemperature"], q = (double)r["QMEAN"];
            Assert.InRange(thout, 20 + K, 60 + K);
            Assert.Equal(q, 0.8 * ((double)r["HotEnthalpyIn"] - (double)r["HotEnthalpyOut"]), 3);
            Fluid coldIn = new Fluid("WATER");
            coldIn.TP(20 + K, 3.0 * 101325);
            Assert.Equal(q, 1.0 * ((double)r["ColdEnthalpyOut"] - coldIn.Enthalpy), 3);
            Assert.Equal(coldIn.Enthalpy, (double)r["ColdEnthalpyIn"], 3);
            // The duty stays below what the smaller capacity rate could take up at the inlet difference.
            Assert.InRange(q, 1000.0, 0.8 * 4185 * 40);
            Assert.True((double)r["PlateAvgHTC"] > 0 && (double)r["HotpDMean"] > 0);
        }

        // Counter- and parallel-flow sections and their mean temperature difference.
        [Fact]
        public void MeanTemperatureDifference_CounterFlowBetweenTerminalsAndAboveParallel()
        {
            double cc = OneSectionMtd(true), pf = OneSectionMtd(false);
            // Counter-current terminals 80-60 = 20 K and 70-45 = 25 K: log mean 22.41 K.
            Assert.Equal(5 / Math.Log(25.0 / 20.0), cc, 6);
            Assert.InRange(cc, 20.0, 25.0);
            // Parallel flow with the same inlet/outlet temperatures: terminals 35 K and 10 K.
            Assert.Equal(25 / Math.Log(3.5), pf, 6);
            Assert.True(cc >= pf);
        }

        private static double OneSectionMtd(bool countercurrent)
        {
            CBETopology t = new CBETopology(1, countercurrent);
            t.CreateTopology();
            t.PrimaryInletNode.Temperature = 80; t.PrimaryOutletNode.Temperature = 70;
            t.SecondaryInletNode.Temperature = 45; t.SecondaryOutletNode.Temperature = 60;
            return t.ChannelSteps[0].MTD();
        }
    }
}

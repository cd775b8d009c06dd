using System.Data;
using ALDEFEN.CBEEngine.CBESPC;
using ALDEFEN.CBEEngine.STEPWISE;
using ALDEFEN.Fluids;

namespace ALDEFEN.CBEEngine.Example
{
    /// <summary>Sample exchanger and model data for the example and the tests (figures made for this project).</summary>
    public static class ExampleData
    {
        /// <summary>
        /// A 41-plate cascade exchanger: R717 evaporating at -10 °C (primary, liquid from 30 °C, 5 K
        /// superheat) against R744 condensing at -5 °C (secondary, gas at 20 °C, 2 K subcooling);
        /// tvap gives another evaporating temperature, °C.
        /// </summary>
        public static clsCascade Cascade(double heatload, double tvap = -10)
        {
            ChannelInfoType[] channels = new ChannelInfoType[2];
            for (int i = 0; i < 2; i++)
            {
                channels[i] = new ChannelInfoType(i + 1, false, 0, 0, i == 0 ? "Primary" : "Secondary", 0.0,
                    0.065, 0.055, 0.00025, 0, 0, new double[0], new double[0], new double[0], new double[0]);
                channels[i].vringOrifices = 0.0012;
                channels[i].Pitch = 0.034;
                channels[i].DimpleDepth = 0.0006;
            }
            // channels, id, spec, width 0.24 m, Dh 4 mm, plate 0.4 mm, plate area 0.25 m², dtmin, length 0.9 m,
            // enlargement 1.15, co-current factor 1, max plates 150, passes 1, V-ring 1, split 0, depth 0, single, Normal, steel 16 W/(m K)
            CBEInfoType cbe = new CBEInfoType(channels, 112, "Cascade", 0.24, 0.004, 0.0004, 0.25, 1.0, 0.9, 1.15, 1.0,
                150, 1, 1, 0, 0, false, "Normal", 16.0);
            cbe.ModelID = "CB 112-41";
            cbe.ExchangerType = ExchangerTypeEnum.ChevronPlate;
            cbe.HPRatio = 0.5;
            cbe.PortDiameterIn = 0.065;
            cbe.PortDiameterOut = 0.055;
            cbe.IDistributor = 0.060;
            cbe.Max_Avg_Friction = 1000.0;

            // heat load W, Xin1, TLiqExp °C, Xout1, Xin2, Xout2, Tvap °C, Tcon °C, Tsh K, Tsc K, Tin2 °C, flows, plates, units
            CascadeInputType input = new CascadeInputType(heatload, 0, 30, 1, 0, 0, tvap, -5, 5, 2, 20, null, null, 41, 1);
            input.PlateEffectiveArea = 0.25;
            input.dpvRingDefault = 5000;
            input.dpCompressDefault = 2000;
            Fluid[] fluids = { new SSPRPGridFluid("R717"), new SSPRPGridFluid("R744") };
            return new clsCascade(input, fluids, cbe, channels, 20, new double[] { 1, 1, 1, 1 });
        }

        /// <summary>Model tables of one water/water plate exchanger (model 1, 30 plates, counter-current).</summary>
        public static DataSet ModelTables()
        {
            DataSet ds = new DataSet("Models");
            DataTable m = ds.Tables.Add("Models");
            foreach (string c in new[] { "ModelID", "ModelName", "CBEID", "NoOfPlates", "Configuration", "HotChannelID", "ColdChannelID" }) m.Columns.Add(c);
            m.Rows.Add(1, "CB 30-30", 30, 30, "1H1CY00000", 1, 2);
            DataTable p = ds.Tables.Add("CBE");
            foreach (string c in new[] { "ID", "Header", "Specification", "FlowWidth", "Dh", "PlateThickness", "PlateArea", "MinDT", "FlowLength",
                "Enlargement", "COCurrHTCFactor", "MaxPlates", "MaxPasses", "VRingID", "Split", "Depth", "Dual", "PortDiameter", "WallConductivity" }) p.Columns.Add(c);
            p.Rows.Add(30, "CB 30", "Brazed", "0.11", "0.004", "0.0004", "0.031", "1", "0.28", "1.15", "1", "150", "1", "0", "0", "0", "False", "0.025", "16");
            DataTable ch = ds.Tables.Add("Channels");
            foreach (string c in new[] { "ChannelID", "ChannelName", "HPRatio", "SlitResistance", "PortDiaDown", "PortDiaUp", "ChannelVolume", "LengthPerCircuit" }) ch.Columns.Add(c);
            ch.Rows.Add(1, "Hot", "0.5", "0", "0.025", "0.025", "0.00005", "0.28");
            ch.Rows.Add(2, "Cold", "0.5", "0", "0.025", "0.025", "0.00005", "0.28");
            return ds;
        }
    }
}

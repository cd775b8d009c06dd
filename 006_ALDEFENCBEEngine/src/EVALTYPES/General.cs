using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;

namespace ALDEFEN.CBEEngine.EVALTYPES
{
    /// <summary>
    /// Data link, configuration and geometry helpers of the test-point evaluations. The model data
    /// come from the DataSet given to DataExchange.CreateDataLink; its tables are named
    /// Models, CBE and Channels followed by the configured DBSuffix:
    /// <list type="bullet">
    /// <item>Models: ModelID, ModelName, CBEID, NoOfPlates, Configuration (e.g. "1H1CY00000", index 4 'Y' =
    /// counter-current), HotChannelID, ColdChannelID.</item>
    /// <item>CBE: the columns of the CBESPC.CBEInfoType row constructor (ID, Header, Specification, FlowWidth,
    /// Dh, PlateThickness, PlateArea, MinDT, FlowLength, Enlargement, COCurrHTCFactor, MaxPlates, MaxPasses,
    /// VRingID, Split, Depth, Dual) plus PortDiameter and WallConductivity; lengths in m, areas in m².</item>
    /// <item>Channels: ChannelID, ChannelName, HPRatio, SlitResistance (m² K/W), PortDiaDown, PortDiaUp,
    /// ChannelVolume, LengthPerCircuit (m).</item>
    /// </list>
    /// </summary>
    public static class General
    {
        private static string s_strConfiguration = string.Empty;

        public static class DataExchange
        {
            private static readonly Dictionary<string, string> s_dicConfig = new Dictionary<string, string>();
            private static DataSet s_dsLink;

            public static void SetConfigValue(string strKey, string strValue)
            {
                lock (s_dicConfig) s_dicConfig[strKey] = strValue ?? string.Empty;
            }

            public static string GetConfigValue(string strKey)
            {
                string strValue;
                lock (s_dicConfig) return s_dicConfig.TryGetValue(strKey, out strValue) ? strValue : string.Empty;
            }

            /// <summary>Makes ds the source of the model tables.</summary>
            public static void CreateDataLink(DataSet ds)
            {
                if (ds == null) throw new ArgumentNullException("ds");
                s_dsLink = ds;
            }

            /// <summary>The linked table strName + DBSuffix.</summary>
            public static DataTable Table(string strName)
            {
                if (s_dsLink == null) throw new InvalidOperationException("No data link: call CreateDataLink first.");
                DataTable dt = s_dsLink.Tables[strName + GetConfigValue("DBSuffix")];
                if (dt == null) throw new InvalidOperationException("Table " + strName + GetConfigValue("DBSuffix") + " is missing from the data link.");
                return dt;
            }

            /// <summary>The row of strTable whose strKey column equals intID.</summary>
            public static DataRow Row(string strTable, string strKey, int intID)
            {
                foreach (DataRow dr in Table(strTable).Rows)
                    if (Convert.ToInt32(dr[strKey], CultureInfo.InvariantCulture) == intID) return dr;
                throw new InvalidOperationException(strTable + ": no row with " + strKey + " = " + intID);
            }

            /// <summary>A number from a table cell or input value; null, DBNull and blank give 0.</summary>
            public static double ConvertToDouble(object objValue)
            {
                if (objValue == null || objValue is DBNull) return 0.0;
                string strValue = objValue as string;
                if (strValue != null)
                {
                    if (strValue.Trim().Length == 0) return 0.0;
                    return double.Parse(strValue.Replace(',', '.'), CultureInfo.InvariantCulture);
                }
                return Convert.ToDouble(objValue, CultureInfo.InvariantCulture);
            }
        }

        /// <summary>Sets the configuration string of the current heat exchanger.</summary>
        internal static void SetConfiguration(string strConfiguration)
        {
            s_strConfiguration = strConfiguration ?? string.Empty;
        }

        /// <summary>Part of the configuration string of the current heat exchanger.</summary>
        public static string ConfigurationString(int intStart, int intLength)
        {
            return s_strConfiguration.Substring(intStart, intLength);
        }

        public static int ConfigurationStringLength
        {
            get { return s_strConfiguration.Length; }
        }

        /// <summary>Plate and channel geometry of one model, read from the data link (SI units).</summary>
        public class CBEGeometry
        {
            public CBEGeometry(int modelid)
            {
                DataRow drModel = DataExchange.Row("Models", "ModelID", modelid);
                ModelName = Convert.ToString(drModel["ModelName"], CultureInfo.InvariantCulture);
                int intCBEID = Convert.ToInt32(drModel["CBEID"], CultureInfo.InvariantCulture);
                NoOfPlates = Convert.ToInt32(drModel["NoOfPlates"], CultureInfo.InvariantCulture);
                Configuration = Convert.ToString(drModel["Configuration"], CultureInfo.InvariantCulture);
                ChannelIDs = new[] { Convert.ToInt32(drModel["HotChannelID"], CultureInfo.InvariantCulture), Convert.ToInt32(drModel["ColdChannelID"], CultureInfo.InvariantCulture) };
                PlateRow = DataExchange.Row("CBE", "ID", intCBEID);
                FlowWidth = DataExchange.ConvertToDouble(PlateRow["FlowWidth"]);
                Dh = DataExchange.ConvertToDouble(PlateRow["Dh"]);
                PlateThickness = DataExchange.ConvertToDouble(PlateRow["PlateThickness"]);
                PlateArea = DataExchange.ConvertToDouble(PlateRow["PlateArea"]);
                FlowLength = DataExchange.ConvertToDouble(PlateRow["FlowLength"]);
                Enlargement = DataExchange.ConvertToDouble(PlateRow["Enlargement"]);
                PortDiameter = DataExchange.ConvertToDouble(PlateRow["PortDiameter"]);
                WallConductivity = DataExchange.ConvertToDouble(PlateRow["WallConductivity"]);
                ChannelRows = new DataRow[2];
                for (int i = 0; i < 2; i++) ChannelRows[i] = DataExchange.Row("Channels", "ChannelID", ChannelIDs[i]);
            }

            public string ModelName { get; private set; }
            public int NoOfPlates { get; private set; }
            public string Configuration { get; private set; }
            /// <summary>Channel IDs of the hot [0] and cold [1] side.</summary>
            public int[] ChannelIDs { get; private set; }
            public DataRow PlateRow { get; private set; }
            public DataRow[] ChannelRows { get; private set; }
            public double FlowWidth { get; private set; }
            public double Dh { get; private set; }
            public double PlateThickness { get; private set; }
            public double PlateArea { get; private set; }
            public double FlowLength { get; private set; }
            public double Enlargement { get; private set; }
            public double PortDiameter { get; private set; }
            public double WallConductivity { get; private set; }
            /// <summary>Heat-transfer area: all plates but the two end plates, m².</summary>
            public double HeatTransferArea { get { return PlateArea * Math.Max(0, NoOfPlates - 2); } }
        }

        public static class Constants
        {
            /// <summary>Standard gravity, m/s².</summary>
            public const double Gravity = 9.80665;
        }

        public enum FlowRegimesType
        {
            Laminar,
            Transition,
            Turbulent,
            TwoPhase
        }
    }
}

using System;
using System.Runtime.CompilerServices;

namespace ALDEFEN.CBEEngine.EVALTYPES
{
    /// <summary>Model loaded from the data link and the thermal test point it is rated at.</summary>
    internal partial class HeatExchanger
    {
        private General.CBEGeometry m_Geometry;
        private double m_HeatFlow;
        private double m_HotInletTemperature, m_ColdInletTemperature;
        private double m_HotInletPressure, m_ColdInletPressure;

        /// <summary>
        /// Loads model modelid from the data link; usestock: stock units are preferred (complex, the
        /// full plate and channel description, is what the data link always gives). The model's
        /// configuration string becomes the current General.ConfigurationString.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal HeatExchanger(int modelid, bool complex, bool usestock)
        {
            m_ModelID = modelid;
            m_UseStock = usestock;
            m_Geometry = new General.CBEGeometry(modelid);
            m_Alias = m_Geometry.ModelName;
            General.SetConfiguration(m_Geometry.Configuration);
        }

        /// <summary>
        /// Test point: heat flow W, inlet temperatures K, inlet pressures in atm (stored in Pa); the
        /// outlet pressures are not used by the ratings.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal void CreateConfiguration(double heatflow, double hotinlettemp, double coldinlettemp,
            double hotinletpressure, double hotoutletpressure, double coldinletpressure, double coldoutletpressure)
        {
            m_HeatFlow = heatflow;
            m_HotInletTemperature = hotinlettemp;
            m_ColdInletTemperature = coldinlettemp;
            m_HotInletPressure = hotinletpressure * 101325.0;
            m_ColdInletPressure = coldinletpressure * 101325.0;
        }

        internal General.CBEGeometry Geometry { get { return m_Geometry; } }
        internal double HeatFlow { get { return m_HeatFlow; } }
        internal double HotInletTemperature { get { return m_HotInletTemperature; } }
        internal double ColdInletTemperature { get { return m_ColdInletTemperature; } }
        internal double HotInletPressure { get { return m_HotInletPressure; } }
        internal double ColdInletPressure { get { return m_ColdInletPressure; } }

        /// <summary>Character 4 of the configuration string: 'Y' for counter-current flow.</summary>
        internal bool CounterCurrent
        {
            get
            {
                string strConfig = m_Geometry == null ? null : m_Geometry.Configuration;
                return strConfig != null && strConfig.Length > 4 && strConfig[4] == 'Y';
            }
        }
    }
}

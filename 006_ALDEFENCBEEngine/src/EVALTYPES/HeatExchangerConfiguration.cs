using System;
using System.Runtime.CompilerServices;

namespace ALDEFEN.CBEEngine.EVALTYPES
{
    /// <summary>Model loaded from the data link and the thermal test point it is rated at.</summary>
    internal partial class HeatExchanger
    {
        private General.CBEGeometry m_Geometry;
        private bool m_Complex;
        private double m_HeatFlow;
        private double m_HotInletTemperature, m_ColdInletTemperature;
        private double m_HotInletPressure, m_HotOutletPressure, m_ColdInletPressure, m_ColdOutletPressure;

        /// <summary>
        /// Loads model modelid from the data link. complex: the full plate and channel description is
        /// used (stepwise/CBE evaluation); usestock: stock units are preferred. The model's
        /// configuration string becomes the current General.ConfigurationString.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal HeatExchanger(int modelid, bool complex, bool usestock)
        {
            m_ModelID = modelid;
            m_Complex = complex;
            m_UseStock = usestock;
            m_Geometry = new General.CBEGeometry(modelid);
            m_Alias = m_Geometry.ModelName;
            General.SetConfiguration(m_Geometry.Configuration);
        }

        /// <summary>
        /// Test point: heat flow W, inlet temperatures K, pressures in atm (stored in Pa).
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal void CreateConfiguration(double heatflow, double hotinlettemp, double coldinlettemp,
            double hotinletpressure, double hotoutletpressure, double coldinletpressure, double coldoutletpressure)
        {
            m_HeatFlow = heatflow;
            m_HotInletTemperature = hotinlettemp;
            m_ColdInletTemperature = coldinlettemp;
            m_HotInletPressure = hotinletpressure * 101325.0;
            m_HotOutletPressure = hotoutletpressure * 101325.0;
            m_ColdInletPressure = coldinletpressure * 101325.0;
            m_ColdOutletPressure = coldoutletpressure * 101325.0;
        }

        internal General.CBEGeometry Geometry { get { return m_Geometry; } set { m_Geometry = value; } }
        internal bool Complex { get { return m_Complex; } }
        internal double HeatFlow { get { return m_HeatFlow; } }
        internal double HotInletTemperature { get { return m_HotInletTemperature; } }
        internal double ColdInletTemperature { get { return m_ColdInletTemperature; } }
        internal double HotInletPressure { get { return m_HotInletPressure; } }
        internal double HotOutletPressure { get { return m_HotOutletPressure; } }
        internal double ColdInletPressure { get { return m_ColdInletPressure; } }
        internal double ColdOutletPressure { get { return m_ColdOutletPressure; } }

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

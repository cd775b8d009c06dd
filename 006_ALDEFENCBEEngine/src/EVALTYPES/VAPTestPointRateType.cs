using System;
using System.Collections;
using System.Data;
using ALDEFEN.CBEEngine.CBEREF;
using ALDEFEN.Fluids;

namespace ALDEFEN.CBEEngine.EVALTYPES
{
    /// <summary>
    /// VAP Testpunktberechnung
    /// </summary>
    public class VAPTestPointRateType
    {
        /// <summary>
        /// Runs a VAP test point: it gathers the model data set, the thermal inputs and the fluid
        /// objects, and returns its results as a keyed Hashtable.
        /// </summary>
        private OutputVAPType m_Output;
        private HeatExchanger m_HeatExchanger;
        private Fluid[] m_Fluids;
        /// <summary>
        /// The ADO.NET data set passed in at construction.
        /// </summary>
        private DataSet DS;
        /// <summary>
        /// The thermal inputs are looked up by key, so a key that is missing returns null rather
        /// than throwing an exception.
        /// </summary>
        private Hashtable m_ThermalInput;
        private bool m_CounterCurrent;
        /// <summary>
        /// Channel groups of the model from the CBEEngine facade ([0] refrigerant, [1] secondary).
        /// </summary>
        private CBESPC.ChannelInfoType[] m_Channels;
        private const double Kelvin = 273.15;

        #region Konstruktoren

        /// <summary>
        /// Initializes a new instance of the <see cref="VAPTestPointRateType"/> class.
        /// </summary>
        /// <param name="modelid">The modelid.</param>
        /// <param name="ds">The ds.</param>
        /// <param name="ThermalInput">The thermal input.</param>
        /// <param name="FluidObjects">The fluid objects.</param>
        public VAPTestPointRateType(int modelid, DataSet ds, Hashtable ThermalInput, Fluid[] FluidObjects)
        {
            // Model and test point as for the single-phase test point. FluidObjects: [0] refrigerant,
            // [1] secondary (its MassFlow in kg/s). ThermalInput: HeatFlow W, HotInletTemperature
            // (secondary inlet) and ColdInletTemperature (refrigerant liquid before the expansion
            // valve) K, pressures atm; optional EvaporatingTemperature K (else the dew point at the
            // cold inlet pressure) and SuperHeat K (default 5).
            General.DataExchange.SetConfigValue("DBSuffix", "");
            General.DataExchange.CreateDataLink(ds);
            DS = ds;
            m_HeatExchanger = new HeatExchanger(modelid, true, false);
            m_HeatExchanger.CreateConfiguration(General.DataExchange.ConvertToDouble(ThermalInput["HeatFlow"]), General.DataExchange.ConvertToDouble(ThermalInput["HotInletTemperature"]), General.DataExchange.ConvertToDouble(ThermalInput["ColdInletTemperature"]), General.DataExchange.ConvertToDouble(ThermalInput["HotInletPressure"]), General.DataExchange.ConvertToDouble(ThermalInput["HotOutletPressure"]), General.DataExchange.ConvertToDouble(ThermalInput["ColdInletPressure"]), General.DataExchange.ConvertToDouble(ThermalInput["ColdOutletPressure"]));
            m_ThermalInput = ThermalInput;
            m_Fluids = FluidObjects;
            m_CounterCurrent = ((General.ConfigurationString(0, General.ConfigurationStringLength - 5))[4] == 'Y') ? true : false;
            m_Channels = CBESPC.CBEEngine.ConstructChannel(new General.CBEGeometry(modelid), m_HeatExchanger);
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets the heat exchanger.
        /// </summary>
        /// <value>The heat exchanger.</value>
        internal HeatExchanger HeatExchanger
        {
            get { return m_HeatExchanger; }
        }

        /// <summary>
        /// Gets or sets the output.
        /// </summary>
        /// <value>The output.</value>
        internal OutputVAPType Output
        {
            // Internal, so only code in this assembly can replace the output.
            get { return m_Output; }
            set { m_Output = value; }
        }

        #endregion

        #region Berechnungsmethoden

        /// <summary>
        /// Berechnung des VAP Testpunkts
        /// </summary>
        /// <returns>Ausgabe der Berechnung</returns>
        public Hashtable CoreCalculate()
        {
            // The results come back as an untyped Hashtable, and callers must cast each value they
            // read from it.
            General.CBEGeometry geo = m_HeatExchanger.Geometry;
            PortInfoType port = new PortInfoType();
            port.Diameter = new double[] { geo.PortDiameter, geo.PortDiameter };
            InputVAPType input = new InputVAPType(CreateVAPTempProgram(m_Fluids), null, "All", m_CounterCurrent, CreateCBEInfo(), port,
                CreateChannelObjects(), m_Fluids, geo.WallConductivity, null, CreateCorrectionFactors());
            Output = new clsVAP().CalculateVAP(input);
            return CreateOutputCollection(Output);
        }

        /// <summary>
        /// Initialisierung des VAP Temperaturprogramm.
        /// </summary>
        /// <param name="FluidObjects">The fluid objects.</param>
        /// <returns>VAPTemperaturprogramm</returns>
        private VAPTempProgramType CreateVAPTempProgram(Fluid[] FluidObjects)
        {
            // Rating of the model's plate pack at the test point: duty, secondary inlet and flow,
            // refrigerant liquid temperature, evaporating temperature and superheat.
            double tevap = m_ThermalInput.ContainsKey("EvaporatingTemperature")
                ? TestPointChannels.Input(m_ThermalInput, "EvaporatingTemperature", 0)
                : FluidObjects[0].DewTemperature(m_HeatExchanger.ColdInletPressure);
            double sh = TestPointChannels.Input(m_ThermalInput, "SuperHeat", 5.0);
            return new VAPTempProgramType(m_HeatExchanger.HeatFlow / 1000.0, true, 0, false, 1, false, tevap - Kelvin, true, sh, true,
                new double[] { 0, FluidObjects[1].MassFlow * 3600.0 }, new bool[] { false, true },
                m_HeatExchanger.ColdInletTemperature - Kelvin, true, m_HeatExchanger.HotInletTemperature - Kelvin, true, 0, false,
                new double[] { 0, 0 }, new bool[] { false, false }, 0, false, 0, false,
                m_HeatExchanger.Geometry.NoOfPlates, true, false, 1, 1, 0, 0, 0);
        }
        /// <summary>
        /// Initialisierung der Reynoldszahlkorrekturfaktoren ksi und lamda.
        /// </summary>
        /// <returns>Reynoldszahlkorrekturfaktoren</returns>
        private ChannelFluidFactorsType CreateCorrectionFactors()
        {
            return TestPointChannels.CreateCorrectionFactors(m_HeatExchanger.Geometry);
        }
        /// <summary>
        /// Initialisierung des CBE Objektes aus den VAP Eingabeparametern.
        /// </summary>
        /// <returns>CBEInfo Typ</returns>
        private CBEInfoType CreateCBEInfo()
        {
            return TestPointChannels.CreateCBEInfo(m_HeatExchanger.Geometry);
        }
        /// <summary>
        /// Initialisierung der befüllten Kanaltypobjekte.
        /// </summary>
        /// <returns>ReferenceKanaltyp</returns>
        private Ref_ChannelInfoType[] CreateChannelObjects()
        {
            return TestPointChannels.CreateChannelObjects(m_HeatExchanger.Geometry);
        }
        /// <summary>
        /// Initialisierung der zurückzugebenden HashtableListe.
        /// </summary>
        /// <param name="output">The output.</param>
        /// <returns>HashtableListe</returns>
        private Hashtable CreateOutputCollection(OutputVAPType output)
        {
            // SI keys in the single-phase test point's style: hot = secondary, cold = refrigerant;
            // K, Pa, W, kg/s, W/(m² K), m², %.
            Hashtable r = new Hashtable();
            r.Add("ErrorNumber", output.ErrorNumber);
            r.Add("Message", output.Message.Info);
            if (!output.Exist) return r;
            double q = output.HeatLoad * 1000.0, mref = output.MassFlow[0] / 3600.0, m2 = output.MassFlow[1] / 3600.0;
            r.Add("HeatFlow", q);
            r.Add("QMEAN", q);
            r.Add("HotInletTemperature", output.InletTemp[1] + Kelvin);
            r.Add("HotOutletTemperature", output.OutletTemp[1] + Kelvin);
            r.Add("ColdInletTemperature", output.InletTemp[0] + Kelvin);
            r.Add("ColdOutletTemperature", output.OutletTemp[0] + Kelvin);
            r.Add("EvaporatingTemperature", output.EvapTemp + Kelvin);
            r.Add("EvaporatingPressure", output.VapPressure * 1000.0);
            r.Add("SuperHeat", output.SuperHeat);
            r.Add("ColdMassFlow", mref);
            r.Add("HotMassFlow", m2);
            r.Add("ColdpDMean", (output.PressureDrop[0] + output.PortPressureDrop[0]) * 1000.0);
            r.Add("HotpDMean", (output.PressureDrop[1] + output.PortPressureDrop[1]) * 1000.0);
            r.Add("OverSurface", output.OverSurface);
            r.Add("AreaAvailable", output.HeatTransferArea);
            r.Add("AreaRequired", output.HeatTransferArea * output.AreaRatio);
            r.Add("PlateAvgHTC", output.U_Required * 1000.0);
            r.Add("PlateCleanHTC", output.U_clean * 1000.0);
            r.Add("DeltaTempEffective", output.DeltaTempEffective);
            r.Add("ColdAlpha", output.ExtraInfo.FilmCoefficient[0]);
            r.Add("HotAlpha", output.ExtraInfo.FilmCoefficient[1]);
            r.Add("ColdPortVelocity", output.ExtraInfo.PortVelocity[0]);
            r.Add("HotPortVelocity", output.ExtraInfo.PortVelocity[1]);
            r.Add("HotEquivalentLength", m_Channels[1].LengthPerCircuit);
            // The engine leaves the refrigerant at its outlet state and the secondary at its outlet temperature.
            r.Add("ColdEnthalpyOut", m_Fluids[0].Enthalpy);
            r.Add("ColdEnthalpyIn", m_Fluids[0].Enthalpy - q / mref);
            r.Add("HotEnthalpyOut", m_Fluids[1].Enthalpy);
            r.Add("HotEnthalpyIn", m_Fluids[1].Enthalpy + q / m2);
            r.Add("WarningCount", output.Warnings.Count);
            return r;
        }
        /// <summary>
        /// Methode return only Numeric or Decimal Value
        /// </summary>
        /// <param name="str">Parameterdefinition.</param>
        /// <returns>string</returns>
        internal string RemoveNonNumericCharacters(string str)
        {
            // Meant to keep only the numeric and decimal characters of a parameter string.
            return null;
        }
        #endregion
    }
}

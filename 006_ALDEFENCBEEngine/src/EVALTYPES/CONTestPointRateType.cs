using System.Data;
using System.Runtime.CompilerServices;
using ALDEFEN.Fluids;
using System.Collections;

namespace ALDEFEN.CBEEngine.EVALTYPES
{
    /// <summary>
    /// Represents a partial implementation of the Condenser class which allows
    /// a calculation according to the contours of an individual testpoint
    /// </summary>
    public class CONTestPointRateType
    {
        /// <summary>
        /// Stored as the internal HeatExchanger type. Because of that, the HeatExchanger property
        /// below can be no wider than internal.
        /// </summary>
        private HeatExchanger m_HeatExchanger;
        private Fluid[] m_Fluids;
        private DataSet DS;
        /// <summary>
        /// This is a non-generic Hashtable, so keys and values are plain objects and every read
        /// needs a cast. A key that is not present reads as null instead of throwing.
        /// </summary>
        private Hashtable m_ThermalInput;
        /// <summary>
        /// A bool field starts as false on a new instance, so this reads counter-current only after
        /// something sets it.
        /// </summary>
        private bool m_CounterCurrent;
        /// <summary>
        /// Channel groups of the model from the CBEEngine facade ([0] refrigerant, [1] water).
        /// </summary>
        private ALDEFEN.CBEEngine.CBESPC.ChannelInfoType[] m_Channels;
        private const double Kelvin = 273.15;

        /// <summary>
        /// Initializes a new instance of the <see cref="CONTestPointRateType"/> class.
        /// Every test point in a condenser rating requires a specific initialization
        /// of its state which is achieved through this constructor
        /// </summary>
        /// <param name="modelid">The model id.</param>
        /// <param name="ds">The ds.</param>
        /// <param name="ThermalInput">The thermal input.</param>
        /// <param name="FluidObjects">The fluid objects.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public CONTestPointRateType(int modelid, DataSet ds, Hashtable ThermalInput, Fluid[] FluidObjects)
        {
            // Model and test point as for the single-phase test point. FluidObjects: [0] refrigerant,
            // [1] cooling water (its MassFlow in kg/s). ThermalInput: HeatFlow W,
            // HotInletTemperature (refrigerant gas inlet) and ColdInletTemperature (water inlet) K,
            // pressures atm; optional CondensingTemperature K (else the dew point at the hot inlet
            // pressure) and SubCooling K (default 0).
            General.DataExchange.SetConfigValue("DBSuffix", "");
            General.DataExchange.CreateDataLink(ds);
            DS = ds;
            m_HeatExchanger = new HeatExchanger(modelid, true, false);
            m_HeatExchanger.CreateConfiguration(General.DataExchange.ConvertToDouble(ThermalInput["HeatFlow"]), General.DataExchange.ConvertToDouble(ThermalInput["HotInletTemperature"]), General.DataExchange.ConvertToDouble(ThermalInput["ColdInletTemperature"]), General.DataExchange.ConvertToDouble(ThermalInput["HotInletPressure"]), General.DataExchange.ConvertToDouble(ThermalInput["HotOutletPressure"]), General.DataExchange.ConvertToDouble(ThermalInput["ColdInletPressure"]), General.DataExchange.ConvertToDouble(ThermalInput["ColdOutletPressure"]));
            m_ThermalInput = ThermalInput;
            m_Fluids = FluidObjects;
            m_CounterCurrent = ((General.ConfigurationString(0, General.ConfigurationStringLength - 5))[4] == 'Y') ? true : false;
            m_Channels = ALDEFEN.CBEEngine.CBESPC.CBEEngine.ConstructChannel(new General.CBEGeometry(modelid), m_HeatExchanger);
        }

        
        /// <summary>
        /// C# forbids a public member from exposing an internal type. Widening this property means
        /// widening the HeatExchanger class first.
        /// </summary>
        internal HeatExchanger HeatExchanger
        {
            // NoInlining stops the JIT from inlining this accessor, so it stays a separate call in
            // stack traces and profiles. The same attribute is on every member of these classes.
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return m_HeatExchanger; }
        }
        
        /// <summary>
        /// Backing field for Output. It is null on a new instance until the setter is used.
        /// </summary>
        private ALDEFEN.CBEEngine.CBEREF.OutputCONType m_Output;
        
        internal ALDEFEN.CBEEngine.CBEREF.OutputCONType Output
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return m_Output; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { m_Output = value; }
        }

        /// <summary>This method transforms the setup data and FluidObjects into
        /// a CONTemperatureProgramType which is an object that fully describes a
        /// boundary condition to a condenser.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private ALDEFEN.CBEEngine.CBEREF.CONTempProgramType CreateCONTempProgram()
        {
            // Rating of the model's plate pack: duty, refrigerant gas inlet and condensing
            // temperature, subcooling, water inlet and flow.
            double tcond = m_ThermalInput.ContainsKey("CondensingTemperature")
                ? TestPointChannels.Input(m_ThermalInput, "CondensingTemperature", 0)
                : m_Fluids[0].DewTemperature(m_HeatExchanger.HotInletPressure);
            double sc = TestPointChannels.Input(m_ThermalInput, "SubCooling", 0.0);
            return new ALDEFEN.CBEEngine.CBEREF.CONTempProgramType(m_HeatExchanger.HeatFlow / 1000.0, 0, 1, 0, sc, tcond - Kelvin,
                m_HeatExchanger.HotInletTemperature - Kelvin, m_HeatExchanger.ColdInletTemperature - Kelvin, 0, 0, 0, 0, 0, 0,
                new double[] { 0, m_Fluids[1].MassFlow * 3600.0 }, new double[] { 0, 0 }, m_HeatExchanger.Geometry.NoOfPlates, 1, 1,
                true, false, false, sc > 0, true, true, true, false, false, false, true, false,
                new bool[] { false, true }, new bool[] { false, false });
        }

        /// <summary>In order to calculate a condenser the correction factors
        /// that depend on the state of each fluid need to be determined.
        /// This method determines and creates them.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private ALDEFEN.CBEEngine.CBEREF.ChannelFluidFactorsType CreateCorrectionFactors()
        {
            return TestPointChannels.CreateCorrectionFactors(m_HeatExchanger.Geometry);
        }

        /// <summary>In order to calculate a condenser a reference implementation is
        /// is used that is treated like a web service. The information in this object
        /// is all needed to pass on to this web service.
        /// </summary>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private ALDEFEN.CBEEngine.CBEREF.CBEInfoType CreateCBEInfo()
        {
            return TestPointChannels.CreateCBEInfo(m_HeatExchanger.Geometry);
        }

        /// <summary>
        /// This method performs the actual calculation for a testpoint after all
        /// prerequisites are set up. For an unknown historical reason the original
        /// implementation performed a two stage start of the calculation.
        /// In order to obtain a specific mass flow two temperatures need to be known
        /// which is not the case for this engine.
        /// First a target temperature for the boundary conditions was obtained. The
        /// boundary now is being fixed and the mass flow is calculated.
        /// Perhaps this would have made sense in earlier times when not every fluid
        /// was
        /// defined via coolprop.
        /// </summary>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Hashtable CoreCalculate()
        {
            // Results leave as an untyped Hashtable. Consumers must know the keys and cast each
            // value, and an absent key yields null rather than an exception.
            General.CBEGeometry geo = m_HeatExchanger.Geometry;
            ALDEFEN.CBEEngine.CBEREF.InputCONType input = new ALDEFEN.CBEEngine.CBEREF.InputCONType(CreateChannelObjects(), m_Fluids,
                CreateCONTempProgram(), CreateCBEInfo(), new ALDEFEN.CBEEngine.CBEREF.PortInfoType { Diameter = new double[] { geo.PortDiameter, geo.PortDiameter } },
                CreateCorrectionFactors(), m_CounterCurrent, geo.WallConductivity);
            Output = new ALDEFEN.CBEEngine.CBEREF.clsCOND().CalculateCON(input);
            return CollectOutput(Output);
        }

        /// <summary>In order to combine the results the method collect for all fluids
        /// the corresponding elements of the pressure and temperature series of the
        /// CondenserOutputType and writes them into a hashtable in a format that fits
        /// into a OutputData object.
        /// </summary>
        /// <param name="output">The output.</param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private Hashtable CollectOutput(ALDEFEN.CBEEngine.CBEREF.OutputCONType output)
        {
            // This builds the same untyped Hashtable shape that CoreCalculate returns. The same
            // casting rules and null-on-missing-key behaviour apply to everything written here.
            // SI keys: hot = refrigerant, cold = water; K, Pa, W, kg/s, W/(m² K), m², %.
            Hashtable r = new Hashtable();
            r.Add("ErrorNumber", output.ErrorNumber);
            r.Add("Message", output.Message.Info);
            if (!output.Exist) return r;
            double q = output.HeatLoad * 1000.0, mref = output.MassFlow[0] / 3600.0, m2 = output.MassFlow[1] / 3600.0;
            r.Add("HeatFlow", q);
            r.Add("QMEAN", q);
            r.Add("HotInletTemperature", output.InletTemp[0] + Kelvin);
            r.Add("HotOutletTemperature", output.OutletTemp[0] + Kelvin);
            r.Add("ColdInletTemperature", output.InletTemp[1] + Kelvin);
            r.Add("ColdOutletTemperature", output.OutletTemp[1] + Kelvin);
            r.Add("CondensingTemperature", output.CondensingTemp + Kelvin);
            r.Add("CondensingPressureOut", output.CondensingPressureOut * 1000.0);
            r.Add("SubCooling", output.SubCooling);
            r.Add("HotMassFlow", mref);
            r.Add("ColdMassFlow", m2);
            r.Add("HotpDMean", (output.PressureDrop[0] + output.PortPressureDrop[0]) * 1000.0);
            r.Add("ColdpDMean", (output.PressureDrop[1] + output.PortPressureDrop[1]) * 1000.0);
            r.Add("OverSurface", output.OverSurface);
            r.Add("AreaAvailable", output.HeatTransferArea);
            r.Add("AreaRequired", output.HeatTransferArea * output.AreaRatio);
            r.Add("PlateAvgHTC", output.U_Required * 1000.0);
            r.Add("PlateCleanHTC", output.U_clean * 1000.0);
            r.Add("DeltaTempEffective", output.DeltaTempEffective);
            r.Add("HotAlpha", output.ExtraInfo.FilmCoefficient[0]);
            r.Add("ColdAlpha", output.ExtraInfo.FilmCoefficient[1]);
            r.Add("HotPortVelocity", output.ExtraInfo.PortVelocity[0]);
            r.Add("ColdPortVelocity", output.ExtraInfo.PortVelocity[1]);
            r.Add("ColdEquivalentLength", m_Channels[1].LengthPerCircuit);
            // The engine leaves the refrigerant at its outlet state and the water at its outlet temperature.
            r.Add("HotEnthalpyOut", m_Fluids[0].Enthalpy);
            r.Add("HotEnthalpyIn", m_Fluids[0].Enthalpy + q / mref);
            r.Add("ColdEnthalpyOut", m_Fluids[1].Enthalpy);
            r.Add("ColdEnthalpyIn", m_Fluids[1].Enthalpy - q / m2);
            r.Add("WarningCount", output.Warnings.Count);
            return r;
        }

        /// <summary>
        /// Heat exchangers visted and calculated by the ALDEFEN engine are searched through their
        /// sequence of CBE Channels. For each channel a brand new object is created. The 
        /// reference implementation uses these locally created objects to resolve sequences
        /// in the condenser topology in contrast to a central access object.
        /// </summary>
        /// <returns>An array of size 2 containing the primary channel and
        /// the secondary channel</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private ALDEFEN.CBEEngine.CBEREF.Ref_ChannelInfoType[] CreateChannelObjects()
        {
            return TestPointChannels.CreateChannelObjects(m_HeatExchanger.Geometry);
        }

        /// <summary>
        /// Removes the non numeric characters. This is a duplicated of the original Utils
        /// class which is not available anymore from within the ALDEFEN engine fool.
        /// </summary>
        /// <param name="str">The string.</param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal string RemoveNonNumericCharacters(string str)
        {
            return null;
        }

    }

}

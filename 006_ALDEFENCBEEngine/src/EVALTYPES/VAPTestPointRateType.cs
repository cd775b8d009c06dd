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
            return null;
        }

        /// <summary>
        /// Initialisierung des VAP Temperaturprogramm.
        /// </summary>
        /// <param name="FluidObjects">The fluid objects.</param>
        /// <returns>VAPTemperaturprogramm</returns>
        private VAPTempProgramType CreateVAPTempProgram(Fluid[] FluidObjects)
        {
            return null;
        }
        /// <summary>
        /// Initialisierung der Reynoldszahlkorrekturfaktoren ksi und lamda.
        /// </summary>
        /// <returns>Reynoldszahlkorrekturfaktoren</returns>
        private ChannelFluidFactorsType CreateCorrectionFactors()
        {
            return null;
        }
        /// <summary>
        /// Initialisierung des CBE Objektes aus den VAP Eingabeparametern.
        /// </summary>
        /// <returns>CBEInfo Typ</returns>
        private CBEInfoType CreateCBEInfo()
        {
            return null;
        }
        /// <summary>
        /// Initialisierung der befüllten Kanaltypobjekte.
        /// </summary>
        /// <returns>ReferenceKanaltyp</returns>
        private Ref_ChannelInfoType[] CreateChannelObjects()
        {
            return null;
        }
        /// <summary>
        /// Initialisierung der zurückzugebenden HashtableListe.
        /// </summary>
        /// <param name="output">The output.</param>
        /// <returns>HashtableListe</returns>
        private Hashtable CreateOutputCollection(OutputVAPType output)
        {
            return null;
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

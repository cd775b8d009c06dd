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
            get { return null; }
        }
        
        /// <summary>
        /// Backing field for Output. It is null on a new instance until the setter is used.
        /// </summary>
        private ALDEFEN.CBEEngine.CBEREF.OutputCONType m_Output;
        
        internal ALDEFEN.CBEEngine.CBEREF.OutputCONType Output
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }

        /// <summary>This method transforms the setup data and FluidObjects into
        /// a CONTemperatureProgramType which is an object that fully describes a
        /// boundary condition to a condenser.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private ALDEFEN.CBEEngine.CBEREF.CONTempProgramType CreateCONTempProgram()
        {
            return default(ALDEFEN.CBEEngine.CBEREF.CONTempProgramType);
        }

        /// <summary>In order to calculate a condenser the correction factors
        /// that depend on the state of each fluid need to be determined.
        /// This method determines and creates them.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private ALDEFEN.CBEEngine.CBEREF.ChannelFluidFactorsType CreateCorrectionFactors()
        {
            return default(ALDEFEN.CBEEngine.CBEREF.ChannelFluidFactorsType);
        }

        /// <summary>In order to calculate a condenser a reference implementation is
        /// is used that is treated like a web service. The information in this object
        /// is all needed to pass on to this web service.
        /// </summary>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private ALDEFEN.CBEEngine.CBEREF.CBEInfoType CreateCBEInfo()
        {
            return default(ALDEFEN.CBEEngine.CBEREF.CBEInfoType);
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
            return null;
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
            return null;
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
            return default(ALDEFEN.CBEEngine.CBEREF.Ref_ChannelInfoType[]);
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

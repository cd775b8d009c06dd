using System;
using System.Data;
using System.Runtime.CompilerServices;

namespace ALDEFEN.CBEEngine.EVALTYPES
{
    /// <summary>
    /// Heat Exchanger features a rather simple description of the database loaded
    /// heat exchanger.
    /// In the most simple situation it contains a stock-id and some other descriptors
    /// that help identifying the state of the heat exchanger.
    /// In the complex situation it describes the topology of the heat exchanger based on
    /// loaded CBECNL tables.
    /// </summary>
    internal partial class HeatExchanger
    {
        /// <summary>
        /// The class is internal, so its public members are reachable only inside this assembly.
        /// Marking them public does not widen access.
        /// </summary>
        private string m_XpcClass;
        private string m_XpcType;
        private string m_XpcSize;
        private string m_XpcMaterial;
        private string m_XpcSubtype;
        private string m_XpcExecution;
        private string m_XpcPressure;
        private string m_CalcMethod;
        private string m_Alias;
        private string m_PureType;
        /// <summary>
        /// PriceID and StockID are plain ints and read 0 until the DataSet constructor or a setter
        /// assigns them.
        /// </summary>
        private int m_PriceID;
        private int m_StockID;
        private int m_MaxPlates;
        private int m_MaxPasses;
        private int m_ModelID;
        /// <summary>
        /// UseStock and ForceStock are independent flags, so any combination can occur. ForceStock
        /// is the stricter of the two, and code choosing between stock and stepwise evaluation
        /// should test it first.
        /// </summary>
        private bool m_UseStock;
        private bool m_ForceStock;
        /// <summary>
        /// Channels and CBE stay null until they are assigned. The simple form of the exchanger
        /// does not need them, so callers must check for null before indexing Channels or reading
        /// CBE.
        /// </summary>
        private Channel[] m_Channels = null;
        private CBE m_CBE = null;	// Complex heat exchanger only for full CBE details
        /// <summary>
        /// Sort is 0 unless assigned, and exchangers with equal values have no order between them.
        /// </summary>
        private int m_Sort = 0;
        
        /// <summary>
        /// Leaves every string null, every int 0 and both stock flags false. The properties must be
        /// assigned before the object describes a real unit.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal HeatExchanger()
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal HeatExchanger(DataSet ds, int modelID)
        {
        }
        
        
        /// <value>Complete CBE Model ID</value>
        /// <remarks>The complete CBE Model ID of the heat exchanger like 'XC21X 76-30/2 AA CTF H'</remarks>
        public int ModelID
        {
            // ModelID is an integer key. The Xpc string properties below hold the readable parts
            // of the model description.
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return 0; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }

        /// <value>Alias Description</value>
        /// <remarks>Alias of the heat exchanger, this is the full XpcClass if unit is offered at factory</remarks>
        public string Alias
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }

        /// <value>Pure heat exchanger type</value>
        /// <remarks>the pure heat exchanger type one letter heat exchanger type
        /// describing the fundamental architectural type, like 'R' or 'H'.
        /// </remarks>
        public string PureType
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }

        /// <value>Class of heat exchanger</value>
        /// <remarks>Class of the heat exchanger like 'B' or 'S'.</remarks>
        public string XpcClass
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }

        /// <value>Type of heat exchanger</value>
        /// <remarks>Type of the heat exchanger like 'TK' 'TKI' or 'H' .</remarks>
        public string XpcType
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }

        /// <value>Size of the heat exchanger</value>
        /// <remarks>For a &lt;B&gt; Series heat exchanger the size is a string like '76-30/2',
        /// and for &lt;T&gt; series heat exchanger the size is a string like '2-1/2 x 7".</remarks>
        public string XpcSize
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }


        /// <value>Plate material of the heat exchanger</value>
        /// <remarks>Material of the plate like 'AA' 'AB' or 'ST'.</remarks>
        public string XpcMaterial
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }
        /// <value>Subtype of heat exchanger</value>
        /// <remarks>Subtype of the heat exchanger like the gasket material 'CT' or 'CP'.</remarks>
        public string XpcSubtype
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }

        /// <value>Execution of heat exchanger</value>
        /// <remarks>defines the port configuration of the heat exchanger.
        /// Could be one of the following values &apos;F&apos;, &apos;H&apos; or &apos;HH&apos;. Depending
        /// on the heat exchanger type and pass configuation.</remarks>
        public string XpcExecution
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }


        /// <value>Pressure of heat exchanger</value>
        /// <remarks>Defines the pressure class of the heat exchanger in bar like &apos;20&apos;, &apos;25&apos;,&apos;30&apos;</remarks>
        public string XpcPressure
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }

        /// <value>Calcuation Method of heat exchanger</value>
        /// <remarks>this is the default calculation method also reference to many other data for a stock unit.
        /// Please check SHeatExchangers.Xpc_CalculationMethods for details.</remarks>
        public string CalcMethod
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }


        /// <value>Max passes of heat exchanger</value>
        /// <remarks>This applies to &lt;B&gt; series heat exchangers</remarks>
        public int MaxPasses
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return 0; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }
        /// <value>Maximum plates of heat exchanger</value>
        /// <remarks>This applies to &lt;B&gt; series heat exchangers</remarks>
        public int MaxPlates
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return 0; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }
        /// <value>Heat Exchanger stock Id</value>
        /// <remarks>If the stock ID is valid and &lt;UseStock&gt; is true no stepwise evaluation will be
        /// used to evaluate sizing requests for the heat exchanger.</remarks>
        public int StockID
        {
            // A valid stock ID alone does not select stock evaluation. It takes effect only
            // together with UseStock or ForceStock.
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return 0; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }
        
        /// <value>Heat exchanger price ID</value>
        /// <remarks>Heat exchanger price ID, this ID can be looked up into SRetails.dbo.XPCPrices
        /// to receive the specific offer price</remarks>
        public int PriceID
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return 0; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }

        /// <value>Forces stock evaluation</value>
        /// <remarks>True means: stepwise is definetly not allowed to be used.
        /// If the heat exchanger cannot be served there is no match</remarks>
        public bool ForceStock
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return m_ForceStock; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { m_ForceStock = value; }
        }

        /// <value>Use stock evaluation</value>
        /// <remarks>True means: stepwise is preferred used.
        /// If the heat exchanger cannot be served with the stock configuration the
        /// stepwise calculation will be used oinstead.</remarks>
        public bool UseStock
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return m_UseStock; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { m_UseStock = value; }
        }

        /// <value>CBE Details</value>
        /// <remarks>CBE details which are neccessary if the stepwise evaluation is in use.
        /// CBE details are described through several tables NC- and SC-. This is why
        /// the complex formof heat exchanger will be used in this case. The heat exchanger
        /// acts as composite element for all sorts of signal and spectral data which covers
        /// the CBE topology and plate definitions.</remarks>
        internal CBE CBE
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }

        /// <value>Channels of CBE</value>
        /// <remarks>The channel class represents an isolated heat exchange engine.
        /// A heat exchanger consists of several isolated heat exchange engines. For
        /// instance a sub-cooled section could be one heat exchanger, a condensation section
        /// could be another section. Theses sections have an isolated pressure drop and heat transfer
        /// engine. In combination these heat exchanger engines build the overall heat
        /// exchange. Like if the sub-cooled and the condensation section would form a cascade.
        /// The CBE engine is evaluated for primary and secondary flow path.
        /// </remarks>
        internal Channel[] Channels
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return null; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }


        /// <value>Indicator for cross flow heat exchangers</value>
        /// <remarks>This property identifies heat exchangers which are created to
        /// realize a cross flow sceme like a y3-type coupling</remarks>
        public bool IsCrossFlow
        {
            // IsCrossFlow has no backing field and no setter. Its value follows from other state
            // of the exchanger rather than being stored.
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return true; }
        }

        /// <summary>
        /// Determines the priority in equipment piping module.
        /// </summary>
        /// <value>The priority.</value>
        public int Sort
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return 0; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { }
        }
    }	// HeatExchanger

}

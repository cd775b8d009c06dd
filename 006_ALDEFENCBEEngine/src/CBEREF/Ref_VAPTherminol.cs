using System;
using ALDEFEN.Fluids;
namespace ALDEFEN.CBEEngine.CBEREF
{
/// <summary>
	/// Output Structures for VAP Programs
	///   OutputVAPType: output variables for P2p and TwoChannelsTrueDual
	/// </summary>
    public class OutputVAPType : ALDEFEN.CBEEngine.GENERAL.ICalcOutput<TwoPhaseErrorMessageType>
    {
        #region Private Fields
        //Output class
        private double[] _inlettemp;
        /// <summary>
        /// Like the other array fields here, this defaults to null rather than an empty array until
        /// something assigns it, so a reader must check for null before indexing.
        /// </summary>
        private double[] _outlettemp;
        private double[] _massflow;
        private double[] _pressuredrop;
        private double[] _portpressuredrop;
        /// <summary>
        /// A value of 0 in a double field here cannot be told apart from "never set", because the
        /// parameterless constructor leaves every field at its default.
        /// </summary>
        private double[] _maxpressuredrop;
        /// <summary>
        /// This is a single scalar for the whole exchanger, unlike the per-entry arrays above it.
        /// </summary>
        private double _vappressure;
        private double _superheat;
        private double _massflowinletvapor;
        private double _massflowvaporized;
        private string _warning;
        /// <summary>
        /// This flag is a separate field from the warning text, so the two can disagree. Callers
        /// should not infer one from the other.
        /// </summary>
        private bool _warningexist;
        private double _heatload;
        private double _deltatempeffective;
        private double _u_clean;
        private double _u_required;
        /// <summary>
        /// The channel outlet is kept as text, not as a number. Any numeric use needs parsing,
        /// which can fail on unexpected content.
        /// </summary>
        private string[] _channelout;
        private double _heattransferarea;
        /// <summary>
        /// Plate and unit counts are whole numbers and default to 0. Anything dividing by them must
        /// guard against zero.
        /// </summary>
        private int _totalnumberofplates;
        private double _oversurface;
        private double _foulingfactor;
        private int _parallelunits;
        private int _serialunits;
        /// <summary>
        /// The error number defaults to 0 when nothing is assigned.
        /// </summary>
        private int _errornumber;
        private double _maldistribution;
        /// <summary>
        /// This flag is kept apart from the maldistribution value, so the value alone does not show
        /// whether it applies.
        /// </summary>
        private bool _maldistributionused;
        private double _evaptemp;
        private double[] _connectiondiameter;
        private double[] _portdiameterup;
        private double[] _portdiameterdown;
        /// <summary>
        /// This is a reference type and stays null until assigned.
        /// </summary>
        private FluidInfoType _fluidinfo;
        /// <summary>
        /// This is a reference type and stays null until assigned.
        /// </summary>
        private ExtraInfoType _extrainfo;
        //New parameters:
        private double arearatio;
        /// <summary>
        /// Nullable, so that "no density available" (null) stays distinct from a real density.
        /// Reading .Value on null throws InvalidOperationException, so check HasValue first.
        /// </summary>
        private double? liquiddensityatinlet;
        /// <summary>
        /// Same rule as the liquid density: null means "not given", never zero.
        /// </summary>
        private double? vapordensityatinlet;
        #endregion

        #region Public Properties
        /// <summary>
        /// Error Message
        /// </summary>
        TwoPhaseErrorMessageType message;
        /// <summary>
        /// Check that output exists
        /// </summary>
        bool exist;
        /// <summary>
        /// Warnings List
        /// </summary>
        System.Collections.Generic.List<ALDEFEN.CBEEngine.GENERAL.Warning> warnings;
        /// <summary>
        /// Primary is in Transition Region
        /// </summary>
        bool primaryintransitionregion;
        /// <summary>
        /// X-Axis
        /// </summary>
        double[] x;
        /// <summary>
        /// Y1-Axis
        /// </summary>
        double[] y1;
        /// <summary>
        /// Y2-Axis
        /// </summary>
        double[] y2;

        #endregion
        #region Constructors
        /// <summary>
		/// Constructor
		/// </summary>
		public OutputVAPType()
		{
		}

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="inlettemp">Inlet Temperature</param>
        /// <param name="outlettemp">Outlet Temperature</param>
        /// <param name="massflow">Mass Flow</param>
        /// <param name="pressuredrop">Pressure Drop</param>
        /// <param name="portpressuredrop">Port Pressure Drop</param>
        /// <param name="maxpressuredrop">Maximum Pressure Drop</param>
        /// <param name="vappressure">Vapor Pressure</param>
        /// <param name="superheat">System Super Heat</param>
        /// <param name="massflowinletvapor">Mass Flow Inlet Vapor</param>
        /// <param name="massflowvaporized">Mass Flow Vaporized</param>
        /// <param name="warning">Warning</param>
        /// <param name="warningexist">Boolean to check if Warning Exists</param>
        /// <param name="heatload">Heat Load</param>
        /// <param name="deltatempeffective">Effective Temperature Change</param>
        /// <param name="u_clean">U-Factor Clean</param>
        /// <param name="u_required">U Required</param>
        /// <param name="channelout">Channel Outlet</param>
        /// <param name="heattransferarea">Heat Transfer Area</param>
        /// <param name="totalnumberofplates">Total Number of Plates</param>
        /// <param name="oversurface">Percentage of Over Surface</param>
        /// <param name="foulingfactor">Fouling Factor</param>
        /// <param name="parallelunits">Number of Parallel Units</param>
        /// <param name="serialunits">Number of Serial Units</param>
        /// <param name="errornumber">Error Number</param>
        /// <param name="maldistribution">Maldistribution</param>
        /// <param name="maldistributionused">Check if Maldistribution is Avaible</param>
        /// <param name="evaptemp">Evaporation Temperature</param>
        /// <param name="connectiondiameter">Connection Diameter</param>
        /// <param name="portdiameterup">Port Diameter on Upper Section</param>
        /// <param name="portdiameterdown">Port Diameter on Down Section</param>
        /// <param name="fluidinfo">Informatiom about fluid</param>
        /// <param name="extrainfo">Extra Information</param>
        public OutputVAPType(double[] inlettemp, double[] outlettemp, double[] massflow, double[] pressuredrop,
            double[] portpressuredrop, double[] maxpressuredrop, double vappressure, double superheat,
            double massflowinletvapor, double massflowvaporized, string warning, bool warningexist, double heatload,
            double deltatempeffective, double u_clean, double u_required, string[] channelout, double heattransferarea,int totalnumberofplates,
            double oversurface, double foulingfactor, int parallelunits, int serialunits, int errornumber,double maldistribution,
            bool maldistributionused, double evaptemp, double[] connectiondiameter, double[] portdiameterup, double[] portdiameterdown,
            FluidInfoType fluidinfo, ExtraInfoType extrainfo)
        {

        }
        #endregion

        #region Public Properties

        /// <summary>
        /// Boolean to Determine whether the Target Temperature is Feasible or NOT
        /// </summary>
        public bool Exist { get; set; }
        /// <summary>
        /// Inlet Temperature of each Process
        /// </summary>
        public double[] InletTemp { get; set; }
        /// <summary>
        /// Outlet Temperature of each Process
        /// </summary>
        public double[] OutletTemp { get; set; }
        /// <summary>
        /// Mass Flow
        /// </summary>
        public double[] MassFlow { get; set; }
        /// <summary>
        /// Pressure Drop
        /// </summary>
        public double[] PressureDrop { get; set; }
        /// <summary>
        /// Port Pressure Drop
        /// </summary>
        public double[] PortPressureDrop { get; set; }
        /// <summary>
        /// Maximum Pressure Drop
        /// </summary>
        public double[] MaxPressureDrop { get; set; }
        /// <summary>
        /// Vapor Pressure
        /// </summary>
        public double VapPressure { get; set; }
        /// <summary>
        /// Super Heat
        /// </summary>
        public double SuperHeat { get; set; }
        /// <summary>
        /// Mass Flow Inlet Vapor
        /// </summary>
        public double MassFlowInletVapor { get; set; }
        /// <summary>
        /// Mass Flow Vaporized
        /// </summary>
        public double MassFlowVaporized { get; set; }
        /// <summary>
        /// Heat Load
        /// </summary>
        public double HeatLoad { get; set; }
        /// <summary>
        /// Effective Temperature Change
        /// </summary>
        public double DeltaTempEffective { get; set; }
        /// <summary>
        /// U-Factor Clean
        /// </summary>
        public double U_clean { get; set; }
        /// <summary>
        /// U Required
        /// </summary>
        public double U_Required { get; set; }
        /// <summary>
        /// Channel Outlet
        /// </summary>
        public string[] Channelout { get; set; }
        /// <summary>
        /// Heat Transfer Area
        /// </summary>
        public double HeatTransferArea { get; set; }
        /// <summary>
        /// Total Number of Plates
        /// </summary>
        public int TotalNumberOfPlates { get; set; }
        /// <summary>
        /// Percentage Over Surface
        /// </summary>
        public double OverSurface { get; set; }
        /// <summary>
        /// Fouling Factor
        /// </summary>
        public double FoulingFactor { get; set; }
        /// <summary>
        /// Parallel Units
        /// </summary>
        public int ParallelUnits { get; set; }
        /// <summary>
        /// Serial Units
        /// </summary>
        public int SerialUnits { get; set; }
        /// <summary>
        /// Error Number
        /// </summary>
        public int ErrorNumber { get; set; }
        /// <summary>
        /// Maldistribution
        /// </summary>
        public double MalDistribution { get; set; }
        /// <summary>
        /// Display Maldistribution
        /// </summary>
        public bool MalDistributionUsed { get; set; }
        /// <summary>
        /// Evaporation Temperature
        /// </summary>
        public double EvapTemp { get; set; }
        /// <summary>
        /// Connection Diameter
        /// </summary>
        public double[] ConnectionDiameter { get; set; }
        /// <summary>
        /// Port Diameter Up
        /// </summary>
        public double[] PortDiameterUp { get; set; }
        /// <summary>
        /// Port Diameter Down
        /// </summary>
        public double[] PortDiameterDown { get; set; }
        /// <summary>
        /// Informatiom about fluid
        /// </summary>
        public FluidInfoType FluidInfo { get; set; }
        /// <summary>
        /// Extra Information
        /// </summary>
        public ExtraInfoType ExtraInfo { get; set; }
                
        /// <summary>
        /// Error Message
        /// </summary>
        public TwoPhaseErrorMessageType Message { get; set; }
        /// <summary>
        /// Warning Message
        /// </summary>
        public string Warning { get; set; }
        /// <summary>
        /// Boolean to check if Warning Exists
        /// </summary>
        public bool WarningExist { get; set; }
        /// <summary>
        /// Warnings List
        /// </summary>
        public System.Collections.Generic.List<ALDEFEN.CBEEngine.GENERAL.Warning> Warnings { get; set; }
        /// <summary>
        /// Check if Primary is in Transition Region
        /// </summary>
        public bool PrimaryinTransitionRegion { get; set; }
        /// <summary>
        /// Area Ratio
        /// </summary>
        public double AreaRatio { get; set; }
        /// <summary>
        /// Liquid Density at Inlet
        /// </summary>
        public double? LiquidDensityatInlet { get; set; }
        /// <summary>
        /// Vapor Density at Inlet
        /// </summary>
        public double? VaporDensityatInlet { get; set; }
        /// <summary>
        /// X-Axis
        /// </summary>
        public double[] X { get; set; }
        /// <summary>
        /// Y1-Axis
        /// </summary>
        public double[] Y1 { get; set; }
        /// <summary>
        /// Y2-Axis
        /// </summary>
        public double[] Y2 { get; set; }
        #endregion
        
    }

    /// <summary>
    /// Input Structure for VAP Programs
    /// </summary>
    public class InputVAPType
    {

        #region Private Fields
        //Input class
        private VAPTempProgramType _vaptempprogram;
        /// <summary>
        /// Both temperature programs sit side by side. Nothing in this class enforces that only one
        /// of them is set.
        /// </summary>
        private VAPTempProgramTrueDualType _vaptempprogramtruedual;
        /// <summary>
        /// This is free text, so a misspelled option is not caught at compile time.
        /// </summary>
        private string _calcoption;
        /// <summary>
        /// False is the default for this flag when nothing sets it.
        /// </summary>
        private bool _countercurrent;
        private CBEInfoType _cbeinfo;
        private PortInfoType _portinfo;
        /// <summary>
        /// Holds one entry per channel. A null or short array will fail on indexing by channel.
        /// </summary>
        private Ref_ChannelInfoType[] _channelinfo;
        /// <summary>
        /// Holds fluid objects per channel, so its order should line up with the channel array.
        /// </summary>
        private Fluid[] _fluidobject;
        /// <summary>
        /// This is a plain double, so 0 is both the default and a possible input. A zero
        /// conductivity would make any wall resistance computed from it divide by zero.
        /// </summary>
        private double _wallthermalconductivity;
        private StockInfoType _stockinfo;
        /// <summary>
        /// This is a reference type and is null unless assigned.
        /// </summary>
        private ChannelFluidFactorsType _channelfluidfactors;
        #endregion
        #region Constructors
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="vaptempprogram">VAP Temperature Program</param>
        /// <param name="vaptempprogramtruedual">VAP True Dual Temperature Program</param>
        /// <param name="calcoption">Calculation Option</param>
        /// <param name="countercurrent">Check if Flow is Counter Current</param>
        /// <param name="cbeinfo">CBE Information</param>
        /// <param name="portinfo">Port Information</param>
        /// <param name="channelinfo">Channel Information</param>
        /// <param name="fluidobject">Fluid Object</param>
        /// <param name="wallthermalconductivity">Wall Thermal Conductivity</param>
        /// <param name="stockinfo">Stock Information</param>
        /// <param name="channelfluidfactors">Channel Fluid Factors</param>
        public InputVAPType(VAPTempProgramType vaptempprogram, VAPTempProgramTrueDualType vaptempprogramtruedual,
            string calcoption, bool countercurrent, CBEInfoType cbeinfo, PortInfoType portinfo, Ref_ChannelInfoType[] channelinfo,
            Fluid[] fluidobject, double wallthermalconductivity, StockInfoType stockinfo, ChannelFluidFactorsType channelfluidfactors)
        {
            // The public members are auto-properties, so the arguments go there (the private
            // fields above are not read by anything).
            VAPTempProgram = vaptempprogram;
            VAPTempProgramTrueDual = vaptempprogramtruedual;
            CalcOption = calcoption;
            CounterCurrent = countercurrent;
            CBEInfo = cbeinfo;
            PortInfo = portinfo;
            ChannelInfo = channelinfo;
            FluidObject = fluidobject;
            WallThermalConductivity = wallthermalconductivity;
            StockInfo = stockinfo;
            ChannelFluidFactors = channelfluidfactors;
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// VAP Temperature Program
        /// </summary>
        public VAPTempProgramType VAPTempProgram { get; set; }
        /// <summary>
        /// VAP True Dual Temperature Program
        /// </summary>
        public VAPTempProgramTrueDualType VAPTempProgramTrueDual { get; set; }
        /// <summary>
        /// Calculation Option
        /// </summary>
        public string CalcOption { get; set; }
        /// <summary>
        /// Boolean to check if Flow is Counter Current
        /// </summary>
        public bool CounterCurrent { get; set; }
        /// <summary>
        /// CBE Information
        /// </summary>
        public CBEInfoType CBEInfo { get; set; }
        /// <summary>
        /// Port Information
        /// </summary>
        public PortInfoType PortInfo { get; set; }
        /// <summary>
        /// Channel Information
        /// </summary>
        public Ref_ChannelInfoType[] ChannelInfo { get; set; }
        /// <summary>
        /// Fluid Object
        /// </summary>
        public Fluid[] FluidObject { get; set; }
        /// <summary>
        /// Wall Thermal Conductivity
        /// </summary>
        public double WallThermalConductivity { get; set; }
        /// <summary>
        /// Stock Information
        /// </summary>
        public StockInfoType StockInfo { get; set; }
        /// <summary>
        /// Channel Fluid Factors
        /// </summary>
        public ChannelFluidFactorsType ChannelFluidFactors { get; set; }
        #endregion
    }
}

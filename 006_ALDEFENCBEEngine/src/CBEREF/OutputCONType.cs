using System;
using System.Collections.Generic;
using ALDEFEN.CBEEngine.GENERAL;


namespace ALDEFEN.CBEEngine.CBEREF
{
    #region Condenser Output Type

    /// <summary>
    /// A general structure that holds the calculation results
    /// </summary>
    /// <remarks>
    /// This class implements the common interface <see cref="ALDEFEN.CBEEngine.GENERAL.ICalcOutput{T}"/>
    /// </remarks>
	public class OutputCONType : ICalcOutput<TwoPhaseErrorMessageType>
	{
		#region State
		
        /// <summary>
        /// Every array here is stored and returned by reference, so a caller that edits an element
        /// changes this result too. The index runs from the primary side towards the auxiliary
        /// side, and the other per-side arrays are read by that same index.
        /// </summary>
        private double[] inlettemp;             // Array of inlet temperatures The index increases from primary side towards auxiliary side
        private double[] outlettemp;            // Array of outlet temperatures of the channels
        private double[] massflow;              // Array of mass flows the channels in kg/hr
        private double[] pressuredrop;          // Array of plate pressure drop on each side bar
        private double[] portpressuredrop;      // Array of port pressure drop on each side bar
        /// <summary>
        /// Holds the running total along the circuit, unlike the per-side plate and port drops
        /// above it.
        /// </summary>
        private double[] maxpressuredrop;       // Array of cumulative pressure drop of the circuit
        private double[] connectiondiameter;    // Array of connection port diameter on each side bar
        private double[] portdiameterup;        // Port diameter of the up port on each side bar
        private double[] portdiameterdown;      // Port diameter of the down port on each side bar

        /// <summary>
        /// Stays null until the calculation assigns it, like every other reference field here.
        /// </summary>
        private string[] channelout;
        private double condensingpressureout;   // Dew point pressure in kPa-abs
        private double heatload;                // Heat load in kW
        private double deltatempeffective;      // Effective Temperature Difference (favorable), in C
        private double u_clean;                 // clean or fresh HTC of the arrangement on the basis of plate surface area (kW/m2.k)
        private double u_required;              // fouled HTC at design on the basis of plate surface area (kW/m2.k)
        private double heattransferarea;        // Gasket Heat Transfer Area (m2)
        private double oversurface;             // Over Surface Percentage & 
        private double foulingfactor;           // Fouling Factor (m2.k/kW)
        private double condensingtemp;
        private double massflowcondensed;       // Mass flow of condensed fluid (auxiliary flow)
        private double subcooling;              // Sub-cooling achieve in the condenser

        /// <summary>
        /// Has the same description as the AreaRatio property. Only the stored value is defined
        /// here.
        /// </summary>
        private double arearatio;               // Factor which makes Heat Transfer Area a Quarter
        private int totalnumberofplates;        // Total Number of plates
        private int parallelunits;              // No of Parallel Units in the arrangement including spares
        private int serialunits;
        private int errornumber;

        private string warning;
        private bool warningexist;
        private bool primaryintransitionregion; 
        private FluidInfoType fluidinfo;
        private ExtraInfoType extrainfotype;
        private TwoPhaseErrorMessageType message;
        /// <summary>
        /// Defaults to false, so a newly built result reports that no results exist until a caller
        /// sets the flag.
        /// </summary>
        private bool exist;
        /// <summary>
        /// Stays null until assigned. Callers that enumerate it must check for null first, because
        /// the constructor does not create an empty list.
        /// </summary>
        private List<Warning> warnings;
        /// <summary>
        /// The graph arrays are read by index, with one x-axis value for each y1 and y2 value.
        /// </summary>
        private double[] x;                    // Mix quality for the x-axis in the individual iDesignGraph command
        private double[] y1;                    // Condensation heat transfer coefficient for the {y1-axis in the individual iDesignGraph command
        private double[] y2;
        #endregion
		#region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        public OutputCONType()
        {
        }

		#endregion
		#region Methods


		#endregion
		#region Properties

        /// <summary>
        /// Flag to show whether calculation results exist
        /// </summary>
        public bool Exist
        {
            // A plain flag with no check against the other fields. Setting it does not fill in or
            // clear any results.
            get { return exist; }
            set { exist = value; }
        }

        /// <summary>
        /// Array of inlet temperatures, unit: C
        /// </summary>
		public double[] InletTemp
		{
			get { return inlettemp; }
            set { inlettemp = value; }
		}

        /// <summary>
        /// Array of outlet temperatures, unit: C
        /// </summary>
        public double[] OutletTemp

        {
            get { return outlettemp; }
            set { outlettemp = value; }
        }

        /// <summary>
        /// Array of mass flows, unit: kg/hr
        /// </summary>
        public double[] MassFlow
        {
            get { return massflow; }
            set { massflow = value; }
        }

        /// <summary>
        /// Mass flow of condensed fluid (auxiliary flow), unit: kg/hr
        /// </summary>
        public double MassFlowCondensed
        {
            get { return massflowcondensed; }
            set { massflowcondensed = value; }
        }

        /// <summary>
        /// Array of pressure drop in each plate, unit: Bar or kpa
        /// </summary>
        public double[] PressureDrop
        {
            get { return pressuredrop; }
            set { pressuredrop = value; }
        }

        /// <summary>
        /// Array of pressure drop in the ports of each plate, unit: Bar or kpa
        /// </summary>
        public double[] PortPressureDrop
        {
            get { return portpressuredrop; }
            set { portpressuredrop = value; }
        }

        /// <summary>
        /// Array of cumulative pressure drops, unit: Bar or kpa
        /// </summary>
        public double[] MaxPressureDrop
        {
            get { return maxpressuredrop; }
            set { maxpressuredrop = value; }
        }

        /// <summary>
        /// Dewpoint pressure, unit: kpa.abs
        /// </summary>
        public double CondensingPressureOut
        {
            get { return condensingpressureout; }
            set { condensingpressureout = value; }
        }

        /// <summary>
        /// Warning message string
        /// </summary>
        public string Warning
        {
            // Warning holds the text, while WarningExist and Warnings are kept separately. Nothing
            // here keeps the three consistent with each other.
            get { return warning; }
            set { warning = value; }
        }

        /// <summary>
        /// Flag to show whether warnings exist
        /// </summary>
        public bool WarningExist
        {
            get { return warningexist; }
            set { warningexist = value; }
        }

        /// <summary>
        /// Heat load, unit: kW
        /// </summary>
        public double HeatLoad
        {
            get { return heatload; }
            set { heatload = value; }
        }

        /// <summary>
        /// Effective Temperature Difference (favorable), unit: C
        /// </summary>
        public double DeltaTempEffective
        {
            get { return deltatempeffective; }
            set { deltatempeffective = value; }
        }

        /// <summary>
        /// clean or fresh heat transfer coefficient U, unit: kW/m2.℃
        /// </summary>
        public double U_clean
        {
            get { return u_clean; }
            set { u_clean = value; }
        }

        /// <summary>
        /// fouled heat transfer coefficient U, unit: kW/m2.℃
        /// </summary>
        public double U_Required
        {
            get { return u_required; }
            set { u_required = value; }
        }

        /// <summary>
        /// An array of channel outlet value
        /// </summary>
        public string[] Channelout
        {
            get { return channelout; }
            set { channelout = value; }
        }

		/// <summary>
		/// Heat transfer area,unit: m2
		/// </summary>
		public double HeatTransferArea
		{
		    get { return heattransferarea; }
		    set { heattransferarea = value; }
		}

        /// <summary>
        /// Total number of plates
        /// </summary>
        public int TotalNumberOfPlates
        {
            get { return totalnumberofplates; }
            set { totalnumberofplates = value; }
        }

        /// <summary>
        /// for coefficient value of heat transfer area
        /// </summary>
        public double OverSurface
        {
            get { return oversurface; }
            set { oversurface = value; }
        }

        /// <summary>
        /// fouling factor
        /// </summary>
        public double FoulingFactor
        {
            get { return foulingfactor; }
            set { foulingfactor = value; }
        }
        /// <summary>
        /// parallel unit
        /// </summary>
        public int ParallelUnits
        {
            get { return parallelunits; }
            set { parallelunits = value; }
        }

        /// <summary>
        /// serial unit
        /// </summary>
        public int SerialUnits
        {
            get { return serialunits; }
            set { serialunits = value; }
        }

        /// <summary>
        /// a number which indicates the error message
        /// </summary>
        public int ErrorNumber
        {
            get { return errornumber; }
            set { errornumber = value; }
        }

        /// <summary>
        /// condensing temperature
        /// </summary>
        public double CondensingTemp
        {
            get { return condensingtemp; }
            set { condensingtemp = value; }
        }

        /// <summary>
        /// Sub-cooling achieve in the condenser
        /// </summary>
        public double SubCooling
        {
            get { return subcooling; }
            set { subcooling = value; }
        }

        /// <summary>
        /// Connection port diameter, unit: mm
        /// </summary>
        public double[] ConnectionDiameter
        {
            get { return connectiondiameter; }
            set { connectiondiameter = value; }
        }

        /// <summary>
        /// Port diameter of the up port on each side bar, unit: mm
        /// </summary>
        public double[] PortDiameterUp
        {
            get { return portdiameterup; }
            set { portdiameterup = value; }
        }

        /// <summary>
        /// Port diameter of the down port on each side bar, unit: mm
        /// </summary>
        public double[] PortDiameterDown
        {
            get { return portdiameterdown; }
            set { portdiameterdown = value; }
        }

        /// <summary>
        /// fluid information
        /// </summary>
        public FluidInfoType FluidInfo
        {
            get { return fluidinfo; }
            set { fluidinfo = value; }
        }

        /// <summary>
        /// extra information
        /// </summary>
        public ExtraInfoType ExtraInfo
        {
            get { return extrainfotype; }
            set { extrainfotype = value; }
        }

        /// <summary>
        /// Flag to show if the calculation occurs in transition region
        /// </summary>
        public bool PrimaryinTransitionRegion
        {
            get { return primaryintransitionregion; }
            set { primaryintransitionregion = value; }
        }

        /// <summary>
        /// Factor which makes Heat Transfer Area a Quarter
        /// </summary>
        public double AreaRatio
        {
            get { return arearatio; }
            set { arearatio = value; }
        }

        /// <summary>
        /// Class that holds the the flags that shows whether there are exceptions thrown under the system,
        ///  invalid inputs, infeasibility of design due to geometric or min/max constraints
        /// </summary>
        public TwoPhaseErrorMessageType Message
        {
            get { return message; }
            set { message = value; }
        }

        /// <summary>
        /// Holds the list of conditions like infeasibilities etc( mentioned in with 'Warning' property)
        ///  in the picklist along with their severity.
        /// </summary>
        public List<Warning> Warnings
        {
            // Returns the stored list itself, so adding to or removing from it changes this
            // result.
            get { return warnings; }
            set { warnings = value; }
        }

        /// <summary>
        /// Mix quality for the x-axis in the individual iDesignGraph command
        /// </summary>
        public double[] X
        {
            get { return x; }
            set { x = value; }
        }

        /// <summary>
        /// Condensation heat transfer coefficient for the {y1-axis in the individual iDesignGraph command  
        /// </summary>
        public double[] Y1
        {
            get { return y1; }
            set { y1 = value; }
        }

        /// <summary>
        /// Has no description. Like the other graph arrays, it is stored and returned unchanged.
        /// </summary>
        public double[] Y2
        {
            get { return y2; }
            set { y2 = value; }
        }
        #endregion

    }


        #endregion

}

using System;
using ALDEFEN.CBEEngine.GENERAL;
namespace ALDEFEN.CBEEngine.CBEREF
{
      /// <summary>
    /// Condenser data structure
	/// </summary>
    /// <remarks>
    /// This definition assumes that heat load is the single most important property and given always.
    /// Different combinations of the other four properties form all the different design modes. 
    /// </remarks>
	public class CONTempProgramType : ICloneable
	{
		#region State
    	/// <summary>
    	/// Each value below has a matching flag further down that records whether the user fixed
    	/// it. A value with its flag cleared is still stored but is not a fixed input.
    	/// </summary>
    	private double	heatload;			 // Heat load, unit: kW
        private double  heatrecovery;        // Percentage of Heat Recovery
        private double  xin;                 // Property of Vapour at Inlet
        private double  xout;                // Property of Vapour at outlet
        private double  subcooling;          // Sub-Cooling, unit: 'C
		private	double	condtemp;			 // Condensing temperature, unit: 'C
        private double  inlettemp;           // Inlet Temperature
		private	double	ewt;			     // Entering water temperature, unit: 'C
		private double	lwt;			     // Leaving water temperature, unit: 'C
        private double  oversurface;         // Over Surface
        private double  foulingfactor;       // Fouling Factor
        private double  u_clean;             // clean or fresh heat transfer coefficient U, unit: kW/m2.'C
        private double  u_required;          // fouled heat transfer coefficient U, unit: kw/m2.'C
        private double  heattransferarea;    // unit: m2
        /// <summary>
        /// Each mass flow and maximum pressure drop is paired with the bool array entry at the same
        /// index.
        /// </summary>
        private double[] massflow;           // mass flow rate of the condenser program type
        private double[] maxpressuredrop;    // unit: bar or kpa
        private int noofplates;              // number of Plates
        private int serialunits;             // number of serial units
        private int minunits;                // number of minimum units

        /// <summary>
        /// The flags default to false only when not passed in. This constructor takes every flag
        /// explicitly, so none of them has an implied default.
        /// </summary>
        private bool heatloadset;            // Flag indicating heat load state
        private bool xinset;                 // Flag indicating X in state
        private bool xoutset;                // Flag indicating X out state
        private bool subcoolingset;          // Flag indicating sub-cooling state    
        private bool condtempset;            // Flag indicating condensing temperature state
        private bool inlettempset;           // Flag indicating inlet temperature state
		private bool ewtset;			     // Flag indicating entering water temperature state
		private bool lwtset;			     // Flag indicating leaving water temperature state
        private bool oversurfaceset;         // Flag indicating over surface state
        private bool foulingfactorset;       // Flag indicating fouling factor state
        private bool noofplatesset;          // Flag indicating Number of plates state
        /// <summary>
        /// This flag is separate from inlettempset. It records whether the inlet temperature is
        /// fixed, not whether a value was given.
        /// </summary>
        private bool fixedinlettemp;        // Flag to indicate whether the inlet temp is fixed or not
        private bool[] massflowset;          // Flag indicating flow rate state
        private bool[] maxpressuredropset;   // Flag indicating max pressure drop state


		#endregion
		#region Constructors
        /// <summary>
        /// Constructor sets each filed with corresponding value
        /// </summary>
        /// <param name="heatload">Heat load</param>
        /// <param name="heatrecovery">Percentage of Heat Recovery</param>
        /// <param name="xin">Vapour Property at Condenser Inlet</param>
        /// <param name="xout">Vapour Property at Condenser Outlet</param>
        /// <param name="subcooling">Sub-Cooling</param>
        /// <param name="condtemp">Condensing Temperature</param>
        /// <param name="inlettemp">Inlet Temperature</param>
        /// <param name="ewt">Entering Water Temperature</param>
        /// <param name="lwt">Leaving Water Temperature</param>
        /// <param name="oversurface">Over Surface Factor</param>
        /// <param name="foulingfactor">Fouling Factor</param>
        /// <param name="u_clean">Clean heat transfer coefficient</param>
        /// <param name="u_required">Required (fouled) heat transfer coefficient</param>
        /// <param name="heattransferarea">Heat Transfer Area</param>
        /// <param name="massflow">Array of Mass Flows</param>
        /// <param name="maxpressuredrop">Array of Maximum Pressure Drops</param>
        /// <param name="noofplates">No of Plates</param>
        /// <param name="serialunits">No of Serial Units</param>
        /// <param name="minunits">No of Minimum Units</param>
        /// <param name="heatloadset">Flag to track whether Heat Load State is explicitley set</param>
        /// <param name="xinset">Flag to track whether X-In State is Expicitley set</param>
        /// <param name="xoutset">Flag to track whether X-Out State is Expicitley set</param>
        /// <param name="subcoolingset">Flag to track whether Sub-Cooling State is Expicitley set</param>
        /// <param name="condtempset">Flag to track whether Condensing Temperature State is Expicitley set</param>
        /// <param name="inlettempset">Flag to track whether Inlet Temperature State is Expicitley set</param>
        /// <param name="ewtset">Flag to track whether Entering Water Temperature State is Expicitley set</param>
        /// <param name="lwtset">Flag to track whether Leaving Water Temperature State is Expicitley set</param>
        /// <param name="oversurfaceset">Flag to track whether Over Surface State is Expicitley set</param>
        /// <param name="foulingfactorset">Flag to track whether Fouling Factor State is Expicitley set</param>
        /// <param name="noofplatesset">Flag to track whether No of Plates is Expicitley set</param>
        /// <param name="fixedinlettemp">Flag to track whether Inlet Temperature is fixed or not</param>
        /// <param name="massflowset">Flag to track whether Mass Flow State is Expicitley set</param>
        /// <param name="maxpressuredropset">Flag to track whether Maximum Pressure Drop State is Expicitley set</param>
        public CONTempProgramType(
                double heatload, 
                double heatrecovery, 
                double xin, 
                double xout, 
                double subcooling, 
                double condtemp, 
                double inlettemp, 
                double ewt, 
                double lwt,
                double oversurface, 
                double foulingfactor, 
                double u_clean, 
                double u_required, 
                double heattransferarea, 
                double[] massflow, 
                double[] maxpressuredrop, 
                int noofplates, 
                int serialunits, 
                int minunits,
                bool heatloadset, 
                bool xinset, 
                bool xoutset, 
                bool subcoolingset, 
                bool condtempset, 
                bool inlettempset, 
                bool ewtset,
                bool lwtset, 
                bool oversurfaceset, 
                bool foulingfactorset, 
                bool noofplatesset, 
                bool fixedinlettemp, 
                bool[] massflowset, 
                bool[] maxpressuredropset
            )
		{
            // Scalars are copied, but the four arrays are kept by reference. A caller that reuses
            // its arrays after construction also changes this program. ObjectCopy gives an
            // independent instance.
            this.heatload = heatload;
            this.heatrecovery = heatrecovery;
            this.xin = xin;
            this.xout = xout;
            this.subcooling = subcooling;
            this.condtemp = condtemp;
            this.inlettemp = inlettemp;
            this.ewt = ewt;
            this.lwt = lwt;
            this.oversurface = oversurface;
            this.foulingfactor = foulingfactor;
            this.u_clean = u_clean;
            this.u_required = u_required;
            this.heattransferarea = heattransferarea;
            // The same array object the caller passed is kept, including null.
            this.massflow = massflow;
            this.maxpressuredrop = maxpressuredrop;
            this.noofplates = noofplates;
            this.serialunits = serialunits;
            this.minunits = minunits;
            this.heatloadset = heatloadset;
            this.xinset = xinset;
            this.xoutset = xoutset;
            this.subcoolingset = subcoolingset;
            this.condtempset = condtempset;
            this.inlettempset = inlettempset;
            this.ewtset = ewtset;
            this.lwtset = lwtset;
            this.oversurfaceset = oversurfaceset;
            this.foulingfactorset = foulingfactorset;
            this.noofplatesset = noofplatesset;
            this.fixedinlettemp = fixedinlettemp;
            // Kept by reference. Changing a flag element through the caller's array changes which
            // flows count as set here.
            this.massflowset = massflowset;
            this.maxpressuredropset = maxpressuredropset;
	    }
		#endregion

		#region Methods
        #endregion
		#region Properties

        /// <summary>
        /// Heat Load
        /// </summary>
        public double HeatLoad
        {
            get { return heatload; }
            set { heatload = value; }
        }

        /// <summary>
        /// Flag to indicate whether Heat Load is currently set
        /// </summary>
        public bool HeatLoadSet
        {
            get { return heatloadset; }
            set { heatloadset = value; }
        }

        /// <summary>
        /// Heat Recovery
        /// </summary>
        public double HeatRecovery
        {
            get { return heatrecovery; }
            set { heatrecovery = value; }
        }

        /// <summary>
        /// Property of Vapour at Condenser Inlet
        /// </summary>
        public double Xin
        {
            get { return xin; }
            set { xin = value; }
        }

        /// <summary>
        /// Flag to indicate whether X-In is currently set
        /// </summary>
        public bool XinSet
        {
            get { return xinset; }
            set { xinset = value; }
        }

        /// <summary>
        /// Property of Vapour at Condenser Outlet
        /// </summary>
        public double Xout
        {
            get { return xout; }
            set { xout = value; }
        }

        /// <summary>
        /// Flag to indicate whether X-Out is currently set
        /// </summary>
        public bool XoutSet
        {
            get { return xoutset; }
            set { xoutset = value; }
        }

        /// <summary>
        /// Sub-Cooling
        /// </summary>
        public double SubCooling
        {
            get { return subcooling; }
            set { subcooling = value; }
        }

        /// <summary>
        /// Flag to indicate whether Sub-Cooling is currently set
        /// </summary>
        public bool SubCoolingSet
        {
            get { return subcoolingset; }
            set { subcoolingset = value; }
        }

        /// <summary>
        /// Condensing Temperature
        /// </summary>
        public double CondTemp
        {
            get { return condtemp; }
            set { condtemp = value; }
        }

        /// <summary>
        /// Flag to indicate whether Condensing Temperature is currently set
        /// </summary>
        public bool CondTempSet
        {
            get { return condtempset; }
            set { condtempset = value; }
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
        /// Mass flow rate array flag
        /// </summary>
        public bool[] MassFlowSet
        {
            get { return massflowset; }
            set { massflowset = value; }
        }

        /// <summary>
        /// Inlet Temperature
        /// </summary>
        public double InletTemp
        {
            get { return inlettemp; }
            set { inlettemp = value; }
        }

        /// <summary>
        /// Flag to indicate whether Inlet Temperature is currently set
        /// </summary>
        public bool InletTempSet
        {
            get { return inlettempset; }
            set { inlettempset = value; }
        }

        /// <summary>
        /// Entering Water Temperature, unit: 'C
        /// </summary>
        public double EWT
        {
            get { return ewt; }
            set { ewt = value; }
        }

        /// <summary>
        /// Flag to indicate whether Entering Water Temperature is currently set
        /// </summary>
        public bool EWTSet
        {
            get { return ewtset; }
            set { ewtset = value; }
        }

        /// <summary>
        /// Leaving Water Temperature, unit: 'C
        /// </summary>
        public double LWT
        {
            get { return lwt; }
            set { lwt = value; }
        }

        /// <summary>
        /// Flag to indicate whether Leaving Water Temperature is currently set
        /// </summary>
        public bool LWTSet
        {
            get { return lwtset; }
            set { lwtset = value; }
        }

        /// <summary>
        /// Array of Maximum Pressure Drops
        /// </summary>
        public double[] MaxPressureDrop
        {
            get { return maxpressuredrop; }
            set { maxpressuredrop = value; }
        }

        /// <summary>
        /// Maximum Pressure Drop Array Flag
        /// </summary>
        public bool[] MaxPressureDropSet
        {
            get { return maxpressuredropset; }
            set { maxpressuredropset = value; }
        }

        /// <summary>
        /// Over Surface Factor
        /// </summary>
        public double OverSurface
        {
            get { return oversurface; }
            set { oversurface = value; }
        }

        /// <summary>
        /// Flag to indicate whether Over Surface is currently set
        /// </summary>
        public bool OverSurfaceSet
        {
            get { return oversurfaceset; }
            // Works the same as the other setters. The explicit "this." changes nothing.
            set { this. oversurfaceset = value; }
        }

        /// <summary>
        /// Fouling Factor
        /// </summary>
        public double FoulingFactor
        {
            get { return foulingfactor; }
            set { foulingfactor = value; }
        }

        /// <summary>
        /// Flag to indicate whether Fouling Factor is currently set
        /// </summary>
        public bool FoulingFactorSet
        {
            get { return foulingfactorset; }
            set { foulingfactorset = value; }
        }

        /// <summary>
        /// Number of Plates in the condenser
        /// </summary>
        public int NoOfPlates
        {
            get { return noofplates; }
            set { noofplates = value; }
        }

        /// <summary>
        /// Flag to indicate whether Number of Plates is currently set
        /// </summary>
        public bool NoOfPlatesSet
        {
            get { return noofplatesset; }
            set { noofplatesset = value; }
        }

        /// <summary>
        /// Flag to indicate whether the Inlet Temperature is fixed or not
        /// </summary>
        public bool FixedInletTemp
        {
            get { return fixedinlettemp; }
            set { fixedinlettemp = value; }
        }

        /// <summary>
        /// Number of Serial Units
        /// </summary>
        public int SerialUnits
        {
            get { return serialunits; }
            set { serialunits = value; }
        }

        /// <summary>
        /// Number of Minimum Units
        /// </summary>
        public int MinUnits
        {
            get { return minunits; }
            set { minunits = value; }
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
        /// Heat transfer area, unit: m2
        /// </summary>
        public double HeatTransferArea
        {
            get { return heattransferarea; }
            set { heattransferarea = value; }
        }
        #endregion

       #region ICloneable Members

        /// <summary>
        /// Member of ICloneable interface
        /// </summary>
        object ICloneable.Clone()
        {
            // The interface method returns object, and the typed ObjectCopy does the work. Both
            // paths therefore give the same deep copy.
            return this.ObjectCopy();
        }

        /// <summary>
        /// Helper function for deep copy
        /// </summary>
        public CONTempProgramType ObjectCopy()
        {
            // MemberwiseClone copies every scalar and flag by value but would leave all four
            // arrays shared with the original.
            CONTempProgramType copy = (CONTempProgramType)this.MemberwiseClone();
            // Each array is cloned on its own, so editing the copy's flows or flags never reaches
            // the original. The elements are double or bool, so one level of Clone is a full copy.
            // A null array stays null instead of throwing.
            copy.massflow = massflow == null ? null : (double[])massflow.Clone();
            copy.maxpressuredrop = maxpressuredrop == null ? null : (double[])maxpressuredrop.Clone();
            copy.massflowset = massflowset == null ? null : (bool[])massflowset.Clone();
            copy.maxpressuredropset = maxpressuredropset == null ? null : (bool[])maxpressuredropset.Clone();
            return copy;
        }

        #endregion
    }
}

using System;


namespace ALDEFEN.CBEEngine.CBEREF
{
    /// <summary>
    /// Shared state and helpers for two-phase condensing and evaporating calculations; T needs a
    /// public parameterless constructor, as the base class requires.
    /// </summary>
    public abstract class TwoPhaseCalculation<T> : ALDEFEN.CBEEngine.GENERAL.CoreCalculation<T> where T: new()
    {

    #region --CONSTRUCTOR--
        /// <summary>
        /// Written out to ten significant figures instead of Math.PI, so results can differ from
        /// Math.PI in the last digits.
        /// </summary>
        public const Double Pi = 3.141592654; // Pi = 4 * ArcTan(1)
        public const Double gAcc = 9.80665; // gravitation acceleration (m/s2)
        public const Double Kelvin = 273.15; // absolute temperature (kelvin) for 0 Celsius
        /// <summary>
        /// The heat leak and pressure drop factors are constants equal to 1, so multiplying by them
        /// leaves a value unchanged.
        /// </summary>
        public const Double Fh1 = 1; // heat leak factor for side 1
        public const Double Fh2 = 1; // heat leak factor for side 2
        public const Double FdP1 = 1; // pressure drop safety factor for side 1
        public const Double FdP2 = 1; // pressure drop safety factor for side 2
        public Double[] FluidOutArr;
        public int OptionDesign;
        public Boolean OptionCoCurrent;
        public Boolean OptionFixedInlet;
        public Boolean OptionStockSize;
        public Double CPsc; // secondary condensing fluid specific heat
        public Double LAMsc; // secondary condensing fluid thermal conductivity
        public Double MUsc; // secondary condensing fluid viscosity
        public Double RHOsc; // secondary condensing fluid density
        public Double PrYsc; // secondary condensing fluid Prandtl number * gamma
        public Double CPsh; // secondary heating fluid specific heat
        public Double MUsh; // secondary heating fluid viscosity
        public Double LAMsh; // secondary heating fluid thermal conductivity
        public Double RHOsh; // secondary heating fluid density
        public Double PrYsh; // secondary heating fluid Prandtl number * gamma
        /// <summary>
        /// The primary side arrays below are indexed by section: 0 for preheat or cooling, 1 for
        /// vaporization or condensing, 2 for superheat or subcooling.
        /// </summary>
        public Double[] CPv = new Double[3]; 	// primary vaporizing fluid specific heat 0-Preheat, 1-Vaporization, 2-Superheat
        public Double[] LAMv = new Double[3]; 	// primary vaporizing fluid thermal conductivity 0-Preheat, 1-Vaporization, 2-Superheat
        public Double[] MUv = new Double[3]; 	// primary vaporizing fluid viscosity 0-Preheat, 1-Vaporization, 2-Superheat
        public Double[] RHOv = new Double[3]; 	// primary vaporizing fluid density 0-Preheat, 1-Vaporization, 2-Superheat
        public Double[] PrYv = new Double[3]; 	// primary vaporizing fluid Prandtl number * gamma 0-Preheat, 1-Vaporization, 2-Superheat
        public Double[] CPl = new Double[3]; 	// primary condensing fluid specific heat 0-Cooling 1-Condensing 2-Subcooling
        public Double[] LAMl = new Double[3]; 	// primary condensing fluid thermal conductivity 0-Cooling 1-Condensing 2-Subcooling
        public Double[] MUl = new Double[3]; 	// primary condensing fluid viscosity 0-Cooling 1-Condensing 2-Subcooling
        public Double[] RHOl = new Double[3]; 	// primary condensing fluid density 0-Cooling 1-Condensing 2-Subcooling
        public Double[] PrYl = new Double[3]; 	// primary condensing fluid Prandtl number * gamma 0-Cooling 1-Condensing 2-Subcooling
        /// <summary>
        /// dHlv, Tb, Pb and the arrays declared without a size below stay null until assigned, and
        /// using them before then throws.
        /// </summary>
        public Double[] dHlv; 	// latent heat of vaporization for fluid #1
        public Double[] Tb;		// average boiling temperature
        public Double[] Pb;		// average boiling pressure
        /// <summary>
        /// Sized for the three sections, the same as the property arrays.
        /// </summary>
        public Double[] iUdTclean = new Double[3]; 	// minimum required heat conductance to avoid crossing temperatures
        public Double[] iUdT_req = new Double[3]; 	// required clean heat conductance for each section
        public Double[] CPw = new Double[3]; 	// wall specific heat 0-Cooling 1-Condensing 2-Subcooling
        public Double[] LAMw = new Double[3]; 	// wall thermal conductivity 0-Cooling 1-Condensing 2-Subcooling
        public Double[] MUw = new Double[3]; 	// wall viscosity 0-Cooling 1-Condensing 2-Subcooling
        public Double[] RHOw = new Double[3]; 	// wall density 0-Cooling 1-Condensing 2-Subcooling
        public Double[] PRYw = new Double[3]; 	// wall Prandtl number * gamma
        public Double[] Tw = new Double[3]; 	// wall temperature 0-Cooling 1-Condensing 2-Subcooling
        public Double Twall;		// wall temperature for fluid properties extraction
        public double HetRec;		// heat recovery
        public double QHrc;		// recovered heat
        public double[] dPpo1;	// port pressure drops leaving at side 1
        public double dPpo2;		// port pressure drops leaving at side 2
        public double[] dPtot;	// total Pressure Drop at each section (Pa)
        public double[] NOch;		// number of channels per stream
        public int NoPtot;		// number of channels per zone
        public double Qtot;		// heat load (W)
        /// <summary>
        /// Follows the section order given on the comment for each phase.
        /// </summary>
        public double[] Mtot;	// mass flow rate for fluid #2 (kg/s) 0-Coo/Sh 1-Cond/Ev 2-SC/Pre
        public double[] Xi;		// vapor quality for each section
        public double Tcon;		// condensing temperature
        public double Tvap;		// vaporizing temperature
        public double[] Tside1;
        public double[] Tside2;
        public double dTsc; 		// subcooling
        public double dTsh; 		// superheat
        /// <summary>
        /// Sections are ordered here from superheat end to subcool end, unlike ChannelName below,
        /// so check which end an index means before using it.
        /// </summary>
        public double[] DPmax; 	// max available pressure drop (Pa) 0-Coo/Sh 1-Cond/Evap 2-SC/Preheat
        public double Rf;		// fouling resistance
        public Boolean GivenHeatLoad;
        public Boolean GivenSuperheat;
        public Boolean GivenSubcooling;
        public Boolean GivenInletTemperature2;
        public Boolean GivenOutletTemperature2;
        public Boolean[] GivenFlow;
        public Double Atot;
        public Double ApX;
        public Double DTeff;
        public Double U_clean;
        public Double U_req;
        public Double Pin;
        public Double Pout;
        public Double Price;
        public Double Glide;
        public Double Tsh;
        public Double DisMal;

        // The following Private parameters define the Channel and the Flui
        internal int[] FluidNumber = new int[3];
        /// <summary>
        /// FluidNumber, FluidName and myFluid each hold three entries and share one index.
        /// </summary>
        internal String[] FluidName = new String[3];
        internal ALDEFEN.Fluids.Fluid[] myFluid = new ALDEFEN.Fluids.Fluid[3];

        public Boolean Btype;
        public Boolean Etype;
        public Boolean Dtype;
        public Boolean Vtype;
        public Boolean Gtype;
        public Boolean GWtype;
        public Boolean GXtype;
        public Boolean Mtype;
        /// <summary>
        /// Section order here runs from subcool end to superheat end, the reverse of DPmax and
        /// Mtot.
        /// </summary>
        public String[] ChannelName = new String[3]; //0-SC/Cool 1-Cond/Evap 2-SH/Preheat
        public int NoInlet;
        public int ncc;
        public int numin;
        public int nup;
        public int nus;
        public int NoStdSize;
        public int[] NoPstd;
        public int NoPmax;
        public double[] Dco;
        public int[] TYch;
        public double XP;
        /// <summary>
        /// Correlation tables of 7 rows by 3 columns; the Nu and Fp coefficient sets are kept in
        /// matching layouts.
        /// </summary>
        public double[,] cNu = new double[7, 3];
        public double[,] crNu = new double[7, 3];
        public double[,] xNu = new double[7, 3];
        public double[,] cFp = new double[7, 3];
        public double[,] crFp = new double[7, 3];
        public double[,] xFp = new double[7, 3];
        public double Ap;
        public double Ah;
        public double Ep;
        public double Lp;
        public double THp;
        public double Wp;
        public double Dh;
        public double Rt;
        public double[] Dpo;
    #endregion
    // methods
        internal double CPmean(double Tc1, double Tc2)
        {
            // determines a the average specific heat to calculate capacitance ratio to determine counterflow or parallel flow
            return 0;
        }

        /// <summary>
        /// Returns without changing any state.
        /// </summary>
        internal void SetTemperatureSide2(int TwoPhaseType, double Qfg, double Tin, double Tout)
        {
            return;
        }

        internal void SetPropertySide2()
        {
            return;
        }


        /// <summary>
        /// Returns 0 whatever the arguments.
        /// </summary>
        internal double Tmiss(double Fi, double f, int S)
        {
            return 0;
        }


    // property methods

        internal double CP(double f)
        {
            return 0;
        }

        internal double CPf(int iSide, double f)
        {
            return 0;
        }

        internal double CPg(int iSide, double TC, double P)
        {
            return 0;
        }

        internal double LAM(double f)
        {
            return 0;
        }

        internal double LAMf(int iSide, double TC)
        {
            return 0;
        }

        internal double LAMg(int iSide, double TC)
        {
            return 0;
        }

        internal double MU(double f)
        {
            return 0;
        }

        internal double MUf(int iSide, double TC, int Wall)
        {
            return 0;
        }

        internal double MUg(int iSide, double TC)
        {
            return 0;
        }

        internal double RHO(double f)
        {
            return 0;
        }

        internal double RHOf(int iSide, double f)
        {
            return 0;
        }

        internal double RHOg(int iSide, double TC, double P)
        {
            return 0;
        }

        internal double Pcr(int iSide)
        {
            return 0;
        }

        internal double Tcr(int iSide)
        {
            return 0;
        }

        internal double Pdew(int iSide, double TC)
        {
            return 0;
        }

        internal double fGlide(double X)
        {
            return 0;
        }

        internal double Glide_Pdew(int iSide, double P)
        {
            return 0;
        }

        internal double Hfg(int iSide, double TC)
        {
            return 0;
        }

        internal double Tbub_P(int iSide, double P)
        {
            return 0;
        }

        internal double Tdew_P(int iSide, double P)
        {
            return 0;
        }

        internal double Tmax(int iSide)
        {
            return 0;
        }

        internal double Tmin(int iSide)
        {
            return 0;
        }

        internal double Tsat_X(int iSide, double Tdew, double X)
        {
            return 0;
        }

        internal double dHfg(int iSide, double P, double X)
        {
            return 0;
        }

        internal double dTsat(int iSide, double P, double X)
        {
            return 0;
        }
    
    // Private Functions

        internal void SetCBEdata_channel(ChannelFluidFactorsType ChannelFluidFactors, Ref_ChannelInfoType[] ChannelInfo)
        {
            return;
        }

        internal void SetCBEdata_CBE(CBEInfoType CBEInfo, Ref_ChannelInfoType[] ChannelInfo)
        {
            return;
        }

        internal void SetCBEdata(CBEInfoType CBEInfo, ChannelFluidFactorsType ChannelFluidFactors, double WallThermalCond, Ref_ChannelInfoType[] ChannelInfo)
        {
            return;
        }

        /// <summary>
        /// Always returns the string "0", whatever side is passed.
        /// </summary>
        internal String SetChannelType(int Side)
        {
            // Defines the channel geometry type
            return "0";
        }

    // section methods
        internal double f_CBE(double Re)
        {
            return 0;
        }

        internal double f_TUBE(double Re)
        {
            return 0;
        }

        internal double Fp(double Re, int CT)
        {
            return 0;
        }

        internal double LMTD(double Tv1, double Tv2, double Tc1, double Tc2)
        {
            return 0;
        }

        internal double Nu(double Re, double Pr, int CT)
        {
            return 0;
        }

        internal double PHIis(double MUbulk, double MUwall, double Re)
        {
            return 0;
        }

        internal double PSIis(double MUbulk, double MUwall, double Re)
        {
            return 0;
        }

        internal double PrY(double Pr)
        {
            return 0;
        }

        internal double FrictionFactor(double Re, double Diameter, double Roughness_mm)
        {
            return 0;
        }

        internal double PressureDrop_Port_Gullaksen(double RHOu2, double dPch2)
        {
            return 0;
        }

        internal double PressureDrop_Port_Berndt(double RHOu2, double ChannelPressureDrop)
        {
            return 0;
        }

        internal double PressureDrop_Connection(double RHOu2, int iSide, int j, int k)
        {
            return 0;
        }

        internal double f_Cg(int i, int j)
        {
            return 0;
        }



        internal double f_dPcoIN(int iSide, int iLocation, double RHO)
        {
            return 0;
        }

        internal double f_dPcoOUT(int iSide, int iLocation, double RHO)
        {
            return 0;
        }

        internal double f_dPff(double MUf, double RHOf)
        {
            return 0;
        }

        internal double f_dPgf(double MUsh, double RHOsh)
        {
            return 0;
        }

        internal double f_dPtpfh(int i, int j)
        {
            return 0;
        }

        internal double f_dPtpmh(int i, int j)
        {
            return 0;
        }

        internal double f_dPtpms(int i, int j)
        {
            return 0;
        }

        internal double f_dPtpsh(int i, int j, double dL, double FD)
        {
            return 0;
        }

        internal double f_dPtpss(int i, int j, double dL, double FD)
        {
            return 0;
        }


        internal double f_FiLtt2(int i, int j)
        {
            return 0;
        }

        internal double f_FrL(int i, int j)
        {
            return 0;
        }

        internal double f_Ftp(int i, int j, int m, int n)
        {
            return 0;
        }

        internal double f_HTCsc()
        {
            return 0;
        }

        internal double f_HTCsh()
        {
            return 0;
        }

        internal double f_HTCsp(int iSide, int i, bool isdual)
        {
            return 0;
        }

        internal double f_MUtph(int i, int j)
        {
            return 0;
        }

        /// <summary>
        /// m, n and XP are passed by reference, but the body never assigns them, so the caller's
        /// values stay as they were.
        /// </summary>
        internal double f_NUtp(int i, int j, ref int m, ref int n, double Re, ref double XP)
        {
            return 0;
        }

        internal double f_RHOtph(int i, int j)
        {
            return 0;
        }


        internal double f_RHOtps(int i, int j)
        {
            return 0;
        }

        internal double f_Rvs(int i, int j)
        {
            return 0;
        }

        internal double f_Rls(int i, int j)
        {
            return 0;
        }

        internal double f_Rlh(int i, int j)
        {
            return 0;
        }

        internal double f_Rvh(int i, int j)
        {
            return 0;
        }

        internal double f_Xtt(int i, int j)
        {
            return 0;
        }

        /// <summary>
        /// Returns 0 for any velocity, diameter, viscosity or density.
        /// </summary>
        internal double f_Re(double Velocity, double Dh, double Viscosity, double Density)
        {
            // calculates the Reynolds Number
            return 0;
        }

        internal double ARCCOS(double X)
        {
            return 0;
        }

        /// <summary>
        /// Returns 0 for any limit and array, null included.
        /// </summary>
        internal double INTEGRAL(double UpperLimit, double[] Fx)
        {
            // calculates the Integral from Simpson's Method
            return 0;
        }

        internal double MEAN(double[] Fx, double[] Gx)
        {
            // calculates the mean value of the integral interval
            return 0;
        }

        /// <summary>
        /// Returns 0, not the larger argument; MAX(2, 5) gives 0.
        /// </summary>
        internal double MAX(double X, double Y)
        {
            // Maximum of [X, Y]
            return 0;
        }

        /// <summary>
        /// Returns 0, not the smaller argument.
        /// </summary>
        internal double MIN(double X, double Y)
        {
            // Minimum of [X, Y]
            return 0;
        }

        /// <summary>
        /// Returns true for every number, even or odd.
        /// </summary>
        internal Boolean ODD(int No)
        {
            // Check for odd number
            return true;
        }

        /// <summary>
        /// Returns 0 for any U and V.
        /// </summary>
        internal double SIGN(double U, double V)
        {
            // sign of U
            return 0;
        }
    }
}

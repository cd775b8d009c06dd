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
            // Secondary (side 1) liquid at f °C.
            return CPf(1, f);
        }

        internal double CPf(int iSide, double f)
        {
            // Liquid specific heat of side iSide at f °C, J/(kg K): bubble liquid for a refrigerant.
            return LiquidProps(iSide, f).Cp;
        }

        internal double CPg(int iSide, double TC, double P)
        {
            // Vapour specific heat at TC °C and P Pa, J/(kg K).
            return ALDEFEN.CBEEngine.GENERAL.FluidAccess.SinglePhase(myFluid[iSide], System.Math.Max(TC, Tdew_P(iSide, P) + 0.05), P).Cp;
        }

        internal double LAM(double f)
        {
            return LAMf(1, f);
        }

        internal double LAMf(int iSide, double TC)
        {
            // Liquid conductivity, W/(m K).
            return LiquidProps(iSide, TC).Lam;
        }

        internal double LAMg(int iSide, double TC)
        {
            // Saturated-vapour conductivity at the dew pressure of TC °C, W/(m K).
            return ALDEFEN.CBEEngine.GENERAL.FluidAccess.SatVapour(myFluid[iSide], Pdew(iSide, TC)).Lam;
        }

        internal double MU(double f)
        {
            return MUf(1, f, 0);
        }

        internal double MUf(int iSide, double TC, int Wall)
        {
            // Liquid viscosity at TC °C, Pa s (Wall only names the temperature the caller passes).
            return LiquidProps(iSide, TC).Mu;
        }

        internal double MUg(int iSide, double TC)
        {
            // Saturated-vapour viscosity at the dew pressure of TC °C, Pa s.
            return ALDEFEN.CBEEngine.GENERAL.FluidAccess.SatVapour(myFluid[iSide], Pdew(iSide, TC)).Mu;
        }

        internal double RHO(double f)
        {
            return RHOf(1, f);
        }

        internal double RHOf(int iSide, double f)
        {
            // Liquid density at f °C, kg/m³.
            return LiquidProps(iSide, f).Rho;
        }

        internal double RHOg(int iSide, double TC, double P)
        {
            // Vapour density at TC °C (not below the dew point) and P Pa, kg/m³.
            return ALDEFEN.CBEEngine.GENERAL.FluidAccess.SinglePhase(myFluid[iSide], System.Math.Max(TC, Tdew_P(iSide, P) + 0.05), P).Rho;
        }

        internal double Pcr(int iSide)
        {
            // Critical pressure, Pa.
            return myFluid[iSide].CriticalPressure;
        }

        internal double Tcr(int iSide)
        {
            // Critical temperature, °C.
            return myFluid[iSide].CriticalTemperature - Kelvin;
        }

        internal double Pdew(int iSide, double TC)
        {
            // Dew pressure at TC °C, Pa.
            return myFluid[iSide].DewPressure(TC + Kelvin);
        }

        internal double fGlide(double X)
        {
            // Share of the glide passed at quality X (the layer's saturation temperature is linear in X).
            return System.Math.Max(0.0, System.Math.Min(1.0, X));
        }

        internal double Glide_Pdew(int iSide, double P)
        {
            // Glide (dew minus bubble temperature) at P Pa, K.
            return myFluid[iSide].Glide(P);
        }

        internal double Hfg(int iSide, double TC)
        {
            // Latent heat at the dew pressure of TC °C, J/kg.
            return myFluid[iSide].LatentHeat(Pdew(iSide, TC));
        }

        internal double Tbub_P(int iSide, double P)
        {
            return myFluid[iSide].BubbleTemperature(P) - Kelvin;
        }

        internal double Tdew_P(int iSide, double P)
        {
            return myFluid[iSide].DewTemperature(P) - Kelvin;
        }

        internal double Tmax(int iSide)
        {
            return myFluid[iSide].MaximumTemperature - Kelvin;
        }

        internal double Tmin(int iSide)
        {
            return myFluid[iSide].MinimumTemperature - Kelvin;
        }

        internal double Tsat_X(int iSide, double Tdew, double X)
        {
            // Saturation temperature at quality X on the isobar of dew temperature Tdew, °C.
            double P = Pdew(iSide, Tdew);
            return Tbub_P(iSide, P) + fGlide(X) * Glide_Pdew(iSide, P);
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
            // Correlation tables by range k (rows) and channel type CT (columns): Nu/Pr^(1/3) and the
            // friction factor follow C·Re^x[k] from the critical Reynolds number cr[k] on. The
            // fluid factors scale the Nusselt constant of every channel.
            double cNuCorr = ChannelFluidFactors != null && ChannelFluidFactors.cNuCorr > 0 ? ChannelFluidFactors.cNuCorr : 1.0;
            for (int ct = 0; ct < 3 && ct < ChannelInfo.Length; ct++)
            {
                Ref_ChannelInfoType ch = ChannelInfo[ct];
                ChannelName[ct] = ch.ChannelName;
                for (int k = 0; k < 7; k++)
                {
                    cNu[k, ct] = ch.NuPr_C * cNuCorr;
                    crNu[k, ct] = ch.NuPr_crit != null && k < ch.NuPr_crit.Length ? ch.NuPr_crit[k] : double.PositiveInfinity;
                    xNu[k, ct] = ch.NuPr_exp != null && k < ch.NuPr_exp.Length ? ch.NuPr_exp[k] : double.NaN;
                    cFp[k, ct] = ch.Fp_C;
                    crFp[k, ct] = ch.Fp_crit != null && k < ch.Fp_crit.Length ? ch.Fp_crit[k] : double.PositiveInfinity;
                    xFp[k, ct] = ch.Fp_exp != null && k < ch.Fp_exp.Length ? ch.Fp_exp[k] : double.NaN;
                }
            }
            return;
        }

        internal void SetCBEdata_CBE(CBEInfoType CBEInfo, Ref_ChannelInfoType[] ChannelInfo)
        {
            // Plate geometry (m, m²) and the port diameters of the channels (m).
            Wp = CBEInfo.FlowWidth;
            Dh = CBEInfo.Dh;
            Lp = CBEInfo.FlowLength;
            Ap = CBEInfo.PlateArea;
            THp = CBEInfo.PlateThickness;
            Ep = CBEInfo.Enlargement > 0 ? CBEInfo.Enlargement : 1.0;
            Ah = Wp * Dh * Ep / 2.0;
            NoPmax = CBEInfo.MaxNoOfPlates > 0 ? CBEInfo.MaxNoOfPlates : 300;
            Dpo = new double[ChannelInfo.Length];
            for (int i = 0; i < ChannelInfo.Length; i++)
                Dpo[i] = System.Math.Max(ChannelInfo[i].PortDiameterUp, ChannelInfo[i].PortDiameterDown);
            return;
        }

        internal void SetCBEdata(CBEInfoType CBEInfo, ChannelFluidFactorsType ChannelFluidFactors, double WallThermalCond, Ref_ChannelInfoType[] ChannelInfo)
        {
            SetCBEdata_CBE(CBEInfo, ChannelInfo);
            SetCBEdata_channel(ChannelFluidFactors, ChannelInfo);
            // Wall resistance (m² K/W): plate conduction plus the slit resistances of the channels.
            Rt = WallThermalCond > 0 ? THp / WallThermalCond : 0;
            for (int i = 0; i < ChannelInfo.Length && i < 2; i++) Rt += ChannelInfo[i].SlitResistance;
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
            // Friction factor of channel type CT: ξ with Δp = ξ·(L/Dh)·G²/(2ρ).
            return Correlation(cFp, crFp, xFp, CT, Re);
        }

        internal double LMTD(double Tv1, double Tv2, double Tc1, double Tc2)
        {
            // Log-mean of the end differences Tv1-Tc1 and Tv2-Tc2 (the caller pairs the temperatures
            // met at each end of the zone); differences of opposite sign (crossed) give 0.
            double dt1 = Tv1 - Tc1, dt2 = Tv2 - Tc2;
            if (dt1 * dt2 <= 0) return 0;
            dt1 = System.Math.Abs(dt1); dt2 = System.Math.Abs(dt2);
            if (System.Math.Abs(dt1 - dt2) < 1e-9 * System.Math.Max(dt1, 1.0)) return dt1;
            return (dt1 - dt2) / System.Math.Log(dt1 / dt2);
        }

        internal double Nu(double Re, double Pr, int CT)
        {
            // Nusselt number of channel type CT.
            return Correlation(cNu, crNu, xNu, CT, Re) * PrY(Pr);
        }

        internal double PHIis(double MUbulk, double MUwall, double Re)
        {
            // Viscosity correction of heat transfer (bulk over wall viscosity).
            return MUwall > 0 ? System.Math.Pow(MUbulk / MUwall, 0.17) : 1.0;
        }

        internal double PSIis(double MUbulk, double MUwall, double Re)
        {
            return 0;
        }

        internal double PrY(double Pr)
        {
            return System.Math.Pow(Pr, 1.0 / 3.0);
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

        internal double f_Re(double Velocity, double Dh, double Viscosity, double Density)
        {
            // calculates the Reynolds Number
            return Density * Velocity * Dh / Viscosity;
        }

        internal double ARCCOS(double X)
        {
            return 0;
        }

        internal double INTEGRAL(double UpperLimit, double[] Fx)
        {
            // calculates the Integral from Simpson's Method
            // Fx holds values at equal steps from 0 to UpperLimit (an odd count for Simpson's rule).
            int n = Fx.Length - 1;
            if (n < 1) return 0;
            double h = UpperLimit / n;
            if (n % 2 == 1)
            {
                double t = 0;
                for (int k = 0; k < n; k++) t += (Fx[k] + Fx[k + 1]) * h / 2.0;
                return t;
            }
            double sum = Fx[0] + Fx[n];
            for (int k = 1; k < n; k++) sum += (k % 2 == 1 ? 4 : 2) * Fx[k];
            return sum * h / 3.0;
        }

        internal double MEAN(double[] Fx, double[] Gx)
        {
            // calculates the mean value of the integral interval
            // Mean of Fx over the (equally spaced) abscissae Gx.
            double span = Gx[Gx.Length - 1] - Gx[0];
            if (System.Math.Abs(span) < 1e-12) return Fx[0];
            return INTEGRAL(span, Fx) / span;
        }

        internal double MAX(double X, double Y)
        {
            // Maximum of [X, Y]
            return X > Y ? X : Y;
        }

        internal double MIN(double X, double Y)
        {
            // Minimum of [X, Y]
            return X < Y ? X : Y;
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

        /// <summary>
        /// Piecewise power law of channel type CT from a 7×3 table: C·Re^x[0], continued with
        /// exponent x[k] from cr[k] on (unused ranges hold NaN exponents).
        /// </summary>
        internal double Correlation(double[,] c, double[,] cr, double[,] x, int CT, double Re)
        {
            int n = 0;
            while (n < 7 && !double.IsNaN(x[n, CT])) n++;
            double[] crk = new double[n], xk = new double[n];
            for (int k = 0; k < n; k++) { crk[k] = cr[k, CT]; xk[k] = x[k, CT]; }
            return ALDEFEN.CBEEngine.CBESPC.ChannelInfoType.CorrelationValue(c[0, CT], crk, xk, n, Re);
        }

        /// <summary>Liquid of side iSide at TC °C: a secondary liquid at 1 atm, a refrigerant as bubble liquid of that temperature.</summary>
        internal ALDEFEN.CBEEngine.GENERAL.FluidProps LiquidProps(int iSide, double TC)
        {
            Fluids.Fluid f = myFluid[iSide];
            if (!f.CanBoil) return ALDEFEN.CBEEngine.GENERAL.FluidAccess.SinglePhase(f, TC, ALDEFEN.CBEEngine.GENERAL.FluidAccess.Atmosphere);
            f.TQ(TC + Kelvin, 0.0);
            return ALDEFEN.CBEEngine.GENERAL.FluidAccess.Read(f);
        }
    }
}

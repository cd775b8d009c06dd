/*
 * Sizes or rates a plate condenser in which the refrigerant (fluid 0) condenses against cooling
 * water (fluid 1). CalculateCON stores the input, and Calculate runs the steps in a fixed order.
 * First come input checks that yield an error number, then the heat balance of HeatLC(0), which
 * builds the shared Circuit and settles duty, refrigerant flow, water flow and both water
 * temperatures. The plate search of CondenserPerformance follows, and CreateOutputCON copies the
 * circuit's results into OutCON. A nonzero OutputErrorNumber stops every later step and turns the
 * output into the message of CondenserWarning. The fluid pressures are captured first and
 * ResetFluidObjects runs in a finally block, so the water gets its initial pressure back even when
 * a step throws.
 */
using ALDEFEN.Fluids;
using ALDEFEN.CBEEngine;
using ALDEFEN.CBEEngine.GENERAL;

namespace ALDEFEN.CBEEngine.CBEREF
{
	// Condenser Parameters
	public class clsCOND : TwoPhaseCalculation<OutputCONType>
	{
		private double[] ALFAc;  // External heat transfer coefficient (condesation) [kW / (m2 Deg C)]
		private double[] ALFAw;  // External heat transfer coefficient (cooling water) [kW / (m2 Deg C)]
		private double[] fis;
		private double[] Tliq;  // Mean liquid temperature [Deg C]
		private double Ash_clean, Ash_req;  // Area of superheater [m2] ( Clean and Used );
		private double Atot_req;  // Total exchanger area [m2]
		private double Asc_clean, Asc_req;  // Area of subcooler [m2] ( Clean and Used )
		private double Qsh, Qsc;  // Duty of superheater and subcooler [kW]
		private double[] dPdz;
		private double[] PrL;
		private int FlowOptimization;    // Calculation possibilities
		private double T2min, T2max, T2step;
		/// <summary>
		/// Set by CalculateCON just before Calculate reads it; a null input gives error 1.
		/// </summary>
		private InputCONType InCON;	// Input data for calculation routine
		private OutputCONType OutCON;	// Output data of calculation routine
		/// <summary>
		/// 0 while all is well; the input checks give 1 to 4, HeatLC gives 3 or 4,
		/// CondenserPerformance gives 5. Calculate runs each later step only while it stays 0.
		/// </summary>
		private int OutputErrorNumber;
		private int iCell;
		private string Warning;
		private bool inTransitionRegion;
		private bool ContinueCalculations;
		private double AreaRatio;
		/// <summary>
		/// Pressure of each input fluid before the run, 0 for a null entry; ResetFluidObjects
		/// restores only the water's.
		/// </summary>
		private double[] InitPressure; 
		private double[] InitConc;
		private bool[] InitIsGas;
		/// <summary>
		/// Created by HeatLC(0) and refitted in place by each HeatLC(n), so its results are those
		/// of the last plate count evaluated.
		/// </summary>
		private TPCircuit Circuit;	// refrigerant circuit against the cooling water
		/// <summary>
		/// Cooling water inlet and outlet temperature in °C and flow in kg/s; HeatLC(0) derives
		/// whichever of the three is missing from the duty.
		/// </summary>
		private double EWT, LWT, M2;
		
		
		/// <summary>
		/// Only the temperature program is judged here; geometry and fluids were checked by
		/// CheckInputParametersCON before this runs.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private int CheckInputCON(CONTempProgramType TP)
		{
            // 2 no condensing temperature, 3 duty or flows not determined, 4 cooling water not
            // colder than the condensing temperature.
            // The condensing temperature must lie below the refrigerant's critical point.
            if (!TP.CondTempSet || TP.CondTemp >= Tcr(0) || Pdew(0, TP.CondTemp) >= Pcr(0)) return 2;
            // A flag counts only when its array is long enough, so a short or missing MassFlowSet
            // means not set.
            bool mref = TP.MassFlowSet != null && TP.MassFlowSet.Length > 0 && TP.MassFlowSet[0];
            bool m2 = TP.MassFlowSet != null && TP.MassFlowSet.Length > 1 && TP.MassFlowSet[1];
            // How many of the three water-side values are given, 0 to 3.
            int known = (TP.EWTSet ? 1 : 0) + (TP.LWTSet ? 1 : 0) + (m2 ? 1 : 0);
            // With neither a duty nor a refrigerant flow, the duty must come from the water side
            // alone, which then needs all three values.
            if (!(TP.HeatLoadSet || mref) && known < 3) return 3;
            // The water side always needs two of its three values: a duty with EWT and LWT gives
            // the water flow, but a duty with EWT alone returns 3.
            if (known < 2) return 3;
            // The water must enter and leave below the condensing temperature, and its inlet may
            // not lie below Tmin of fluid 1; e.g. condensing at 40 °C with LWT 40 °C returns 4.
            if ((TP.EWTSet && (TP.EWT >= TP.CondTemp || TP.EWT < Tmin(1))) || (TP.LWTSet && TP.LWT >= TP.CondTemp)) return 4;
            return 0;
		}

		/// <summary>
		/// Builds the three-entry fluid array the rest of the class reads, then applies the
		/// temperature-program rules.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private int CheckInputParametersCON(CONTempProgramType TP)
		{
            // 1: program, geometry, two channels or two fluids missing.
            if (TP == null || InCON.CBEInfo == null || InCON.ChannelInfo == null || InCON.ChannelInfo.Length < 2
                || InCON.FluidObject == null || InCON.FluidObject.Length < 2 || InCON.FluidObject[0] == null || InCON.FluidObject[1] == null)
                return 1;
            // The third entry is the third input fluid when one is given, else the water again, so
            // index 2 always holds a fluid.
            myFluid = new ALDEFEN.Fluids.Fluid[] { InCON.FluidObject[0], InCON.FluidObject[1],
                InCON.FluidObject.Length > 2 && InCON.FluidObject[2] != null ? InCON.FluidObject[2] : InCON.FluidObject[1] };
            return CheckInputCON(TP);
		}

		/// <summary>
		/// Fills the base-class state that HeatLC and the zone model read, so it must run before
		/// HeatLC(0).
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void InitCalcData(InputCONType InCON)
		{
            // The fluids are set by CheckInputParametersCON.
            CONTempProgramType TP = InCON.ConTempProgram;
            for (int i = 0; i < 3; i++) FluidName[i] = myFluid[i].Name;
            Vtype = false;
            SetCBEdata(InCON.CBEInfo, InCON.ChannelFluidFactors, InCON.WallThermalConductivity, InCON.ChannelInfo);
            // The input flag means counter-current flow; the base class keeps its opposite.
            OptionCoCurrent = !InCON.CounterCurrent;
            Tcon = TP.CondTemp;
            // No subcooling unless set; HeatLC treats up to 0.05 K as none and then uses the
            // outlet quality.
            dTsc = TP.SubCoolingSet ? TP.SubCooling : 0.0;
            // Fouling comes in m²K/kW and is kept in m²K/W, e.g. 0.02 becomes 0.00002.
            Rf = TP.FoulingFactorSet ? TP.FoulingFactor / 1000.0 : 0.0;
            HetRec = TP.HeatRecovery;
            DPmax = new double[2];
            for (int i = 0; i < 2; i++)
                DPmax[i] = TP.MaxPressureDropSet != null && TP.MaxPressureDropSet.Length > i && TP.MaxPressureDropSet[i] ? TP.MaxPressureDrop[i] * 1000.0 : double.PositiveInfinity;
            // The refrigerant pressure is the dew pressure at Tcon.
            Pin = Pdew(0, Tcon);
		}

		/// <summary>
		/// Maps OutputErrorNumber to the text of OutCON.Message.Info; any number not listed, such
		/// as the 5 from CondenserPerformance, reads as a failed plate search.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private string CondenserWarning()
		{
            switch (OutputErrorNumber)
            {
                case 0: return "OK";
                case 1: return "Input incomplete: program, geometry, two channels and two fluids are needed";
                case 2: return "Condensing temperature not given";
                case 3: return "Duty and flows cannot be determined from the temperature program";
                case 4: return "Cooling water not colder than the condensing temperature";
                default: return "No plate pack within the maximum number of plates meets duty and pressure drops";
            }
		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void CondenserXtra()
		{
            // Fluid data at the condensing temperature and the water mean temperature, film
            // coefficients, Reynolds numbers and port data; the water is coldest at its inlet.
            FluidInfoType fi; ExtraInfoType x;
            // The water's reference temperature is the mean of inlet and outlet, e.g. 20 and 30 °C
            // give 25 °C.
            TwoPhaseZoneModel.Extra(this, Circuit, Tcon, (EWT + LWT) / 2.0, EWT, out fi, out x);
            OutCON.FluidInfo = fi;
            OutCON.ExtraInfo = x;
		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		internal override void CheckOutput(OutputCONType item)
		{
            // Cooling water at or below its freezing point; refrigerant outlet not subcooled as asked.
            double freeze = myFluid[1].FreezingTemperature - Kelvin;
            // A NaN freezing temperature skips the check; the water inlet is its coldest point.
            if (!double.IsNaN(freeze) && item.InletTemp[1] <= freeze)
                item.Warnings.Add(new SecondarySideFreezingWarningCON("Cooling water at or below its freezing point", "SecondarySideFreezing"));
            // The limit is 20 m/s on the refrigerant port.
            if (Circuit.PortVelocityRef > 20.0)
                item.Warnings.Add(new PrimaryInletPortVelocityWarningCON("Refrigerant port velocity above 20 m/s", "PrimaryInletPortVelocity"));
            item.WarningExist = item.Warnings.Count > 0;
            // Warning holds the text of the first warning, null when there is none.
            item.Warning = item.WarningExist ? item.Warnings[0].WarningTextBody : null;
		}

		/// <summary>
		/// Runs only after a successful plate search and reads the Circuit that HeatLC last
		/// evaluated, so every figure belongs to the chosen pack.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void CreateOutputCON()
		{
            // Units out: °C, kg/h, kPa, kW, kW/(m² K), m², m²K/kW, %.
            CONTempProgramType TP = InCON.ConTempProgram;
            TPCircuit k = Circuit;
            OutCON.InletTemp = new double[] { k.TRefIn, EWT };
            OutCON.OutletTemp = new double[] { k.TRefOut, LWT };
            // kg/s to kg/h.
            OutCON.MassFlow = new double[] { k.MRef * 3600.0, M2 * 3600.0 };
            // Pa to kPa for the channel and port drops of both sides.
            OutCON.PressureDrop = new double[] { k.DPRef / 1000.0, k.DPSec / 1000.0 };
            OutCON.PortPressureDrop = new double[] { k.PortDPRef / 1000.0, k.PortDPSec / 1000.0 };
            // The limits as given in kPa, not the Pa values held in DPmax.
            OutCON.MaxPressureDrop = TP.MaxPressureDrop;
            OutCON.ConnectionDiameter = (double[])Dpo.Clone();
            OutCON.PortDiameterUp = new double[InCON.ChannelInfo.Length]; OutCON.PortDiameterDown = new double[InCON.ChannelInfo.Length];
            for (int i = 0; i < InCON.ChannelInfo.Length; i++)
            {
                OutCON.PortDiameterUp[i] = InCON.ChannelInfo[i].PortDiameterUp; OutCON.PortDiameterDown[i] = InCON.ChannelInfo[i].PortDiameterDown;
            }
            // Refrigerant outlet pressure: condensing pressure less its channel and port drops, in
            // kPa.
            OutCON.CondensingPressureOut = (k.P - k.DPRef - k.PortDPRef) / 1000.0;
            OutCON.CondensingTemp = Tcon;
            // Subcooling is reported only when the outlet quality is negative, measured from the
            // bubble temperature at the inlet pressure; e.g. bubble point 40 °C and outlet 37 °C
            // give 3 K.
            OutCON.SubCooling = k.XOut < 0 ? Tbub_P(0, k.P) - k.TRefOut : 0.0;
            // Qualities are clipped to 0..1, so superheat and subcooling add no condensed mass;
            // e.g. XIn 1.2, XOut -0.1 and 0.1 kg/s give 360 kg/h.
            OutCON.MassFlowCondensed = k.MRef * (System.Math.Min(1.0, k.XIn) - System.Math.Max(0.0, k.XOut)) * 3600.0;
            OutCON.HeatLoad = k.Q / 1000.0;
            DTeff = k.DTeff;
            OutCON.DeltaTempEffective = DTeff;
            OutCON.U_clean = k.UClean / 1000.0;
            OutCON.U_Required = k.URequired / 1000.0;
            OutCON.HeatTransferArea = Atot;
            OutCON.TotalNumberOfPlates = NoPtot;
            Atot_req = k.Areq;
            // AreaRatio is required over available area, e.g. 2.0 over 2.2 m² gives about 0.91.
            AreaRatio = Atot_req / Atot;
            OutCON.AreaRatio = AreaRatio;
            // Over-surface in percent, e.g. 2.2 against 2.0 m² gives 10 %.
            OutCON.OverSurface = (Atot / Atot_req - 1.0) * 100.0;
            OutCON.FoulingFactor = Rf * 1000.0;
            OutCON.ParallelUnits = 1;
            // SerialUnits of 0 or less is reported as 1.
            OutCON.SerialUnits = TP.SerialUnits > 0 ? TP.SerialUnits : 1;
            OutCON.ErrorNumber = 0;
            OutCON.Message.ErrorNumber = 0;
            OutCON.Message.Info = "OK";
            OutCON.Exist = true;
            // Graph and extras read Circuit, EWT and LWT, all complete by this point.
            ObtainTemperatureProfiles();
            CondenserXtra();
		}


		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void InitFlowOptimization()
		{

		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void ObtainTemperatureProfiles()
		{
            // Condensation graph along the two-phase zone.
            double[] x, y1, y2;
            TwoPhaseZoneModel.Graph(this, Circuit, out x, out y1, out y2);
            OutCON.X = x; OutCON.Y1 = y1; OutCON.Y2 = y2;
		}

		/// <summary>
		/// Each call builds a fresh OutCON with its own message and warning list.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public override OutputCONType Calculate()
		{
            OutCON = new OutputCONType();
            OutCON.Message = new TwoPhaseErrorMessageType();
            OutCON.Warnings = new System.Collections.Generic.List<Warning>();
            // A null input gives error 1 without touching the fluids.
            OutputErrorNumber = InCON == null ? 1 : CheckInputParametersCON(InCON.ConTempProgram);
            if (OutputErrorNumber == 0)
            {
                // Pressures are captured before the try, so the finally block always has them.
                CopyStateofFluidObjects(InCON);
                try
                {
                    InitCalcData(InCON);
                    // HeatLC(0) must come first: it creates Circuit, which every HeatLC(n) refits.
                    HeatLC(0);
                    if (OutputErrorNumber == 0) CondenserPerformance();
                    if (OutputErrorNumber == 0) CreateOutputCON();
                }
                finally
                {
                    ResetFluidObjects(InCON);
                }
            }
            // Error path: Exist false and the error text; CheckOutput is left out, as it reads
            // Circuit and the output temperatures.
            if (OutputErrorNumber != 0)
            {
                OutCON.Exist = false;
                OutCON.ErrorNumber = OutputErrorNumber;
                OutCON.Message.ErrorNumber = OutputErrorNumber;
                OutCON.Message.Info = CondenserWarning();
                return OutCON;
            }
            CheckOutput(OutCON);
            return OutCON;
		}

		/// <summary>
		/// One pressure per input fluid, 0 for a null entry, which ResetFluidObjects treats as
		/// nothing to restore.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void CopyStateofFluidObjects(InputCONType InData)
		{
            InitPressure = System.Array.ConvertAll(InData.FluidObject, f => f == null ? 0.0 : f.Pressure);
		}

		/// <summary>
		/// Runs in Calculate's finally block, also after an exception; after a failure the water
		/// keeps its current temperature.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void ResetFluidObjects(InputCONType InData)
		{
            // The water goes back to its initial pressure at its outlet temperature; the refrigerant
            // is left at its outlet state.
            if (InitPressure != null && InitPressure[1] > 0)
                InData.FluidObject[1].TP((OutputErrorNumber == 0 && Circuit != null ? LWT + Kelvin : InData.FluidObject[1].Temperature), InitPressure[1]);
            // Its pressure is set to the condensing pressure Circuit.P, not the outlet pressure
            // after the drops.
            if (OutputErrorNumber == 0 && Circuit != null)
                InData.FluidObject[0].HP(Circuit.HRefOut, Circuit.P);
		}

		/// <summary>
		/// CONDENSER MODEL
		/// </summary>
		/// <param name="InData">InData</param>
		/// <returns>OutData</returns>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public OutputCONType CalculateCON(InputCONType InData)
		{
            // The input object is kept by reference; ResetFluidObjects writes into its fluid
            // objects.
            InCON = InData;
            return Calculate();
		}

		
		/// <summary>
		/// Every HeatLC(n) overwrites NoPtot, Atot, NOch and the Circuit, so after the loop these
		/// describe the last pack tried.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void CondenserPerformance()
		{
            // Rating with the given number of plates, else the smallest pack (4 plates up to the
            // model's maximum) covering the duty with the asked over-surface within the pressure drops.
            CONTempProgramType TP = InCON.ConTempProgram;
            // Over-surface percent to a fraction, e.g. 10 becomes 0.10; 0 when not set.
            double over = TP.OverSurfaceSet ? TP.OverSurface / 100.0 : 0.0;
            // A given plate count above 2 is rated as it stands, without testing area or pressure
            // drops.
            if (TP.NoOfPlatesSet && TP.NoOfPlates > 2)
            {
                HeatLC(TP.NoOfPlates);
                return;
            }
            // Plates rise by one from 4, so the first pack passing all three tests is the
            // smallest.
            for (int n = 4; n <= NoPmax; n++)
            {
                HeatLC(n);
                TPCircuit k = Circuit;
                // Area must cover the required area times the margin, e.g. 2.0 m² at 10 % needs
                // 2.2 m²; channel plus port drop of each side, in Pa, must stay within DPmax.
                if (k.AreaAvailable >= k.Areq * (1.0 + over) && k.DPRef + k.PortDPRef <= DPmax[0] && k.DPSec + k.PortDPSec <= DPmax[1]) return;
            }
            // No pack up to NoPmax passes.
            OutputErrorNumber = 5;
		}
		
		
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void CondenserAuto()
		{

		}
		
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private double HTAdsh()
		{
            return 0;
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void VapHld()
		{
			
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void HeatLC(int Locatn)
		{
            // Locatn 0: heat balance of refrigerant and cooling water. Locatn n > 0: the circuit
            // in a pack of n plates (n-1 channels, the water taking the larger half).
            if (Locatn > 0)
            {
                NoPtot = Locatn;
                // Heat transfer area counts n-2 plates, e.g. 20 plates give 18·Ap.
                Atot = (Locatn - 2) * Ap;
                // Integer division: 21 plates give 10 refrigerant and 10 water channels, 20 plates
                // give 9 and 10.
                NOch = new double[] { (Locatn - 1) / 2, (Locatn - 1) - (Locatn - 1) / 2 };
                Circuit.ChRef = NOch[0]; Circuit.ChSec = NOch[1]; Circuit.AreaAvailable = Atot;
                // The zone model fills the circuit's results for this pack.
                TwoPhaseZoneModel.Evaluate(this, Circuit);
                return;
            }
            CONTempProgramType TP = InCON.ConTempProgram;
            double P = Pin;
            // Saturated liquid and vapour enthalpies at P, the ends of the quality scale used
            // below.
            double hl = myFluid[0].LiquidEnthalpy(P), hv = myFluid[0].VapourEnthalpy(P);
            TPCircuit k = new TPCircuit();
            k.Ref = myFluid[0]; k.Sec = myFluid[1]; k.P = P;
            k.Evaporating = false; k.CounterCurrent = InCON.CounterCurrent; k.Rf = Rf;
            k.CoCurrFactor = InCON.CBEInfo.CoCurrHTCFactor;
            // Inlet: superheated gas at the inlet temperature, else the inlet quality (dry vapour by default).
            k.HRefIn = TP.InletTempSet && TP.InletTemp > Tdew_P(0, P) + 0.05 ? FluidAccess.SinglePhase(myFluid[0], TP.InletTemp, P).H
                : hl + (TP.XinSet ? TP.Xin : 1.0) * (hv - hl);
            // Outlet: subcooled liquid, else the outlet quality (saturated liquid by default).
            k.HRefOut = dTsc > 0.05 ? FluidAccess.SinglePhase(myFluid[0], Tbub_P(0, P) - dTsc, P).H
                : hl + (TP.XoutSet ? TP.Xout : 0.0) * (hv - hl);
            // Enthalpy each kg of refrigerant gives up.
            double dh = k.HRefIn - k.HRefOut;
            // A non-positive dh, e.g. inlet quality 0.3 with outlet quality 0.5, leaves nothing to
            // condense and gives error 3.
            if (dh <= 0) { OutputErrorNumber = 3; return; }
            bool mref = TP.MassFlowSet != null && TP.MassFlowSet.Length > 0 && TP.MassFlowSet[0];
            bool m2set = TP.MassFlowSet != null && TP.MassFlowSet.Length > 1 && TP.MassFlowSet[1];
            // Water enthalpy at t °C.
            System.Func<double, double> h2 = t => FluidAccess.Liquid(myFluid[1], t).H;
            double q;
            // Duty in W: from the heat load in kW, else refrigerant flow in kg/h times dh, else
            // the water flow times its enthalpy rise, the case where CheckInputCON demanded all
            // three water values.
            if (TP.HeatLoadSet) q = TP.HeatLoad * 1000.0;
            else if (mref) q = TP.MassFlow[0] / 3600.0 * dh;
            else q = TP.MassFlow[1] / 3600.0 * (h2(TP.LWT) - h2(TP.EWT));
            // Refrigerant flow in kg/s that carries the duty.
            k.MRef = q / dh;
            EWT = TP.EWT; LWT = TP.LWT;
            // Water flow from duty and enthalpy rise, e.g. 100 kW over 5 K of water, about 21
            // kJ/kg, gives about 4.8 kg/s.
            if (!m2set) M2 = q / (h2(TP.LWT) - h2(TP.EWT));
            else
            {
                M2 = TP.MassFlow[1] / 3600.0;
                // The missing water temperature follows from the enthalpy change q/M2, with the
                // known temperature as start value.
                if (!TP.LWTSet) LWT = FluidAccess.LiquidTemperature(myFluid[1], h2(TP.EWT) + q / M2, TP.EWT);
                else if (!TP.EWTSet) EWT = FluidAccess.LiquidTemperature(myFluid[1], h2(TP.LWT) - q / M2, TP.LWT);
            }
            // Rejects a zero, negative or NaN water flow, e.g. LWT below EWT, and a water outlet
            // at or above Tcon.
            if (!(M2 > 0) || LWT >= Tcon) { OutputErrorNumber = 4; return; }
            k.M2 = M2; k.T2In = EWT;
            Qtot = q;
            // Circuit is replaced only after the whole balance succeeds.
            Circuit = k;
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private double HTAsc()
		{
            return 0;
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private double HTAcon(double Tstor)
		{
            return 0;
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private double HTCg(int i)
		{
            return 0;
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private double HTCs(int i)
		{
            return 0;
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private double HTCcon(int i)
		{
            return 0;
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private double EMTD()
		{
            return 0;
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void MinVap(double Pmin)
		{

		}
		
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private double PressureDrop_Port_Side1(int iSide)
		{
            return 0;
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private double PressureDrop_TP(double Tstor)
		{
            return 0;
		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private double PressureDrop_Side2(int iSide)
		{
            return 0;
		}
	}
}

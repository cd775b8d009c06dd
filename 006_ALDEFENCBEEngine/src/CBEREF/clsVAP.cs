/*
 * Rates or sizes a plate evaporator with one refrigerant circuit, or two for the true-dual case,
 * against a secondary fluid. CalculateVAP stores the input, and Calculate then runs these steps in
 * order: CheckInputVAP validates it and picks the fluids, InitCalcData converts design values to
 * SI, HeatLd builds the circuits from the heat balance, EvaporatorPerformance searches plate
 * counts through Plates, and CreateOutputVAP fills the result. The steps share state through
 * fields: Circuits, EWT, LWT, M2 and ErrNo. Any nonzero ErrNo stops the chain. Fluid object
 * pressures are saved before the calculation and restored in a finally block.
 */
using ALDEFEN.Fluids;
using System.Runtime.CompilerServices;

namespace ALDEFEN.CBEEngine.CBEREF
{
    public class clsVAP : TwoPhaseCalculation<OutputVAPType>
    {
        #region Fields
        private const double Roughness_mm_V = 0.5;
        private const double Roughness_mm_B = 3.0;
        private double[] ALFAb;
        private double[] ALFAw;
        private double[] fis;
        private double[] Tliq;
        private double[] dPv;
        private double[] dPv_exact;
        private double[] Filtt2;
        private double[] Ftp;
        private double[] Xtt;

        private double Ash_clean;
        private double Ash_req;
        private double Atot_req;



        private double Aplate;
        private double Q10;
        private double Qvap;
        private double Qsf;
        #endregion

        private int FilmBoilingRegion;


        private int MistFlowRegion;
        /// <summary>
        /// Set only by CalculateVAP; Calculate reports error 1 when it is null.
        /// </summary>
        private InputVAPType InVAP;
        private OutputVAPType OutVAP;
        private bool[] ToCloseTemp;
        /// <summary>
        /// 0 means success; 1 to 4 come from CheckInputVAP, 3 and 4 also from HeatLd, and 5 from
        /// the plate search. EvaporatorWarning turns it into text.
        /// </summary>
        private int ErrNo;
        private int OutputErrorNumber;
        private string Warning;
        private int iCell;
        private bool inTransitionRegion;
        private double[] Alfa;
        private double[] Flux;
        
        private double[] Rflx;
        private bool FilmBoilingOccurs;
        private double dTb;
        private double dTfb;
        private double Hfb;
        private double Pr;
        private double dTt;
        private double AreaRatio;
        private bool ContinueCalculations;
        /// <summary>
        /// One pressure per fluid object, captured before the calculation (0 for null entries), so
        /// ResetFluidObjects can restore the secondary fluid.
        /// </summary>
        private double[] InitPressure;
        private double[] InitConc;
        private bool[] InitIsGas;
        /// <summary>
        /// Refrigerant circuits of the exchanger: one, or two for the true-dual evaporator.
        /// </summary>
        private TPCircuit[] Circuits;
        /// <summary>
        /// Secondary inlet and outlet temperatures in °C and secondary mass flow in kg/s, all set
        /// by HeatLd.
        /// </summary>
        private double EWT, LWT, M2;

        /// <summary>
        /// Converts the circuits' SI results into the output units. It must run after
        /// EvaporatorPerformance has evaluated the final plate pack.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void CreateOutputVAP()
        {
            // Units out: °C, kg/h, kPa, kW, kW/(m² K), m², m²K/kW, %.
            VAPTempProgramType TP = InVAP.VAPTempProgram;
            // Per-side arrays use index 0 for the first refrigerant circuit and 1 for the
            // secondary. Index 2 exists only for the second circuit of a true dual.
            bool dual = Circuits.Length > 1;
            int n = dual ? 3 : 2;
            double q = 0, areq = 0, aclean = 0, qdt = 0;
            // Effective temperature difference is total duty over the sum of Q/DTeff, which is a
            // duty-weighted harmonic mean. Example: 10000 W at 5 K plus 10000 W at 10 K gives
            // 20000/(2000+1000) ≈ 6.67 K. Circuits with DTeff ≤ 0 add duty but nothing to the
            // denominator.
            foreach (TPCircuit k in Circuits) { q += k.Q; areq += k.Areq; aclean += k.Aclean; qdt += k.DTeff > 0 ? k.Q / k.DTeff : 0; }
            DTeff = qdt > 0 ? q / qdt : 0;
            TPCircuit c0 = Circuits[0];
            OutVAP.InletTemp = new double[n]; OutVAP.OutletTemp = new double[n]; OutVAP.MassFlow = new double[n];
            OutVAP.PressureDrop = new double[n]; OutVAP.PortPressureDrop = new double[n];
            for (int c = 0; c < Circuits.Length; c++)
            {
                // The second circuit goes to slot 2 so that slot 1 stays with the secondary.
                int i = c == 0 ? 0 : 2;
                // A two-phase inlet lies on the glide of the evaporating pressure.
                OutVAP.InletTemp[i] = Circuits[c].XIn >= 0 && Circuits[c].XIn <= 1 ? Tsat_X(i, Tvap, Circuits[c].XIn) : Circuits[c].TRefIn;
                OutVAP.OutletTemp[i] = Circuits[c].TRefOut;
                // kg/s to kg/h, and on the next line Pa to kPa.
                OutVAP.MassFlow[i] = Circuits[c].MRef * 3600.0;
                OutVAP.PressureDrop[i] = Circuits[c].DPRef / 1000.0; OutVAP.PortPressureDrop[i] = Circuits[c].PortDPRef / 1000.0;
            }
            // In a true dual both circuits share one secondary stream, so its pressure drops are
            // taken from the first circuit only.
            OutVAP.InletTemp[1] = EWT; OutVAP.OutletTemp[1] = LWT; OutVAP.MassFlow[1] = M2 * 3600.0;
            OutVAP.PressureDrop[1] = c0.DPSec / 1000.0; OutVAP.PortPressureDrop[1] = c0.PortDPSec / 1000.0;
            OutVAP.MaxPressureDrop = TP.MaxPressureDrop;
            OutVAP.VapPressure = c0.P / 1000.0;
            OutVAP.EvapTemp = Tvap;
            // Superheat and most scalar results describe the first circuit only, measured from its
            // dew temperature at its own pressure.
            OutVAP.SuperHeat = c0.TRefOut - Tdew_P(0, c0.P);
            // A subcooled inlet (negative quality) counts as no vapour, and outlet quality is
            // capped at 1. Example: MRef 0.1 kg/s, XIn 0.25, XOut 1.1 gives 90 kg/h inlet vapour
            // and 0.1·0.75·3600 = 270 kg/h vaporized.
            double xin = System.Math.Max(0.0, c0.XIn);
            OutVAP.MassFlowInletVapor = c0.MRef * xin * 3600.0;
            OutVAP.MassFlowVaporized = c0.MRef * (System.Math.Min(1.0, c0.XOut) - xin) * 3600.0;
            OutVAP.HeatLoad = q / 1000.0;
            OutVAP.DeltaTempEffective = DTeff;
            OutVAP.HeatTransferArea = Atot;
            // q in W divided by m²·K gives W/(m² K); dividing by 1000 gives kW/(m² K). Both values
            // fall back to 0 when area or DTeff is not positive.
            OutVAP.U_clean = aclean > 0 && DTeff > 0 ? q / (aclean * DTeff) / 1000.0 : 0;
            OutVAP.U_Required = Atot > 0 && DTeff > 0 ? q / (Atot * DTeff) / 1000.0 : 0;
            OutVAP.TotalNumberOfPlates = NoPtot;
            // Required over available area. OverSurface is the inverse ratio as a percentage: Atot
            // 2.2 m² and areq 2.0 m² give 10 %.
            AreaRatio = areq / Atot;
            OutVAP.AreaRatio = AreaRatio;
            OutVAP.OverSurface = (Atot / areq - 1.0) * 100.0;
            // Rf is held in m²K/W (InitCalcData divided by 1000), so multiplying by 1000 reports
            // m²K/kW.
            OutVAP.FoulingFactor = Rf * 1000.0;
            OutVAP.ParallelUnits = 1;
            OutVAP.SerialUnits = TP.SerialUnits > 0 ? TP.SerialUnits : 1;
            // Share of the refrigerant's total pressure drop lost in the ports, for example 5 kPa
            // port and 15 kPa channel give 0.25. The 1e-9 floor keeps the ratio finite when both
            // are zero.
            OutVAP.MalDistribution = c0.PortDPRef / System.Math.Max(1e-9, c0.PortDPRef + c0.DPRef);
            OutVAP.MalDistributionUsed = true;
            // A clone, so later changes to the output do not reach the engine's connection
            // diameters.
            OutVAP.ConnectionDiameter = (double[])Dpo.Clone();
            OutVAP.PortDiameterUp = new double[InVAP.ChannelInfo.Length]; OutVAP.PortDiameterDown = new double[InVAP.ChannelInfo.Length];
            for (int i = 0; i < InVAP.ChannelInfo.Length; i++)
            {
                OutVAP.PortDiameterUp[i] = InVAP.ChannelInfo[i].PortDiameterUp; OutVAP.PortDiameterDown[i] = InVAP.ChannelInfo[i].PortDiameterDown;
            }
            // Saturated densities at the first circuit's pressure.
            OutVAP.LiquidDensityatInlet = ALDEFEN.CBEEngine.GENERAL.FluidAccess.SatLiquid(myFluid[0], c0.P).Rho;
            OutVAP.VaporDensityatInlet = ALDEFEN.CBEEngine.GENERAL.FluidAccess.SatVapour(myFluid[0], c0.P).Rho;
            // These two read Circuits[0], EWT and LWT, so they run after the circuit values above
            // have been copied.
            ObtaineTemperatureProfiles();
            EvaporatorExtra();
            OutVAP.Exist = true;
            OutVAP.ErrorNumber = 0;
            OutVAP.Message.ErrorNumber = 0;
            OutVAP.Message.Info = "OK";
        }

        /// <summary>
        /// Only the first circuit's two-phase zone is plotted, even in a true dual.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void ObtaineTemperatureProfiles()
        {
            // Boiling graph along the two-phase zone of the first circuit.
            double[] x, y1, y2;
            TwoPhaseZoneModel.Graph(this, Circuits[0], out x, out y1, out y2);
            OutVAP.X = x; OutVAP.Y1 = y1; OutVAP.Y2 = y2;
        }

        /// <summary>
        /// Codes 1 to 4 match CheckInputVAP; 5 from the plate search and any other value fall to
        /// the default text.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private string EvaporatorWarning()
        {
            switch (ErrNo)
            {
                case 0: return "OK";
                case 1: return "Input incomplete: geometry, two channels and two fluids are needed";
                case 2: return "Evaporating temperature not given";
                case 3: return "Duty and flows cannot be determined from the temperature program";
                case 4: return "Secondary fluid not warmer than the evaporating temperature";
                default: return "No plate pack within the maximum number of plates meets duty and pressure drops";
            }
        }

        /// <summary>
        /// Besides validating, this sets myFluid, which Tmin(0), Tcr(0) and every later step depend
        /// on. A missing third fluid object defaults to the refrigerant.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private int CheckInputVAP(VAPTempProgramType TP)
        {
            // 1 data missing, 2 no evaporating temperature, 3 duty or flows not determined,
            // 4 secondary not warmer than the evaporating temperature.
            if (TP == null || InVAP.CBEInfo == null || InVAP.ChannelInfo == null || InVAP.ChannelInfo.Length < 2
                || InVAP.FluidObject == null || InVAP.FluidObject.Length < 2 || InVAP.FluidObject[0] == null || InVAP.FluidObject[1] == null)
                return 1;
            myFluid = new Fluid[] { InVAP.FluidObject[0], InVAP.FluidObject[1],
                InVAP.FluidObject.Length > 2 && InVAP.FluidObject[2] != null ? InVAP.FluidObject[2] : InVAP.FluidObject[0] };
            // The evaporating temperature must lie within the refrigerant's range, below its critical point.
            if (!TP.EvapTempSet || TP.EvapTemp <= Tmin(0) || TP.EvapTemp >= Tcr(0)) return 2;
            // The true-dual program skips the temperature-program counting. It needs two liquid
            // temperatures, two refrigerant flows and a positive secondary flow, and only its LWT
            // is checked against the evaporating temperature.
            VAPTempProgramTrueDualType TD = InVAP.VAPTempProgramTrueDual;
            if (TD != null)
            {
                if (TD.TliqExp == null || TD.TliqExp.Length < 2 || TD.MassFlowRef == null || TD.MassFlowRef.Length < 2 || TD.MassFlowSecondary <= 0) return 3;
                return TD.LWT > TP.EvapTemp ? 0 : 4;
            }
            bool m2 = TP.MassFlowSet != null && TP.MassFlowSet.Length > 1 && TP.MassFlowSet[1];
            bool mref = TP.MassFlowSet != null && TP.MassFlowSet.Length > 0 && TP.MassFlowSet[0];
            // Counts which of EWT, LWT and secondary flow are given. When duty or refrigerant flow
            // is known, two of them suffice; otherwise all three are needed. Example: only EWT and
            // LWT set with no duty gives known 2 < 3, so 3 is returned.
            int known = (TP.EWTSet ? 1 : 0) + (TP.LWTSet ? 1 : 0) + (m2 ? 1 : 0);
            if (!(TP.HeatLoadSet || mref) && known < 3) return 3;
            if (known < 2) return 3;
            // EWT must also not exceed the secondary fluid's upper temperature limit.
            if ((TP.EWTSet && (TP.EWT <= TP.EvapTemp || TP.EWT > Tmax(1))) || (TP.LWTSet && TP.LWT <= TP.EvapTemp)) return 4;
            return 0;
        }

        /// <summary>
        /// Runs after CheckInputVAP because it reads FluidName from myFluid.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void InitCalcData(InputVAPType InVAP)
        {
            // Geometry and the design values in SI (CheckInputVAP has set the fluids: primary
            // refrigerant, secondary, auxiliary = second circuit).
            VAPTempProgramType TP = InVAP.VAPTempProgram;
            for (int i = 0; i < 3; i++) FluidName[i] = myFluid[i].Name;
            Vtype = true;
            SetCBEdata(InVAP.CBEInfo, InVAP.ChannelFluidFactors, InVAP.WallThermalConductivity, InVAP.ChannelInfo);
            OptionCoCurrent = !InVAP.CounterCurrent;
            Tvap = TP.EvapTemp;
            dTsh = TP.SuperHeatingSet ? TP.SuperHeating : 0.0;
            // Fouling is converted from per-kW to per-W and pressure limits from kPa to Pa. Unset
            // limits become +∞, so they never reject a plate pack.
            Rf = TP.FoulingFactorSet ? TP.FoulingFactor / 1000.0 : 0.0;
            DPmax = new double[2];
            for (int i = 0; i < 2; i++)
                DPmax[i] = TP.MaxPressureDropSet != null && TP.MaxPressureDropSet.Length > i && TP.MaxPressureDropSet[i] ? TP.MaxPressureDrop[i] * 1000.0 : double.PositiveInfinity;
            // Pb is the dew pressure at the evaporating temperature, and Tb is the temperature
            // halfway along the glide (quality 0.5) at that temperature.
            Pb = new double[] { Pdew(0, Tvap) };
            Glide = Glide_Pdew(0, Pb[0]);
            Tb = new double[] { Tsat_X(0, Tvap, 0.5) };
        }

        /// <summary>
        /// Builds a fresh output each call, so no results carry over between runs.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public override OutputVAPType Calculate()
        {
            OutVAP = new OutputVAPType();
            OutVAP.Message = new TwoPhaseErrorMessageType();
            OutVAP.Warnings = new System.Collections.Generic.List<ALDEFEN.CBEEngine.GENERAL.Warning>();
            ErrNo = InVAP == null ? 1 : CheckInputVAP(InVAP.VAPTempProgram);
            if (ErrNo == 0)
            {
                // Fluid pressures are saved before any step that can change fluid state, and the
                // finally block restores them even if a step throws.
                CopyStateofFluidObjects(InVAP);
                try
                {
                    InitCalcData(InVAP);
                    // HeatLd reports failure through the field this.ErrNo, so the checks that
                    // follow read the field.
                    HeatLd(ErrNo);
                    if (ErrNo == 0) EvaporatorPerformance();
                    if (ErrNo == 0) CreateOutputVAP();
                }
                finally
                {
                    ResetFluidObjects(InVAP);
                }
            }
            // On failure the output has Exist false and the warning text, and CheckOutput is
            // skipped.
            if (ErrNo != 0)
            {
                OutVAP.Exist = false;
                OutVAP.ErrorNumber = ErrNo;
                OutVAP.Message.ErrorNumber = ErrNo;
                OutVAP.Message.Info = EvaporatorWarning();
                return OutVAP;
            }
            CheckOutput(OutVAP);
            return OutVAP;
        }

        /// <summary>
        /// Adds warnings only; the computed results stay unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal override void CheckOutput(OutputVAPType item)
        {
            // Secondary at or below its freezing point, superheat not reached, too small a
            // temperature difference.
            double freeze = myFluid[1].FreezingTemperature - Kelvin;
            // FreezingTemperature is in K and is compared in °C; a NaN freezing point skips the
            // check.
            if (!double.IsNaN(freeze) && item.OutletTemp[1] <= freeze) item.Warnings.Add(new VapSecondarySideFreezingWarning());
            // Allows 0.5 K shortfall, so a requested 5 K superheat with 4.4 K reached gives a
            // warning.
            if (dTsh > 0 && item.SuperHeat < dTsh - 0.5) item.Warnings.Add(new VapSuperheatWarning());
            if (InVAP.CBEInfo.DTMin > 0 && item.OutletTemp[1] - Tvap < InVAP.CBEInfo.DTMin) item.Warnings.Add(new VapTooSmallTemperatureDifferenceWarning());
            item.WarningExist = item.Warnings.Count > 0;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void CopyStateofFluidObjects(InputVAPType InData)
        {
            InitPressure = System.Array.ConvertAll(InData.FluidObject, f => f == null ? 0.0 : f.Pressure);
        }

        /// <summary>
        /// Runs from Calculate's finally block, so ErrNo may still be nonzero and Circuits may be
        /// null.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void ResetFluidObjects(InputVAPType InData)
        {
            // The secondary goes back to its initial pressure at its outlet temperature; the
            // refrigerant is left at its outlet state.
            if (InitPressure != null && InitPressure[1] > 0)
                InData.FluidObject[1].TP(ErrNo == 0 && Circuits != null ? LWT + Kelvin : InData.FluidObject[1].Temperature, InitPressure[1]);
            if (ErrNo == 0 && Circuits != null)
                InData.FluidObject[0].HP(Circuits[0].HRefOut, Circuits[0].P);
        }

        /// <summary>
        /// Entry point: the input must be stored before Calculate reads it.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public OutputVAPType CalculateVAP(InputVAPType InData)
        {
            InVAP = InData;
            return Calculate();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void EvaporatorExtra()
        {
            // Fluid data at the evaporating temperature and the secondary mean temperature, film
            // coefficients, Reynolds numbers and port data; the secondary is coldest at its outlet.
            FluidInfoType fi; ExtraInfoType x;
            // The secondary mean temperature is the average of EWT and LWT.
            TwoPhaseZoneModel.Extra(this, Circuits[0], Tvap, (EWT + LWT) / 2.0, LWT, out fi, out x);
            OutVAP.FluidInfo = fi;
            OutVAP.ExtraInfo = x;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void EvaporatorPerformance()            // evaporator simulation subroutine
        {
            // Rating with the given number of plates, else the smallest pack (from 4 plates up to
            // the model's maximum) whose area covers the duty with the asked over-surface and
            // whose pressure drops stay within the limits.
            VAPTempProgramType TP = InVAP.VAPTempProgram;
            // Over-surface percentage becomes a fraction: 10 means the area must be at least 1.1 ×
            // Areq.
            double over = TP.OverSurfaceSet ? TP.OverSurface / 100.0 : 0.0;
            // A given plate count above 2 is only rated. Area and pressure-drop limits are not
            // checked, and ErrNo stays 0.
            if (TP.NoOfPlatesSet && TP.NoOfPlates > 2)
            {
                Plates(TP.NoOfPlates);
                return;
            }
            // The first n that passes wins. Every circuit needs enough area including the margin,
            // and its channel plus port drop must stay within each side's limit.
            for (int n = 4; n <= NoPmax; n++)
            {
                Plates(n);
                bool ok = true;
                foreach (TPCircuit k in Circuits)
                    if (k.AreaAvailable < k.Areq * (1.0 + over) || k.DPRef + k.PortDPRef > DPmax[0] || k.DPSec + k.PortDPSec > DPmax[1]) ok = false;
                if (ok) return;
            }
            // No plate count up to NoPmax met the conditions.
            ErrNo = 5;
        }

        /// <summary>
        /// Evaluates the circuits in a pack of n plates: n-1 channels, the secondary taking the
        /// larger half; in a true dual each circuit has half of the refrigerant channels and
        /// faces half of the secondary channels and area.
        /// </summary>
        private void Plates(int n)
        {
            // Area counts n-2 plates, leaving out the two end plates.
            NoPtot = n;
            Atot = (n - 2) * Ap;
            // Integer division gives the refrigerant the smaller half: n = 5 gives 2 and 2
            // channels, n = 6 gives 2 and 3.
            NOch = new double[] { (n - 1) / 2, (n - 1) - (n - 1) / 2 };
            foreach (TPCircuit k in Circuits)
            {
                // In a dual, channel counts are halved and can be fractional, for example 3
                // secondary channels give 1.5 per circuit.
                k.ChRef = NOch[0] / Circuits.Length;
                k.ChSec = NOch[1] / Circuits.Length;
                k.AreaAvailable = Atot / Circuits.Length;
                // Evaluate writes Areq, DTeff, pressure drops and outlet states into k, and the
                // search and output read them back from there.
                TwoPhaseZoneModel.Evaluate(this, k);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void BoilHT() { }                       // boiling heat transfer subroutine

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void HTCfb(int iCase) { }               // FILM BOILING heat transfer coefficient subroutine; zero indicates no film boiling

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double HTAtot() { return 0; }                     // total heat transfer area

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double HTAsh() { return 0; }                      // standard heat transfer area

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void HeatLd(int ErrNo)              // heat load performance subroutine
        {
            // Heat balance: refrigerant from the liquid before the expansion valve (or the inlet
            // quality) to the superheated outlet at the dew pressure of the evaporating
            // temperature; the secondary's missing value follows from the duty.
            VAPTempProgramType TP = InVAP.VAPTempProgram;
            VAPTempProgramTrueDualType TD = InVAP.VAPTempProgramTrueDual;
            // P is the dew pressure from InitCalcData; hl and hv are the saturated liquid and
            // vapour enthalpies at that pressure.
            double P = Pb[0];
            double hl = myFluid[0].LiquidEnthalpy(P), hv = myFluid[0].VapourEnthalpy(P);
            if (TD != null)
            {
                // True dual: each circuit uses its own refrigerant (fluid index 0 or 2) at that
                // fluid's dew pressure at Tvap, entering as liquid at its expansion-valve
                // temperature.
                Circuits = new TPCircuit[2];
                double qsum = 0;
                for (int c = 0; c < 2; c++)
                {
                    int side = c == 0 ? 0 : 2;
                    TPCircuit k = NewCircuit(myFluid[side], myFluid[side].DewPressure(Tvap + Kelvin));
                    k.HRefIn = LiquidProps(side, TD.TliqExp[c]).H;
                    // Per-circuit superheat falls back to the common dTsh. Values up to 0.05 K are
                    // treated as saturated vapour.
                    double sh = TD.SuperHeat != null && TD.SuperHeat.Length > c ? TD.SuperHeat[c] : dTsh;
                    k.HRefOut = sh > 0.05 ? ALDEFEN.CBEEngine.GENERAL.FluidAccess.SinglePhase(myFluid[side], Tdew_P(side, k.P) + sh, k.P).H : myFluid[side].VapourEnthalpy(k.P);
                    k.MRef = TD.MassFlowRef[c] / 3600.0;
                    qsum += k.MRef * (k.HRefOut - k.HRefIn);
                    Circuits[c] = k;
                }
                M2 = TD.MassFlowSecondary / 3600.0;
                LWT = TD.LWT;
                // EWT is found by adding total duty per unit secondary flow to the enthalpy at
                // LWT. Example: 50000 W over 2 kg/s adds 25000 J/kg.
                EWT = ALDEFEN.CBEEngine.GENERAL.FluidAccess.LiquidTemperature(myFluid[1], ALDEFEN.CBEEngine.GENERAL.FluidAccess.Liquid(myFluid[1], LWT).H + qsum / M2, LWT);
                // Each circuit sees half the secondary flow at the common inlet temperature.
                foreach (TPCircuit k in Circuits) { k.M2 = M2 / 2.0; k.T2In = EWT; }
                Qtot = qsum;
                return;
            }
            TPCircuit one = NewCircuit(myFluid[0], P);
            // Inlet enthalpy is liquid at the given inlet temperature if one is set. Otherwise it
            // is mixed from the given quality, for example Xin 0.2 gives hl + 0.2·(hv − hl), and
            // with no quality it is saturated liquid.
            one.HRefIn = TP.InletTempSet ? LiquidProps(0, TP.InletTemp).H : hl + (TP.XinSet ? TP.Xin : 0.0) * (hv - hl);
            one.HRefOut = dTsh > 0.05 ? ALDEFEN.CBEEngine.GENERAL.FluidAccess.SinglePhase(myFluid[0], Tdew_P(0, P) + dTsh, P).H
                : hl + (TP.XoutSet && TP.Xout < 1 ? TP.Xout : 1.0) * (hv - hl);
            double dh = one.HRefOut - one.HRefIn;
            // A zero or negative enthalpy rise cannot give a refrigerant flow.
            if (dh <= 0) { this.ErrNo = 3; return; }
            bool mref = TP.MassFlowSet != null && TP.MassFlowSet.Length > 0 && TP.MassFlowSet[0];
            bool m2set = TP.MassFlowSet != null && TP.MassFlowSet.Length > 1 && TP.MassFlowSet[1];
            System.Func<double, double> h2 = t => ALDEFEN.CBEEngine.GENERAL.FluidAccess.Liquid(myFluid[1], t).H;
            double q;
            // Duty priority: given heat load in kW, then refrigerant flow in kg/h times dh, then
            // secondary flow times its enthalpy drop from EWT to LWT.
            if (TP.HeatLoadSet) q = TP.HeatLoad * 1000.0;
            else if (mref) q = TP.MassFlow[0] / 3600.0 * dh;
            else q = TP.MassFlow[1] / 3600.0 * (h2(TP.EWT) - h2(TP.LWT));
            one.MRef = q / dh;
            EWT = TP.EWT; LWT = TP.LWT;
            // Without a secondary flow, it follows from duty and both temperatures. With a flow,
            // the one missing temperature is solved from the enthalpy balance.
            if (!m2set) M2 = q / (h2(TP.EWT) - h2(TP.LWT));
            else
            {
                M2 = TP.MassFlow[1] / 3600.0;
                if (!TP.LWTSet) LWT = ALDEFEN.CBEEngine.GENERAL.FluidAccess.LiquidTemperature(myFluid[1], h2(TP.EWT) - q / M2, TP.EWT);
                else if (!TP.EWTSet) EWT = ALDEFEN.CBEEngine.GENERAL.FluidAccess.LiquidTemperature(myFluid[1], h2(TP.LWT) + q / M2, TP.LWT);
            }
            // !(M2 > 0) also catches NaN and the negative flow that results when EWT is below LWT.
            if (!(M2 > 0) || LWT <= Tvap) { this.ErrNo = 4; return; }
            one.M2 = M2; one.T2In = EWT;
            Circuits = new TPCircuit[] { one };
            Qtot = q;
        }

        private TPCircuit NewCircuit(Fluid refrigerant, double P)
        {
            TPCircuit k = new TPCircuit();
            k.Ref = refrigerant; k.Sec = myFluid[1]; k.P = P;
            k.Evaporating = true; k.CounterCurrent = InVAP.CounterCurrent; k.Rf = Rf;
            // A non-positive Nusselt correction factor from the input is replaced by 1.
            k.NuCorr = InVAP.CBEInfo.CNuCorrVAP > 0 ? InVAP.CBEInfo.CNuCorrVAP : 1.0;
            k.CoCurrFactor = InVAP.CBEInfo.CoCurrHTCFactor;
            return k;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double PdropB(ref double Tstor) { return 0; }     // total pressure drop subroutine

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double EMTD() { return 0; }           // effective MTD, includes approach temperature correction

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double FpTP(double Re, double Fi) { return 0; }   // calculates Friction factor

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double FrL(int i) { return 0; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double X2441(int i) { return 0; }                 // finds THE CORRECT SOLUTION IN X2=X2*X2 RANGE

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double PressureDrop_Port_Side1(int iSide) { return 0; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double PressureDropVRing(double Velocity, double Density) { return 0; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double HTCvap(int i) { return 0; }                // Vapor side heat transfer coefficient for case liquid concentration LCONCA

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void BlQual() { }   // Variation of local boiling heat transfer along the plate.

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double NuTP(int m, double Re, ref double XP) { return 0; }     // Gorenflo Nusselt Number correlation for 2-phase zone in plate heat exchanger

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double dPpoIN() { return 0; }                     // pressure drop in the inlet port m5pi

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double dPpoOUT() { return 0; }                    // pressure drop in the U-bend port m3po

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double PressureDrop_Side2(int iSide) { return 0; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public clsVAP() { ContinueCalculations = true; }
    }
}

/*
 * Calculates a plate heat exchanger with a liquid on each side in one of two ways. A design sizes
 * the smallest plate pack that meets duty, over-surface and pressure drops; a rating (Rating,
 * Performance) finds duty and outlet temperatures of a given pack. SPCMain checks the input, saves
 * the fluid pressures, completes the temperature program into TPout through DX_SetMissingValues,
 * runs PDrop_Main or X_Main, and restores the fluids in a finally block before CheckOutput adds
 * warnings. Both paths share the two SPCSide objects in Side and the primary property set in
 * Fluids, which SetTempBasedParameters fills from TPout; Calc_Normal or Calc_Mix turns them into
 * an OutputCalcType for one plate and pass configuration. OutputCollect copies that result and the
 * side data into the shared outputspc, while a failed step leaves message number 1, 2 or 3 there
 * instead.
 */
using ALDEFEN.Fluids;
using ALDEFEN.CBEEngine.GENERAL;

namespace ALDEFEN.CBEEngine.CBESPC
{
    public class clsSPC : CoreCalculation<OutputSPCType>
    {
        private	InputSPCType InputSPC;
		private Fluid[] FluidObject;
        private OutputSPCType outputspc;
        /// <summary>
        /// Plate geometry from the constructor; CheckInput needs its channel objects, plate area,
        /// Dh and W.
        /// </summary>
        CBEInfoType CBEInfo;
        ChannelInfoType[] ChannelInfo;
        private PropertiesType Fluids;
		/// <summary>
		/// Working temperature program: DX_SetMissingValues fills it, and X_Main rewrites its
		/// outlets and duty on each iteration.
		/// </summary>
		private	TempProgramType TPout;
		/// <summary>
		/// Mean densities of the primary and secondary side, set by SetTempBasedParameters.
		/// </summary>
		private double pt1, pt2;
        /// <summary>
        /// Cleared by CheckInput or DX_SetMissingValues to stop SPCMain before the pack
        /// calculation.
        /// </summary>
        bool ContinueCalculation;
        private CalcDelegate CalcDelegateInstance;
        /// <summary>
        /// Pressure of each fluid before the run, 0 for a null entry.
        /// </summary>
        private double[] InitPressure;
        private double[] InitConc;
        private bool[] InitIsGas;
        /// <summary>
        /// The two sides (0 primary, 1 secondary) of the configuration being calculated.
        /// </summary>
        private SPCSide[] Side;

        // Calculation
        #region helper

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void CheckInput()
		{
            // Geometry, both fluids, a temperature program with two entries per side array and, for a
            // rating, the channel arrangement must be given.
            ContinueCalculation = CBEInfo != null && CBEInfo.ChannelObjects != null && CBEInfo.ChannelObjects.Length > 0
                && FluidObject != null && FluidObject.Length >= 2 && FluidObject[0] != null && FluidObject[1] != null
                && InputSPC != null && InputSPC.TempProgram != null && InputSPC.TempProgram.InletTemp != null
                && InputSPC.TempProgram.InletTemp.Length >= 2 && InputSPC.TempProgram.OutletTemp != null
                && InputSPC.TempProgram.OutletTemp.Length >= 2 && InputSPC.TempProgram.MassFlux != null
                && InputSPC.TempProgram.MassFlux.Length >= 2 && CBEInfo.PlateArea > 0 && CBEInfo.Dh > 0 && CBEInfo.W > 0;
            // A rating also needs the channel arrangement, with at least one row per side.
            if (ContinueCalculation && (InputSPC.CalcOption == CalcOptionEnum.Rating || InputSPC.CalcOption == CalcOptionEnum.Performance))
                ContinueCalculation = InputSPC.TempProgram.NoOfChannels != null && InputSPC.TempProgram.NoOfChannels.GetLength(0) >= 2;
            // Message 1; SPCMain then returns before any fluid is touched.
            if (!ContinueCalculation)
            {
                outputspc.Message.Number = 1;
                outputspc.Message.Info = "Input incomplete";
                outputspc.Message.DetailedInformation = "Geometry, channels, two fluids and a temperature program for both sides are needed.";
            }
		}

        /// <summary>
        /// Must run before SetTempBasedParameters, whose properties and LMTD read the completed
        /// TPout.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void DX_SetMissingValues()
		{
            // Heat balance Q = m·|h(Tin) - h(Tout)| on both sides; the one missing value of each side
            // (flow, outlet or inlet temperature) follows from the duty.
            TPout = InputSPC.TempProgram.ObjectCopy();
            // Working copies; TPout receives them only once the program is found solvable.
            double[] tin = (double[])TPout.InletTemp.Clone(), tout = (double[])TPout.OutletTemp.Clone(), m = (double[])TPout.MassFlux.Clone();
            // Per side: [0] inlet given, [1] outlet given, [2] flow given.
            bool[,] known = new bool[2, 3];
            for (int i = 0; i < 2; i++)
            {
                known[i, 0] = Flag(TPout.InletTempSet, i);
                known[i, 1] = Flag(TPout.OutletTempSet, i);
                known[i, 2] = Flag(TPout.MassFluxSet, i);
            }
            // Hot side: the first side with both temperatures decides by whether it cools, e.g.
            // side 0 from 80 to 60 °C gives 0, side 0 from 20 to 40 °C gives 1.
            int hot = -1;
            for (int i = 0; i < 2 && hot < 0; i++)
                if (known[i, 0] && known[i, 1]) hot = tin[i] > tout[i] ? i : 1 - i;
            // Otherwise the side with the higher inlet is hot; with neither rule applying, hot
            // stays -1 and the program fails below.
            if (hot < 0 && known[0, 0] && known[1, 0]) hot = tin[0] > tin[1] ? 0 : 1;
            bool rating = InputSPC.CalcOption == CalcOptionEnum.Rating || InputSPC.CalcOption == CalcOptionEnum.Performance;
            // Duty in W from the given heat load, else from the first side with inlet, outlet and
            // flow all known.
            double q = TPout.HeatLoadSet ? TPout.HeatLoad * 1000.0 : double.NaN;
            for (int i = 0; i < 2 && double.IsNaN(q); i++)
                if (known[i, 0] && known[i, 1] && known[i, 2])
                    q = m[i] * System.Math.Abs(Enthalpy(i, tin[i]) - Enthalpy(i, tout[i]));
            if (rating)
            {
                // A rating needs both inlets and flows; the duty and outlets come from X_Main.
                ContinueCalculation = known[0, 0] && known[1, 0] && known[0, 2] && known[1, 2] && hot >= 0;
                // A rating with no derivable duty starts at 0; X_Main works out its own.
                if (double.IsNaN(q)) q = 0;
            }
            else
            {
                // A design needs a hot side and a positive duty, then each side must give two of
                // its three values.
                ContinueCalculation = hot >= 0 && !double.IsNaN(q) && q > 0;
                for (int i = 0; i < 2 && ContinueCalculation; i++)
                {
                    // The hot side loses enthalpy, the cold side gains it.
                    double sign = i == hot ? -1.0 : 1.0;
                    // Flow from duty, e.g. 50 kW on water from 10 to 15 °C, about 21 kJ/kg, gives
                    // about 2.4 kg/s; the branches below give a missing outlet or inlet by the
                    // same balance, and a side missing two or more values fails.
                    if (!known[i, 2] && known[i, 0] && known[i, 1])
                        m[i] = q / System.Math.Abs(Enthalpy(i, tin[i]) - Enthalpy(i, tout[i]));
                    else if (!known[i, 1] && known[i, 0] && known[i, 2])
                        tout[i] = FluidAccess.LiquidTemperature(FluidObject[i], Enthalpy(i, tin[i]) + sign * q / m[i], tin[i]);
                    else if (!known[i, 0] && known[i, 1] && known[i, 2])
                        tin[i] = FluidAccess.LiquidTemperature(FluidObject[i], Enthalpy(i, tout[i]) - sign * q / m[i], tout[i]);
                    else if (!(known[i, 0] && known[i, 1] && known[i, 2]))
                        ContinueCalculation = false;
                }
                // No temperature cross: in counter-current flow each hot temperature stays above the
                // cold one at the same end, in parallel flow the hot outlet above the cold outlet.
                if (ContinueCalculation)
                    ContinueCalculation = InputSPC.CounterCurrent ? tin[hot] > tout[1 - hot] && tout[hot] > tin[1 - hot] : tout[hot] > tout[1 - hot];
            }
            // Message 2 covers both a missing value and a temperature cross.
            if (!ContinueCalculation)
            {
                outputspc.Message.Number = 2;
                outputspc.Message.Info = "Temperature program not solvable";
                outputspc.Message.DetailedInformation = "Each side needs two of inlet, outlet and flow (and a duty for a design), without a temperature cross.";
                return;
            }
            // From here every value of both sides counts as given.
            TPout.InletTemp = tin; TPout.OutletTemp = tout; TPout.MassFlux = m;
            TPout.HeatLoad = q / 1000.0;
            TPout.HeatLoadSet = true;
            TPout.InletTempSet = new bool[] { true, true };
            TPout.OutletTempSet = new bool[] { true, true };
            TPout.MassFluxSet = new bool[] { true, true };
		}

        /// <summary>
        /// A null or too short flag array counts as not set.
        /// </summary>
        private static bool Flag(bool[] flags, int i)
        {
            return flags != null && flags.Length > i && flags[i];
        }

        /// <summary>Enthalpy of side i at tc °C, J/kg.</summary>
        private double Enthalpy(int i, double tc)
        {
            return FluidAccess.Liquid(FluidObject[i], tc).H;
        }

		/// <summary>
		/// Writes into the shared outputspc rather than a new object and reads the Side state of
		/// the last Calc_CalcMethod call, so it must directly follow the call that produced
		/// OutputCalc.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType OutputCollect(OutputCalcType OutputCalc)
		{
            OutputSPCType o = outputspc;
            o.HeatLoad = TPout.HeatLoad;
            o.HeatTransferArea = OutputCalc.HeatTransferArea;
            o.LMTD = Fluids.LMTD;
            o.Kpredicted = OutputCalc.Kpredicted;
            o.Krequired = OutputCalc.Krequired;
            o.Kclean = OutputCalc.Kclean;
            o.OverSurface = OutputCalc.OverSurface;
            o.FoulingFactor = OutputCalc.FoulingFactor;
            // ParallelUnits defaults to 1 when not set or not positive.
            o.ParallelUnits = TPout.ParallelUnitsSet && TPout.ParallelUnits > 0 ? TPout.ParallelUnits : 1;
            o.NoOfPlates = OutputCalc.NoOfPlates;
            o.NoOfPasses = new int[] { Side[0].Passes, Side[1].Passes };
            // One column per side holding its total channel count.
            o.NoOfChannels = new int[2, 1] { { Side[0].Channels }, { Side[1].Channels } };
            o.InletTemp = new double[] { Side[0].Tin, Side[1].Tin };
            o.OutletTemp = new double[] { Side[0].Tout, Side[1].Tout };
            o.MassFlux = new double[] { Side[0].M, Side[1].M };
            o.NTU = OutputCalc.NTU;
            o.PressureDrop = OutputCalc.PressureDrop;
            o.WallViscosity = OutputCalc.WallViscosity;
            o.MaxPressureDrop = TPout.MaxPressureDrop;
            o.PortDiameter = new double[2]; o.PortDiameterUp = new double[2]; o.PortDiameterDown = new double[2];
            for (int i = 0; i < 2; i++)
            {
                // Port diameters per side from the channel type the model picks for that side.
                ChannelInfoType ch = SPCChannelModel.Channel(CBEInfo, i);
                o.PortDiameter[i] = ch.PortDiameter; o.PortDiameterUp[i] = ch.PortDiaUp; o.PortDiameterDown[i] = ch.PortDiaDown;
            }
            o.FluidProperties = Fluids;
            o.Extra = OutputCalc.Extra;
            // Extremes from Side, e.g. 80 → 60 °C gives 60 and 80.
            o.Extra.MinTemp = new double[] { MinTemperature(OutputCalc, 0), MinTemperature(OutputCalc, 1) };
            o.Extra.MaxTemp = new double[] { MaxTemperature(OutputCalc, 0), MaxTemperature(OutputCalc, 1) };
            // Exist is set only here; a failed design returns outputspc with it unset.
            o.Exist = true;
            return o;
		}

        /// <summary>
        /// Appends to the warning list; runs on every SPCMain result once the input check has
        /// passed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        internal override void CheckOutput(OutputSPCType OutputSPC)
		{
            if (OutputSPC.Warnings == null) OutputSPC.Warnings = new System.Collections.Generic.List<Warning>();
            // No temperatures, e.g. after an unsolvable program or a failed design, means nothing
            // to check.
            if (OutputSPC.InletTemp == null) return;
            for (int i = 0; i < 2; i++)
            {
                // A secondary liquid that reaches its freezing point somewhere in the exchanger.
                double freeze = FluidObject[i].FreezingTemperature - Parameters.Kelvin;
                // Uses the colder end; e.g. 5 → 1 °C with freezing at 1.5 °C warns. A NaN freezing
                // temperature skips the side.
                if (!double.IsNaN(freeze) && System.Math.Min(OutputSPC.InletTemp[i], OutputSPC.OutletTemp[i]) <= freeze)
                    OutputSPC.Warnings.Add(i == 0 ? (Warning)new PrimarySideFreezingWarning() : new SecondarySideFreezingWarning());
            }
            // Smallest end difference in counter-current pairing, e.g. primary 80 → 60 against
            // secondary 20 → 50 gives min(30, 40) = 30 K.
            double dtmin = System.Math.Min(System.Math.Abs(OutputSPC.InletTemp[0] - OutputSPC.OutletTemp[1]), System.Math.Abs(OutputSPC.OutletTemp[0] - OutputSPC.InletTemp[1]));
            // A MinGradigkeit of 0 or less disables the check.
            if (InputSPC.MinGradigkeit > 0 && dtmin < InputSPC.MinGradigkeit)
                OutputSPC.Warnings.Add(new MinimumDTWarning());
            // A MaxPasses below 1 counts as 1.
            if (OutputSPC.NoOfPasses != null && (OutputSPC.NoOfPasses[0] > System.Math.Max(1, CBEInfo.MaxPasses) || OutputSPC.NoOfPasses[1] > System.Math.Max(1, CBEInfo.MaxPasses)))
                OutputSPC.Warnings.Add(new MaxPassesExceededWarning());
            // A MaxPlates of 0 or less means no limit.
            if (CBEInfo.MaxPlates > 0 && OutputSPC.NoOfPlates > CBEInfo.MaxPlates)
                OutputSPC.Warnings.Add(new MaxNOPExceededWarning());
		}

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private bool CrossFlowPossible()
		{
			return true;
		}

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void CopyStateofFluidObjects(Fluid[] fluidobject)
		{
            // One pressure per fluid, 0 for null, which ResetFluidObjects skips.
            InitPressure = System.Array.ConvertAll(fluidobject, f => f == null ? 0.0 : f.Pressure);
		}

        /// <summary>
        /// Puts each fluid back to its initial pressure, at the side's outlet temperature when the
        /// calculation produced one.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void ResetFluidObjects(Fluid[] fluidobject)
		{
            for (int i = 0; i < fluidobject.Length && InitPressure != null; i++)
            {
                // Null fluids and those without a positive initial pressure are left as they are.
                if (fluidobject[i] == null || InitPressure[i] <= 0) continue;
                // Only the two sides have an outlet temperature, converted from °C; further fluids
                // keep their current temperature.
                double t = (outputspc != null && outputspc.OutletTemp != null && i < 2) ? outputspc.OutletTemp[i] + Parameters.Kelvin : fluidobject[i].Temperature;
                fluidobject[i].TP(t, InitPressure[i]);
            }
		}
		#endregion		
		

		#region interface

        public OutputSPCType OutputSPC           
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return outputspc;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                outputspc = value;
            }
        }

        /// <summary>
        /// Replaces the input for the next SPCMain; geometry and fluids stay as given to the
        /// constructor.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void setInputSPC(InputSPCType InputSPC)
		{
            this.InputSPC = InputSPC;
		}


		/// <summary>
		/// Stores references only; nothing is checked until SPCMain.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public clsSPC(CBEInfoType cbeinfo, Fluid[] fluidobject, InputSPCType inputspc)
		{
            CBEInfo = cbeinfo;
            ChannelInfo = cbeinfo != null ? cbeinfo.ChannelObjects : null;
            FluidObject = fluidobject;
            InputSPC = inputspc;
            ContinueCalculation = true;
		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public OutputSPCType SPCMain()
		{
            // Design (PM, PP): the smallest plate pack meeting duty and pressure drops; rating
            // (Rating, Performance): duty and outlets of the given pack.
            outputspc = new OutputSPCType();
            // Fresh message and warning list per run, so a reused instance starts clean.
            outputspc.Message = new MessageType();
            outputspc.Warnings = new System.Collections.Generic.List<Warning>();
            CheckInput();
            // Returns before the fluid pressures are saved, so an incomplete input leaves the
            // fluids untouched.
            if (!ContinueCalculation) return outputspc;
            // Captured before the try so the finally block always has them.
            CopyStateofFluidObjects(FluidObject);
            try
            {
                DX_SetMissingValues();
                if (ContinueCalculation)
                {
                    bool rating = InputSPC.CalcOption == CalcOptionEnum.Rating || InputSPC.CalcOption == CalcOptionEnum.Performance;
                    // Both paths return outputspc, filled by OutputCollect or carrying
                    // PDrop_Main's message.
                    outputspc = rating ? X_Main() : DefCalc();
                }
            }
            finally
            {
                ResetFluidObjects(FluidObject);
            }
            // Runs after failures too; CheckOutput returns early when no temperatures exist.
            CheckOutput(outputspc);
            OutputSPC = outputspc;
			return outputspc;
		}


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public override OutputSPCType Calculate()
		{
            return SPCMain();
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType DefCalc()
        {
            return PDrop_Main();
        }


        /// <summary>
        /// Needs TPout with both inlets and flows; the duty it finds is written back into TPout
        /// with the outlets.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType X_Main()
		{
            // Rating of the given pack: effectiveness-NTU, iterated on the mean temperatures.
            int[] passes = new int[2];
            int[] channels = new int[2];
            for (int i = 0; i < 2; i++)
            {
                // One pass when none is given for the side.
                passes[i] = TPout.NoOfPasses != null && TPout.NoOfPasses.Length > i && TPout.NoOfPasses[i] > 0 ? TPout.NoOfPasses[i] : 1;
                // A side's channels are summed over its first passes columns, e.g. row {10, 10, 0}
                // with 2 passes gives 20.
                for (int k = 0; k < TPout.NoOfChannels.GetLength(1) && k < passes[i]; k++) channels[i] += TPout.NoOfChannels[i, k];
            }
            // The side with the higher inlet is hot and is cooled.
            int hot = TPout.InletTemp[0] > TPout.InletTemp[1] ? 0 : 1;
            // Inlet enthalpies stay fixed; outlets follow from hin ± q/m.
            double[] hin = { Enthalpy(0, TPout.InletTemp[0]), Enthalpy(1, TPout.InletTemp[1]) };
            double q = 0;
            OutputCalcType calc = null;
            // At most 30 iterations; the last q is used whether or not the test below was met.
            for (int it = 0; it < 30; it++)
            {
                double[] tout = new double[2];
                double[] cap = new double[2];
                for (int i = 0; i < 2; i++)
                {
                    double sign = i == hot ? -1.0 : 1.0;
                    // The first guess moves each outlet a quarter of the inlet difference toward
                    // the other side, e.g. inlets 80 and 20 °C give 65 and 35 °C; later guesses
                    // come from the current q.
                    tout[i] = it == 0 ? TPout.InletTemp[i] + sign * 0.5 * System.Math.Abs(TPout.InletTemp[0] - TPout.InletTemp[1]) * 0.5
                        : FluidAccess.LiquidTemperature(FluidObject[i], hin[i] + sign * q / TPout.MassFlux[i], TPout.InletTemp[i]);
                }
                TPout.OutletTemp = tout;
                TPout.HeatLoad = q / 1000.0;
                // Properties, wall viscosity and LMTD at the guessed outlets.
                SetTempBasedParameters();
                // Channels and passes are set after the properties and before Calc_CalcMethod
                // evaluates the channels.
                for (int i = 0; i < 2; i++) { Side[i].Channels = channels[i]; Side[i].Passes = passes[i]; cap[i] = Side[i].C; }
                calc = Calc_CalcMethod();
                double cmin = System.Math.Min(cap[0], cap[1]);
                // Effectiveness from NTU = K·A/Cmin, the ratio Cmin/Cmax and the flow arrangement.
                double eps = SPCChannelModel.Effectiveness(calc.Kpredicted * calc.HeatTransferArea / cmin, cmin / System.Math.Max(cap[0], cap[1]), InputSPC.CounterCurrent);
                // Duty is effectiveness times the largest possible duty, e.g. 0.6 × 4000 W/K × 60
                // K = 144 kW.
                double qnew = eps * cmin * System.Math.Abs(TPout.InletTemp[0] - TPout.InletTemp[1]);
                // Converged when the new duty is within a millionth of itself, or within 1e-6 W
                // when below 1 W.
                bool done = System.Math.Abs(qnew - q) < 1e-6 * System.Math.Max(qnew, 1.0);
                // After the first step the duty is damped by averaging, e.g. 100 and 120 kW give
                // 110 kW; the convergence test used the undamped value.
                q = it == 0 ? qnew : 0.5 * (q + qnew);
                if (done) break;
            }
            // Final outlets and a last evaluation at the converged duty, so the output matches q.
            for (int i = 0; i < 2; i++)
                TPout.OutletTemp[i] = FluidAccess.LiquidTemperature(FluidObject[i], hin[i] + (i == hot ? -1.0 : 1.0) * q / TPout.MassFlux[i], TPout.InletTemp[i]);
            TPout.HeatLoad = q / 1000.0;
            SetTempBasedParameters();
            for (int i = 0; i < 2; i++) { Side[i].Channels = channels[i]; Side[i].Passes = passes[i]; }
            calc = Calc_CalcMethod();
            return OutputCollect(calc);
		}


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputCalcType Calc_Normal()
		{
            // Each side in its own channel type; the wall temperature is weighted by the film
            // coefficients and the wall viscosities taken there.
            for (int pass = 0; pass < 2; pass++)
            {
                // The first pass uses wall viscosities from SetTempBasedParameters; UpdateWall
                // then sets a film-weighted wall for the second pass, whose coefficients go into
                // the result.
                for (int i = 0; i < 2; i++) SPCChannelModel.Evaluate(Side[i], CBEInfo, SPCChannelModel.Channel(CBEInfo, i));
                if (pass == 0) UpdateWall();
            }
            return ThermalResult();
		}

        /// <summary>Wall temperature between the two sides' mean temperatures, weighted by their film coefficients.</summary>
        private void UpdateWall()
        {
            // e.g. α 5000 at 60 °C and 3000 at 30 °C give (300000 + 90000) / 8000 = 48.75 °C.
            double tw = (Side[0].Alpha * Side[0].Tmean + Side[1].Alpha * Side[1].Tmean) / (Side[0].Alpha + Side[1].Alpha);
            for (int i = 0; i < 2; i++)
            {
                Side[i].Twall = tw;
                Side[i].MuWall = FluidAccess.Liquid(FluidObject[i], tw).Mu;
            }
        }

        /// <summary>Overall coefficients, area, over-surface, NTU and pressure drops of the current configuration.</summary>
        private OutputCalcType ThermalResult()
        {
            OutputCalcType r = new OutputCalcType();
            // n-1 channels mean n plates, e.g. 10 and 9 channels give 20 plates.
            int plates = Side[0].Channels + Side[1].Channels + 1;
            // Area counts plates - 2 plate areas, at least one, e.g. 20 plates give 18.
            double area = System.Math.Max(1, plates - 2) * CBEInfo.PlateArea;
            // Plate conduction resistance, 0 without a positive conductivity, plus both slit
            // resistances.
            double wall = (CBEInfo.WallThermalConductivity > 0 ? CBEInfo.PlateThickness / CBEInfo.WallThermalConductivity : 0)
                + SPCChannelModel.Channel(CBEInfo, 0).SlitResistance + SPCChannelModel.Channel(CBEInfo, 1).SlitResistance;
            // Film and wall resistances in series.
            double kclean = 1.0 / (1.0 / Side[0].Alpha + 1.0 / Side[1].Alpha + wall);
            // The co-current factor applies only to parallel flow and only when positive.
            if (!InputSPC.CounterCurrent && CBEInfo.CoCurrHTCFactor > 0) kclean *= CBEInfo.CoCurrHTCFactor;
            // Fouling given in m²K/kW, used in m²K/W.
            double rf = TPout.FoulingFactorSet ? TPout.FoulingFactor / 1000.0 : 0.0;
            double kpred = 1.0 / (1.0 / kclean + rf);
            double q = TPout.HeatLoad * 1000.0;
            double lmtd = Fluids.LMTD;
            r.NoOfPlates = plates;
            r.HeatTransferArea = area;
            r.Kclean = kclean;
            r.Kpredicted = kpred;
            // Required K from duty, area and LMTD, e.g. 100000 W over 10 and 10 K gives 1000; 0
            // when area or LMTD is not positive.
            r.Krequired = lmtd > 0 && area > 0 ? q / (area * lmtd) : 0;
            // Over-surface in percent, e.g. predicted 1100 against required 1000 gives 10 %.
            r.OverSurface = r.Krequired > 0 ? (kpred / r.Krequired - 1.0) * 100.0 : 0;
            // Fouling the pack could take at the duty, m²K/kW.
            r.FoulingFactor = r.Krequired > 0 ? (1.0 / r.Krequired - 1.0 / kclean) * 1000.0 : 0;
            r.Performance = q / 1000.0;
            // NTU per side with that side's capacity rate.
            r.NTU = new double[] { kpred * area / Side[0].C, kpred * area / Side[1].C };
            // Pa to kPa.
            r.PressureDrop = new double[] { Side[0].DPTotal / 1000.0, Side[1].DPTotal / 1000.0 };
            r.WallViscosity = new double[] { Side[0].MuWall, Side[1].MuWall };
            ExtraType x = new ExtraType();
            x.RefTemp = new double[] { Side[0].Tmean, Side[1].Tmean };
            x.Re = new double[] { Side[0].Re, Side[1].Re };
            x.FilmCoefficient = new double[] { Side[0].Alpha, Side[1].Alpha };
            x.MeanWallTemp = new double[] { Side[0].Twall, Side[1].Twall };
            x.PortPressureDrop = new double[] { Side[0].DPPort / 1000.0, Side[1].DPPort / 1000.0 };
            x.PortVelocity = new double[] { Side[0].PortVelocity, Side[1].PortVelocity };
            x.ChannelVelocity = new double[] { Side[0].Velocity, Side[1].Velocity };
            x.ShearStress = new double[] { Side[0].ShearStress, Side[1].ShearStress };
            x.OverSurfacing = r.OverSurface;
            x.FoulingFactor = r.FoulingFactor;
            r.Extra = x;
            return r;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputCalcType Calc_Mix()
		{
            // SingleMix: the pack mixes the first two channel types, so each side sees the mean of
            // their film coefficients and friction.
            int n = System.Math.Min(2, CBEInfo.ChannelObjects.Length);
            for (int pass = 0; pass < 2; pass++)
            {
                for (int i = 0; i < 2; i++)
                {
                    double alpha = 0, xi = 0, dpch = 0;
                    for (int c = 0; c < n; c++)
                    {
                        // Each evaluation overwrites Side[i], so the means are gathered before the
                        // next channel type.
                        SPCChannelModel.Evaluate(Side[i], CBEInfo, CBEInfo.ChannelObjects[c]);
                        // e.g. film coefficients 4000 and 6000 average to 5000.
                        alpha += Side[i].Alpha / n; xi += Side[i].Xi / n; dpch += Side[i].DPChannel / n;
                    }
                    Side[i].Alpha = alpha; Side[i].Xi = xi; Side[i].DPChannel = dpch;
                }
                // As in Calc_Normal, the second pass runs with the film-weighted wall.
                if (pass == 0) UpdateWall();
            }
            return ThermalResult();
		}


        /// <summary>
        /// SingleMix with only one channel object falls back to Calc_Normal.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputCalcType Calc_CalcMethod()
        {
            return CBEInfo.CalcMethod == CalcMethodEnum.SingleMix && CBEInfo.ChannelObjects.Length > 1 ? Calc_Mix() : Calc_Normal();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType PDrop_Main()
		{
            // Smallest pack (plates, then passes) whose predicted K covers the duty with the asked
            // over-surface and whose pressure drops stay within the limits. PM keeps the given (or
            // one) pass, PP tries 1..MaxPasses.
            SetTempBasedParameters();
            // PP tries 1 up to MaxPasses; other design options use the pass count given for the
            // primary side, else 1.
            int pfirst = 1, plast = 1;
            if (InputSPC.CalcOption == CalcOptionEnum.PP) plast = System.Math.Max(1, CBEInfo.MaxPasses);
            else if (TPout.NoOfPasses != null && TPout.NoOfPasses.Length > 0 && TPout.NoOfPasses[0] > 0) pfirst = plast = TPout.NoOfPasses[0];
            // 999 plates when MaxPlates is not set.
            int maxplates = CBEInfo.MaxPlates > 0 ? CBEInfo.MaxPlates : 999;
            double minover = TPout.OverSurfaceSet ? TPout.OverSurface : 0.0;
            int bestplates = int.MaxValue, bestpasses = 0;
            // Because of n < bestplates, a higher pass count is only tried up to one plate below
            // the best pack found so far.
            for (int p = pfirst; p <= plast; p++)
            {
                // 2p+1 plates give 2p channels, the smallest count giving each side p channels.
                for (int n = 2 * p + 1; n <= maxplates && n < bestplates; n++)
                {
                    OutputCalcType c = Configure(n, p);
                    bool dpok = true;
                    for (int i = 0; i < 2; i++)
                        if (Flag(TPout.MaxPressureDropSet, i) && c.PressureDrop[i] > TPout.MaxPressureDrop[i]) dpok = false;
                    // The first passing n is the smallest for this pass count.
                    if (dpok && c.OverSurface >= minover) { bestplates = n; bestpasses = p; break; }
                }
            }
            // No pass count found a pack: message 3 and a plates warning.
            if (bestpasses == 0)
            {
                outputspc.Message.Number = 3;
                outputspc.Message.Info = "No solution within the maximum number of plates";
                outputspc.Message.DetailedInformation = "Duty or pressure drops cannot be met with " + maxplates + " plates and " + plast + " passes.";
                outputspc.Warnings.Add(new MaxNOPExceededWarning());
                return outputspc;
            }
            // Configure again because Side holds the last tried pack, not the best.
            return OutputCollect(Configure(bestplates, bestpasses));
		}

        /// <summary>n plates (n-1 channels, the primary side taking the larger half) in p passes per side.</summary>
        private OutputCalcType Configure(int n, int p)
        {
            // e.g. 20 plates: primary 10 channels, secondary 9.
            Side[0].Channels = n / 2;
            Side[1].Channels = n - 1 - n / 2;
            Side[0].Passes = Side[1].Passes = p;
            return Calc_CalcMethod();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType PDrop_Main_old()
        {
            return null;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SetTempBasedParameters()
		{
            // Mean properties of both sides at the mean temperatures of TPout, wall viscosity at the
            // mean of the two; the primary side's set goes to Fluids.
            if (Side == null) Side = new SPCSide[] { new SPCSide(), new SPCSide() };
            // The wall start value is the mean of all four temperatures, e.g. 80, 60, 20 and 40 °C
            // give 50 °C.
            double tw = (TPout.InletTemp[0] + TPout.OutletTemp[0] + TPout.InletTemp[1] + TPout.OutletTemp[1]) / 4.0;
            for (int i = 0; i < 2; i++)
            {
                Side[i].Tin = TPout.InletTemp[i]; Side[i].Tout = TPout.OutletTemp[i]; Side[i].M = TPout.MassFlux[i];
                SPCChannelModel.SetProperties(Side[i], FluidObject[i], tw);
            }
            // Fluids describes the primary side only, at three temperatures: [0] wall, [1] mean,
            // [2] inlet.
            Fluids = new PropertiesType();
            FluidProps bulk = FluidAccess.Liquid(FluidObject[0], Side[0].Tin);
            FluidProps wall = FluidAccess.Liquid(FluidObject[0], tw);
            FluidProps[] set = { wall, Side[0].Mean, bulk };
            double[] t = { tw, Side[0].Tmean, Side[0].Tin };
            for (int k = 0; k < 3; k++)
            {
                Fluids.RefTemp[k] = t[k];
                Fluids.Viscosity[k] = set[k].Mu; Fluids.Density[k] = set[k].Rho; Fluids.SpecificHeat[k] = set[k].Cp;
                // yPr is the cube root of Pr, e.g. 8 gives 2.
                Fluids.Conductivity[k] = set[k].Lam; Fluids.Pr[k] = set[k].Pr; Fluids.yPr[k] = System.Math.Pow(set[k].Pr, 1.0 / 3.0);
            }
            // LMTD for the flow arrangement, read by ThermalResult.
            Fluids.LMTD = SPCChannelModel.LMTD(TPout.InletTemp[0], TPout.OutletTemp[0], TPout.InletTemp[1], TPout.OutletTemp[1], InputSPC.CounterCurrent);
            pt1 = Side[0].Mean.Rho; pt2 = Side[1].Mean.Rho;
		}

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void DX_TempSet(int Side, ref double t1, double t2, double t3, double t4, double ma1, double ma2)
		{
			
		}

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private double MaxTemperature(OutputCalcType OutputCalc, int i)
		{
            return System.Math.Max(Side[i].Tin, Side[i].Tout);
		}

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private double MinTemperature(OutputCalcType OutputCalc, int i)
		{
            return System.Math.Min(Side[i].Tin, Side[i].Tout);
		}
		#endregion
	
	// Public Classes
		
		public class OutputCalcType
		{
			/// <summary>
			/// Plain holder for one configuration's results, filled by ThermalResult and read by
			/// OutputCollect, X_Main and PDrop_Main.
			/// </summary>
			private int noofplates;
            private double kpredicted, krequired, kclean;
			private double performance;
			private double foulingfactor;
			private double heattransferarea, oversurface;
            /// <summary>
            /// Pressure drops per side in kPa.
            /// </summary>
            private double[] pressuredrop, wallviscosity;
            private double[] ntu;
			private ExtraType extra;

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            public OutputCalcType()
			{}


            #region public properties
            public int NoOfPlates
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return noofplates;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                { noofplates = value; }
            }

            public double Kpredicted
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return kpredicted;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                { kpredicted = value; }
            }

            public double Krequired
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return krequired;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                { krequired = value; }
            }

            public double Kclean
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return kclean;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                { kclean = value; }
            }

            public double Performance
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return performance;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                { performance = value; }
            }

            public double FoulingFactor
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return foulingfactor;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                { foulingfactor = value; }
            }

            public double HeatTransferArea
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return heattransferarea;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                { heattransferarea = value; }
            }

            public double OverSurface
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return oversurface;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                { oversurface = value; }
            }

            public double[] PressureDrop
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return pressuredrop;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                { pressuredrop = value; }
            }

            public double[] WallViscosity
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return wallviscosity;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                { wallviscosity = value; }
            }

            public double[] NTU
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return ntu;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                { ntu = value; }
            }

            public ExtraType Extra
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return extra;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                { extra = value; }
            }
            #endregion
        }


    }

    
    /// <summary>
    /// Message of an SPC run: Number stays 0 by default; clsSPC sets 1 for incomplete input, 2 for
    /// an unsolvable program, 3 for a failed design.
    /// </summary>
    public class MessageType
    {
        public int Number;
        public string Info;
        public string DetailedInformation;
        public bool Varning;

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public MessageType()
        { }
    }
}

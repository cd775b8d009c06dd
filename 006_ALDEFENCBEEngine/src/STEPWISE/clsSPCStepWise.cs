/*
 * Refines a single-phase plate heat exchanger result by splitting the exchanger into a number of
 * sections along the flow. SPCMain first runs clsSPC to fix the pack, duty and four temperatures
 * and copies them into TPout. DefCalc then builds a CBETopology whose node enthalpies step by an
 * equal share of the duty, evaluates each section's film and overall coefficients and required
 * area, spreads the pressures over the nodes, and sums the sections into an OutputCalcType.
 * OutputCollect overwrites area, K values, over-surface, pressure drops, NTU and extras of the
 * single-pass output while pack and temperatures stay, and Output holds a GeneralOutputType with
 * the topology. The SPC specific fields carry state between these steps, so they must run in that
 * order.
 */
using ALDEFEN.CBEEngine.CBESPC;
using ALDEFEN.CBEEngine.GENERAL;
using ALDEFEN.Fluids;

namespace ALDEFEN.CBEEngine.STEPWISE
{
    public class clsSPCStepWise : CoreCalculation<OutputSPCType>
    {
        private InputSPCType InputSPC;
        private OutputSPCType outputspc;
        private TempProgramType TPout;
        private GeneralOutputType goutput;
        private Fluid[] FluidObject;
        CBEInfoType CBEInfo;
        ChannelInfoType[] ChannelInfo;
        private PropertiesType Fluids;
        bool ContinueCalculation;
        /// <summary>
        /// Rebuilt by ObtainThermalSolution on each run; FNMatrix[j, i] is node j and FEMatrix[j,
        /// i] section j of side i.
        /// </summary>
        CBETopology Topology;
        /// <summary>
        /// Number of sections; CheckInput requires it to be positive.
        /// </summary>
        int Sections;
        private CalcDelegate CalcDelegateInstance;

        #region SPC specific parameters
        double[] InletEnthalpy, OutletEnthalpy;
        /// <summary>
        /// Per side, in Pa.
        /// </summary>
        double[] PortPressureDrop, ChannelPressureDrop, TotalPressureDrop;
        double[] PortVelocity;
        bool[] PressureDependency;
        /// <summary>
        /// Duty in W and its equal share per section.
        /// </summary>
        double TotalHeatLoad,HeatLoadPerSection;
        /// <summary>
        /// MassFlux is the same array as TPout.MassFlux; Tmean holds each side's mean temperature
        /// over the sections.
        /// </summary>
        double[] MassFlux,Tmean,Hmean;
        double WallTempResidue, WallResistance;
        /// <summary>
        /// Aavaliable is the single-pass pack area, Arequired the sum of the section areas.
        /// </summary>
        double Rf, Aavaliable, Arequired;
        int TotalNoOfChannelsBoth;
        /// <summary>
        /// Side inlet pressures, from the fluid objects or atmospheric.
        /// </summary>
        double pressureinlet1, pressureinlet2;
        int MassFlowCorrectionIterations;
        #endregion



        #region HelperFunctions
        /// <summary>
        /// Only the basic inputs are checked here; clsSPC checks the rest.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void CheckInput()
        {
            ContinueCalculation = Sections > 0 && CBEInfo != null && FluidObject != null && FluidObject.Length >= 2 && InputSPC != null;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SetMissingValues()
        {
            // The single-pass result fixes the pack, the duty and all four temperatures.
            TPout = InputSPC.TempProgram.ObjectCopy();
            // Clones, so later changes to TPout leave the single-pass output's arrays alone.
            TPout.InletTemp = (double[])outputspc.InletTemp.Clone();
            TPout.OutletTemp = (double[])outputspc.OutletTemp.Clone();
            TPout.MassFlux = (double[])outputspc.MassFlux.Clone();
            TPout.HeatLoad = outputspc.HeatLoad;
            TPout.NoOfPasses = (int[])outputspc.NoOfPasses.Clone();
            TPout.NoOfChannels = (int[,])outputspc.NoOfChannels.Clone();
            // The same array, not a copy.
            MassFlux = TPout.MassFlux;
            // A fluid without a positive pressure is taken at atmospheric pressure; clsSPC has
            // already put both fluids back to their initial pressures.
            pressureinlet1 = FluidObject[0].Pressure > 0 ? FluidObject[0].Pressure : FluidAccess.Atmosphere;
            pressureinlet2 = FluidObject[1].Pressure > 0 ? FluidObject[1].Pressure : FluidAccess.Atmosphere;
        }

        /// <summary>
        /// Sets the four end nodes; ObtainPressureDistribution calls it with the inlet pressures
        /// and the inlets less the total drops.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SetMissingValues(double[] PressureIn, double[] PressureOut)
        {
            Topology.PrimaryInletNode.Pressure = PressureIn[0];
            Topology.SecondaryInletNode.Pressure = PressureIn[1];
            Topology.PrimaryOutletNode.Pressure = PressureOut[0];
            Topology.SecondaryOutletNode.Pressure = PressureOut[1];
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType OutputCollect(OutputCalcType OutputCalc)
        {            
            // The stepwise area balance replaces the single-pass one; the pack stays.
            outputspc.HeatTransferArea = OutputCalc.HeatTransferArea;
            outputspc.Kpredicted = OutputCalc.Kpredicted;
            outputspc.Kclean = OutputCalc.Kclean;
            outputspc.Krequired = OutputCalc.Krequired;
            outputspc.OverSurface = OutputCalc.OverSurface;
            outputspc.PressureDrop = OutputCalc.PressureDrop;
            outputspc.NTU = OutputCalc.NTU;
            outputspc.Extra = OutputCalc.Extra;
            // Returns the same object, so unlisted single-pass fields such as temperatures, flows,
            // plates, passes and warnings remain.
            return outputspc;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        internal override void CheckOutput(OutputSPCType OutputSPC)
        {
            // Adds to the warnings of the single-pass run.
            if (OutputSPC.Warnings == null) OutputSPC.Warnings = new System.Collections.Generic.List<Warning>();
            // A section whose ends come closer than the allowed approach.
            double dtmin = double.MaxValue;
            foreach (ChannelStep step in Topology.ChannelSteps)
                dtmin = System.Math.Min(dtmin, System.Math.Min(System.Math.Abs(step.DT1(InputSPC.CounterCurrent)), System.Math.Abs(step.DT2(InputSPC.CounterCurrent))));
            // A MinGradigkeit of 0 or less disables the check.
            if (InputSPC.MinGradigkeit > 0 && dtmin < InputSPC.MinGradigkeit)
                OutputSPC.Warnings.Add(new MinimumDTWarning());
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private bool CrossFlowPossible()
        {
            return true;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void UpdateChannelSteps()
        {
            // Local film coefficients of each section at its own mean temperatures, the section's
            // overall coefficient and the area it needs for its share of the duty.
            ChannelInfoType[] ch = { SPCChannelModel.Channel(CBEInfo, 0), SPCChannelModel.Channel(CBEInfo, 1) };
            // The same wall resistance as clsSPC.ThermalResult: conduction, 0 without a positive
            // conductivity, plus both slit resistances.
            WallResistance = (CBEInfo.WallThermalConductivity > 0 ? CBEInfo.PlateThickness / CBEInfo.WallThermalConductivity : 0) + ch[0].SlitResistance + ch[1].SlitResistance;
            Rf = TPout.FoulingFactorSet ? TPout.FoulingFactor / 1000.0 : 0.0;
            // Reset here because each section adds its share below.
            Tmean = new double[2];
            for (int j = 0; j < Sections; j++)
            {
                ChannelStep step = Topology.ChannelSteps[j];
                SPCSide[] side = new SPCSide[2];
                for (int i = 0; i < 2; i++)
                {
                    FluidElement e = step.FluidElements[i];
                    side[i] = new SPCSide();
                    // A section's temperatures are those of its element's in and out nodes.
                    side[i].Tin = e.InNode.Temperature; side[i].Tout = e.OutNode.Temperature; side[i].M = MassFlux[i];
                    // Each section uses the whole pack's flow and the first column of the channel
                    // arrangement.
                    side[i].Channels = TPout.NoOfChannels[i, 0]; side[i].Passes = TPout.NoOfPasses[i];
                }
                // The wall start value is the mean of the section's four end temperatures.
                double tw = (side[0].Tin + side[0].Tout + side[1].Tin + side[1].Tout) / 4.0;
                // Two passes: the second uses the wall weighted by the first pass's film
                // coefficients, and the wall after the second pass goes to the wall nodes.
                for (int pass = 0; pass < 2; pass++)
                {
                    for (int i = 0; i < 2; i++)
                    {
                        SPCChannelModel.SetProperties(side[i], FluidObject[i], tw);
                        SPCChannelModel.Evaluate(side[i], CBEInfo, ch[i]);
                    }
                    // e.g. α 5000 at 60 °C and 3000 at 30 °C give 48.75 °C.
                    tw = (side[0].Alpha * side[0].Tmean + side[1].Alpha * side[1].Tmean) / (side[0].Alpha + side[1].Alpha);
                }
                for (int i = 0; i < 2; i++)
                {
                    FluidElement e = step.FluidElements[i];
                    e.Alpha = side[i].Alpha; e.AlphaIS = side[i].Alpha;
                    e.ReynoldsNumber = side[i].Re;
                    e.FP = side[i].Xi;
                    // Nusselt number α·Dh/λ, e.g. 5000 × 0.004 / 0.6 ≈ 33.
                    e.NU = side[i].Alpha * CBEInfo.Dh / side[i].Mean.Lam;
                    // The channel drop is split evenly, e.g. 30 kPa over 10 sections gives 3 kPa
                    // each.
                    e.LocalPressureDrop = side[i].DPChannel / Sections;
                    e.MassFlow = side[i].M;
                    e.TemperatureMean = side[i].Tmean;
                    e.EnthalpyMean = (e.InNode.Enthalpy + e.OutNode.Enthalpy) / 2.0;
                    // Uses the pressures of the thermal step; ObtainPressureDistribution
                    // recomputes this mean later.
                    e.PressureMean = (e.InNode.Pressure + e.OutNode.Pressure) / 2.0;
                    LocalFluidProperties lp = new LocalFluidProperties();
                    lp.Density = side[i].Mean.Rho; lp.Viscosity = side[i].Mean.Mu; lp.PrandtlNumber = side[i].Mean.Pr;
                    lp.Conductivity = side[i].Mean.Lam; lp.SpecificHeat = side[i].Mean.Cp;
                    e.FluidProp = lp;
                    // Each section adds 1/n of its mean temperature.
                    Tmean[i] += side[i].Tmean / Sections;
                }
                step.Wall.WallProp = new WallProperties(CBEInfo.PlateThickness, CBEInfo.WallThermalConductivity, ch[0].SlitResistance + ch[1].SlitResistance);
                step.Wall.NodeLeft.Temperature = tw; step.Wall.NodeRight.Temperature = tw;
                double clean = 1.0 / (1.0 / side[0].Alpha + 1.0 / side[1].Alpha + WallResistance);
                // Co-current factor only for parallel flow and only when positive.
                if (!InputSPC.CounterCurrent && CBEInfo.CoCurrHTCFactor > 0) clean *= CBEInfo.CoCurrHTCFactor;
                step.HTCClean = clean;
                step.HTCPredicted = 1.0 / (1.0 / clean + Rf);
                // Section LMTD for the flow arrangement.
                step.LMTD = SPCChannelModel.LMTD(side[0].Tin, side[0].Tout, side[1].Tin, side[1].Tout, InputSPC.CounterCurrent);
                // e.g. 10000 W per section with K 4000 and LMTD 5 K gives 0.5; a non-positive LMTD
                // gives infinity, which makes Arequired infinite too.
                step.AreaRequired = step.LMTD > 0 ? HeatLoadPerSection / (step.HTCPredicted * step.LMTD) : double.PositiveInfinity;
                step.AreaRequiredClean = step.LMTD > 0 ? HeatLoadPerSection / (clean * step.LMTD) : double.PositiveInfinity;
            }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void ObtainThermalSolution()
        {
            // Equal duty per section: the node enthalpies step by Q/n along each side (the secondary
            // from its own inlet, which is the last node in counter-current flow).
            bool cc = InputSPC.CounterCurrent;
            // A new topology for the section count and flow direction.
            Topology = new CBETopology(Sections, cc);
            Topology.CreateTopology();
            TotalHeatLoad = TPout.HeatLoad * 1000.0;
            // e.g. 100 kW in 10 sections gives 10 kW each.
            HeatLoadPerSection = TotalHeatLoad / Sections;
            // The side with the higher inlet is hot.
            int hot = TPout.InletTemp[0] > TPout.InletTemp[1] ? 0 : 1;
            double[] p = { pressureinlet1, pressureinlet2 };
            InletEnthalpy = new double[2];
            for (int i = 0; i < 2; i++) InletEnthalpy[i] = FluidAccess.Liquid(FluidObject[i], TPout.InletTemp[i]).H;
            for (int j = 0; j <= Sections; j++)
            {
                for (int i = 0; i < 2; i++)
                {
                    // k counts sections from the side's own inlet; in counter-current flow
                    // secondary node j lies Sections - j steps from its inlet, so with 10 sections
                    // node 0 is its outlet.
                    int k = (i == 1 && cc) ? Sections - j : j;
                    FluidNode node = Topology.FNMatrix[j, i];
                    // Enthalpy steps by the section duty over the flow, falling on the hot side,
                    // e.g. 10 kW at 2 kg/s is 5 kJ/kg per section.
                    node.Enthalpy = InletEnthalpy[i] + (i == hot ? -1.0 : 1.0) * k * HeatLoadPerSection / MassFlux[i];
                    // All nodes start at the inlet pressure; ObtainPressureDistribution lowers
                    // them.
                    node.Pressure = p[i];
                    // The inlet node keeps the given temperature exactly instead of a recomputed
                    // one.
                    node.Temperature = k == 0 ? TPout.InletTemp[i] : FluidAccess.LiquidTemperature(FluidObject[i], node.Enthalpy, TPout.InletTemp[i]);
                }
            }
            // Section coefficients and areas need the node temperatures just set.
            UpdateChannelSteps();
            Arequired = 0;
            foreach (ChannelStep step in Topology.ChannelSteps) Arequired += step.AreaRequired;
            // The pack area of the single-pass result.
            Aavaliable = outputspc.HeatTransferArea;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void ObtainPressureDistribution()
        {
            // Channel drops summed over the sections, port drops from the single-pass ports; the
            // node pressures fall along each side's flow direction.
            ChannelPressureDrop = new double[2]; PortPressureDrop = new double[2]; TotalPressureDrop = new double[2];
            for (int i = 0; i < 2; i++)
            {
                // Summed section drops, each 1/n of its section's channel drop.
                foreach (ChannelStep step in Topology.ChannelSteps) ChannelPressureDrop[i] += step.FluidElements[i].LocalPressureDrop;
                // Port drop from the single-pass result, kPa to Pa.
                PortPressureDrop[i] = outputspc.Extra.PortPressureDrop[i] * 1000.0;
                TotalPressureDrop[i] = ChannelPressureDrop[i] + PortPressureDrop[i];
            }
            // End nodes: the inlet pressure in, the inlet less the total drop out.
            SetMissingValues(new double[] { pressureinlet1, pressureinlet2 },
                new double[] { pressureinlet1 - TotalPressureDrop[0], pressureinlet2 - TotalPressureDrop[1] });
            for (int i = 0; i < 2; i++)
            {
                FluidNode inlet = i == 0 ? Topology.PrimaryInletNode : Topology.SecondaryInletNode;
                // Half the port drop is taken at the inlet port, e.g. a 4 kPa port drop puts the
                // first section's inlet 2 kPa below the inlet node.
                double pin = inlet.Pressure - PortPressureDrop[i] / 2.0;
                for (int j = 0; j < Sections; j++)
                {
                    // Elements are walked in each side's flow direction, backwards for the
                    // counter-current secondary.
                    int k = (i == 1 && InputSPC.CounterCurrent) ? Sections - 1 - j : j;
                    FluidElement e = Topology.FEMatrix[k, i];
                    // Only the first element in flow order gets its inlet pressure here.
                    if (j == 0) e.InNode.Pressure = pin;
                    // Each element's outlet lies its local drop below its inlet.
                    e.OutNode.Pressure = e.InNode.Pressure - e.LocalPressureDrop;
                    e.PressureMean = (e.InNode.Pressure + e.OutNode.Pressure) / 2.0;
                }
                FluidNode outlet = i == 0 ? Topology.PrimaryOutletNode : Topology.SecondaryOutletNode;
                // The other half of the port drop comes off the outlet node.
                outlet.Pressure -= PortPressureDrop[i] / 2.0;
            }
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private double WallTemperatureResidue()
        {
            return 0;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SetTempBasedParameters()
        {
        }



        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private double MaxTemperature(OutputCalcType OutputCalc, int i)
        {
            return 0;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private double MinTemperature(OutputCalcType OutputCalc, int i)
        {
            return 0;
        }
        #endregion
        #region public properties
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
        /// Built by X_Main; null until a run gets that far.
        /// </summary>
        public GeneralOutputType Output
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return goutput;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                goutput = value;
            }
        }
        #endregion

        /// <summary>
        /// Stores references and the section count; nothing is checked until SPCMain.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public clsSPCStepWise(CBEInfoType cbeinfo, Fluid[] fluidobject, InputSPCType inputspc, int sections)
        {
            CBEInfo = cbeinfo;
            ChannelInfo = cbeinfo != null ? cbeinfo.ChannelObjects : null;
            FluidObject = fluidobject;
            InputSPC = inputspc;
            Sections = sections;
            ContinueCalculation = true;
        }

        /// <summary>
        /// The order is required: the pressure step reads the topology and local drops of the
        /// thermal step, and X_Main reads both.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType DefCalc()
        {
            ObtainThermalSolution();
            ObtainPressureDistribution();
            return X_Main();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public OutputSPCType SPCMain()
        {
            // The single-pass calculation sizes (or takes) the pack and fixes the temperature
            // program; the sections then give the local coefficients, areas and pressures.
            CheckInput();
            // Returns null, not an output object, when the basic check fails.
            if (!ContinueCalculation) return null;
            // A fresh single-pass calculation on the same geometry, fluids and input; it saves and
            // restores the fluid pressures itself.
            outputspc = new clsSPC(CBEInfo, FluidObject, InputSPC).Calculate();
            // Continue only with an existing single-pass result, message 0 and temperatures.
            ContinueCalculation = outputspc.Exist && outputspc.Message != null && outputspc.Message.Number == 0 && outputspc.InletTemp != null;
            // Otherwise the single-pass result is returned with its message.
            if (!ContinueCalculation) return outputspc;
            SetMissingValues();
            outputspc = DefCalc();
            CheckOutput(outputspc);
            return outputspc;
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public override ALDEFEN.CBEEngine.CBESPC.OutputSPCType Calculate()
        {
            return SPCMain();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputCalcType CalcNormal()
        {
            // Area-weighted coefficients of the sections: K·A summed over the required areas.
            OutputCalcType r = new OutputCalcType();
            double ka = 0, kaclean = 0, a0 = 0, a1 = 0;
            foreach (ChannelStep step in Topology.ChannelSteps)
            {
                // Area-weighted, e.g. 0.5 m² at 4000 and 0.3 m² at 5000 give (2000 + 1500) / 0.8 =
                // 4375.
                ka += step.HTCPredicted * step.AreaRequired;
                kaclean += step.HTCClean * step.AreaRequired;
                a0 += step.FluidElements[0].Alpha * step.AreaRequired;
                a1 += step.FluidElements[1].Alpha * step.AreaRequired;
            }
            // Plates from the single-pass result.
            r.NoOfPlates = outputspc.NoOfPlates;
            r.HeatTransferArea = Aavaliable;
            r.Kpredicted = ka / Arequired;
            r.Kclean = kaclean / Arequired;
            // Required K scaled to the available area, e.g. 4375 × 0.8 / 1.0 = 3500.
            r.Krequired = r.Kpredicted * Arequired / Aavaliable;
            // e.g. 1.0 m² available over 0.8 m² required gives 25 %.
            r.OverSurface = (Aavaliable / Arequired - 1.0) * 100.0;
            // Fouling as given in the program, in m²K/kW.
            r.FoulingFactor = TPout.FoulingFactor;
            r.Performance = TotalHeatLoad / 1000.0;
            r.PressureDrop = new double[] { TotalPressureDrop[0] / 1000.0, TotalPressureDrop[1] / 1000.0 };
            r.WallViscosity = outputspc.WallViscosity;
            r.NTU = new double[2];
            for (int i = 0; i < 2; i++)
                r.NTU[i] = r.Kpredicted * Aavaliable * System.Math.Abs(TPout.InletTemp[i] - TPout.OutletTemp[i]) / TotalHeatLoad;
            // The single-pass Extra object is reused and partly overwritten; fields not set here
            // keep their single-pass values.
            ExtraType x = outputspc.Extra;
            x.FilmCoefficient = new double[] { a0 / Arequired, a1 / Arequired };
            // Mean temperatures averaged over the sections.
            x.RefTemp = (double[])Tmean.Clone();
            x.PortPressureDrop = new double[] { PortPressureDrop[0] / 1000.0, PortPressureDrop[1] / 1000.0 };
            x.OverSurfacing = r.OverSurface;
            r.Extra = x;
            return r;
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType X_Main()
        {
            OutputCalcType calc = CalcNormal();
            // The general output carries areas, K, the drops per side and the mean film
            // coefficients, with TPout and the topology.
            goutput = new GeneralOutputType(Aavaliable, Arequired, calc.OverSurface, calc.Kpredicted,
                ChannelPressureDrop[0] / 1000.0, ChannelPressureDrop[1] / 1000.0, PortPressureDrop[0] / 1000.0, PortPressureDrop[1] / 1000.0,
                calc.Extra.FilmCoefficient[0], calc.Extra.FilmCoefficient[1], TPout, Topology);
            return OutputCollect(calc);
        }


        /// <summary>
        /// Result holder for the summed sections, with the same members as clsSPC's OutputCalcType;
        /// filled by CalcNormal and read by X_Main and OutputCollect.
        /// </summary>
        public class OutputCalcType
        {
            private int noofplates;
            private double kpredicted, krequired, kclean;
            private double performance;
            private double foulingfactor;
            private double heattransferarea, oversurface;
            private double[] pressuredrop, wallviscosity;
            private double[] ntu;
            private ExtraType extra;


            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            public OutputCalcType()
            {}


            #region public properies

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
}

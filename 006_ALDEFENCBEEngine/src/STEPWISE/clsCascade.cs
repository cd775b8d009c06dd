/*
 * Rates a stepwise exchanger over a chain of channel steps, gathering named results in
 * OutputCascade and warnings in CascadeWarnings. CalculateRating runs the set-up and then one pass
 * that reports each step's element values, refreshes properties and coefficients per step, sums
 * the step results and walks the pressure along both channels. From the required and available
 * areas and the two side coefficients it then derives Rf, copies boundary values and raises
 * friction and capacity warnings. Topology, TotalHeatLoad, MassFlux, Aavaliable, WallResistance
 * and the pressure-drop arrays are shared state that these methods read and write in that fixed
 * order.
 */
using System;
using System.Collections.Generic;
using ALDEFEN.Fluids;
using ALDEFEN.CBEEngine.CBESPC;
using System.Runtime.CompilerServices;
using ALDEFEN.CBEEngine.GENERAL;

namespace ALDEFEN.CBEEngine.STEPWISE
{
    public partial class clsCascade
    {
        /// <summary>
        /// Run inputs read across the methods below: flows, inlet temperatures and pressures,
        /// orientation, channel options, flux values and default pressure drops.
        /// </summary>
        private CascadeInputType InputCascade;
        /// <summary>
        /// Named results written through the indexer, so a later write replaces an earlier one;
        /// reading a key that was never written throws KeyNotFoundException.
        /// </summary>
        public Dictionary<string, double> OutputCascade;
        public List<Warning> CascadeWarnings;
        /// <summary>
        /// Index 0 is the primary fluid and index 1 the secondary, matching FluidElements[0] and
        /// [1] in every step.
        /// </summary>
        Fluid[] FluidObject;
        private CBEInfoType CBEInfo;
        private ChannelInfoType[] ChannelInfo;
        /// <summary>
        /// Read only in the VaryFlowFractions pressure branch: entries 0 and 1 are averaged for the
        /// ring term, and entries 2 and 3 for the primary inlet port term.
        /// </summary>
        double[] vringinfo;
        private CBETopology Topology;
        /// <summary>
        /// Number of steps CasacadeWarnings loops over; it reads one friction key per side for each
        /// of them.
        /// </summary>
        private int Sections;
        /// <summary>
        /// Set true by the constructor; ObtainPressureDistribution runs its body only while it is
        /// true.
        /// </summary>
        public bool Exists;

        // Interim values
        private double TotalHeatLoad;
        /// <summary>
        /// TotalHeatLoad divided evenly over the channel steps.
        /// </summary>
        private double HeatLoadPerSection;
        /// <summary>
        /// Per-step primary MassFlow stored on the previous UpdateChannelSteps pass; it is the
        /// denominator of the varying flow fraction.
        /// </summary>
        private double[] MassFlux;
        private double[] Tmean;
        private double[] Hmean;
        private double[] InletEnthalpy;
        private double[] OutletEnthalpy;
        private double[] InletTemperature;
        private double[] OutletTemperature;
        /// <summary>
        /// Per-step pressure drop added to the node-average pressure inside
        /// UpdateCascadeFluidPropertieswithoutdp.
        /// </summary>
        private double[] CalculatedChannelPressureDrop;
        private int[] nChannels;
        /// <summary>
        /// Put in series with each half coefficient to form the clean coefficients, and added to
        /// both side resistances in Rf.
        /// </summary>
        private double WallResistance;
        private double Rf;
        /// <summary>
        /// Divisor for each step's HTCClean and HTCPredicted ratios and for the area ratio in Rf.
        /// </summary>
        private double Aavaliable;
        private double Arequired;
        private double pressureinlet1;
        private double pressureinlet2;
        /// <summary>
        /// Entry 0 scales the CondPressureDrop_Port outputs and entry 1 the EvapPressureDrop_Port
        /// outputs of ObtainPressureDistribution.
        /// </summary>
        private double[] PortVelocity;
        private MessageType cMessage;
        bool ContinueCalculation;
        /// <summary>
        /// Sum of absolute wall temperature changes, written by WallTemperatureResidue.
        /// </summary>
        double WallTempResidue;
        /// <summary>
        /// Half of each step's secondary local pressure drop; dpPortCond holds the primary halves.
        /// Both are filled in ObtainPressureDistribution and indexed by step up to
        /// ChannelInfo[0].nChannels.
        /// </summary>
        double[] dpPortEvap;
        double[] dpPortCond;

        public MessageType CMessage
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return cMessage; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { cMessage = value; }
        }


        /// <summary>
        /// Only stores the inputs and creates empty output collections; no calculation runs until
        /// CalculateRating is called.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public clsCascade(CascadeInputType InputCascade, Fluid[] FluidObject, CBEInfoType CBEInfo,ChannelInfoType[] ChannelInfo, int Sections, double[] vringinfo)
        {
            this.InputCascade = InputCascade;
            this.OutputCascade = new Dictionary<string, double>();
            this.CascadeWarnings = new List<Warning>();
            this.FluidObject = FluidObject;
            this.CBEInfo = CBEInfo;
            this.ChannelInfo = ChannelInfo;
            this.vringinfo = vringinfo;
            this.Sections = Sections;
            Exists = true;

            
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void CalculateRating()
        {
            // ContinueCalculation starts out false; the set-up (InitializeRating) sets it, so this
            // guard runs the set-up first and returns when the inputs cannot describe a cascade.
            if (ContinueCalculation == false && this.InitializeRating() == false)
                return;

            this.StepWiseIterationsforCascade();
            // Rf = 1 / ((Arequired / Aavaliable − 1) × (1/HTCHot + 1/HTCCold + WallResistance)),
            // reading HTCHot and HTCCold from OutputCascade. Example: areas 12 and 10, both
            // coefficients 2000, wall resistance 0 give 0.2 × 0.001 = 0.0002, so Rf = 5000. Equal
            // areas divide by zero and give infinity.
            Rf = 1 / ((Arequired / Aavaliable - 1) * (1 / OutputCascade["HTCHot"] + 1 / OutputCascade["HTCCold"] + WallResistance));

            // Runs after Rf because it copies Rf and both area values into OutputCascade.
            this.setBoundaryValues();
            // Reads the per-step friction and DiffCapacityRate that setBoundaryValues leaves.
            this.CasacadeWarnings();
        }

        /// <summary>
        /// One pass in a fixed order. The report step runs before the update, so it shows the
        /// values the elements held before this pass's property refresh.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void StepWiseIterationsforCascade()
        {
            this.ObtainThermalSolution();
            this.UpdateChannelSteps();
            this.SumStepResults();
            this.ObtainPressureDistribution();
        }

        /// <summary>
        /// Copies each step's primary and secondary element values into OutputCascade without
        /// changing any element.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void ObtainThermalSolution()
        {
            // The per-section load is the total split evenly over the steps. UpdateChannelSteps
            // repeats this with the same total.
            int n = Topology.ChannelSteps.Length;
            this.HeatLoadPerSection = this.TotalHeatLoad / n;
            for (int i = 0; i < n; i++)
            {
                FluidElement fluidprimary = Topology.ChannelSteps[i].FluidElements[0];
                FluidElement fluidsecondary = Topology.ChannelSteps[i].FluidElements[1];

                // Keys are numbered from 1, so step i is written as Step_(i+1); CasacadeWarnings
                // reads the friction keys back with the same numbering.
                OutputCascade["Primary_AvgHTC_Step_" + (i + 1)] = fluidprimary.Alpha;
                OutputCascade["Primary_AvgReynolds_Step_" + (i + 1)] = fluidprimary.ReynoldsNumber;
                OutputCascade["Primary_AvgPrandtl_Step_" + (i + 1)] = fluidprimary.FluidProp.PrandtlNumber;
                // Nusselt output is the ratio Alpha / AlphaIS; an AlphaIS of 0 gives infinity or
                // NaN.
                OutputCascade["Primary_AvgNusselt_Step_" + (i + 1)] = fluidprimary.Alpha / fluidprimary.AlphaIS;
                // Friction output = density × DPStatic × velocity / (2 × 9.80665 × MassFlow).
                // Example: density 1000, DPStatic 2, velocity 1 and MassFlow 0.5 give 2000 /
                // 9.80665 ≈ 203.9. A MassFlow of 0 divides by zero.
                OutputCascade["Primary_AvgFriction_Step_" + (i + 1)] = fluidprimary.FluidProp.Density * fluidprimary.DPStatic * fluidprimary.FlowVelocity / (2 * 9.80665 * fluidprimary.MassFlow);
                OutputCascade["Primary_Step_" + (i + 1) + "_FlowVelocity"] = fluidprimary.FlowVelocity;

                OutputCascade["Primary_AvgStretchingFactor_Step_" + (i + 1)] = fluidprimary.ChargeFactor;

                OutputCascade["Secondary_AvgHTC_Step_" + (i + 1)] = fluidsecondary.Alpha;
                OutputCascade["Secondary_AvgReynolds_Step_" + (i + 1)] = fluidsecondary.ReynoldsNumber;
                OutputCascade["Secondary_AvgPrandtl_Step_" + (i + 1)] = fluidsecondary.FluidProp.PrandtlNumber;
                OutputCascade["Secondary_AvgNusselt_Step_" + (i + 1)] = fluidsecondary.Alpha / fluidsecondary.AlphaIS;
                OutputCascade["Secondary_AvgFriction_Step_" + (i + 1)] = fluidsecondary.FluidProp.Density * fluidsecondary.DPStatic * fluidsecondary.FlowVelocity / (2 * 9.80665 * fluidsecondary.MassFlow);
                OutputCascade["Secondary_Step_" + (i + 1) + "_FlowVelocity"] = fluidsecondary.FlowVelocity;

                OutputCascade["Secondary_AvgStretchingFactor_Step_" + (i + 1)] = fluidsecondary.ChargeFactor;
            }
        }

        /// <summary>
        /// For each step, refreshes both fluid elements at the left wall node temperature and fills
        /// a coefficient table, optionally passing it through LMTDEngine.AnnularTubeML1. It spreads
        /// the result over the step's two channel items, re-evaluates both elements with the step's
        /// pressure drop, then derives LMTD, required areas and the area ratios.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void UpdateChannelSteps()
        {
            double[,] HTCLM1;
            int n1;
            // A circular orientation sizes the table with 200 columns and any other orientation
            // with 2; only columns 0 and 1 are filled here.
            if (InputCascade.Orientation == GENERAL.XSectionType.Circular)
                n1 = 200;
            else
                n1 = 2;


            HTCLM1 = new double[2, n1];


            int n = Topology.ChannelSteps.Length;
            this.HeatLoadPerSection = this.TotalHeatLoad / n;
            for (int i = 0; i < n; i++)
            {
                FluidElement fluidprimary = Topology.ChannelSteps[i].FluidElements[0];
                FluidElement fluidsecondary = Topology.ChannelSteps[i].FluidElements[1];
                WallElement wall = Topology.ChannelSteps[i].Wall;
                // The primary update gets the wall-minus-mean temperature difference as its heat
                // flux argument and PrimaryFlux as falpha, while the secondary gets falpha 1. The
                // difference uses the element's mean temperature from before this call, because
                // arguments are evaluated first.
                fluidprimary.UpdateCascadeFluidProperties(FluidObject[0] as SSPRPGridFluid, wall.NodeLeft.Temperature, ChannelInfo[0], CBEInfo, (wall.NodeLeft.Temperature - fluidprimary.TemperatureMean), InputCascade.PrimaryFlux);
                fluidsecondary.UpdateCascadeFluidProperties(FluidObject[1] as SSPRPGridFluid, wall.NodeLeft.Temperature, ChannelInfo[1], CBEInfo, (wall.NodeLeft.Temperature - fluidsecondary.TemperatureMean), 1);


                // Column 0 of both rows is 1. Column 1 holds the primary Alpha in row 1 and the
                // secondary Alpha divided by its ChargeFactor in row 0, so a ChargeFactor of 0
                // divides by zero.
                HTCLM1[1, 1] = fluidprimary.Alpha;
                HTCLM1[0, 1] = fluidsecondary.Alpha / fluidsecondary.ChargeFactor;
                HTCLM1[0, 0] = 1;
                HTCLM1[1, 0] = 1;
                // AnnularTubeML1 runs with −1 only for complex-concentric orientation with
                // assigned flow fractions. The VaryFlowFractions call below has no orientation
                // test.
                if(InputCascade.Orientation==GENERAL.XSectionType.ComplexConcentric)
                    if(InputCascade.VChannelOption==VChannelOptionType.AssignFlowFractions)
                    LMTDEngine.AnnularTubeML1(HTCLM1, wall.WallProp.Thickness, wall.WallProp.ThermalConductivity, wall.WallProp.SlitResistance, -1,true);
                // The flow fraction is the current MassFlow over the MassFlux[i] stored on the
                // previous pass; the set-up stores the primary flow, so the first ratio is 1.
                if(InputCascade.VChannelOption==VChannelOptionType.VaryFlowFractions)
                    LMTDEngine.AnnularTubeML1(HTCLM1, wall.WallProp.Thickness, wall.WallProp.ThermalConductivity, wall.WallProp.SlitResistance, fluidprimary.MassFlow/MassFlux[i],true);

                // Both halves of channel item 0 get row 0 (the secondary-side value) scaled back by
                // the secondary ChargeFactor / 2. Item 1 gets row 1 scaled by the primary factor. Each
                // half carries half the step's coefficient.
                Topology.ChannelSteps[i].ChannelItems[0].FluidElements[0].Alpha = HTCLM1[0, 1] * fluidsecondary.ChargeFactor / 2.0;
                Topology.ChannelSteps[i].ChannelItems[0].FluidElements[1].Alpha = HTCLM1[0, 1] * fluidsecondary.ChargeFactor / 2.0;
                Topology.ChannelSteps[i].ChannelItems[1].FluidElements[0].Alpha = HTCLM1[1, 1] * fluidprimary.ChargeFactor / 2.0;
                Topology.ChannelSteps[i].ChannelItems[1].FluidElements[1].Alpha = HTCLM1[1, 1] * fluidprimary.ChargeFactor / 2.0;


                // Clean coefficient = 1 / (1/h + WallResistance) for each half coefficient h.
                // Example: h 1000 and resistance 0.0005 give 1 / 0.0015 ≈ 666.7.
                Topology.ChannelSteps[i].ChannelItems[0].FluidElements[0].HTCClean = 1/(1 / (HTCLM1[0, 1] * fluidsecondary.ChargeFactor / 2.0)  + WallResistance);
                Topology.ChannelSteps[i].ChannelItems[0].FluidElements[1].HTCClean = 1 / (1 / (HTCLM1[0, 1] * fluidsecondary.ChargeFactor / 2.0) + WallResistance);
                Topology.ChannelSteps[i].ChannelItems[1].FluidElements[0].HTCClean = 1 / (1 / (HTCLM1[1, 1] * fluidprimary.ChargeFactor / 2.0) + WallResistance);
                Topology.ChannelSteps[i].ChannelItems[1].FluidElements[1].HTCClean = 1 / (1 / (HTCLM1[1, 1] * fluidprimary.ChargeFactor / 2.0) + WallResistance);

                // Stored before the second update so that the next pass can divide the new primary
                // MassFlow by it.
                MassFlux[i] = fluidprimary.MassFlow;
                fluidprimary.UpdateCascadeFluidPropertieswithoutdp(FluidObject[0] as SSPRPGridFluid, wall.NodeLeft.Temperature, ChannelInfo[0], CBEInfo, CalculatedChannelPressureDrop[i], InputCascade.Primaryheatflux);
                fluidsecondary.UpdateCascadeFluidPropertieswithoutdp(FluidObject[1] as SSPRPGridFluid, wall.NodeLeft.Temperature, ChannelInfo[1], CBEInfo, CalculatedChannelPressureDrop[i], InputCascade.Backsideheatflux);
                // LMTD is taken only after both elements have been re-evaluated.
                Topology.ChannelSteps[i].LMTD = this.LMTDRate(i);
                // Required area = per-step load / (LMTD × secondary Alpha). Example: load 1000,
                // LMTD 5 and Alpha 2000 give 0.1. HTCPredicted below is that area divided by
                // Aavaliable, so it holds an area ratio.
                Topology.ChannelSteps[i].AreaRequired = HeatLoadPerSection / (Topology.ChannelSteps[i].LMTD * fluidsecondary.Alpha);


                // The clean area uses the HTCClean of channel item 0's first element, which is the
                // secondary-based half coefficient with the wall resistance added.
                Topology.ChannelSteps[i].AreaRequiredClean = HeatLoadPerSection / (Topology.ChannelSteps[i].LMTD * Topology.ChannelSteps[i].ChannelItems[0].FluidElements[0].HTCClean);
                Topology.ChannelSteps[i].HTCClean = Topology.ChannelSteps[i].AreaRequiredClean / Aavaliable;


                Topology.ChannelSteps[i].HTCPredicted = Topology.ChannelSteps[i].AreaRequired / Aavaliable;
            }
        }


        /// <summary>
        /// Walks pressure along both sides over ChannelInfo[0].nChannels steps. The left side
        /// starts at the secondary inlet pressure and loses each step's element-1 DPStatic plus a
        /// share of the port loss; the right side starts at the primary inlet pressure and takes
        /// the steps in reverse with element 0. It also sums static and friction drops and writes
        /// the ring, port and inlet-pressure results.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void ObtainPressureDistribution()
        {
            int n = ChannelInfo[0].nChannels;
            double PrimaryMassFlow = ChannelInfo[0].nChannels * ChannelInfo[0].PerChannelFlow;
            double SecondaryMassFlow = ChannelInfo[1].nChannels * ChannelInfo[1].PerChannelFlow;
            // FullConfig doubles the total flows; grid fluids are then taken per channel at half
            // of the total.
            double PrimaryTotalFlow = CBEInfo.FullConfig ? 2 * PrimaryMassFlow : PrimaryMassFlow;
            double SecondaryTotalFlow = CBEInfo.FullConfig ? 2 * SecondaryMassFlow : SecondaryMassFlow;
            double pressurechannelseleft, pressurechannelsright;
            double dp1all = 0.0, dp2all = 0.0;
            // Density 1000 is the default used in V1all before the step loop changes densityfluid.
            double densityfluid = 1000;
            double dpPortERatio = 1.0;
            double dpPortInRatio = 1.0;
            double dynViscosity;
            double dynViscosityTInlet1;
            Fluid F1, F2;
            if (Exists == true)
            {
                // Plain Fluid objects are used directly; otherwise each grid fluid supplies a
                // channel fluid for half its total flow.
                if (this.FluidObject[0] is Fluid)
                {
                    F1 = FluidObject[0] as Fluid;
                    F2 = FluidObject[1] as Fluid;
                }
                else
                {
                    SSPRPGridFluid F1temp, F2temp;
                    F1temp = FluidObject[0] as SSPRPGridFluid;
                    F1 = F1temp.Channel(PrimaryTotalFlow / 2);

                    F2temp = FluidObject[1] as SSPRPGridFluid;
                    F2 = F2temp.Channel(SecondaryTotalFlow / 2);

                }

                double lengthchannel = CBEInfo.PlateProjectedLength;
                F1.TQ(this.InputCascade.PrimaryInletTemperature, 0);
                TwoPhaseFluid twoPhaseFluid = F1.TwoPhaseKit.StabilizedTwoPhaseFluid();
                dynViscosityTInlet1 = twoPhaseFluid.DynamicViscosity;

                // Each port share is half of the step's local pressure drop: element 0 for
                // dpPortCond and element 1 for dpPortEvap.
                for (int k = 0; k < n; k++)
                {
                    dpPortCond[k] = Topology.ChannelSteps[k].FluidElements[0].LocalPressureDrop / 2;
                    dpPortEvap[k] = Topology.ChannelSteps[k].FluidElements[1].LocalPressureDrop / 2;
                }
                double minK, maxK;
                minK = 0.01;
                maxK = 10;
                // The maldistribution ring drop is written first; both the AssignFlowFractions and
                // VaryFlowFractions branches overwrite it.
                OutputCascade["dpvRingRequired"] = PressureDropVRingForMaldist((double)this.ChannelInfo[1].nChannels, this.ChannelInfo[1].vringOrifices, minK, maxK);
                double PreDropSecondaryInletPort = 0.0;
                double PreDropSecondaryOutletPort = 0.0;

                double PreDropPrimaryInletPort = this.dPpoIN();

                double PreDropPrimaryOutletPort = 0.0;

                if (InputCascade.VChannelOption == VChannelOptionType.AssignFlowFractions)
                {
                    // Of the three returned values, index 1 becomes the required ring drop and
                    // index 2 the secondary inlet port term.
                    double[] vRing = this.PressureDropVRing((double)ChannelInfo[1].nChannels, this.ChannelInfo[1].vringOrifices, minK, maxK);
                    OutputCascade["dpvRingRequired"] = vRing[1];
                    PreDropSecondaryInletPort = vRing[2];

                    PreDropSecondaryOutletPort = this.CondPressureDrop_Port();
                }


                if (InputCascade.VChannelOption == VChannelOptionType.VaryFlowFractions)
                {
                    // Ring term = mean of vringinfo[0] and [1] × mean inlet density of both
                    // fluids. Primary outlet and secondary inlet then share that value, and the
                    // secondary outlet takes the primary inlet port term.
                    double Vringeff = (vringinfo[0] + vringinfo[1]) / 2;
                    double avgdensityin = (F1.DensityMass + F2.DensityMass) / 2;
                    PreDropSecondaryInletPort = Vringeff * avgdensityin;
                    double V1all;
                    // V1all = flow / 1000 / π / D² × 4, doubled for FullConfig. Example: flow 1
                    // and D 0.05 give 0.001 / π / 0.0025 × 4 ≈ 0.509.
                    if (this.CBEInfo.FullConfig)
                        V1all = this.InputCascade.PrimaryInletFlow / densityfluid / Math.PI / Math.Pow(this.CBEInfo.PortDiameterIn, 2) * 4 * 2;
                    else
                        V1all = this.InputCascade.PrimaryInletFlow / densityfluid / Math.PI / Math.Pow(this.CBEInfo.PortDiameterIn, 2) * 4;
                    PreDropPrimaryInletPort = (vringinfo[2] + vringinfo[3]) / 2 * V1all * V1all;
                    PreDropPrimaryOutletPort = PreDropSecondaryInletPort;
                    PreDropSecondaryOutletPort = PreDropPrimaryInletPort;
                    OutputCascade["dpvRingRequired"] = PreDropSecondaryInletPort;
                }




                // The right side starts from the primary inlet pressure minus the inlet term times
                // dPpoIN. The left side starts from the secondary inlet pressure minus the
                // secondary outlet term.
                pressurechannelsright = this.InputCascade.PrimaryInletPressure - (PreDropPrimaryInletPort * dPpoIN());
                pressurechannelseleft = this.InputCascade.SecondaryInletPressure - PreDropSecondaryOutletPort;

                int n2 = n;
                for (int k = 0; k < n2; k++)
                {
                    // The current left pressure is stored as element 1's mean pressure before this
                    // step's drop is subtracted.
                    FluidElement fluidhot = Topology.ChannelSteps[k].FluidElements[1];
                    fluidhot.PressureMean = pressurechannelseleft;
                    dp1all = dp1all + Topology.ChannelSteps[k].FluidElements[1].DPStatic;


                    dp2all = dp2all + Topology.ChannelSteps[k].FluidElements[0].DPStatic;

                    // for complex geometry
                    if (CBEInfo.ExchangerType == ExchangerTypeEnum.ChevronPlate || InputCascade.COMCalc == true || CBEInfo.ExchangerType == ExchangerTypeEnum.ALDEFEN)
                    {
                        string ModelID=GENERAL.GenericFunctions.StripIllegalFromModelID(this.CBEInfo.ModelID);
                        if (CBEInfo.ExchangerType == ExchangerTypeEnum.ChevronPlate)
                        {
                            F1.TDmdotdpdxChevron(fluidhot.TemperatureMean, fluidhot.MassFlow, CBEInfo.HPRatio, 1);
                            TwoPhaseFluid twoPhaseFluidhot = F1.TwoPhaseKit.StabilizedTwoPhaseFluid();
                            dynViscosity = twoPhaseFluidhot.DynamicViscosity;

                        }
                        else
                        {
                            F1.TDmdot(fluidhot.TemperatureMean, fluidhot.MassFlow);
                            TwoPhaseFluid twoPhaseFluidhot = F1.TwoPhaseKit.StabilizedTwoPhaseFluid();
                            dynViscosity = twoPhaseFluidhot.DynamicViscosity;
                        } 
                        // Re = 4 m / (π μ 0.035). Example: m 0.1 and μ 0.001 give 0.4 / (π × 0.001
                        // × 0.035) ≈ 3638. The added friction drop is (2 × 9.81 / π)² × f × m² ×
                        // length / 0.031⁵ / density.
                        double Re1 = 4 * fluidhot.MassFlow / Math.PI / dynViscosity / 0.035;
                        // This friction value comes from the element's own f_CBE with the
                        // secondary channel's pitch and dimple depth.
                        double f1 = fluidhot.f_CBE(Re1,ChannelInfo[1],CBEInfo);
                        dp1all = dp1all + (Math.Pow(2 * 9.81 / Math.PI, 2) * f1 * Math.Pow(fluidhot.MassFlow, 2) * lengthchannel / Math.Pow(0.031, 5) / fluidhot.FluidProp.Density);


                        // The second friction value belongs to dp2all, the total of element 0, so
                        // it takes that element's own flow, viscosity and density.
                        FluidElement fluidprimary = Topology.ChannelSteps[k].FluidElements[0];
                        double Re2 = 4 * fluidprimary.MassFlow / Math.PI / fluidprimary.FluidProp.Viscosity / 0.035;
                        double f2 = f_CBE(Re2);
                        dp2all = dp2all + (Math.Pow(2 * 9.81 / Math.PI, 2) * f2 * Math.Pow(fluidprimary.MassFlow, 2) * lengthchannel / Math.Pow(0.035, 5) / fluidprimary.FluidProp.Density);
                        // The shared primary fluid is set to the step temperature and the left
                        // pressure, and its density replaces densityfluid.
                        FluidObject[0].TQ(fluidhot.TemperatureMean, 0);
                        FluidObject[0].VaryPC(pressurechannelseleft);
                        densityfluid = FluidObject[0].DensityMass;
                    }
                    // When both blocks run, the secondary fluid's density from this block is the
                    // one used; at least one of the two always runs.
                    if (CBEInfo.ExchangerType != ExchangerTypeEnum.ChevronPlate && InputCascade.COMCalc != true)
                    {
                        FluidObject[1].TQ(fluidhot.TemperatureMean, 0);
                        FluidObject[1].VaryPC(pressurechannelseleft);
                        densityfluid = FluidObject[1].DensityMass;
                    }
                    // Left drop per step = (element-1 DPStatic + CondPressureDrop_Port ×
                    // dpPortCond[k] / (n − 1)) × density / 1000. Example: DPStatic 100, port
                    // factor 2, share 10, n 11 and density 1000 give 102. With n = 1 the port
                    // share divides by zero.
                    pressurechannelseleft = pressurechannelseleft - (Topology.ChannelSteps[k].FluidElements[1].DPStatic + CondPressureDrop_Port() * dpPortCond[k] * dpPortInRatio / (n - 1)) * densityfluid / 1000;

                    // The right-side density is recomputed from the primary fluid at element 1's
                    // temperature and the pressure just stored, replacing the density used on the
                    // left.
                    FluidObject[0].TQ(fluidhot.TemperatureMean, 0);
                    FluidObject[0].VaryPC(fluidhot.PressureMean);
                    densityfluid = FluidObject[0].DensityMass;

                    // The right side walks steps from last to first (index n − k − 1), using
                    // element 0 and EvapPressureDrop_Port in the same form as the left side.
                    pressurechannelsright = pressurechannelsright - (Topology.ChannelSteps[n - k - 1].FluidElements[0].DPStatic + this.EvapPressureDrop_Port() * dpPortEvap[n - k - 1] * dpPortERatio / (n - 1)) * densityfluid / 1000;

                }

                // Port outputs are PortVelocity × port factor × 950 / 2, so the inlet and outlet
                // keys on each side get equal values.
                OutputCascade["dpPortCCin"] = this.PortVelocity[0] * this.CondPressureDrop_Port() * 950 / 2;

                OutputCascade["dpPortHout"] = this.PortVelocity[0] * this.CondPressureDrop_Port()
                    * 950 / 2;

                OutputCascade["dpPortChin"] = this.PortVelocity[1] * this.EvapPressureDrop_Port() * 950 / 2;

                OutputCascade["dpPortCout"] = this.PortVelocity[1] * this.EvapPressureDrop_Port()
                    * 950 / 2;

                OutputCascade["dpPrimaryKs"] = dp1all;
                OutputCascade["dpSecondaryKs"] = dp2all;

                // Left pressure after all steps, minus the secondary inlet term times dPpoOUT.
                OutputCascade["HotInletPressure"] =pressurechannelseleft- (PreDropSecondaryInletPort)* dPpoOUT();

            }
        }

        /// <summary>
        /// Returns the sum, also kept in WallTempResidue, of |previous − current| left wall node
        /// temperatures over all steps. Example: changes of 0.2 and −0.1 on two steps give 0.3, and
        /// unchanged walls give 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double WallTemperatureResidue()
        {

            // The previous wall temperatures are compared with the current ones, so the residue is
            // the change of the wall temperatures since the previous pass.
            double[] temperatureres = new double[Topology.ChannelSteps.Length];
            for (int i = 0; i < Topology.ChannelSteps.Length; i++)
            {
                temperatureres[i] = Topology.ChannelSteps[i].Wall.NodeLeft.TemperaturePrev;
            }

            int NodeCount = Topology.ChannelSteps.Length;
            double[] CalcWallTemp = new double[NodeCount];
            int n2;
            if (this.CBEInfo.FullConfig)
                n2 = this.Topology.ChannelSteps.Length / 2;
            else
                n2 = this.Topology.ChannelSteps.Length;
            WallTempResidue = 0.0;
            for (int i = 0; i < NodeCount; i++)
            {
                WallTempResidue += Math.Abs(temperatureres[i] - Topology.ChannelSteps[i].Wall.NodeLeft.Temperature);
                WallTempResidue += 0.0;
            }

            return WallTempResidue;
        }

        /// <summary>
        /// Port loss factor on the inlet port diameter, using the primary total flow and the
        /// primary viscosity at inlet temperature. Below Re 100 it returns 0.2 × 0.02 × 9.63 =
        /// 0.03852. Above that it adds a Reynolds-dependent term and a friction term; FullConfig
        /// sets ADJUSTINLET to 0.5, making (0.15 × 0.5 − 0.08) = −0.005 instead of 0.07.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double EvapPressureDrop_Port()
        {
            double Resleft = 1E6;
            double PrimaryMassFlow = ChannelInfo[0].nChannels * ChannelInfo[0].PerChannelFlow;
            double SecondaryMassFlow = ChannelInfo[1].nChannels * ChannelInfo[1].PerChannelFlow;
            double PrimaryTotalFlow = CBEInfo.FullConfig ? 2 * PrimaryMassFlow : PrimaryMassFlow;
            double SecondaryTotalFlow = CBEInfo.FullConfig ? 2 * SecondaryMassFlow : SecondaryMassFlow;
            Fluid F1, F2;
            if (this.FluidObject[0] is Fluid)
            {
                F1 = FluidObject[0] as Fluid;
                F2 = FluidObject[1] as Fluid;
            }
            else
            {
                SSPRPGridFluid F1temp, F2temp;
                F1temp = FluidObject[0] as SSPRPGridFluid;
                F1 = F1temp.Channel(PrimaryTotalFlow / 2);

                F2temp = FluidObject[1] as SSPRPGridFluid;
                F2 = F2temp.Channel(SecondaryTotalFlow / 2);

            }
            F1.TQ(this.InputCascade.PrimaryInletTemperature, 0);
            TwoPhaseFluid twoPhaseFluid = F1.TwoPhaseKit.StabilizedTwoPhaseFluid();
            double dynViscosityTInlet1 = twoPhaseFluid.DynamicViscosity;
            // Re uses the mean of the port diameter and 0.0154 m: 4 * m / (pi * mu * ((D + 0.0154)
            // / 2)). A viscosity of 0 makes it infinite.
            double Re = 4 * PrimaryTotalFlow / Math.PI / dynViscosityTInlet1 / ((CBEInfo.PortDiameterIn + 0.0154) / 2);
            double f = this.f_CBE(Re);
            double ADJUSTINLET = 1.0;
            if (CBEInfo.FullConfig)
                ADJUSTINLET = 0.5;

            if (Re < 100)
                Resleft = (0.2 * 0.02 * (1.39 + 3.4 + 3.4 + 1.44));
            else
                Resleft = (0.2 * (0.02 + 16 / (CBEInfo.PortDiameterIn / 0.0154) / Re * Math.Pow(Re / 2000, 0.13)) * (1.39 + 3.4 + 3.4 + 1.44) + f * 4 * (0.15 * ADJUSTINLET - 0.08) / (CBEInfo.PortDiameterIn / 0.0154 - 0.050 / 0.0154));


            return Resleft;
        }


        /// <summary>
        /// Returns three ring values from the orifice count and diameter and the secondary inlet
        /// flow. Index 2 is the radial term Vr, index 1 grows with Dorifice⁴ × (MaxK −
        /// VChannelFlowFractionOut) / count², and index 0 combines both. A zero orifice count,
        /// outlet flow fraction or HPRatio divides by zero.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double[] PressureDropVRing(double noOrifice, double Dorifice, double MinK, double MaxK)
        {
            double[] Vring = new double[3];
            double n = 300;
            double Ap = InputCascade.SecondaryInletFlow / 950 * n;
            double Ar = (InputCascade.SecondaryInletFlow / 950 * n * (1 - CBEInfo.HPRatio) / 101325 / CBEInfo.HPRatio);
            double Vz = Ar / 55;
            double h = CBEInfo.PortDiameterOut / 2;
            // Since sqrt(IDistributor² / 4) is |IDistributor| / 2, Aphi is π times the radius
            // difference; it turns negative when IDistributor is smaller than PortDiameterOut, and
            // Math.Sqrt then returns NaN.
            double Aphi = Math.PI * (Math.Sqrt(Math.Pow(CBEInfo.IDistributor, 2) / 4.0) - CBEInfo.PortDiameterOut / 2.0);
            double vforce = Math.Sqrt(Ap / (noOrifice * Aphi));
            double Dh = 0.0614;
            double Vr = Vz * Math.PI * Dh;
            // Math.Pow of a negative base to 0.5 gives NaN here, whereas
            // PressureDropVRingForMaldist takes the absolute value first.
            double Mfac = noOrifice * Dorifice * Dorifice * (Math.Pow(1 + 1.2 * (Vr / vforce)
            - 2 * Math.PI * CBEInfo.PortDiameterOut * h * 4 / Ap * Math.Pow(1 + Vr / vforce, 2.0), 0.5) - 1);
            Vring[2] = Vr;
            Vring[0] = 2 * Math.Sqrt(Math.PI) * (noOrifice * Dorifice * 1000 + Mfac + 443.79 * (MaxK - InputCascade.VChannelFlowFractionOut)
                / InputCascade.VChannelFlowFractionOut / Math.Sqrt(MaxK)) / (MaxK - InputCascade.VChannelFlowFractionOut) / 100;
            Vring[1] = 37239.55 * Math.PI * Math.Pow(Dorifice * 1000, 4) * (MaxK - InputCascade.VChannelFlowFractionOut) / Math.Pow(noOrifice, 2);
            return Vring;
        }


        /// <summary>
        /// Builds the same intermediate terms as PressureDropVRing, but with
        /// SecondaryChannelFlowFractionOut and an absolute value under the root. It returns one
        /// drop: the square of a scaled coefficient times vforce, multiplied by (2 + a
        /// Dorifice-dependent ratio).
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double PressureDropVRingForMaldist(double noOrifice, double Dorifice, double MinK, double MaxK)
        {
            double dpVr = 0.0;
            double n = 300;
            double Ap = InputCascade.SecondaryInletFlow / 950 * n;
            double Ar = (InputCascade.SecondaryInletFlow / 950 * n * (1.0 - CBEInfo.HPRatio) / 101325 / CBEInfo.HPRatio);
            double Vz = Ar / 55;
            double h = CBEInfo.PortDiameterOut / 2;
            double Aphi = Math.PI * (Math.Sqrt(Math.Pow(CBEInfo.IDistributor, 2) / 4.0) - CBEInfo.PortDiameterOut / 2.0);
            double vforce = Math.Sqrt(Ap / (noOrifice * Aphi));

            double Dh = 0.0614; // Bigger Diameter of the Distributor
            double Vr = Vz * Math.PI * Dh;
            double Mfac = noOrifice * Dorifice * Dorifice * (Math.Pow(Math.Abs(1 + 1.2 * (Vr / vforce) - 2 * Math.PI * CBEInfo.PortDiameterOut * h * 4 / Ap * Math.Pow(1 + Vr / vforce, 2.0)), 0.5) - 1);

            dpVr = Math.Pow(Math.Sqrt(Math.PI) * ((noOrifice * Dorifice * 1000) + Mfac + (443.79 * (MaxK - InputCascade.SecondaryChannelFlowFractionOut) / InputCascade.SecondaryChannelFlowFractionOut / Math.Sqrt(MaxK))) / noOrifice / (MaxK - InputCascade.SecondaryChannelFlowFractionOut) / 1000.0 * vforce, 2.0) *
                            (2 + 37239.79 * Math.PI * Math.Pow(Dorifice * 1000, 4) * (MaxK - InputCascade.SecondaryChannelFlowFractionOut) / Math.Pow(noOrifice, 2) / Math.Pow(0.35 * Math.Sqrt(MaxK) / Math.Pow(noOrifice * Dorifice * 1000, 2), 2));
            return dpVr;
        }


        /// <summary>
        /// Returns 4 / (π D² × 950) for the inlet port diameter. Example: D 0.05 gives 4 /
        /// (0.007854 × 950) ≈ 0.536; a diameter of 0 gives infinity.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double dPpoIN()
        {
            return 4.0 / (Math.PI * Math.Pow(this.CBEInfo.PortDiameterIn, 2) * 950);
        }

        /// <summary>
        /// Same formula as dPpoIN, on PortDiameterOut.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double dPpoOUT()
        {
            return 4.0 / (Math.PI * Math.Pow(this.CBEInfo.PortDiameterOut, 2) * 950);
        }


        /// <summary>
        /// Same structure as EvapPressureDrop_Port, but on the outlet port diameter and with only
        /// the 3.4 + 1.44 loss pair. Below Re 100 it returns 0.2 × 0.02 × 4.84 = 0.01936, and it
        /// still uses the primary flow and viscosity.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double CondPressureDrop_Port()
        {
            double Resleft = 1E6;
            double PrimaryMassFlow = ChannelInfo[0].nChannels * ChannelInfo[0].PerChannelFlow;
            double SecondaryMassFlow = ChannelInfo[1].nChannels * ChannelInfo[1].PerChannelFlow;
            double PrimaryTotalFlow = CBEInfo.FullConfig ? 2 * PrimaryMassFlow : PrimaryMassFlow;
            double SecondaryTotalFlow = CBEInfo.FullConfig ? 2 * SecondaryMassFlow : SecondaryMassFlow;
            Fluid F1, F2;
            if (this.FluidObject[0] is Fluid)
            {
                F1 = FluidObject[0] as Fluid;
                F2 = FluidObject[1] as Fluid;
            }
            else
            {
                SSPRPGridFluid F1temp, F2temp;
                F1temp = FluidObject[0] as SSPRPGridFluid;
                F1 = F1temp.Channel(PrimaryTotalFlow / 2);

                F2temp = FluidObject[1] as SSPRPGridFluid;
                F2 = F2temp.Channel(SecondaryTotalFlow / 2);

            }

            F1.TQ(this.InputCascade.PrimaryInletTemperature, 0);
            TwoPhaseFluid twoPhaseFluid = F1.TwoPhaseKit.StabilizedTwoPhaseFluid();
            double dynViscosityTInlet1 = twoPhaseFluid.DynamicViscosity;
            double Re = 4 * PrimaryTotalFlow / Math.PI / dynViscosityTInlet1 / ((CBEInfo.PortDiameterOut + 0.0154) / 2);
            double f = this.f_CBE(Re);

            double ADJUSTOUTLET = 1.0;
            if (CBEInfo.FullConfig)
                ADJUSTOUTLET = 0.5;

            if (Re < 100)
                Resleft = (0.2 * 0.02 * (3.4 + 1.44));
            else
                Resleft = (0.2 * (0.02 + 16 / (CBEInfo.PortDiameterOut / 0.0154) / Re * Math.Pow(Re / 2000, 0.13)) * (3.4 + 1.44) + f * 4 * (0.15 * ADJUSTOUTLET - 0.08) / (CBEInfo.PortDiameterOut / 0.0154 - 0.050 / 0.0154));

            return Resleft;
        }


        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool IsValidInput()
        {
            return true;
        }

        /// <summary>
        /// Copies final values: both k keys get Rf, QMEAN = HotInletFlux × PlateEffectiveArea × 2
        /// (flux 5000 and area 0.5 give 5000), and ColdInletPressure comes from step 0's element 0.
        /// A dpvRingRequired of exactly 0 is replaced by the default, and DiffCapacityRate is set
        /// to 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void setBoundaryValues()
        {
            OutputCascade["kHot"] = Rf;
            OutputCascade["kCold"] = Rf;
            OutputCascade["AreaAvaliable"] = this.Aavaliable;
            OutputCascade["AreaRequired"] = this.Arequired;
            OutputCascade["QMEAN"] = InputCascade.HotInletFlux * InputCascade.PlateEffectiveArea * 2;
            OutputCascade["ColdInletPressure"] = Topology.ChannelSteps[0].FluidElements[0].PressureMean;


            if (OutputCascade["dpvRingRequired"] == 0)
                OutputCascade["dpvRingRequired"] = InputCascade.dpvRingDefault;
            OutputCascade["ColdpvRing"] = InputCascade.dpvRingDefault;
            OutputCascade["ColdpvCompress"] = InputCascade.dpCompressDefault;

            OutputCascade["DiffCapacityRate"] = 0.0;
            OutputCascade["CapacitySum"] = Topology.ChannelSteps[0].FluidElements[1].AlphaIS + Topology.ChannelSteps[0].FluidElements[0].AlphaIS;
        }

        /// <summary>
        /// Bisection for the temperature at which the fluid at quality X has pressure P. It
        /// brackets between the DryState and WetState temperatures from a PQ call and halves the
        /// bracket until P / Pf is within 0.1% of 1 or 400 halvings are done, then returns the
        /// midpoint. A pressure above P lowers the upper bound, so pressure must rise with
        /// temperature in the bracket. The passed fluid's state is changed.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal double TwoPhaseTemperature(SSPRPGridFluid f, double P, double X)
        {
            int k = 0;
            int n = 400;
            Double Pf = 0.0;
            TwoPhaseFluid TPF;
            Double tbelow = 0.0, tabove = 0.0;

            f.PQ(P, X);
            TPF = (TwoPhaseFluid)f.TwoPhaseKit;
            tbelow = TPF.DryState.Temperature;
            tabove = TPF.WetState.Temperature;

            f.TQ((tbelow + tabove) / 2, X);
            TPF = (TwoPhaseFluid)f.TwoPhaseKit;
            Pf = TPF.StabilizedTwoPhaseFluid().Pressure;
            // First halving before the loop. Example: with a 10–20 bracket the midpoint is 15, and
            // if Pf > P the bracket becomes 10–15.
            if (Pf > P)
            {
                tabove = 0.5 * (tbelow + tabove);
            }
            else
            {
                tbelow = 0.5 * (tbelow + tabove);
            }

            while (Math.Abs(P / Pf - 1) >= 0.001 && k < n)
            {
                k = k + 1;
                f.TQ((tbelow + tabove) / 2, X);
                TPF = (TwoPhaseFluid)f.TwoPhaseKit;
                Pf = TPF.StabilizedTwoPhaseFluid().Pressure;
                if (Pf > P)
                {
                    tabove = (tbelow + tabove) / 2;
                }
                else
                {
                    tbelow = (tbelow + tabove) / 2;
                }

            }
            return (tbelow + tabove) / 2;
        }

        /// <summary>
        /// For each of Sections steps, adds a friction warning for each side whose friction over
        /// PlateEffectiveArea exceeds Max_Avg_Friction, skipped when COMCalc is set; the step
        /// number becomes the warning text. Example: friction 300, area 2 and limit 100 give 150
        /// &gt; 100.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void CasacadeWarnings()
        {
            double v;
            for (int i = 0; i < Sections; i++)
            {
                // Reads the "_Step_" keys that ObtainThermalSolution writes.
                v = OutputCascade["Primary_AvgFriction_Step_" + (i + 1)];
                if ((v / InputCascade.PlateEffectiveArea) > CBEInfo.Max_Avg_Friction && InputCascade.COMCalc != true)
                    CascadeWarnings.Add(new Warning(WarningEnum.HTFrictionRatio, Convert.ToString(i + 1)));
                v = OutputCascade["Secondary_AvgFriction_Step_" + (i + 1)];
                if ((v / InputCascade.PlateEffectiveArea) > CBEInfo.Max_Avg_Friction && InputCascade.COMCalc != true)
                    CascadeWarnings.Add(new Warning(WarningEnum.CTFrictionRatio, Convert.ToString(i + 1)));
            }

            // A DiffCapacityRate magnitude above 1 adds a capacity-rate warning.
            if (Math.Abs(OutputCascade["DiffCapacityRate"]) > 1)
                this.CascadeWarnings.Add(new Warning(WarningEnum.HeatCapacityRate_Exceeded));

        }
    }
}

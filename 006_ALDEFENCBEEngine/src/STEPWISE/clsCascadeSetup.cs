using System;
using System.Runtime.CompilerServices;
using ALDEFEN.Fluids;
using ALDEFEN.CBEEngine.CBESPC;

namespace ALDEFEN.CBEEngine.STEPWISE
{
    /// <summary>
    /// Set-up of the cascade rating: the counter-current topology, node states from the heat balance
    /// of the two circuits, wall and fluid properties of every step, and the step sums.
    /// Primary (FluidObject[0], ChannelInfo[0]) is circuit 1, the cold, evaporating side; secondary
    /// (FluidObject[1], ChannelInfo[1]) circuit 2, the hot, condensing side. Both fluids are
    /// SSPRPGridFluid. Tvap, Tcon, TLiqExp and Tin2 are in °C, Tsh and Tsc in K, HeatLoad in W,
    /// Flow1/Flow2 in kg/s; everything inside the march is SI with node temperatures in K.
    /// </summary>
    public partial class clsCascade
    {
        private const double Kelvin = 273.15;

        /// <summary>
        /// Builds the topology and the interim values. Returns false (with CMessage set) when the
        /// inputs cannot describe a cascade.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool InitializeRating()
        {
            ContinueCalculation = false;
            try
            {
                if (!this.IsValidInput())
                {
                    this.cMessage = new MessageType { Number = 1, Info = "Cascade input", DetailedInformation = "Invalid input." };
                    return false;
                }
                SSPRPGridFluid F1 = (SSPRPGridFluid)FluidObject[0];
                SSPRPGridFluid F2 = (SSPRPGridFluid)FluidObject[1];

                // Circuit pressures: dew pressure at the evaporating and condensing temperatures.
                double dblTvap = InputCascade.Tvap + Kelvin, dblTcon = InputCascade.Tcon + Kelvin;
                pressureinlet1 = InputCascade.PrimaryInletPressure > 0 ? InputCascade.PrimaryInletPressure : F1.DewPressure(dblTvap);
                pressureinlet2 = InputCascade.SecondaryInletPressure > 0 ? InputCascade.SecondaryInletPressure : F2.DewPressure(dblTcon);

                // Circuit 1 enters after expansion of liquid at TLiqExp (or at quality Xin1) and leaves
                // superheated by Tsh (or at quality Xout1).
                double h1in, h1out, h2in, h2out;
                if (InputCascade.Xin1 > 0) { F1.PQ(pressureinlet1, InputCascade.Xin1); h1in = F1.Enthalpy; }
                else { F1.TQ(InputCascade.TLiqExp + Kelvin, 0.0); h1in = F1.Enthalpy; }
                if (InputCascade.Tsh > 0) { F1.TP(F1.DewTemperature(pressureinlet1) + InputCascade.Tsh, pressureinlet1); h1out = F1.Enthalpy; }
                else { F1.PQ(pressureinlet1, InputCascade.Xout1 > 0 ? InputCascade.Xout1 : 1.0); h1out = F1.Enthalpy; }
                // Circuit 2 enters as gas at Tin2 (or at quality Xin2) and leaves subcooled by Tsc (or at Xout2).
                if (InputCascade.Tin2 + Kelvin > F2.DewTemperature(pressureinlet2) && InputCascade.Xin2 <= 0) { F2.TP(InputCascade.Tin2 + Kelvin, pressureinlet2); h2in = F2.Enthalpy; }
                else { F2.PQ(pressureinlet2, InputCascade.Xin2 > 0 ? InputCascade.Xin2 : 1.0); h2in = F2.Enthalpy; }
                if (InputCascade.Tsc > 0) { F2.TP(F2.BubbleTemperature(pressureinlet2) - InputCascade.Tsc, pressureinlet2); h2out = F2.Enthalpy; }
                else { F2.PQ(pressureinlet2, InputCascade.Xout2); h2out = F2.Enthalpy; }
                double dh1 = h1out - h1in, dh2 = h2in - h2out;
                if (dh1 <= 0 || dh2 <= 0)
                {
                    this.cMessage = new MessageType { Number = 2, Info = "Cascade input", DetailedInformation = "The circuit states give no heat transfer from the hot to the cold side." };
                    return false;
                }

                // Heat balance: the duty from HeatLoad, else from the flow of circuit 1, else of circuit 2.
                double m1 = InputCascade.Flow1.HasValue ? InputCascade.Flow1.Value : InputCascade.PrimaryInletFlow;
                double m2 = InputCascade.Flow2.HasValue ? InputCascade.Flow2.Value : InputCascade.SecondaryInletFlow;
                double Q;
                if (InputCascade.HeatLoad.HasValue && InputCascade.HeatLoad.Value > 0) Q = InputCascade.HeatLoad.Value;
                else if (m1 > 0) Q = m1 * dh1;
                else if (m2 > 0) Q = m2 * dh2;
                else
                {
                    this.cMessage = new MessageType { Number = 3, Info = "Cascade input", DetailedInformation = "Give the heat load or one of the two flows." };
                    return false;
                }
                m1 = Q / dh1;
                m2 = Q / dh2;
                this.TotalHeatLoad = Q;
                InputCascade.PrimaryInletFlow = m1;
                InputCascade.SecondaryInletFlow = m2;
                if (InputCascade.PrimaryInletPressure <= 0) InputCascade.PrimaryInletPressure = pressureinlet1;
                if (InputCascade.SecondaryInletPressure <= 0) InputCascade.SecondaryInletPressure = pressureinlet2;

                // Channels and areas.
                int intPlates = Math.Max(3, InputCascade.NOP);
                int intUnits = Math.Max(1, InputCascade.ParallelUnits);
                double dblHalf = CBEInfo.FullConfig ? 2.0 : 1.0;
                if (ChannelInfo[0].nChannels <= 0) ChannelInfo[0].nChannels = (intPlates - 1) / 2;
                if (ChannelInfo[1].nChannels <= 0) ChannelInfo[1].nChannels = intPlates / 2;
                ChannelInfo[0].PerChannelFlow = m1 / intUnits / dblHalf / ChannelInfo[0].nChannels;
                ChannelInfo[1].PerChannelFlow = m2 / intUnits / dblHalf / ChannelInfo[1].nChannels;
                if (ChannelInfo[0].nChannels < 2 || ChannelInfo[0].nChannels > Sections)
                {
                    this.cMessage = new MessageType { Number = 4, Info = "Cascade input", DetailedInformation = "The primary channel count must be between 2 and the number of sections." };
                    return false;
                }
                double dblPlateArea = InputCascade.PlateEffectiveArea > 0 ? InputCascade.PlateEffectiveArea : CBEInfo.PlateArea;
                if (InputCascade.PlateEffectiveArea <= 0) InputCascade.PlateEffectiveArea = dblPlateArea;
                this.Aavaliable = dblPlateArea * (intPlates - 2) * intUnits;
                double dblFlux = Q / Aavaliable;
                if (InputCascade.Primaryheatflux == 0) InputCascade.Primaryheatflux = dblFlux;
                if (InputCascade.Backsideheatflux == 0) InputCascade.Backsideheatflux = -dblFlux;
                if (InputCascade.HotInletFlux == 0) InputCascade.HotInletFlux = dblFlux;
                double dblSlit = ChannelInfo[0].SlitResistance;
                this.WallResistance = (CBEInfo.WallThermalConductivity > 0 ? CBEInfo.PlateThickness / CBEInfo.WallThermalConductivity : 0.0) + dblSlit;

                // Counter-current topology with linear enthalpy profiles (equal duty per section).
                this.Topology = new CBETopology(Sections, true);
                this.Topology.CreateTopology();
                for (int j = 0; j <= Sections; j++)
                {
                    double dblH1 = h1in + dh1 * j / Sections;
                    double dblH2 = h2out + dh2 * j / Sections;
                    F1.HP(dblH1, pressureinlet1);
                    F2.HP(dblH2, pressureinlet2);
                    SetNode(Topology.FNMatrix[j, 0], F1);
                    SetNode(Topology.FNMatrix[j, 1], F2);
                    double dblTw = 0.5 * (F1.Temperature + F2.Temperature);
                    Topology.WNMatrix[j, 0].Temperature = dblTw; Topology.WNMatrix[j, 0].TemperaturePrev = dblTw;
                    Topology.WNMatrix[j, 1].Temperature = dblTw; Topology.WNMatrix[j, 1].TemperaturePrev = dblTw;
                }
                if (InputCascade.PrimaryInletTemperature <= 0) InputCascade.PrimaryInletTemperature = Topology.PrimaryInletNode.Temperature;

                // Channel geometry of the fluids: one step is a section of the plate length.
                PrepareFluid(F1, ChannelInfo[0], InputCascade.Primaryheatflux);
                PrepareFluid(F2, ChannelInfo[1], InputCascade.Backsideheatflux);

                this.MassFlux = new double[Sections];
                this.CalculatedChannelPressureDrop = new double[Sections];
                this.dpPortCond = new double[Sections];
                this.dpPortEvap = new double[Sections];
                double[] dblMass = { m1, m2 };
                for (int i = 0; i < Sections; i++)
                {
                    ChannelStep step = Topology.ChannelSteps[i];
                    step.ChannelItems = new[] { new ChannelItem(), new ChannelItem() };
                    step.Wall.WallProp = new WallProperties(CBEInfo.PlateThickness, CBEInfo.WallThermalConductivity, dblSlit);
                    for (int s = 0; s < 2; s++)
                    {
                        FluidElement fe = step.FluidElements[s];
                        SSPRPGridFluid F = s == 0 ? F1 : F2;
                        fe.MassFlow = dblMass[s];
                        fe.EnthalpyMean = 0.5 * (fe.InNode.Enthalpy + fe.OutNode.Enthalpy);
                        fe.PressureMean = 0.5 * (fe.InNode.Pressure + fe.OutNode.Pressure);
                        fe.UpdateCascadeFluidPropertiesReleased(F, step.Wall.NodeLeft.Temperature, ChannelInfo[s], CBEInfo, s == 0 ? InputCascade.Primaryheatflux : InputCascade.Backsideheatflux);
                        fe.DPStatic = F.DPStatic;
                        fe.FluidProp = new LocalFluidProperties
                        {
                            Density = F.DensityMass,
                            Viscosity = F.DynamicViscosity,
                            PrandtlNumber = F.PrandtlNumber,
                            Conductivity = F.ThermalConductivity,
                            SpecificHeat = F.SpecificHeat
                        };
                    }
                    MassFlux[i] = m1;
                }

                // Port velocities at the inlets (primary: liquid-rich inlet, secondary: gas inlet).
                F1.HP(h1in, pressureinlet1);
                F2.HP(h2in, pressureinlet2);
                this.PortVelocity = new[] { PortVelocityOf(m1 / intUnits, CBEInfo.PortDiameterIn, F1.DensityMass), PortVelocityOf(m2 / intUnits, CBEInfo.PortDiameterOut, F2.DensityMass) };
                ContinueCalculation = true;
            }
            catch (Exception ex)
            {
                this.cMessage = new MessageType { Number = 9, Info = "Cascade set-up failed", DetailedInformation = ex.Message };
                ContinueCalculation = false;
            }
            return ContinueCalculation;
        }

        /// <summary>Total heat load of the rated cascade, W (0 before the set-up).</summary>
        public double HeatLoad
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return Topology == null ? 0.0 : this.HeatLoadPerSection * Topology.ChannelSteps.Length; }
        }

        /// <summary>The step network of the last set-up (null before).</summary>
        public CBETopology CascadeTopology
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return Topology; }
        }

        private static void SetNode(FluidNode node, Fluid F)
        {
            node.Temperature = F.Temperature;
            node.Pressure = F.Pressure;
            node.Enthalpy = F.Enthalpy;
        }

        private void PrepareFluid(SSPRPGridFluid F, ChannelInfoType channel, double heatflux)
        {
            double dblDh = CBEInfo.Dh > 0 ? CBEInfo.Dh : 0.004;
            double dblWidth = CBEInfo.W > 0 ? CBEInfo.W : 0.11;
            ChannelGeometry g = ChannelGeometry.Plate(dblDh, dblWidth, CBEInfo.PlateProjectedLength / Sections);
            if (CBEInfo.HPRatio > 0) g.HPRatio = CBEInfo.HPRatio;
            F.Geometry = g;
            F.MassFlow = channel.PerChannelFlow;
            F.HeatFlux = heatflux;
        }

        private static double PortVelocityOf(double massflow, double diameter, double density)
        {
            if (diameter <= 0 || density <= 0) return 0.0;
            return 4.0 * massflow / (Math.PI * diameter * diameter * density);
        }

        /// <summary>
        /// Sums of the steps after UpdateChannelSteps: the required area and the mean heat transfer
        /// coefficients of the hot (secondary) and cold (primary) side.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void SumStepResults()
        {
            double dblArea = 0, dblHot = 0, dblCold = 0;
            int n = Topology.ChannelSteps.Length;
            for (int i = 0; i < n; i++)
            {
                ChannelStep step = Topology.ChannelSteps[i];
                dblArea += step.AreaRequired;
                dblHot += step.FluidElements[1].Alpha / n;
                dblCold += step.FluidElements[0].Alpha / n;
            }
            this.Arequired = dblArea;
            OutputCascade["HTCHot"] = dblHot;
            OutputCascade["HTCCold"] = dblCold;
            OutputCascade["HeatLoad"] = this.HeatLoad;
            OutputCascade["PrimaryMassFlow"] = InputCascade.PrimaryInletFlow;
            OutputCascade["SecondaryMassFlow"] = InputCascade.SecondaryInletFlow;
        }

        /// <summary>Friction factor of the port flow, from the dimpled-channel correlation of the primary channel.</summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double f_CBE(double Re)
        {
            return Topology.ChannelSteps[0].FluidElements[0].f_CBE(Re, ChannelInfo[0], CBEInfo);
        }

        /// <summary>
        /// Mean temperature difference of a step (positive, K): the secondary must be above the primary
        /// at both ends, else 0 as for a zero difference.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double LMTDRate(int step)
        {
            ChannelStep s = Topology.ChannelSteps[step];
            return s.DT1(true) < 0 && s.DT2(true) < 0 ? -s.MTD() : 0.0;
        }
    }
}

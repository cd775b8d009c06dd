/*
 * Models the exchanger as a chain of steps. CBETopology.CreateTopology builds sections + 1 fluid
 * and wall node rows and one fluid element per side per section, links each element to its
 * bounding nodes, and groups each section's two fluid elements and wall element into a
 * ChannelStep. Neighbouring elements share node objects, so a temperature written at a node is
 * seen by both adjacent steps. FluidElement's update methods take mean conditions from their
 * nodes, set a fluid object with them and copy back coefficients, Reynolds number, friction,
 * pressure drop and velocity. ChannelStep turns node temperatures into a mean temperature
 * difference.
 */
using System;
using ALDEFEN.Fluids;
using ALDEFEN.Fluids.SSPRP_Grid;
using ALDEFEN.CBEEngine.CBESPC;
using System.Runtime.CompilerServices;

namespace ALDEFEN.CBEEngine.STEPWISE
{    
    public class CBETopology
    {
        private int sections;
        /// <summary>
        /// Fluid nodes indexed [node, side]: sections + 1 rows, with column 0 primary and column 1
        /// secondary.
        /// </summary>
        private FluidNode[,] FNmatrix;
        /// <summary>
        /// Fluid elements indexed [section, side], with the same side columns as the nodes.
        /// </summary>
        private FluidElement[,] FEmatrix;
        private WallElement[] WEmatrix;
        /// <summary>
        /// Wall nodes indexed [row, column]; each wall element joins the two columns of one row.
        /// </summary>
        private WallNode[,] WNmatrix;
        private ChannelStep[] Channelsteps;
        private bool countercurrent;

        private FluidNode _PrimaryInletNode;
        private FluidNode _PrimaryOutletNode;
        private FluidNode _SecondaryInletNode;
        private FluidNode _SecondaryOutletNode;

        /// <summary>
        /// Only stores the settings. Every matrix, step and inlet or outlet node stays null until
        /// CreateTopology is called.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public CBETopology(int sections, bool countercurrent)
        {
            this.sections = sections;
            this.countercurrent = countercurrent;
        }

        public FluidNode[,] FNMatrix
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return FNmatrix; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { FNmatrix = value; }
        }
        public FluidElement[,] FEMatrix
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return FEmatrix; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { FEmatrix = value; }
        }
        public WallNode[,] WNMatrix
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return WNmatrix; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { WNmatrix = value; }
        }
        public WallElement[] WEMatrix
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return WEmatrix; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { WEmatrix = value; }
        }

        public ChannelStep[] ChannelSteps
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return Channelsteps; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { Channelsteps = value; }
        }

        public FluidNode PrimaryInletNode
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _PrimaryInletNode; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _PrimaryInletNode = value; }
        }
        public FluidNode PrimaryOutletNode
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _PrimaryOutletNode; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _PrimaryOutletNode = value; }
        }
        public FluidNode SecondaryInletNode
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _SecondaryInletNode; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _SecondaryInletNode = value; }
        }
        public FluidNode SecondaryOutletNode
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _SecondaryOutletNode; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _SecondaryOutletNode = value; }
        }
        /// <summary>
        /// Example with 3 sections and countercurrent: each side has nodes 0–3, primary elements
        /// run from node j to j + 1 and secondary elements from j + 1 to j, so the secondary enters
        /// at node 3 and leaves at node 0. Calling it again replaces every object.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void CreateTopology()
        {
            this.FNMatrix = new FluidNode[this.sections + 1, 2];
            this.FEMatrix = new FluidElement[this.sections, 2];

            this.WNMatrix = new WallNode[this.sections + 1, 2];
            this.WEMatrix = new WallElement[this.sections];

            this.ChannelSteps = new ChannelStep[this.sections];

            // The two branches differ only in the secondary element direction and in which end
            // nodes become the secondary inlet and outlet.
            if (this.countercurrent == true)
            {
                for (int i = 0; i <= this.sections; i++ )
                {
                    this.FNMatrix[i, 0] = new FluidNode();
                    this.FNMatrix[i, 1] = new FluidNode();
                    this.WNMatrix[i, 0] = new WallNode();
                    this.WNMatrix[i, 1] = new WallNode();
                }
                for (int j = 0; j < this.sections; j++)
                {
                    this.FEMatrix[j, 0] = new FluidElement(this.FNMatrix[j, 0], this.FNMatrix[j + 1, 0]);
                    // The secondary in-node is j + 1 and its out-node is j, so the secondary runs
                    // against the primary.
                    this.FEMatrix[j, 1] = new FluidElement(this.FNMatrix[j + 1, 1], this.FNMatrix[j, 1]);
                    // Each wall element joins both wall nodes of row j, so the last row of wall
                    // nodes belongs to no element.
                    this.WEMatrix[j] = new WallElement(this.WNMatrix[j, 0], this.WNMatrix[j, 1]);
                }
                this.PrimaryInletNode = this.FNMatrix[0, 0];
                this.PrimaryOutletNode = this.FNMatrix[this.sections, 0];
                this.SecondaryInletNode = this.FNMatrix[this.sections, 1];
                this.SecondaryOutletNode = this.FNMatrix[0, 1];
            }
            else
            {
                for (int i = 0; i <= this.sections; i++)
                {
                    this.FNMatrix[i, 0] = new FluidNode();
                    this.FNMatrix[i, 1] = new FluidNode();
                    this.WNMatrix[i, 0] = new WallNode();
                    this.WNMatrix[i, 1] = new WallNode();
                }
                for (int j = 0; j < this.sections; j++)
                {
                    this.FEMatrix[j, 0] = new FluidElement(this.FNMatrix[j, 0], this.FNMatrix[j + 1, 0]);
                    this.FEMatrix[j, 1] = new FluidElement(this.FNMatrix[j, 1], this.FNMatrix[j + 1, 1]);
                    this.WEMatrix[j] = new WallElement(this.WNMatrix[j, 0], this.WNMatrix[j, 1]);
                }
                this.PrimaryInletNode = this.FNMatrix[0, 0];
                this.PrimaryOutletNode = this.FNMatrix[this.sections, 0];
                this.SecondaryInletNode = this.FNMatrix[0, 1];
                this.SecondaryOutletNode = this.FNMatrix[this.sections, 1];
            }

            // Steps are built after the branch so they receive the direction-specific elements:
            // element [j,0] as primary and [j,1] as secondary.
            for (int j = 0; j < this.sections; j++)
            {
                this.Channelsteps[j] = new ChannelStep(this.FEMatrix[j, 0], this.FEMatrix[j, 1], this.WEMatrix[j], this.countercurrent);
            }
        }
    }

    public partial class ChannelStep
    {
        /// <summary>
        /// Index 0 is the primary element and index 1 the secondary, as passed to the constructor.
        /// </summary>
        private FluidElement[] fluidelements;
        private WallElement wall;
        private double arearequired;
        private double htcpredicted;
        private double lmtd;
        private double arearequiredclean;
        private double htcclean;

        /// <summary>
        /// Leaves all references null; FluidElements and Wall must be set before DT1, DT2 or MTD
        /// run.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public ChannelStep()
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public ChannelStep(FluidElement fluidelementprimary, FluidElement fluidelementsecondary, WallElement wall)
        {
            this.fluidelements = new FluidElement[2];
            this.fluidelements[0] = fluidelementprimary;
            this.fluidelements[1] = fluidelementsecondary;
            this.wall = wall;
        }

        public FluidElement[] FluidElements
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return fluidelements; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { fluidelements = value; }
        }
        public WallElement Wall
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return wall; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { wall = value; }
        }
        public double AreaRequired
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return arearequired; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { arearequired = value; }
        }
        public double HTCPredicted
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return htcpredicted; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { htcpredicted = value; }
        }
        public double AreaRequiredClean
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return arearequiredclean; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { arearequiredclean = value; }
        }
        public double HTCClean
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return htcclean; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { htcclean = value; }
        }

        public double LMTD
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return lmtd; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { lmtd = value; }
        }

        /// <summary>
        /// Difference at the primary inlet end. Co-current: primary in minus secondary in.
        /// Countercurrent: primary in minus secondary out, the secondary node at that same end.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public double DT1(bool countercurrent)
        {
            FluidElement element1 = this.FluidElements[0];
            FluidElement element2 = this.FluidElements[1];
            double dt1;

            if (countercurrent == false)
            {
                dt1 = element1.InNode.Temperature - element2.InNode.Temperature;
            }
            else
            {
                dt1 = element1.InNode.Temperature - element2.OutNode.Temperature;
            }
            return dt1;
        }

        /// <summary>
        /// Difference at the primary outlet end. Co-current: primary out minus secondary out.
        /// Countercurrent: primary out minus secondary in.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public double DT2(bool countercurrent)
        {
            FluidElement element1 = this.FluidElements[0];
            FluidElement element2 = this.FluidElements[1];
            double dt2;
            if (countercurrent == false)
            {
                dt2 = element1.OutNode.Temperature - element2.OutNode.Temperature;
            }
            else
            {
                dt2 = element1.OutNode.Temperature - element2.InNode.Temperature;
            }
            return dt2;
        }

        /// <summary>
        /// Log-mean (DT1 − DT2) / ln(|DT1| / |DT2|). Opposite signs make the integer |sign
        /// difference| / 2 equal 1, which negates the result; same signs give (−1)^0 = 1. Equal
        /// differences return DT1, avoiding 0/0, and a zero on one side makes the log infinite and
        /// the result 0. Example: DT1 10 and DT2 5 give 5 / ln 2 ≈ 7.21.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public double MTD()
        {
            double DT1;
            double DT2;
            double mtd;
            // countercurrent is the flow direction the topology gave this step.
            DT1 = this.DT1(countercurrent);
            DT2 = this.DT2(countercurrent);
            if (DT1 != DT2)
            {
                mtd = (DT1 - DT2) / (Math.Log(Math.Abs(DT1) / Math.Abs(DT2))) * Math.Pow((-1), Math.Abs(Math.Sign(DT1) - Math.Sign(DT2)) / 2);
            }
            else
            {
                mtd = DT1;
            }
            return mtd;
        }
    }


    public class FluidElement
    {
        private FluidNode innode;
        private FluidNode outnode;
        private LocalFluidProperties fluidprop;

        /// <summary>
        /// Set only by UpdateSPCFluidProperties or the MassFlow setter; the cascade updates only
        /// read it for the velocity.
        /// </summary>
        private double massflow;
        private double alpha;       
        private double pressuredrop;
        private double lengthrequired;
        private double reynoldsnumber;
        private double fp;
        /// <summary>
        /// Set to HTCIs by UpdateCascadeFluidProperties and to HTCForced by the other update
        /// methods.
        /// </summary>
        private double alphais;
        private double nu;
        private double flowvelocity;
        private double meantemperature;
        private double meanenthalpy;
        private double meanpressure;
        /// <summary>
        /// Changed only through DPStatic; the update methods write static plus kinetic drop to
        /// pressuredrop instead.
        /// </summary>
        private double dpStatic;
        /// <summary>
        /// Copied from the fluid's ChargeFactor by the cascade updates.
        /// </summary>
        private double chargefactor;
        
        [MethodImpl(MethodImplOptions.NoInlining)]
        public FluidElement()
        {           
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public FluidElement(FluidNode innode, FluidNode outnode)
        {
            this.innode = innode;
            this.outnode = outnode;
        }

        public FluidNode InNode
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return innode; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { innode = value; }
        }
        public FluidNode OutNode
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return outnode; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { outnode = value; }
        }

        /// <summary>
        /// Per-pass flow = channels × per-channel flow / passes; for example 10 × 0.02 / 2 = 0.1.
        /// The node-average enthalpy and pressure go to hpmdot as locals, so EnthalpyMean and
        /// PressureMean keep their earlier values. One correlation call is then chosen: dimple
        /// depth &gt; 0, else a one-sided rifled tube, else a plain tube. The result is always
        /// true.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool UpdateSPCFluidProperties(Fluid F, double walltemperature, ChannelInfoType ChannelObject, CBEInfoType CBEObject, int passes)
        {
            massflow = ChannelObject.nChannels * ChannelObject.PerChannelFlow / passes;
            double meanenthalpy = (innode.Enthalpy + outnode.Enthalpy) / 2;
            double meanpressure = (innode.Pressure + outnode.Pressure) / 2;

            double hf = F.HL();
            double hvap = F.HVAP();

            // Log-mean of the node temperatures; equal temperatures give that temperature. The log
            // fails when a temperature is 0 or the signs are opposite.
            meantemperature = outnode.Temperature == innode.Temperature ? innode.Temperature : (outnode.Temperature - innode.Temperature) / Math.Log(Math.Abs(outnode.Temperature / innode.Temperature));
            F.hpmdot(meanenthalpy, meanpressure, massflow);

            if (CBEObject.DimpleDepth > 0)
            {
                F.TDmdotdpdxCBE(meantemperature, massflow, 0.034, 0.0254, CBEObject.DimpleDepth, 500, 1, 0.1);                
            }
            else if (CBEObject.OneSidedRifledTube == true) 
            {
                F.TDmdotdpdxCBETube(meantemperature, massflow, 0.0254, 1, 0.1);
            }
            else
            {
                F.TDmdotdpdxTube(meantemperature, massflow, 0.0254, 0.1);
            }
            
            FluidPhaseEnum Phase = F.PhaseID;

            double xvalue;

            switch (Phase)
            {
                case FluidPhaseEnum.TwoPhaseWetSaturated:
                    walltemperature = 0.1*F.Temperature+1.147*F.nu*Math.Pow(F.GenGrid[GPropConstants.PROP_KV] / F.GenGrid[GPropConstants.PROP_RHO], 0.4) * massflow * (innode.Enthalpy - outnode.Enthalpy);
                    break;
            }
            xvalue = F.Quality;
            alpha = F.HTCForced;
            alphais = F.HTCForced;
            pressuredrop = F.DPStatic + F.DPKinetic;
            lengthrequired = 0.127;
            reynoldsnumber = F.ReynoldsNumber;
            // FricFactorMulti(3) is stored whole here, while UpdateCascadeFluidProperties and
            // UpdateCascadeFluidPropertieswithoutdp divide it by 4.
            fp = F.FricFactorMulti(3);
            nu = F.GenGrid[GPropConstants.PROP_NU];
            // Velocity = 4 m / (π × 0.0254² × density). Example: m 0.1 and density 1000 give 0.4 /
            // 2.027 ≈ 0.197.
            flowvelocity = 4 * massflow / (Math.PI * 0.0254 * 0.0254 * F.GenGrid[GPropConstants.PROP_RHO]);
            return true;
        }

        /// <summary>
        /// Follows the UpdateCascadeFluidProperties sequence, except that the node-average pressure
        /// is raised by totalchpressuredrop before the fluid is set, and AlphaIS takes HTCForced
        /// instead of HTCIs. Mean enthalpy and pressure are locals here, so EnthalpyMean and
        /// PressureMean are not changed.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool UpdateCascadeFluidPropertieswithoutdp(SSPRPGridFluid F, double walltemperature, ChannelInfoType ChannelObject, CBEInfoType CBEObject, double totalchpressuredrop, double heatflux)
        {
            double meanenthalpy = (innode.Enthalpy + outnode.Enthalpy) / 2;
            double meanpressure = (innode.Pressure + outnode.Pressure) / 2+totalchpressuredrop;

            // The arithmetic mean is used when the enthalpy change is below a thousandth of the
            // DryState-minus-FluidKit enthalpy span. Example: a span of 200000 sets a threshold of
            // 200, so a change of 150 uses (Tin + Tout) / 2.
            if (Math.Abs(innode.Enthalpy - outnode.Enthalpy) < (F.DryState.Enthalpy - F.FluidKit.Enthalpy) / 1000)
            {
                meantemperature = (innode.Temperature + outnode.Temperature) / 2;
            }
            else
            {
                meantemperature = (outnode.Temperature - innode.Temperature) / Math.Log(Math.Abs(outnode.Temperature / innode.Temperature));
            }

            // The fluid is set in this order: viscosity to its minimum, content to
            // enthalpy-pressure, then H and P. The same viscosities go into the Primary object,
            // and the cast throws when Primary is not a TwoPhaseFluid.
            F.DynamicViscosity = F.DynamicViscosityMin;
            F.Content=PVContentEnum.HP;
            F.H = meanenthalpy;
            F.P = meanpressure;
            ((TwoPhaseFluid)F.Primary).DynamicViscosity = F.DynamicViscosity;
            ((TwoPhaseFluid)F.Primary).DynamicViscosityAverage = F.DynamicViscosityMin;

            // The charge-factor evaluation runs after the state is set, and every value copied
            // below is read from the fluid afterwards.
            F.TDFRICHT_CHARGEFACTOR(meantemperature);

            FluidPhaseEnum Phase = F.PhaseID;

            double xvalue;

            switch (Phase)
            {
                case FluidPhaseEnum.TwoPhaseWetSaturated:
                    walltemperature =  0.1 * F.Temperature+1.147*F.nu*Math.Pow(F.GenGrid[GPropConstants.PROP_KV] / F.GenGrid[GPropConstants.PROP_RHO], 0.4)*heatflux;
                    break;

            }

            fp = F.FricFactorMulti(3) / 4;

            xvalue = F.Quality;
            alpha = F.HTCForced;
            alphais = F.HTCForced;

            pressuredrop = F.DPStatic + F.DPKinetic;
            lengthrequired = 0.127;
            reynoldsnumber = F.ReynoldsNumber;
            nu = F.GenGrid[GPropConstants.PROP_NU];
            // Velocity in the fixed 0.0254 m bore, as in UpdateSPCFluidProperties. MassFlow is not
            // set by the cascade updates, so it keeps whatever value was assigned before.
            flowvelocity = 4 * this.MassFlow / (Math.PI * 0.0254 * 0.0254 * F.GenGrid[GPropConstants.PROP_RHO]);
            
            this.chargefactor = F.ChargeFactor;
            return true;
        }
        
        /// <summary>
        /// Friction from the Reynolds number and ED1, the pitch over twice the dimple depth; pitch
        /// 0.01 and depth 0.001 give ED1 5. K11 = 0.6 ln Re − 4.4, about −0.255 at Re 1000, and the
        /// sum is divided by Q^(Re/7000). Re must be positive for the logs, and a dimple depth of 0
        /// makes ED1 infinite.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal double f_CBE(double Re, ChannelInfoType ChannelObject, CBEInfoType CBEObject)
        {

            double ED1 = ChannelObject.Pitch / (2.0 * ChannelObject.DimpleDepth);
            double K11 = 0.6 * Math.Log(Re) - 4.4;

            double L = (ED1 + Math.Pow(10, (-ED1)));
            double Q = 0.6 * (ED1 + 0.3 * Math.Log(Math.Pow(Re / 350, 1.33)) * (L) + 9.9 / (Math.Pow(ED1, 2)));
            double e1ps1 = 0.2 * Math.Pow(10, (-8)) * Math.Pow(ED1, 3);
            double e1ps2 = 1 / (3.8 * Math.Pow(10, (-4)) * ED1) / Math.Pow(ED1, 2) * Math.Pow(Re, 0.6);
            double e1ps3 = 2 / (1 + (Math.Exp(-2 * ED1)));

            double f_CBE = (K11 + e1ps1 + e1ps2 + e1ps3) / Math.Pow(Q, ((Re / 700) * 0.1));
            return f_CBE;
        }

        /// <summary>
        /// Returns 64/Re when the regime is Laminar (Re ≤ 2000), else 1 / (0.79 ln Re − 1.64)². Re
        /// 1000 gives 0.064 and Re 10000 gives 1 / 5.636² ≈ 0.0315. For Re between 2000 and 2760
        /// the regime keeps the enum's default value.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal  double f_TUBE(double Re)
        {
            GPFlowRegimeEnum FlowRegime = new GPFlowRegimeEnum();
            
            if (Re >= 2760.0)
                FlowRegime = GPFlowRegimeEnum.TransitionToTurbulent;
            else
            {
                
                if (Re <= 2000.0)
                    FlowRegime = GPFlowRegimeEnum.Laminar;
            }
            
            if (FlowRegime == GPFlowRegimeEnum.Laminar)

                        return 64 / Re;
                    else
                        return 1 / Math.Pow(0.79 * Math.Log(Re) - 1.64, 2);
        
        }

        /// <summary>
        /// Same sequence as UpdateCascadeFluidProperties, but AlphaIS takes HTCForced and the full
        /// FricFactorMulti(3) is kept without the division by 4.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool UpdateCascadeFluidPropertiesReleased(SSPRPGridFluid F, double walltemperature, ChannelInfoType ChannelObject, CBEInfoType CBEObject, double heatflux)
        {
            double meanenthalpy = (innode.Enthalpy + outnode.Enthalpy) / 2;
            double meanpressure = (innode.Pressure + outnode.Pressure) / 2;

            if (Math.Abs(innode.Enthalpy - outnode.Enthalpy) < (F.DryState.Enthalpy - F.FluidKit.Enthalpy) / 1000)
            {
                meantemperature = (innode.Temperature + outnode.Temperature) / 2;
            }
            else
            {
                meantemperature = (outnode.Temperature - innode.Temperature) / Math.Log(Math.Abs(outnode.Temperature / innode.Temperature));
            }
            F.DynamicViscosity = F.DynamicViscosityMin;
            F.Content=PVContentEnum.HP;
            F.H = meanenthalpy;
            F.P = meanpressure;
            ((TwoPhaseFluid)F.Primary).DynamicViscosity = F.DynamicViscosity;
            ((TwoPhaseFluid)F.Primary).DynamicViscosityAverage = F.DynamicViscosityMin;
            F.TDFRICHT_CHARGEFACTOR(meantemperature);

            FluidPhaseEnum Phase = F.PhaseID;

            double xvalue;

            switch (Phase)
            {
                case FluidPhaseEnum.TwoPhaseWetSaturated:
                    walltemperature = innode.Temperature + 1.0 * (1.147 * F.nu * Math.Pow(F.GenGrid[GPropConstants.PROP_KV] / F.GenGrid[GPropConstants.PROP_RHO], 0.4)*heatflux);
                    break;
            }

            fp = F.FricFactorMulti(3);

            xvalue = F.Quality;
            alpha = F.HTCForced;
            alphais = F.HTCForced;

            pressuredrop = F.DPStatic + F.DPKinetic;
            lengthrequired = 0.127;
            reynoldsnumber = F.ReynoldsNumber;
            nu = F.GenGrid[GPropConstants.PROP_NU];
            flowvelocity = 4 * this.MassFlow / (Math.PI * 0.0254 * 0.0254 * F.GenGrid[GPropConstants.PROP_RHO]);
            this.chargefactor = F.ChargeFactor;

            return true;
        }

        /// <summary>
        /// Evaluates the fluid at the element's mean enthalpy and node-average pressure, both kept
        /// as locals. It copies back HTCForced as Alpha, HTCIs as AlphaIS, a quarter of
        /// FricFactorMulti(3), static plus kinetic drop, Reynolds number, the PROP_NU grid value,
        /// velocity and ChargeFactor, and always returns true.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool UpdateCascadeFluidProperties(SSPRPGridFluid F, double walltemperature, ChannelInfoType ChannelObject, CBEInfoType CBEObject, double heatflux, double falpha)
        {
            double meanenthalpy = (innode.Enthalpy + outnode.Enthalpy) / 2;
            double meanpressure = (innode.Pressure + outnode.Pressure) / 2;

            if (Math.Abs(innode.Enthalpy - outnode.Enthalpy) < (F.DryState.Enthalpy - F.FluidKit.Enthalpy) / 1000)
            {
                meantemperature = (innode.Temperature + outnode.Temperature) / 2;
            }
            else
            {
                // Example: Tin 300 and Tout 350 give 50 / ln(350/300) = 50 / 0.15415 ≈ 324.4.
                meantemperature = (outnode.Temperature - innode.Temperature) / Math.Log(Math.Abs(outnode.Temperature / innode.Temperature));
            }

            F.DynamicViscosity = F.DynamicViscosityMin;
            F.Content=PVContentEnum.HP;
            F.H= meanenthalpy;
            F.P = meanpressure;
            ((TwoPhaseFluid)F.Primary).DynamicViscosity = F.DynamicViscosity;
            ((TwoPhaseFluid)F.Primary).DynamicViscosityAverage = F.DynamicViscosityMin;

            
            F.TDFRICHT_CHARGEFACTOR(meantemperature);

            FluidPhaseEnum Phase = F.PhaseID;

            double xvalue;

            switch (Phase)
            {
                case FluidPhaseEnum.TwoPhaseWetSaturated:
                    walltemperature = innode.Temperature + (1.0 / falpha * (1.147 * F.nu * Math.Pow(F.GenGrid[GPropConstants.PROP_KV] / F.GenGrid[GPropConstants.PROP_RHO], 0.4)*heatflux  )) ;
                    break;
            }

            fp = F.FricFactorMulti(3) / 4;
            xvalue = F.Quality;
            
            alpha = F.HTCForced;
            // Only this method fills AlphaIS from HTCIs; ObtainThermalSolution divides Alpha by it
            // for the Nusselt output.
            alphais = F.HTCIs;

            pressuredrop = F.DPStatic + F.DPKinetic;
            lengthrequired = 0.127;
            reynoldsnumber = F.ReynoldsNumber;
            nu = F.GenGrid[GPropConstants.PROP_NU];

            flowvelocity = 4 * this.MassFlow / (Math.PI * 0.0254 * 0.0254 * F.GenGrid[GPropConstants.PROP_RHO]);
            this.chargefactor = F.ChargeFactor;
            return true;
        }

        public double MassFlow
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return massflow; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { massflow = value; }
        }
        public double Alpha
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return alpha; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { alpha = value; }
        }
        public double AlphaIS
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return alphais; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { alphais = value; }
        }
        public double LengthRequired
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return lengthrequired; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { lengthrequired = value; }
        }
        /// <summary>
        /// Exposes pressuredrop, the static plus kinetic drop from the last update;
        /// ObtainPressureDistribution halves it for the port shares.
        /// </summary>
        public double LocalPressureDrop
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return pressuredrop; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { pressuredrop = value; }
        }
        public double ReynoldsNumber
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return reynoldsnumber; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { reynoldsnumber = value; }
        }
        /// <summary>
        /// Read-only; only the update methods set it.
        /// </summary>
        public double FlowVelocity
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return flowvelocity; }
        }
        public double FP
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return fp; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { fp = value; }
        }
        public double NU
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return nu; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { nu = value; }
        }
        public double DPStatic
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return dpStatic; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { dpStatic = value; }
        }
        /// <summary>
        /// Written by each update; UpdateChannelSteps reads it before the next update to form the
        /// wall temperature difference.
        /// </summary>
        public double TemperatureMean
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return meantemperature; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { meantemperature = value; }
        }
        public double EnthalpyMean
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return meanenthalpy; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { meanenthalpy = value; }
        }
        public double PressureMean
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return meanpressure; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { meanpressure = value; }
        }
        public LocalFluidProperties FluidProp
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return fluidprop; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { fluidprop = value; }
        }

        public double ChargeFactor
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return chargefactor; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { chargefactor = value; }
        }        
    }

    public class FluidNode
    {
        private double temperature;
        private double pressure;
        private double enthalpy;
        [MethodImpl(MethodImplOptions.NoInlining)]
        public FluidNode()
        {
        }

        public double Temperature
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return temperature; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { temperature = value; }
        }
        public double Pressure
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return pressure; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { pressure = value; }
        }
        public double Enthalpy
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return enthalpy; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { enthalpy = value; }
        }

    }

    
    /// <summary>
    /// UpdateChannelSteps reads NodeLeft's temperature and WallProp's values; both constructors
    /// leave WallProp null, so it must be assigned first.
    /// </summary>
    public class WallElement
    {
        private WallNode nodeleft;
        private WallNode noderight;
        private WallProperties wallprop;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public WallElement()
        {
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public WallElement(WallNode nodeleft, WallNode noderight)
        {
            this.nodeleft = nodeleft;
            this.noderight = noderight;
        }

        public WallNode NodeLeft
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return nodeleft; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { nodeleft = value; }
        }
        public WallNode NodeRight
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return noderight; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { noderight = value; }
        }
        public WallProperties WallProp
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return wallprop; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { wallprop = value; }
        }
    }

    /// <summary>
    /// Fixed after construction: thickness, conductivity and slit resistance have getters only.
    /// </summary>
    public class WallProperties
    {
        private double thickness;
        private double thermalconductivity;
        private double slitresistance;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public WallProperties(double thickness, double thermalconductivity, double slitresistance)
        {
            this.thickness = thickness;
            this.thermalconductivity = thermalconductivity;
            this.slitresistance = slitresistance;
        }

        public double Thickness
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return thickness; }
        }
        public double ThermalConductivity
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return thermalconductivity; }
        }
        public double SlitResistance
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return slitresistance; }
        }
    }

    /// <summary>
    /// WallTemperatureResidue compares TemperaturePrev with Temperature to measure the change
    /// between passes.
    /// </summary>
    public class WallNode
    {
        private double temperature;
        private double temperatureprev;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public WallNode() { }
        public double Temperature
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return temperature; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { temperature = value; }
        }

        public double TemperaturePrev
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return temperatureprev; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { temperatureprev = value; }
        }
    }
}

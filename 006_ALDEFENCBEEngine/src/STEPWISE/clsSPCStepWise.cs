using ALDEFEN.CBEEngine.CBESPC;
using ALDEFEN.CBEEngine.GENERAL;
using ALDEFEN.Fluids;

namespace ALDEFEN.CBEEngine.STEPWISE
{
    /// <summary>
    /// Derives from CoreCalculation&lt;OutputSPCType&gt;, the same base and output type as clsSPC.
    /// Callers holding the base type can therefore run either the section-by-section or the
    /// single-pass rating through Calculate.
    /// </summary>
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
        CBETopology Topology;
        int Sections;
        private CalcDelegate CalcDelegateInstance;

        #region SPC specific parameters
        double[] InletEnthalpy, OutletEnthalpy;
        double[] PortPressureDrop, ChannelPressureDrop, TotalPressureDrop;
        double[] PortVelocity;
        bool[] PressureDependency;
        double TotalHeatLoad,HeatLoadPerSection;
        double[] MassFlux,Tmean,Hmean;
        double WallTempResidue, WallResistance;
        double Rf, Aavaliable, Arequired;
        int TotalNoOfChannelsBoth;
        double pressureinlet1, pressureinlet2;
        int MassFlowCorrectionIterations;
        #endregion



        #region HelperFunctions
        /// <summary>
        /// NoInlining stops the JIT from folding this method into its callers, so it keeps its own
        /// stack frame in traces and profiles. The same attribute is applied to every member in
        /// these files.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void CheckInput()
        {

        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SetMissingValues()
        {

        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SetMissingValues(double[] PressureIn, double[] PressureOut)
        {

        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType OutputCollect(OutputCalcType OutputCalc)
        {            
            return null;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        internal override void CheckOutput(OutputSPCType OutputSPC)
        {

        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private bool CrossFlowPossible()
        {
            return true;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void UpdateChannelSteps()
        {
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void ObtainThermalSolution()
        {

        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void ObtainPressureDistribution()
        {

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
                return null;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
            	
            }
        }

        public GeneralOutputType Output
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return null;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
            	
            }
        }
        #endregion

        /// <summary>
        /// The constructor takes a sections count in addition to the inputs clsSPC accepts.
        /// Sections is the only constructor argument that clsSPC lacks.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public clsSPCStepWise(CBEInfoType cbeinfo, Fluid[] fluidobject, InputSPCType inputspc, int sections)
        { }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType DefCalc()
        {
            return null;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public OutputSPCType SPCMain()
        {

            return null;
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public override ALDEFEN.CBEEngine.CBESPC.OutputSPCType Calculate()
        {
            return null;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputCalcType CalcNormal()
        {
            return null;
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType X_Main()
        {
            return null;
        }


        /// <summary>
        /// This nested type is distinct from clsSPC.OutputCalcType even though the members match.
        /// An instance of one cannot be assigned to the other; values must be copied member by
        /// member.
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


            /// <summary>
            /// A parameterless public constructor lets the instance be created first and filled
            /// through the property setters afterwards.
            /// </summary>
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            public OutputCalcType()
            {}


            #region public properies

            public int NoOfPlates
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return 0;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                {
                    
                }
            }

            public double Kpredicted
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return 0;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                {
                	
                }
            }

            public double Krequired
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return 0;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                {
                	
                }
            }

            public double Kclean
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return 0;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                {
                	
                }
            }

            public double Performance
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return 0;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                {
                	
                }
            }

            public double FoulingFactor
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return 0;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                {
                	
                }
            }

            public double HeatTransferArea
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return 0;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                {
                	
                }
            }

            public double OverSurface
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return 0;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                {
                	
                }
            }

            /// <summary>
            /// PressureDrop, WallViscosity and NTU are arrays, so the getter hands out a reference.
            /// A caller that writes to an element changes what the owner sees unless the setter or
            /// getter copies it.
            /// </summary>
            public double[] PressureDrop
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return null;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                {
                	
                }
            }

            public double[] WallViscosity
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return null;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                {
                	
                }
            }

            public double[] NTU
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return null;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                {
                	
                }
            }

            public ExtraType Extra
            {
                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                get
                {
                    return null;
                }

                [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
                set
                {
                	
                }
            }
            #endregion
        }
    }
}

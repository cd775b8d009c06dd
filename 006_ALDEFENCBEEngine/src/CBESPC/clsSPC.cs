using ALDEFEN.Fluids;
using ALDEFEN.CBEEngine.GENERAL;

namespace ALDEFEN.CBEEngine.CBESPC
{
    /// <summary>
    /// Single-pass counterpart of clsSPCStepWise, on the same base and output type.
    /// </summary>
    public class clsSPC : CoreCalculation<OutputSPCType>
    {
        private	InputSPCType InputSPC;
		private Fluid[] FluidObject;
        private OutputSPCType outputspc;
        CBEInfoType CBEInfo;
        ChannelInfoType[] ChannelInfo;
        private PropertiesType Fluids;
		private	TempProgramType TPout;
		private double pt1, pt2;
        bool ContinueCalculation;
        private CalcDelegate CalcDelegateInstance;
        /// <summary>
        /// InitPressure, InitConc and InitIsGas sit alongside CopyStateofFluidObjects and
        /// ResetFluidObjects, which both take the fluid array.
        /// </summary>
        private double[] InitPressure;
        private double[] InitConc;
        private bool[] InitIsGas;

        // Calculation
        #region helper

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void CheckInput()
		{

		}

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void DX_SetMissingValues()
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
        private void CopyStateofFluidObjects(Fluid[] fluidobject)
		{

		}

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void ResetFluidObjects(Fluid[] fluidobject)
		{

		}
		#endregion		
		

		#region interface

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

        /// <summary>
        /// setInputSPC takes an InputSPCType, the same type the constructor accepts, so the input
        /// can be supplied again on an existing instance.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void setInputSPC(InputSPCType InputSPC)
		{

		}


		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public clsSPC(CBEInfoType cbeinfo, Fluid[] fluidobject, InputSPCType inputspc)
		{
			
		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public OutputSPCType SPCMain()
		{
			
			return null;
		}


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public override OutputSPCType Calculate()
		{
            return null;
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType DefCalc()
        {
            return null;
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType X_Main()
		{
            return null;
		}


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputCalcType Calc_Normal()
		{
			
            return null;
		}

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputCalcType Calc_Mix()
		{
            return null;
		}


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputCalcType Calc_CalcMethod()
        {
            return null;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType PDrop_Main()
		{
            return null;
		}

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private OutputSPCType PDrop_Main_old()
        {
            return null;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SetTempBasedParameters()
		{
		}

        /// <summary>
        /// DX_TempSet takes t1 by ref and the other temperatures and both mass flows by value. Only
        /// t1 can be changed for the caller; Side selects which side that value belongs to.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void DX_TempSet(int Side, ref double t1, double t2, double t3, double t4, double ma1, double ma2)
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
	
	// Public Classes
		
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
            /// Same shape as the stepwise OutputCalcType, but a separate nested type. Changing
            /// members here does not change the other.
            /// </summary>
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            public OutputCalcType()
			{}


            #region public properties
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

    
    /// <summary>
    /// All members are public fields with no checks, so any holder of a reference can change
    /// Number, Info, DetailedInformation or Varning at any time.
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

using ALDEFEN.Fluids;
using System.Runtime.CompilerServices;

namespace ALDEFEN.CBEEngine.CBEREF
{
    /// <summary>
    /// Calculate and CheckOutput are overrides, so the TwoPhaseCalculation base decides when they
    /// run. Its type argument fixes OutputVAPType as the type both of them produce and check.
    /// </summary>
    public class clsVAP : TwoPhaseCalculation<OutputVAPType>
    {
        #region Fields
        /// <summary>
        /// Both roughness values are private compile-time constants, identical for every instance.
        /// Changing either one needs a rebuild, not a data change.
        /// </summary>
        private const double Roughness_mm_V = 0.5;
        private const double Roughness_mm_B = 3.0;
        /// <summary>
        /// None of these arrays has an initializer, so each is null on a new instance. Each must be
        /// allocated before any element is read or written.
        /// </summary>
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
        /// InitCalcData and HeatLd have parameters named InVAP and ErrNo. Inside those methods the
        /// bare names mean the parameters, and the fields must be reached through this.
        /// </summary>
        private InputVAPType InVAP;
        private OutputVAPType OutVAP;
        private bool[] ToCloseTemp;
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
        private double[] InitPressure;
        private double[] InitConc;
        private bool[] InitIsGas;

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void CreateOutputVAP() { }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void ObtaineTemperatureProfiles() { }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private string EvaporatorWarning() { return null; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private int CheckInputVAP(VAPTempProgramType TP) { return 0; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void InitCalcData(InputVAPType InVAP) { }

        /// <summary>
        /// Calculate takes no arguments, so it can only work from fields already set on the
        /// instance, such as InVAP.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public override OutputVAPType Calculate() { return null; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal override void CheckOutput(OutputVAPType item) { }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void CopyStateofFluidObjects(InputVAPType InData) { }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void ResetFluidObjects(InputVAPType InData) { }

        /// <summary>
        /// This public entry point receives the input directly, unlike the parameterless Calculate
        /// override.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public OutputVAPType CalculateVAP(InputVAPType InData) { return null; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void EvaporatorExtra() { }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void EvaporatorPerformance() { }        // evaporator simulation subroutine

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void BoilHT() { }                       // boiling heat transfer subroutine

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void HTCfb(int iCase) { }               // FILM BOILING heat transfer coefficient subroutine; zero indicates no film boiling

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double HTAtot() { return 0; }                     // total heat transfer area

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double HTAsh() { return 0; }                      // standard heat transfer area

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void HeatLd(int ErrNo) { }              // heat load performance subroutine

        /// <summary>
        /// Tstor is passed by ref. The caller must supply an assigned variable, and that variable
        /// may hold a different value after the call.
        /// </summary>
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

        /// <summary>
        /// XP is passed by ref, so the caller's variable can change during the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double NuTP(int m, double Re, ref double XP) { return 0; }     // Gorenflo Nusselt Number correlation for 2-phase zone in plate heat exchanger

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double dPpoIN() { return 0; }                     // pressure drop in the inlet port m5pi

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double dPpoOUT() { return 0; }                    // pressure drop in the U-bend port m3po

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double PressureDrop_Side2(int iSide) { return 0; }

        /// <summary>
        /// Takes no arguments. The input reaches the instance later, through CalculateVAP.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public clsVAP() { }
    }
}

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
		private InputCONType InCON;	// Input data for calculation routine
		private OutputCONType OutCON;	// Output data of calculation routine
		private int OutputErrorNumber;
		private int iCell;
		private string Warning;
		private bool inTransitionRegion;
		private bool ContinueCalculations;
		private double AreaRatio;
		private double[] InitPressure; 
		private double[] InitConc;
		private bool[] InitIsGas;
		
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private int CheckInputCON(CONTempProgramType TP)
		{
            return 0;
		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private int CheckInputParametersCON(CONTempProgramType TP)
		{
            return 0;
		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void InitCalcData(InputCONType InCON)
		{

		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private string CondenserWarning()
		{
            return null;
		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void CondenserXtra()
		{

		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		internal override void CheckOutput(OutputCONType item)
		{

		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void CreateOutputCON()
		{

		}


		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void InitFlowOptimization()
		{

		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void ObtainTemperatureProfiles()
		{
           
		}

		/// <summary>
		/// Calculate is the base-class override taking no arguments. CalculateCON is the public
		/// entry that takes its input explicitly, so the two entry points receive their data
		/// differently.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public override OutputCONType Calculate()
		{
            return null;
		}

		/// <summary>
		/// CopyStateofFluidObjects and ResetFluidObjects both take the same input type. Together
		/// with the InitPressure, InitConc and InitIsGas fields they form a pair meant to save
		/// fluid state and put it back.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void CopyStateofFluidObjects(InputCONType InData)
		{

		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void ResetFluidObjects(InputCONType InData)
		{

		}

		/// <summary>
		/// CONDENSER MODEL
		/// </summary>
		/// <param name="InData">InData</param>
		/// <returns>OutData</returns>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public OutputCONType CalculateCON(InputCONType InData)
		{
            return null;
		}

		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void CondenserPerformance()
		{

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

		}
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private double HTAsc()
		{
            return 0;
		}
		
		/// <summary>
		/// HTAcon and PressureDrop_TP take a Tstor argument. The single-phase helpers beside them
		/// take a side or cell index instead.
		/// </summary>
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

/*
 * Declares working state for a calculation: input and output objects, fluid and channel data, a
 * topology, per-section arrays and scalar totals. The arrays cover enthalpies, pressure drops,
 * mass flux and mean values. Of all this, only OutputCON is reachable from outside the class.
 */
using ALDEFEN.Fluids;
using ALDEFEN.CBEEngine.CBEREF;
using System.Runtime.CompilerServices;

namespace ALDEFEN.CBEEngine.STEPWISE
{
	public class clsCONStepWise
	{
		# region Variables
		
		private CBEEngine.CBEREF.InputCONType InputCON;
		private CBEEngine.CBEREF.OutputCONType outputcon;
		private CBEEngine.CBEREF.CONTempProgramType TPout;
		private Fluid[] FluidObject;
		private CBEEngine.CBEREF.CBEInfoType CBEInfo;
		private CBEEngine.CBEREF.Ref_ChannelInfoType[] ChannelInfo;

		private bool ContinueCalculation;
		private CBETopology Topology;
		private int Sections;
		private double[] InletEnthalpy;
		private double[] OutletEnthalpy;
		private double[] PortPressureDrop;
		private double[] ChannelPressureDrop;
		private double[] TotalPressureDrop;
		private bool[] PressureDependency;
		private double TotalHeatLoad;
		private double HeatLoadPerSection;
		private double[] MassFlux;
		private double[] Tmean;
		private double[] Hmean;
		private double WallTempResidue;
		private double WallResistance;
		private double Rf;
		private double Aavaliable;
		private double Arequired;
		private int TotalNoOfChannelsBoth;
		private double pressureinlet1;
		private double pressureinlet2;
		private int MassFlowCorrectionIterations;
		private double[] PortVelocity;

		#endregion

		#region Properties


		/// <summary>
		/// The setter replaces the held OutputCONType reference, and the object itself stays shared
		/// with whoever passed it in.
		/// </summary>
		public CBEEngine.CBEREF.OutputCONType OutputCON 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get {return this.outputcon;}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set {this.outputcon = value;}
		}

		
		#endregion

		#region Constructors

		/// <summary>
		/// Assigns nothing, so references and arrays start null, numbers at 0 and flags false.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public clsCONStepWise()
		{
		}

		#endregion
	}
}

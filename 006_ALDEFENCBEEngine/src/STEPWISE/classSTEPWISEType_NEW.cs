/*
 * Defines two plain input holders. GeneralInputType groups a nullable HeatLoad, ten nullable
 * values split between a primary and a secondary side, a CounterCurrent flag and an available
 * area. CascadeInputType groups ten doubles, a nullable heat load, two nullable flows and two int
 * counts. Both store what they are given without checks and let every value be read or replaced
 * through get and set pairs. Code reading a nullable value has to test HasValue before using
 * Value.
 */
using System;
using System.Runtime.CompilerServices;
using ENUM = ALDEFEN.CBEEngine.GENERAL.ENUM;

namespace ALDEFEN.CBEEngine.STEPWISE
{
	#region StepWise Type

	/// <summary>
	/// A class, not a struct: passing an instance passes a reference, so a setter called anywhere
	/// changes what every holder of that instance sees.
	/// </summary>
	public class GeneralInputType
	{
		# region Variables

		/// <summary>
		/// Nullable&lt;double&gt; is the same type as double?. Reading Value while it is null
		/// throws InvalidOperationException, whereas GetValueOrDefault() returns 0.
		/// </summary>
		private Nullable<double> _heatload;
		private Nullable<double> _hinprimary;
		private Nullable<double> _houtprimary;

		private Nullable<double> _hinsecondary;
		private Nullable<double> _houtsecondary;

		private Nullable<double> _mprimary;
		private Nullable<double> _msecondary;

		private Nullable<double> _pinprimary;
		private Nullable<double> _pinsecondary;

		private Nullable<double> _poutprimary;
		private Nullable<double> _poutsecondary;

		/// <summary>
		/// These two are plain value types that can never be null, so the constructor requires a
		/// real flag and area.
		/// </summary>
		private bool _countercurrent;
		private double _areaavailable;

		#endregion 

		# region Constructors
		
		/// <summary>
		/// Constructor.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public GeneralInputType(Nullable<double> heatload,
								Nullable<double> hinprimary, 
								Nullable<double> houtprimary, 
								Nullable<double> hinsecondary, 
								Nullable<double> houtsecondary,  
								Nullable<double> mprimary,  
								Nullable<double> msecondary, 
								Nullable<double> pinprimary,  
								Nullable<double> pinsecondary, 
								Nullable<double> poutprimary,  
								Nullable<double> poutsecondary,  
								bool countercurrent,
								double areaavailable)
		{
			// Arguments arrive as heat load, primary in, primary out, secondary in, secondary out,
			// then mass flows, inlet pressures and outlet pressures, each with primary before
			// secondary. All eleven share one type, so swapping two compiles and runs. Nothing
			// here checks sign, NaN or null.
			this._heatload = heatload;
			this._hinprimary = hinprimary;
			this._houtprimary = houtprimary;
			this._hinsecondary = hinsecondary;
			this._houtsecondary = houtsecondary;
			this._mprimary = mprimary;
			this._msecondary = msecondary;
			this._pinprimary = pinprimary;
			this._pinsecondary = pinsecondary;
			this._poutprimary = poutprimary;
			this._poutsecondary = poutsecondary;
			this._countercurrent = countercurrent;
			this._areaavailable = areaavailable;
		}

		#endregion

		# region Properties

		/// <summary>
		/// Each setter can overwrite a constructor value after construction, and assigning null is
		/// accepted.
		/// </summary>
		public Nullable<double> HeatLoad 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get {return this._heatload;}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set {this._heatload = value;}
		}

		public Nullable<double> HinPrimary 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get {return this._hinprimary;}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set {this._hinprimary = value;}
		}

		public Nullable<double> HoutPrimary 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get {return this._houtprimary;}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set {this._houtprimary = value;}
		}

		public Nullable<double> HinSecondary 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get {return this._hinsecondary;}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set {this._hinsecondary = value;}
		}
		
		public Nullable<double> HoutSecondary 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get {return this._houtsecondary;}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set {this._houtsecondary = value;}
		}
		
		public Nullable<double> MPrimary 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get {return this._mprimary;}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set {this._mprimary = value;}
		}
		
		public Nullable<double> MSecondary 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get {return this._msecondary;}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set {this._msecondary = value;}
		}

		public Nullable<double> PinPrimary 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get {return this._pinprimary;}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set {this._pinprimary = value;}
		}

		public Nullable<double> PinSecondary 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get {return this._pinsecondary;}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set {this._pinsecondary = value;}
		}

		public Nullable<double> PoutPrimary 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get {return this._poutprimary;}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set {this._poutprimary = value;}
		}

		public Nullable<double> PoutSecondary 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get {return this._poutsecondary;}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set {this._poutsecondary = value;}
		}
		
		public bool CounterCurrent 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return this._countercurrent; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set { this._countercurrent = value; }
		}

		/// <summary>
		/// Exposes _areaavailable under the spelling AreaAvaiable, which callers must use exactly
		/// as written.
		/// </summary>
		public double AreaAvaiable 
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return this._areaavailable; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set { this._areaavailable = value; }
		}

		#endregion
	}

    // Cascade input.
    public partial class CascadeInputType
    {
        # region Variables

        /// <summary>
        /// These ten doubles are 0 after the parameterless constructor. That state cannot be told
        /// apart from real zeros passed to the other constructor.
        /// </summary>
        private double xin1;
        private double tliqexp;
        private double xout1;
        private double xin2;
        private double xout2;
        private double tvap;
        private double tcon;
        private double tsh;
        private double tsc;
        private double tin2;
        /// <summary>
        /// heatload, flow1 and flow2 are the only nullable fields here; after the parameterless
        /// constructor they are null rather than 0.
        /// </summary>
        private Nullable<double> heatload;
        private Nullable<double> flow1;
        private Nullable<double> flow2;
        /// <summary>
        /// nop and units stay 0 after the parameterless constructor; units is exposed under the
        /// name ParallelUnits.
        /// </summary>
        private int nop;
        private int units;

        #endregion

        # region Constructors
        /// <summary>
        /// Constructor.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public CascadeInputType()
        {
            
        }
        /// <summary>
        /// Takes heatload first, then ten doubles in field order: xin1, tliqexp, xout1, xin2,
        /// xout2, tvap, tcon, tsh, tsc, tin2. After them come flow1, flow2, nop and units. Because
        /// the ten doubles share a type, the compiler does not catch a misplaced argument, and no
        /// value is validated.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public CascadeInputType(    Nullable<double> heatload,
                                    double xin1,
                                    double tliqexp,
                                    double xout1,
                                    double xin2,
                                    double xout2,
                                    double tvap,
                                    double tcon,
                                    double tsh,
                                    double tsc,
                                    double tin2,
                                    Nullable<double> flow1,
                                    Nullable<double> flow2,
                                    int nop,
                                    int units
                                )
        {
            this.heatload = heatload;
            this.xin1 = xin1;
            this.tliqexp = tliqexp ;
            this.xout1 = xout1;
            this.xin2 = xin2;
            this.xout2 = xout2;
            this.tvap = tvap;
            this.tcon = tcon;
            this.tsh = tsh;
            this.tsc = tsc;
            this.tin2 = tin2;
            this.flow1 = flow1;
            this.flow2 = flow2;
            this.nop = nop;
            this.units = units;
        }
        #endregion

        # region Properties

        public Nullable<double> HeatLoad
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.heatload; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {this.heatload = value;}
        }
        public double Xin1
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.xin1; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.xin1 = value; }
        }

        public double TLiqExp
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.tliqexp; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.tliqexp = value; }
        }

        public double Xout1
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.xout1; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.xout1 = value; }
        }

        public double Xin2
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.xin2; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.xin2 = value; }
        }

        public double Xout2
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.xout2; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.xout2 = value; }
        }
        public double Tvap
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.tvap; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.tvap = value; }
        }

        public double Tcon
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.tcon; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.tcon = value; }
        }

        public double Tsh
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.tsh; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.tsh = value; }
        }

        public double Tsc
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.tsc; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.tsc = value; }
        }

        public double Tin2
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.tin2; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.tin2 = value; }
        }
        /// <summary>
        /// Setting Flow1 leaves Flow2 and HeatLoad untouched; each property writes only its own
        /// field.
        /// </summary>
        public Nullable<double> Flow1
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.flow1; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.flow1 = value; }
        }
        public Nullable<double> Flow2
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.flow2; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.flow2 = value; }
        }
        /// <summary>
        /// NOP reads and writes nop, and any int, including 0 or a negative number, is stored as
        /// given.
        /// </summary>
        public int NOP
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.nop; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.nop = value; }
        }
        /// <summary>
        /// ParallelUnits reads and writes units, the last argument of the full constructor. Like
        /// NOP it stores any int with no range check.
        /// </summary>
        public int ParallelUnits
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return this.units; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { this.units = value; }
        }

        #endregion
    }
	
    #endregion
}

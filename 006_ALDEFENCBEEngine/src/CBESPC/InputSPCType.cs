namespace ALDEFEN.CBEEngine.CBESPC
{
    /// <summary>
    /// Input bundle for an SPC calculation; most values are read-only after construction, except
    /// CounterCurrent and MinGradigkeit.
    /// </summary>
    public class InputSPCType
    {
        /// <summary>
        /// Held by reference, so later changes made to this temperature program object are seen
        /// through this input.
        /// </summary>
        private TempProgramType tempprogram;
        private OptimisationType optimization;
        private CalcOptionEnum calcoption;
        private int stocklength;
        private int platesperpass;
        private int[] stock;
        /// <summary>
        /// The stock flag, stock length and stock array travel together in the longer constructor.
        /// </summary>
        private bool stockcalc;
        private bool calcsegment;
        private double[] shearstress;
        /// <summary>
        /// The only flag among the inputs that can be changed after construction.
        /// </summary>
        private bool countercurrent;

        /// <summary>
        /// SPC-Optimierung
        /// </summary>
        private double mingradigkeit;

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="InputSPCType"/> class.
        /// </summary>
        /// <param name="tempprogram">The tempprogram.</param>
        /// <param name="optimization">The optimization.</param>
        /// <param name="countercurrent">if set to <c>true</c> [countercurrent].</param>
        /// <param name="platesperpass">The platesperpass.</param>
        /// <param name="stocklength">The stocklength.</param>
        /// <param name="stock">The stock.</param>
        /// <param name="stockcalc">if set to <c>true</c> [stockcalc].</param>
        /// <param name="calcsegment">if set to <c>true</c> [calcsegment].</param>
        /// <param name="shearstress">The shearstress.</param>
        /// <param name="calcoption">The calcoption.</param>
        public InputSPCType(TempProgramType tempprogram, OptimisationType optimization,
            bool countercurrent, int platesperpass, int stocklength,
            int[] stock, bool stockcalc, bool calcsegment, double[] shearstress, 
            CalcOptionEnum calcoption)
        {
            this.tempprogram = tempprogram;
            this.optimization = optimization;
            this.countercurrent = countercurrent;
            this.platesperpass = platesperpass;
            this.stocklength = stocklength;
            this.stock = stock;
            this.stockcalc = stockcalc;
            this.calcsegment = calcsegment;
            this.shearstress = shearstress;
            this.calcoption = calcoption;
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="InputSPCType"/> class.
        /// </summary>
        /// <param name="tempprogram">The tempprogram.</param>
        /// <param name="countercurrent">if set to <c>true</c> [countercurrent].</param>
        /// <param name="calcoption">The calcoption.</param>
        public InputSPCType(TempProgramType tempprogram, bool countercurrent, CalcOptionEnum calcoption)
        {
            this.tempprogram = tempprogram;
            this.countercurrent = countercurrent;
            this.calcoption = calcoption;
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets the temp program.
        /// </summary>
        /// <value>The temp program.</value>
        public TempProgramType TempProgram
        {
            // There is no setter, so this can only be filled in during construction.
            get { return tempprogram; }
        }

        /// <summary>
        /// Gets the optimization.
        /// </summary>
        /// <value>The optimization.</value>
        public OptimisationType Optimization
        {
            get { return optimization; }
        }

        /// <summary>
        /// Gets the calc option.
        /// </summary>
        /// <value>The calc option.</value>
        public CalcOptionEnum CalcOption
        {
            get { return calcoption; }
        }

        /// <summary>
        /// Gets the length of the stock.
        /// </summary>
        /// <value>The length of the stock.</value>
        public int StockLength
        {
            get { return stocklength; }
        }

        /// <summary>
        /// Gets the plate per pass.
        /// </summary>
        /// <value>The plate per pass.</value>
        public int PlatePerPass
        {
            get { return platesperpass; }
        }

        /// <summary>
        /// Gets the stock.
        /// </summary>
        /// <value>The stock.</value>
        public int[] Stock
        {
            // The stored array is returned itself, so a caller can still change its entries.
            get { return stock; }
        }

        /// <summary>
        /// Gets a value indicating whether [stock calc].
        /// </summary>
        /// <value><c>true</c> if [stock calc]; otherwise, <c>false</c>.</value>
        public bool StockCalc
        {
            get { return stockcalc; }
        }

        /// <summary>
        /// Gets a value indicating whether [calc segment].
        /// </summary>
        /// <value><c>true</c> if [calc segment]; otherwise, <c>false</c>.</value>
        public bool CalcSegment
        {
            get { return calcsegment; }
        }

        /// <summary>
        /// Gets the shear stress.
        /// </summary>
        /// <value>The shear stress.</value>
        public double[] ShearStress
        {
            get { return shearstress; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether [counter current].
        /// </summary>
        /// <value><c>true</c> if [counter current]; otherwise, <c>false</c>.</value>
        public bool CounterCurrent
        {
            get { return countercurrent; }
            set { countercurrent = value; }
        }

        /// <summary>
        /// Gets or sets the min gradigkeit.
        /// </summary>
        /// <value>The min gradigkeit.</value>
        public double MinGradigkeit
        {
            get { return mingradigkeit; }
            set { mingradigkeit = value; }
        }
        #endregion

    }
}

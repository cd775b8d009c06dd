using System;

namespace ALDEFEN.CBEEngine.CBESPC
{
    /// <summary>
    /// Holds a temperature program: design values with a parallel "set" flag for each, so a zero
    /// value can be told apart from one that was never given.
    /// </summary>
    public class TempProgramType: ICloneable
    {
        /// <summary>
        /// Each scalar value below pairs with a boolean flag of the same name ending in "set".
        /// </summary>
        private double _heatload;
        private double _oversurface;
        private double _foulingfactor;
        /// <summary>
        /// Each array pairs with a bool array of the same shape that marks which of its entries
        /// were given.
        /// </summary>
        private double[] _inlettemp;
        private double[] _outlettemp;
        private double[] _massflux;
        private double[] _maxpressuredrop;

        private int _parallelunits;
        private int _serialunits;
        private int[] _noofpasses;
        /// <summary>
        /// Pairs with the two-dimensional _noofchannelsset flags, which should keep the same
        /// dimensions.
        /// </summary>
        private int[,] _noofchannels;

        /// <summary>
        /// The only string data in the program, kept as one string per entry.
        /// </summary>
        private string[] _outletinterval;

        /// <summary>
        /// The flags are independent of the values: setting a value through its property does not
        /// raise its flag, and callers must set both.
        /// </summary>
        private bool _heatloadset;
        private bool _parallelunitsset;
        private bool _serialunitsset;
        private bool _oversurfaceset;
        private bool _foulingfactorset;
        private bool[] _inlettempset;
        private bool[] _outlettempset;
        private bool[] _massfluxset;
        private bool[] _maxpressuredropset;
        private bool[] _noofpassesset;
        private bool[,] _noofchannelsset;

        #region Constructor
        /// <summary>
        /// Initializes a new instance of the <see cref="TempProgramType"/> class.
        /// </summary>
        /// <param name="heatload">The heatload.</param>
        /// <param name="oversurface">The oversurface.</param>
        /// <param name="foulingfacor">The foulingfacor.</param>
        /// <param name="inlettemp">The inlettemp.</param>
        /// <param name="outlettemp">The outlettemp.</param>
        /// <param name="massflux">The massflux.</param>
        /// <param name="maxpressuredrop">The maxpressuredrop.</param>
        /// <param name="parallelunits">The parallelunits.</param>
        /// <param name="serialunits">The serialunits.</param>
        /// <param name="noofpasses">The noofpasses.</param>
        /// <param name="noofchannels">The noofchannels.</param>
        /// <param name="outletinterval">The outletinterval.</param>
        /// <param name="heatloadset">if set to <c>true</c> [heatloadset].</param>
        /// <param name="parallelunitsset">if set to <c>true</c> [parallelunitsset].</param>
        /// <param name="serialunitsset">if set to <c>true</c> [serialunitsset].</param>
        /// <param name="oversurfaceset">if set to <c>true</c> [oversurfaceset].</param>
        /// <param name="foulingfactorset">if set to <c>true</c> [foulingfactorset].</param>
        /// <param name="inlettempset">The inlettempset.</param>
        /// <param name="outlettempset">The outlettempset.</param>
        /// <param name="massfluxset">The massfluxset.</param>
        /// <param name="maxpressuredropset">The maxpressuredropset.</param>
        /// <param name="noofpassesset">The noofpassesset.</param>
        /// <param name="noofchannelsset">The noofchannelsset.</param>
        public TempProgramType(double heatload, double oversurface, double foulingfacor, double[] inlettemp, 
            double[] outlettemp, double[] massflux, double[] maxpressuredrop, int parallelunits, 
            int serialunits, int[] noofpasses, int[,] noofchannels, string[] outletinterval, bool heatloadset, 
            bool parallelunitsset, bool serialunitsset, bool oversurfaceset, bool foulingfactorset, bool[] inlettempset,
            bool[] outlettempset, bool[] massfluxset, bool[] maxpressuredropset, bool[] noofpassesset, 
            bool[,] noofchannelsset)
        {
            _heatload = heatload;
            _oversurface = oversurface;
            _foulingfactor = foulingfacor;
            _inlettemp = inlettemp;
            _outlettemp = outlettemp;
            _massflux = massflux;
            _maxpressuredrop = maxpressuredrop;
            _parallelunits = parallelunits;
            _serialunits = serialunits;
            _noofpasses = noofpasses;
            _noofchannels = noofchannels;
            _outletinterval = outletinterval;
            _heatloadset = heatloadset;
            _parallelunitsset = parallelunitsset;
            _serialunitsset = serialunitsset;
            _oversurfaceset = oversurfaceset;
            _foulingfactorset = foulingfactorset;
            _inlettempset = inlettempset;
            _outlettempset = outlettempset;
            _massfluxset = massfluxset;
            _maxpressuredropset = maxpressuredropset;
            _noofpassesset = noofpassesset;
            _noofchannelsset = noofchannelsset;
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the heat load.
        /// </summary>
        /// <value>The heat load.</value>
        public double HeatLoad
        {
            get { return _heatload; }
            set { _heatload = value; }
        }

        /// <summary>
        /// Gets or sets the over surface.
        /// </summary>
        /// <value>The over surface.</value>
        public double OverSurface
        {
            get { return _oversurface; }
            set { _oversurface = value; }
        }

        /// <summary>
        /// Gets or sets the fouling factor.
        /// </summary>
        /// <value>The fouling factor.</value>
        public double FoulingFactor
        {
            get { return _foulingfactor; }
            set { _foulingfactor = value; }
        }

        /// <summary>
        /// Gets or sets the inlet temp.
        /// </summary>
        /// <value>The inlet temp.</value>
        public double[] InletTemp
        {
            // Returns the stored array itself, not a copy, so changes made by the caller reach
            // this instance.
            get { return _inlettemp; }
            set { _inlettemp = value; }
        }

        /// <summary>
        /// Gets or sets the outlet temp.
        /// </summary>
        /// <value>The outlet temp.</value>
        public double[] OutletTemp
        {
            get { return _outlettemp; }
            set { _outlettemp = value; }
        }

        /// <summary>
        /// Gets or sets the mass flux.
        /// </summary>
        /// <value>The mass flux.</value>
        public double[] MassFlux
        {
            get { return _massflux; }
            set { _massflux = value; }
        }

        /// <summary>
        /// Gets or sets the max pressure drop.
        /// </summary>
        /// <value>The max pressure drop.</value>
        public double[] MaxPressureDrop
        {
            get { return _maxpressuredrop; }
            set { _maxpressuredrop = value; }
        }

        /// <summary>
        /// Gets or sets the parallel units.
        /// </summary>
        /// <value>The parallel units.</value>
        public int ParallelUnits
        {
            get { return _parallelunits; }
            set { _parallelunits = value; }
        }

        /// <summary>
        /// Gets or sets the serial units.
        /// </summary>
        /// <value>The serial units.</value>
        public int SerialUnits
        {
            get { return _serialunits; }
            set { _serialunits = value; }
        }

        /// <summary>
        /// Gets or sets the no of passes.
        /// </summary>
        /// <value>The no of passes.</value>
        public int[] NoOfPasses
        {
            get { return _noofpasses; }
            set { _noofpasses = value; }
        }

        /// <summary>
        /// Gets or sets the no of channels.
        /// </summary>
        /// <value>The no of channels.</value>
        public int[,] NoOfChannels
        {
            get { return _noofchannels; }
            set { _noofchannels = value; }
        }

        /// <summary>
        /// Gets or sets the outlet interval.
        /// </summary>
        /// <value>The outlet interval.</value>
        public string[] OutletInterval
        {
            get { return _outletinterval; }
            set { _outletinterval = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="TempProgramType"/> is heat load set.
        /// </summary>
        /// <value><c>true</c> if heat load set; otherwise, <c>false</c>.</value>
        public bool HeatLoadSet
        {
            // Setting this flag does not change HeatLoad; the two are kept in step only by the
            // caller.
            get { return _heatloadset; }
            set { _heatloadset = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="TempProgramType"/> is parallel units set.
        /// </summary>
        /// <value><c>true</c> if parallel units set; otherwise, <c>false</c>.</value>
        public bool ParallelUnitsSet
        {
            get { return _parallelunitsset; }
            set { _parallelunitsset = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="TempProgramType"/> is serial units set.
        /// </summary>
        /// <value><c>true</c> if serial units set; otherwise, <c>false</c>.</value>
        public bool SerialUnitsSet
        {
            get { return _serialunitsset; }
            set { _serialunitsset = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="TempProgramType"/> is over surface set.
        /// </summary>
        /// <value><c>true</c> if over surface set; otherwise, <c>false</c>.</value>
        public bool OverSurfaceSet
        {
            get { return _oversurfaceset; }
            set { _oversurfaceset = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="TempProgramType"/> is fouling factor set.
        /// </summary>
        /// <value><c>true</c> if fouling factor set; otherwise, <c>false</c>.</value>
        public bool FoulingFactorSet
        {
            get { return _foulingfactorset; }
            set { _foulingfactorset = value; }
        }

        /// <summary>
        /// Gets or sets the inlet temp set.
        /// </summary>
        /// <value>The inlet temp set.</value>
        public bool[] InletTempSet
        {
            // Should be indexed the same way as InletTemp, with one flag per temperature entry.
            get { return _inlettempset; }
            set { _inlettempset = value; }
        }

        /// <summary>
        /// Gets or sets the outlet temp set.
        /// </summary>
        /// <value>The outlet temp set.</value>
        public bool[] OutletTempSet
        {
            get { return _outlettempset; }
            set { _outlettempset = value; }
        }

        /// <summary>
        /// Gets or sets the mass flux set.
        /// </summary>
        /// <value>The mass flux set.</value>
        public bool[] MassFluxSet
        {
            get { return _massfluxset; }
            set { _massfluxset = value; }
        }

        /// <summary>
        /// Gets or sets the max pressure drop set.
        /// </summary>
        /// <value>The max pressure drop set.</value>
        public bool[] MaxPressureDropSet
        {
            get { return _maxpressuredropset; }
            set { _maxpressuredropset = value; }
        }

        /// <summary>
        /// Gets or sets the no of passes set.
        /// </summary>
        /// <value>The no of passes set.</value>
        public bool[] NoOfPassesSet
        {
            get { return _noofpassesset; }
            set { _noofpassesset = value; }
        }

        /// <summary>
        /// Gets or sets the no of channels set.
        /// </summary>
        /// <value>The no of channels set.</value>
        public bool[,] NoOfChannelsSet
        {
            // Should have the same dimensions as NoOfChannels so that each channel count has a
            // flag.
            get { return _noofchannelsset; }
            set { _noofchannelsset = value; }
        }
        #endregion

        #region "ICloneable"
        /// <summary>
        /// Creates a new object that is a copy of the current instance.
        /// </summary>
        /// <returns>A new object that is a copy of this instance.</returns>
        object ICloneable.Clone()
        {
            // The interface method forwards to ObjectCopy, so both cloning paths return the same
            // result.
            return ObjectCopy();
        }
        /// <summary>
        /// Klonen dieses TempProgramTypes.
        /// </summary>
        public TempProgramType ObjectCopy()
        {
            // Deep copy: every array is cloned, so the copy can be changed without touching this one.
            return new TempProgramType(_heatload, _oversurface, _foulingfactor,
                _inlettemp == null ? null : (double[])_inlettemp.Clone(),
                _outlettemp == null ? null : (double[])_outlettemp.Clone(),
                _massflux == null ? null : (double[])_massflux.Clone(),
                _maxpressuredrop == null ? null : (double[])_maxpressuredrop.Clone(),
                _parallelunits, _serialunits,
                _noofpasses == null ? null : (int[])_noofpasses.Clone(),
                _noofchannels == null ? null : (int[,])_noofchannels.Clone(),
                _outletinterval == null ? null : (string[])_outletinterval.Clone(),
                _heatloadset, _parallelunitsset, _serialunitsset, _oversurfaceset, _foulingfactorset,
                _inlettempset == null ? null : (bool[])_inlettempset.Clone(),
                _outlettempset == null ? null : (bool[])_outlettempset.Clone(),
                _massfluxset == null ? null : (bool[])_massfluxset.Clone(),
                _maxpressuredropset == null ? null : (bool[])_maxpressuredropset.Clone(),
                _noofpassesset == null ? null : (bool[])_noofpassesset.Clone(),
                _noofchannelsset == null ? null : (bool[,])_noofchannelsset.Clone());
        }
        #endregion
    }
}

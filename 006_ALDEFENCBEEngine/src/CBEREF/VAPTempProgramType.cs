/*
 * Carries one bundle of values as mutable properties with no behaviour. Thirteen quantities each
 * have a bool partner whose name is the same plus Set, and six more values have no partner. The
 * only constructor takes all 32 arguments by position, so every instance starts with every field
 * supplied. Nothing here reads a flag, checks a range or compares array lengths; any meaning the
 * flags carry is applied by the code that reads the instance.
 */
namespace ALDEFEN.CBEEngine.CBEREF
{
    public class VAPTempProgramType
    {
        /// <summary>
        /// Some neighbouring parameters share a type: serialunits and minunits; u_clean, u_required
        /// and heattransferarea; noofplatesset and fixedinlettemp. A swap among them still
        /// compiles, so callers must keep this exact order.
        /// </summary>
        public VAPTempProgramType
            (double heatload,
            bool heatloadset,
            double xin,
            bool xinset,
            double xout,
            bool xoutset,
            double evaptemp,
            bool evaptempset,
            double superheating,
            bool superheatingset,
            double[] massflow,
            bool[] massflowset,
            double inlettemp,
            bool inlettempset,
            double ewt,
            bool ewtset,
            double lwt,
            bool lwtset,
            double[] maxpressuredrop,
            bool[] maxpressuredropset,
            double oversurface,
            bool oversurfaceset,
            double foulingfactor,
            bool foulingfactorset,
            int noofplates,
            bool noofplatesset,
            bool fixedinlettemp,
            int serialunits,
            int minunits,
            double u_clean,
            double u_required,
            double heattransferarea)
        {
            _heatload = heatload;
            _heatloadset = heatloadset;
            _xin = xin;
            _xinset = xinset;
            _xout = xout;
            _xoutset = xoutset;
            _evaptemp = evaptemp;
            _evaptempset = evaptempset;
            _superheating = superheating;
            _superheatingset = superheatingset;
            // The two value arrays and their two flag arrays are kept by reference, so a caller
            // that reuses or edits them afterwards changes this object too.
            _massflow = massflow;
            _massflowset = massflowset;
            _inlettemp = inlettemp;
            _inlettempset = inlettempset;
            _ewt = ewt;
            _ewtset = ewtset;
            _lwt = lwt;
            _lwtset = lwtset;
            _maxpressuredrop = maxpressuredrop;
            _maxpressuredropset = maxpressuredropset;
            _oversurface = oversurface;
            _oversurfaceset = oversurfaceset;
            _foulingfactor = foulingfactor;
            _foulingfactorset = foulingfactorset;
            _noofplates = noofplates;
            _noofplatesset = noofplatesset;
            _fixedinlettemp = fixedinlettemp;
            _serialunits = serialunits;
            _minunits = minunits;
            _u_clean = u_clean;
            _u_required = u_required;
            _heattransferarea = heattransferarea;
        }

        /// <summary>
        /// Setting a value does not touch its flag: assigning HeatLoad leaves HeatLoadSet as it
        /// was, and the reverse also holds, so callers update both when either changes.
        /// </summary>
        public double HeatLoad
        {
            set { _heatload = value; }
            get { return _heatload; }
        }
        public bool HeatLoadSet
        {
            set { _heatloadset = value; }
            get { return _heatloadset; }
        }

        /// <summary>
        /// Xin and Xout are stored independently, with no ordering or range check between them.
        /// </summary>
        public double Xin
        {
            set { _xin = value; }
            get { return _xin; }
        }

        public bool XinSet
        {
            set { _xinset = value; }
            get { return _xinset; }
        }

        public double Xout
        {
            set { _xout = value; }
            get { return _xout; }
        }

        public bool XoutSet
        {
            set { _xoutset = value; }
            get { return _xoutset; }
        }

        public double EvapTemp
        {
            set { _evaptemp = value; }
            get { return _evaptemp; }
        }

        public bool EvapTempSet
        {
            set { _evaptempset = value; }
            get { return _evaptempset; }
        }

        public double SuperHeating
        {
            set { _superheating = value; }
            get { return _superheating; }
        }

        public bool SuperHeatingSet
        {
            set { _superheatingset = value; }
            get { return _superheatingset; }
        }

        /// <summary>
        /// MassFlow and MassFlowSet are separate arrays with no enforced link. Nothing makes them
        /// the same length, so a reader that indexes both with one index relies on the caller
        /// having sized them alike.
        /// </summary>
        public double[]  MassFlow
        {
            set { _massflow = value; }
            get { return _massflow; }
        }

        public bool[] MassFlowSet
        {
            set { _massflowset = value; }
            get { return _massflowset; }
        }

        public double InletTemp
        {
            set { _inlettemp = value; }
            get { return _inlettemp; }
        }

        public bool InletTempSet
        {
            set { _inlettempset = value; }
            get { return _inlettempset; }
        }

        /// <summary>
        /// EWT and LWT, like Xin and Xout, are independent doubles, and no check relates one to the
        /// other.
        /// </summary>
        public double EWT
        {
            set { _ewt = value; }
            get { return _ewt; }
        }

        public bool EWTSet
        {
            set { _ewtset = value; }
            get { return _ewtset; }
        }

        public double LWT
        {
            set { _lwt = value; }
            get { return _lwt; }
        }

        public bool LWTSet
        {
            set { _lwtset = value; }
            get { return _lwtset; }
        }

        /// <summary>
        /// This is the same pairing as MassFlow: MaxPressureDrop and MaxPressureDropSet are
        /// independent arrays, and either may be null if the constructor received null.
        /// </summary>
        public double[] MaxPressureDrop
        {
            set { _maxpressuredrop = value; }
            get { return _maxpressuredrop; }
        }

        public bool[] MaxPressureDropSet
        {
            set { _maxpressuredropset = value; }
            get { return _maxpressuredropset; }
        }

        public double OverSurface
        {
            set { _oversurface = value; }
            get { return _oversurface; }
        }

        public bool OverSurfaceSet
        {
            set { _oversurfaceset = value; }
            get { return _oversurfaceset; }
        }

        public double FoulingFactor
        {
            set { _foulingfactor = value; }
            get { return _foulingfactor; }
        }

        public bool FoulingFactorSet
        {
            set { _foulingfactorset = value; }
            get { return _foulingfactorset; }
        }

        /// <summary>
        /// Any int is accepted here, including zero or a negative number, because the setter does
        /// no validation.
        /// </summary>
        public int NoOfPlates
        {
            set { _noofplates = value; }
            get { return _noofplates; }
        }

        public bool NoOfPlatesSet
        {
            set { _noofplatesset = value; }
            get { return _noofplatesset; }
        }

        /// <summary>
        /// FixedInletTemp and the five values after it have no companion Set flag; whatever the
        /// constructor or a setter stored is the only state they carry.
        /// </summary>
        public bool FixedInletTemp
        {
            set { _fixedinlettemp = value; }
            get { return _fixedinlettemp; }
        }

        /// <summary>
        /// SerialUnits and MinUnits are plain ints, with no check on their sign or on how they
        /// relate to each other.
        /// </summary>
        public int SerialUnits
        {
            set { _serialunits = value; }
            get { return _serialunits; }
        }

        public int MinUnits
        {
            set { _minunits = value; }
            get { return _minunits; }
        }

        /// <summary>
        /// U_clean, U_Required and HeatTransferArea are stored exactly as given; this class
        /// computes none of them from the others.
        /// </summary>
        public double U_clean
        {
            set { _u_clean = value; }
            get { return _u_clean; }
        }

        public double U_Required
        {
            set { _u_required = value; }
            get { return _u_required; }
        }

        public double HeatTransferArea
        {
            set { _heattransferarea = value; }
            get { return _heattransferarea; }
        }

        /// <summary>
        /// The backing fields follow the property order, and each is written only by the
        /// constructor and its matching setter.
        /// </summary>
        private double _heatload;
        private bool _heatloadset;
        private double _xin;
        private bool _xinset;
        private double _xout;
        private bool _xoutset;
        private double _evaptemp;
        private bool _evaptempset;
        private double _superheating;
        private bool _superheatingset;
        private double[] _massflow;
        private bool[] _massflowset;
        private double _inlettemp;
        private bool _inlettempset;
        private double _ewt;
        private bool _ewtset;
        private double _lwt;
        private bool _lwtset;
        private double[] _maxpressuredrop;
        private bool[] _maxpressuredropset;
        private double _oversurface;
        private bool _oversurfaceset;
        private double _foulingfactor;
        private bool _foulingfactorset;
        private int _noofplates;
        private bool _noofplatesset;
        private bool _fixedinlettemp;
        private int _serialunits;
        private int _minunits;
        private double _u_clean;
        private double _u_required;
        private double _heattransferarea;
    }
}

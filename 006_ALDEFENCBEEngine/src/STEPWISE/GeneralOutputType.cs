using ALDEFEN.CBEEngine.CBESPC;
using System.Runtime.CompilerServices;

namespace ALDEFEN.CBEEngine.STEPWISE
{
    /// <summary>
    /// Plain result holder in which each value lives in its own backing field. Areas, over-surface
    /// and coefficients are stored side by side, so whoever fills the object must take them from
    /// one and the same calculation.
    /// </summary>
    public class GeneralOutputType
    {
        /// <summary>
        /// The parameterless constructor leaves every number at 0 and TPOut and Topology at null.
        /// </summary>
        private double _areaavailable;

        private double _arearequired;

        /// <summary>
        /// Over-surface has its own field rather than being worked out from the two area fields. It
        /// can therefore disagree with them unless all three are set from the same result.
        /// </summary>
        private double _oversurface;

        /// <summary>
        /// The overall coefficient is stored separately from the two side coefficients below. Each
        /// one has to be assigned on its own.
        /// </summary>
        private double _overallhtc;

        /// <summary>
        /// Pressure drops come in primary/secondary pairs: one pair for the side as a whole and one
        /// for the ports. Both pairs and the alpha pair must use the same assignment of sides.
        /// </summary>
        private double _dpprimary;

        private double _dpsecondary;

        private double _dpportprimary;

        private double _dpportsecondary;

        private double _alphaprimary;

        private double _alphasecondary;

        /// <summary>
        /// TPOut and Topology are reference types and remain null after the parameterless
        /// constructor. Readers must check them before dereferencing.
        /// </summary>
        private TempProgramType _tpout;

        private CBETopology _topology;

        /// <summary>
        /// Initializes a new instance of the <see cref="GeneralOutputType"/> class.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public GeneralOutputType()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="GeneralOutputType"/> class.
        /// </summary>
        /// <param name="areaavailable">The areaavailable.</param>
        /// <param name="arearequired">The arearequired.</param>
        /// <param name="oversurface">The oversurface.</param>
        /// <param name="overallhtc">The overallhtc.</param>
        /// <param name="dpprimary">The dpprimary.</param>
        /// <param name="dpsecondary">The dpsecondary.</param>
        /// <param name="dpportprimary">The dpportprimary.</param>
        /// <param name="dpportsecondary">The dpportsecondary.</param>
        /// <param name="alphaprimary">The alphaprimary.</param>
        /// <param name="alphasecondary">The alphasecondary.</param>
        /// <param name="tpout">The tpout.</param>
        /// <param name="topology">The topology.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public GeneralOutputType(double areaavailable, double arearequired, double oversurface, double overallhtc, double dpprimary, double dpsecondary, double dpportprimary, double dpportsecondary, double alphaprimary, double alphasecondary, TempProgramType tpout, CBETopology topology)
        {
            _areaavailable = areaavailable;
            _arearequired = arearequired;
            _oversurface = oversurface;
            _overallhtc = overallhtc;
            _dpprimary = dpprimary;
            _dpsecondary = dpsecondary;
            _dpportprimary = dpportprimary;
            _dpportsecondary = dpportsecondary;
            _alphaprimary = alphaprimary;
            _alphasecondary = alphasecondary;
            _tpout = tpout;
            _topology = topology;
        }

        /// <summary>
        /// Gets or sets the area available.
        /// </summary>
        /// <value>
        /// The area available.
        /// </value>
        public double AreaAvailable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _areaavailable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _areaavailable = value; }
        }

        /// <summary>
        /// Gets or sets the area required.
        /// </summary>
        /// <value>
        /// The area required.
        /// </value>
        public double AreaRequired
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _arearequired; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _arearequired = value; }
        }

        /// <summary>
        /// Gets or sets the alpha primary.
        /// </summary>
        /// <value>
        /// The alpha primary.
        /// </value>
        public double AlphaPrimary
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _alphaprimary; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _alphaprimary = value; }
        }

        /// <summary>
        /// Gets or sets the alpha secondary.
        /// </summary>
        /// <value>
        /// The alpha secondary.
        /// </value>
        public double AlphaSecondary
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _alphasecondary; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _alphasecondary = value; }
        }

        /// <summary>
        /// Gets or sets the over surface.
        /// </summary>
        /// <value>
        /// The over surface.
        /// </value>
        public double OverSurface
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _oversurface; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _oversurface = value; }
        }

        /// <summary>
        /// Gets or sets the overall HTC.
        /// </summary>
        /// <value>
        /// The overall HTC.
        /// </value>
        public double OverallHTC
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _overallhtc; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _overallhtc = value; }
        }

        /// <summary>
        /// Gets or sets the pressure drop primary.
        /// </summary>
        /// <value>
        /// The pressure drop primary.
        /// </value>
        public double PressureDropPrimary
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _dpprimary; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _dpprimary = value; }
        }

        /// <summary>
        /// Gets or sets the pressure drop secondary.
        /// </summary>
        /// <value>
        /// The pressure drop secondary.
        /// </value>
        public double PressureDropSecondary
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _dpsecondary; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _dpsecondary = value; }
        }

        /// <summary>
        /// Gets or sets the DP port primary.
        /// </summary>
        /// <value>
        /// The DP port primary.
        /// </value>
        public double DPPortPrimary
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _dpportprimary; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _dpportprimary = value; }
        }

        /// <summary>
        /// Gets or sets the DP port secondary.
        /// </summary>
        /// <value>
        /// The DP port secondary.
        /// </value>
        public double DPPortSecondary
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _dpportsecondary; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _dpportsecondary = value; }
        }

        /// <summary>
        /// Gets or sets the TP out.
        /// </summary>
        /// <value>
        /// The TP out.
        /// </value>
        public TempProgramType TPOut
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _tpout; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _tpout = value; }
        }

        /// <summary>
        /// Gets or sets the topology.
        /// </summary>
        /// <value>
        /// The topology.
        /// </value>
        public CBETopology Topology
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _topology; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _topology = value; }
        }
    }
}

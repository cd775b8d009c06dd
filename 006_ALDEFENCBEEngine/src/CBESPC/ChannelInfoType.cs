using System.Data;
using System.Runtime.CompilerServices;

namespace ALDEFEN.CBEEngine.CBESPC
{
    /// <summary>
    /// This class represents the process specific details of a CBE channel.
    /// The geometric data comes from a related NC Channel.
    /// </summary>
    /// <remarks>
    /// This class updates old sort of static definitions of the content
    /// of channels across different heat exchangers. This one was ment to be
    /// the representation of flow field of a single CBE channel
    /// </remarks>
    public partial class ChannelInfoType
    {
        /// <summary>
        /// Properties without a setter can only get their value through one of the two
        /// constructors. ChannelID, the counts, names, diameters, volume and ExtraChannel are
        /// therefore fixed after construction.
        /// </summary>
        private int channelid;
        /// <summary>
        /// nonu is the number of Nu correlations, and crnu and xnu carry one entry per correlation.
        /// nofp does the same for crfp and xfp. Arrays of any other length no longer line up with
        /// the correlation index.
        /// </summary>
        private int nonu;
        private int nofp;
        /// <summary>
        /// The parameter constructor takes no help name, so only the DataRow constructor has a
        /// source for it. Otherwise HelpName reads null.
        /// </summary>
        private string helpname;
        private string channelname;
        private double slitresistance;
        private double portdiadown;
        private double portdiaup;
        private double channelvolume;
        private double cnu;
        private double cfp;
        /// <summary>
        /// portdiameter and portarea have no constructor parameter, so they are derived from the
        /// two port diameters. For an averaged diameter of 25, the circular area is π·25²/4 ≈ 490.9
        /// in the squared unit.
        /// </summary>
        private double portdiameter;
        private double portarea;
        /// <summary>
        /// These four arrays have public setters, so they can be replaced after construction. nonu
        /// and nofp stay correct only if each replacement keeps the same length.
        /// </summary>
        private double[] crnu;
        private double[] xnu;
        private double[] crfp;
        private double[] xfp;
        private bool extrachannel;


		/// <summary>
		/// Initializes a new instance of the <see cref="ChannelInfoType"/> class.
		/// </summary>
		/// <param name="channelid">The channelid.</param>
		/// <param name="extrachannel">if set to <c>true</c> [extrachannel].</param>
		/// <param name="nonu">The nonu.</param>
		/// <param name="nofp">The nofp.</param>
		/// <param name="channelname">The channelname.</param>
		/// <param name="slitresistance">The slitresistance.</param>
		/// <param name="portdiadown">The portdiadown.</param>
		/// <param name="portdiaup">The portdiaup.</param>
		/// <param name="channelvolume">The channelvolume.</param>
		/// <param name="cnu">The cnu.</param>
		/// <param name="cfp">The cfp.</param>
		/// <param name="crnu">The crnu.</param>
		/// <param name="xnu">The xnu.</param>
		/// <param name="crfp">The crfp.</param>
		/// <param name="xfp">The xfp.</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
        public ChannelInfoType(int channelid, bool extrachannel, int nonu, int nofp, string channelname, double slitresistance,
            double portdiadown, double portdiaup, double channelvolume, double cnu, double cfp, double[] crnu, double[] xnu,
            double[] crfp, double[] xfp)
        {
            this.channelid = channelid;
            this.extrachannel = extrachannel;
            this.nonu = nonu;
            this.nofp = nofp;
            this.channelname = channelname;
            this.slitresistance = slitresistance;
            this.portdiadown = portdiadown;
            this.portdiaup = portdiaup;
            this.channelvolume = channelvolume;
            this.cnu = cnu;
            this.cfp = cfp;
            this.crnu = crnu;
            this.xnu = xnu;
            this.crfp = crfp;
            this.xfp = xfp;
            this.portdiameter = (portdiadown + portdiaup) / 2;
            this.portarea = System.Math.PI * this.portdiameter * this.portdiameter / 4;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ChannelInfoType"/> class.
        /// </summary>
        /// <param name="dr">The dr.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public ChannelInfoType(DataRow dr)
        {
            // Columns: ID, HelpName, ChannelName, ExtraChannel, noNu, noFp, SlitResistance,
            // PortDiaDown, PortDiaUp, ChannelVolume, cNu, cFp and the numbered correlation columns
            // crNu1.., xNu1.. (noNu of each) and crFp1.., xFp1.. (noFp of each).
            System.Func<string, double> d = c => dr.Table.Columns.Contains(c) && dr[c] != System.DBNull.Value
                ? System.Convert.ToDouble(dr[c], System.Globalization.CultureInfo.InvariantCulture) : 0;
            this.channelid = (int)d("ID");
            this.helpname = dr.Table.Columns.Contains("HelpName") ? dr["HelpName"].ToString() : null;
            this.channelname = dr.Table.Columns.Contains("ChannelName") ? dr["ChannelName"].ToString() : null;
            this.extrachannel = dr.Table.Columns.Contains("ExtraChannel") && System.Convert.ToBoolean(dr["ExtraChannel"]);
            this.nonu = (int)d("noNu");
            this.nofp = (int)d("noFp");
            this.slitresistance = d("SlitResistance");
            this.portdiadown = d("PortDiaDown");
            this.portdiaup = d("PortDiaUp");
            this.channelvolume = d("ChannelVolume");
            this.cnu = d("cNu");
            this.cfp = d("cFp");
            this.crnu = new double[nonu]; this.xnu = new double[nonu];
            for (int i = 0; i < nonu; i++) { crnu[i] = d("crNu" + (i + 1)); xnu[i] = d("xNu" + (i + 1)); }
            this.crfp = new double[nofp]; this.xfp = new double[nofp];
            for (int i = 0; i < nofp; i++) { crfp[i] = d("crFp" + (i + 1)); xfp[i] = d("xFp" + (i + 1)); }
            this.portdiameter = (portdiadown + portdiaup) / 2;
            this.portarea = System.Math.PI * this.portdiameter * this.portdiameter / 4;
        }

        #region ChannelName Definitions
        /// <value>The channel ID</value>
        /// <remarks>The channel ID which uniquely identifies the channel.</remarks>
        public int ChannelID
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return channelid; }
        }

        /// <value>The number of Nusselt correlations of the channel</value>
        /// <remarks>The number of Nusselt correlations of the channel</remarks>
        public int noNu
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return nonu; }
        }

        /// <value>The number of friction correlations of the channel</value>
        /// <remarks>The number of friction correlations of the channel</remarks>
        public int noFp
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return nofp; }
        }

        /// <value>A six character help name describing the channel's function</value>
        /// <remarks>A six character help name describing the channel's function</remarks>
        public string HelpName
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return helpname; }
        }

        /// <value>A complete name describing the channel's function</value>
        /// <remarks>A complete name describing the channel's function</remarks>
        public string ChannelName
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return channelname; }
        }

        /// <value>The slit resistance defined for the channel</value>
        /// <remarks>The slit resistance defined for the channel</remarks>
        public double SlitResistance
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return slitresistance; }
        }

        /// <value>The lower port diameter</value>
        /// <remarks>The lower port diameter</remarks>
        public double PortDiaDown
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return portdiadown; }
        }

        /// <value>The upper port diameter</value>
        /// <remarks>The upper port diameter</remarks>
        public double PortDiaUp
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return portdiaup; }
        }

        /// <value>The port diameter averaged</value>
        /// <remarks>The port diameter averaged</remarks>
        public double PortDiameter
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return portdiameter; }
        }

        /// <value>The port area based on the averaged port diameter</value>
        /// <remarks>The port area based on the averaged port diameter</remarks>
        public double PortArea
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return portarea; }
        }

        /// <value>Volume of the CBE channel</value>
        /// <remarks>Volume of the CBE channel</remarks>
        public double ChannelVolume
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return channelvolume; }
        }
        /// <value>Increase of the heat transfer due to surface effect</value>
        /// <remarks>Increase of the heat transfer due to surface effect</remarks>
        public double cNu
        {
			// cNu and cFp have setters, unlike the geometric properties above, so the surface
			// factors can be adjusted on an existing channel.
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return cnu; }
			[MethodImpl(MethodImplOptions.NoInlining)]
            set { cnu = value; }
        }

        /// <value>Increase of the friction loss due to surface effect</value>
        /// <remarks>Increase of the friction loss due to surface effect</remarks>
        public double cFp
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return cfp; }
			[MethodImpl(MethodImplOptions.NoInlining)]
            set { cfp = value; }
        }

        /// <value>
        /// A series of coefficients describing the heat transfer
        /// dependency on packing density, one for each Nu correlation of the channel
        /// </value>
        /// <remarks>
        /// A series of coefficients describing the heat transfer
        /// dependency on packing density, one for each Nu correlation of the channel
        /// </remarks>
        public double[] crNu
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return crnu; }
			[MethodImpl(MethodImplOptions.NoInlining)]
            set { crnu = value; }
        }

        /// <value>
        /// A series of coefficients describing the pressure drop
        /// dependency on packing density, one for each Fp correlation of the channel
        /// </value>
        /// <remarks>
        /// A series of coefficients describing the pressure drop
        /// dependency on packing density, one for each Fp correlation of the channel
        /// </remarks>
        public double[] crFp
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return crfp; }
			[MethodImpl(MethodImplOptions.NoInlining)]
            set { crfp = value; }
        }

        /// <value>
        /// A series of coefficients describing the heat transfer
        /// dependency on corrugation angle, one for each Nu correlation of the channel
        /// </value>
        /// <remarks>
        /// A series of coefficients describing the heat transfer
        /// dependency on corrugation angle, one for each Nu correlation of the channel
        /// </remarks>
        public double[] xNu
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return xnu; }
			[MethodImpl(MethodImplOptions.NoInlining)]
            set { xnu = value; }
        }

        /// <value>
        /// A series of coefficients describing the pressure drop
        /// dependency on corrugation angle, one for each Fp correlation of the channel
        /// </value>
        /// <remarks>
        /// A series of coefficients describing the pressure drop
        /// dependency on corrugation angle, one for each Fp correlation of the channel
        /// </remarks>
        public double[] xFp
        {
			[MethodImpl(MethodImplOptions.NoInlining)]
            get { return xfp; }
			[MethodImpl(MethodImplOptions.NoInlining)]
            set { xfp = value; }
        }

        /// <value>
        /// A bool value indicating whether the channel is a regular channel or an extra channel
        /// </value>
        /// <remarks>
        /// Extra channels are special channels that mapping CBE like enveloped connections rather
        /// than heat exchange channels.
        /// Extra channels are for instance wenn flow reverses or additional preheaters are added
        /// or defined condensate evacuation paths.
        /// </remarks>
        public bool ExtraChannel
        {
			// Read-only. Whether a channel counts as extra is fixed by the constructor argument or
			// the DataRow.
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return extrachannel; }
		}

		#endregion

		/// <summary>
		/// Gets the fp.
		/// </summary>
		/// <param name="Re">The re.</param>
		/// <returns></returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
        public double GetFp(double Re)
        {
            // Re is the Reynolds number of the flow in this channel. The friction factor follows
            // cFp * Re^xFp[i] within range i, continuous at each critical Reynolds number crFp[i].
            return CorrelationValue(cFp, crFp, xFp, noFp, Re);
        }

		/// <summary>
		/// Gets the nu pr.
		/// </summary>
		/// <param name="Re">The re.</param>
		/// <returns></returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
        public double GetNuPr(double Re)
        {
            // Nu / Pr^(1/3) = cNu * Re^xNu[i] within range i, continuous at each crNu[i].
            return CorrelationValue(cNu, crNu, xNu, noNu, Re);
        }

        /// <summary>
        /// Piecewise power law C·Re^x[0], continued with exponent x[i] from the critical Reynolds
        /// number cr[i] on (cr[0] is the lower limit of the first range and is not used).
        /// </summary>
        internal static double CorrelationValue(double C, double[] cr, double[] x, int n, double Re)
        {
            if (x == null || n <= 0) return C;
            n = System.Math.Min(n, x.Length);
            double re = System.Math.Max(Re, 1e-6), value = C, start = 1.0;
            for (int i = 0; i < n; i++)
            {
                double end = (i + 1 < n && cr != null && i + 1 < cr.Length) ? cr[i + 1] : double.PositiveInfinity;
                if (re <= end) return value * System.Math.Pow(re / start, x[i]);
                value *= System.Math.Pow(end / start, x[i]);
                start = end;
            }
            return value;
        }
    }

}

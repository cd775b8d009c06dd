/*
 * Holds one set of plate and channel data: channel objects, an id, geometry values, plate and pass
 * limits, flags and a calculation method. Three constructors fill it, two from positional
 * arguments and one from a DataRow whose every column is parsed from its string form. The values
 * are read back through getters. Information2 and Dual have setters and the rest are get-only. The
 * parameterless constructor leaves every field at its default.
 */
using System;
using ALDEFEN.CBEEngine.CBEREF;
using ENUM = ALDEFEN.CBEEngine.GENERAL.ENUM;
using System.Data;
using System.Runtime.CompilerServices;

namespace ALDEFEN.CBEEngine.CBESPC
{
	public partial class CBEInfoType
	{
		#region Variables
		/// <summary>
		/// Stored as the reference passed in, and the getter hands back that same array, so
		/// changing an element through ChannelObjects changes what this instance holds.
		/// </summary>
		private ChannelInfoType[] channelobjects;
		private int cbeid;
		private string helpname;
		private string information2;
		private CalcMethodEnum calcmethod;
		/// <summary>
		/// None of the constructors below assigns this, so UserLevel returns null after any of
		/// them.
		/// </summary>
		private string userlevel;
		private double cocurrhtcfactor;
		private double platethickness;
		private double areaenlargement;
		private double w;
		private double dh;
		private double platearea;
		private double wallthermalconductivity;
		private double platelength;
		/// <summary>
		/// Filled from the dtmin argument or the MinDT column, and read by none of the getters that
		/// follow.
		/// </summary>
		private double mingradigkeit;
		private int maxplates;
		private int maxpasses;
		private int vringid;
		private int split;
		private int depth;
		private bool dual;
		#endregion

		#region Properties
		public ChannelInfoType[] ChannelObjects
		{
			get { return channelobjects; }
		}

		public CalcMethodEnum CalcMethod
		{
			get { return calcmethod; }
		}

		public string HelpName
		{
			get { return helpname; }
		}

		public string UserLevel
		{
			get { return userlevel; }
		}

		public string Information2
		{
			get { return information2; }
			set { information2 = value; }
		}

		public double W
		{
			get { return w; }
		}

		public double Dh
		{
			get { return dh; }
		}

		public double PlateThickness
		{
			get { return platethickness; }
		}

		public double PlateArea
		{
			get { return platearea; }
		}

		public double PlateLength
		{
			get { return platelength; }
		}

		public double AreaEnlargement
		{
			get { return areaenlargement; }
		}

		public double WallThermalConductivity
		{
			get { return wallthermalconductivity; }
		}

		public double CoCurrHTCFactor
		{
			get { return cocurrhtcfactor; }
		}

		public int MaxPlates
		{
			get { return maxplates; }
		}

		public int MaxPasses
		{
			get { return maxpasses; }
		}

		public int CBEID
		{
			get { return cbeid; }
		}

		public int VRingID
		{
			get { return vringid; }
		}

		public int Split
		{
			get { return split; }
		}

		public int Depth
		{
			get { return depth; }
		}

		public bool Dual
		{
			get { return dual; }
			set { dual = value; }
		}
		#endregion

		#region Constructors
		[MethodImpl(MethodImplOptions.NoInlining)]
		public CBEInfoType(ChannelInfoType[] channelobjects, int cbeid, string information2, double flowwidth, double dh, double platethickness, double platearea,
						double dtmin, double flowlength, double enlargement, double cocurrhtcfactor,
						int maxplates, int maxpasses, int vringid, int split, int depth, bool dual, string calcmethod, double wallthermalconductivity) 
		{
			this.channelobjects = channelobjects;
			this.cbeid = cbeid;
			// Both positional constructors set the help name to this fixed literal whatever data
			// the caller has; only the DataRow constructor takes it from the Header column.
			this.helpname = "RX-50";
			this.information2 = information2;
			this.w = flowwidth;
			this.dh = dh;
			this.platethickness = platethickness;
			this.platearea = platearea;
			this.mingradigkeit = dtmin;
			this.platelength = flowlength;
			this.areaenlargement = enlargement;
			this.cocurrhtcfactor = cocurrhtcfactor;
			this.maxplates = maxplates;
			this.maxpasses = maxpasses;
			this.vringid = vringid;
			this.split = split;
			this.depth = depth;
			this.dual = dual;
			// Enum.Parse, reached through the enum type, matches the string against member names
			// case-sensitively and also accepts a numeric string. An unmatched name throws
			// ArgumentException and a null string throws ArgumentNullException.
			this.calcmethod = (CalcMethodEnum)CalcMethodEnum.Parse(typeof(CalcMethodEnum), calcmethod);
			this.wallthermalconductivity = wallthermalconductivity;

		}

		///  <summary>
		///  Special Constructor used for Stepwise DownSelect.
		///  </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public CBEInfoType(ChannelInfoType[] channelobjects, int cbeid, double flowwidth, double dh, double platethickness, double platearea,
						double dtmin, double flowlength, double enlargement, double cocurrhtcfactor,
						int split, int maxpasses, int depth, bool dual, string calcmethod, double wallthermalconductivity, int maxplates) 
		{
			// Unlike the first constructor, this one orders split, maxpasses, depth before dual
			// and takes maxplates last. It takes neither information2 nor vringid, so they stay
			// null and 0. Several int parameters sit side by side, so swapped arguments still
			// compile.
			this.channelobjects = channelobjects;
			this.cbeid = cbeid;
			this.helpname = "RX-50";
			this.w = flowwidth;
			this.dh = dh;
			this.platethickness = platethickness;
			this.platearea = platearea;
			this.mingradigkeit = dtmin;
			this.platelength = flowlength;
			this.areaenlargement = enlargement;
			this.cocurrhtcfactor = cocurrhtcfactor;
			this.split = split;
			this.maxpasses = maxpasses;
			this.depth = depth;
			this.dual = dual;
			this.calcmethod = (CalcMethodEnum)CalcMethodEnum.Parse(typeof(CalcMethodEnum), calcmethod);
			this.wallthermalconductivity = wallthermalconductivity;
			this.maxplates = maxplates;
		}

        ///  <summary>
        ///  Constructor for Extensions.
        ///  </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public CBEInfoType( ChannelInfoType[] channelobjects,
                            ALDEFEN.CBEEngine.GENERAL.ENUM.CalcMethodEnum calcmethod,
                            double wallthermalconductivity,
                            DataRow dr)
        {
            this.channelobjects = channelobjects;
            // Each column is read by name and converted through its string form. A missing column
            // makes the indexer throw ArgumentException, and a DBNull or non-numeric cell makes
            // Parse throw FormatException, so one bad column aborts the whole constructor.
            this.cbeid = System.Int32.Parse(dr["ID"].ToString());
            this.helpname = dr["Header"].ToString();
            this.information2 = dr["Specification"].ToString();
            // Double.Parse uses the current culture. Under a culture whose decimal separator is a
            // comma, the text 0.5 is read as 5, because the dot is taken as a group separator.
            this.w = System.Double.Parse(dr["FlowWidth"].ToString());
            this.dh = System.Double.Parse(dr["Dh"].ToString());
            this.platethickness = System.Double.Parse(dr["PlateThickness"].ToString());
            this.platearea = System.Double.Parse(dr["PlateArea"].ToString());
            this.mingradigkeit = System.Double.Parse(dr["MinDT"].ToString());
            this.platelength = System.Double.Parse(dr["FlowLength"].ToString());
            this.areaenlargement = System.Double.Parse(dr["Enlargement"].ToString());
            this.cocurrhtcfactor = System.Double.Parse(dr["COCurrHTCFactor"].ToString());
            this.maxplates = System.Int32.Parse(dr["MaxPlates"].ToString());
            this.maxpasses = System.Int32.Parse(dr["MaxPasses"].ToString());
            this.vringid = System.Int32.Parse(dr["VRingID"].ToString());
            this.split = System.Int32.Parse(dr["Split"].ToString());
            this.depth = System.Int32.Parse(dr["Depth"].ToString());
            // Boolean.Parse accepts True or False in any letter case, with surrounding white
            // space; 1 or 0 throw FormatException.
            this.dual = System.Boolean.Parse(dr["Dual"].ToString());
            // The explicit cast converts the argument by its underlying number, not by name. Both
            // enum types must therefore number their members alike.
            this.calcmethod = (CalcMethodEnum)calcmethod;
            this.wallthermalconductivity = wallthermalconductivity;
        }

		///  <summary>
		///  Default Constructor.
		///  </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public CBEInfoType() {}
		#endregion
	}
}

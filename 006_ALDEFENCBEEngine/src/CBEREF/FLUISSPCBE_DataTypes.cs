/*
 * Defines plain data holders for a unit, its channels, fluids, ports, stock and error messages.
 * CBEInfoType and Ref_ChannelInfoType can be filled from constructor arguments or from a
 * System.Data.DataRow. From a row, each numeric column is read by name with invariant-culture
 * conversion, and an absent column or a DBNull cell reads as 0. CBEInfoType takes its VRingType
 * from the caller rather than from the row, and FluidInfoType holds one SideType per property. The
 * remaining types only declare public fields or auto-properties that start at 0, false or null
 * until other code sets them.
 */
using System.Data;

namespace ALDEFEN.CBEEngine.CBEREF {
    /// <summary>
    /// Holds the geometry and limits of one unit together with the ring it uses; the parameterless
    /// constructor leaves every number 0, Dual false and the strings and Vring null.
    /// </summary>
    public class CBEInfoType {
        private double cocurrhtcfactor = 0;
        private double platethickness = 0;
        private double enlargement = 0;
        private double flowwidth = 0;
        private double dh = 0;
        private double platearea = 0;
        private double flowlength = 0;
        private double dtmin = 0;
        private double maxpressuredropvring = 0;
        private double minpressuredropvring = 0;
        private double cnucorrvap = 0;
        private double xnucorrvap = 0;
        private int maxnumberofplates = 0;
        private bool dual = false;
        private string information = null;
        private string information2 = null;
        private VRingType vring;

        public CBEInfoType() { }

        public CBEInfoType(double cocurrhtcfactor, double platethickness, double enlargement, double flowwidth, double dh,
            double platearea, double flowlength, double dtmin, double maxpressuredropvring, double minpressuredropvring,
            double cnucorrvap, double xnucorrvap, int maxnumberofplates, bool dual, string information, string information2, VRingType vring) {
            // The public members are auto-properties; the arguments go there.
            CoCurrHTCFactor = cocurrhtcfactor;
            PlateThickness = platethickness;
            Enlargement = enlargement;
            FlowWidth = flowwidth;
            Dh = dh;
            PlateArea = platearea;
            FlowLength = flowlength;
            DTMin = dtmin;
            MaxPressureDropVRing = maxpressuredropvring;
            MinPressureDropVRing = minpressuredropvring;
            CNuCorrVAP = cnucorrvap;
            xNuCorrVAP = xnucorrvap;
            MaxNoOfPlates = maxnumberofplates;
            Dual = dual;
            Information = information;
            Information2 = information2;
            Vring = vring;
        }

        /// <summary>
        /// Vring is not read from the row; it comes from the caller and may be null. Every number,
        /// not only the ring and vapour columns, goes through d, so any missing column yields 0.
        /// </summary>
        public CBEInfoType(DataRow dr, VRingType vring) {
            // Same column names as the CBESPC model row; the ring-limit and vapour-correction
            // columns are optional and read 0 when the table lacks them.
            System.Func<string, double> d = c => dr.Table.Columns.Contains(c) && dr[c] != System.DBNull.Value
                ? System.Convert.ToDouble(dr[c], System.Globalization.CultureInfo.InvariantCulture) : 0;
            CoCurrHTCFactor = d("COCurrHTCFactor");
            PlateThickness = d("PlateThickness");
            Enlargement = d("Enlargement");
            FlowWidth = d("FlowWidth");
            Dh = d("Dh");
            PlateArea = d("PlateArea");
            FlowLength = d("FlowLength");
            // The source column is named MinDT, not DTMin.
            DTMin = d("MinDT");
            MaxPressureDropVRing = d("MaxPressureDropVRing");
            MinPressureDropVRing = d("MinPressureDropVRing");
            CNuCorrVAP = d("CNuCorrVAP");
            xNuCorrVAP = d("xNuCorrVAP");
            // The cast truncates toward zero, so a stored 12.9 becomes 12; a missing MaxPlates
            // column gives 0.
            MaxNoOfPlates = (int)d("MaxPlates");
            // Only a missing column gives false; a present cell goes to Convert.ToBoolean, which
            // accepts a bool, a number (nonzero is true) or the text True/False, and throws on a
            // DBNull cell or any other text.
            Dual = dr.Table.Columns.Contains("Dual") && System.Convert.ToBoolean(dr["Dual"]);
            // Information is null only when the Header column is missing; a DBNull cell becomes an
            // empty string through DBNull.ToString(), and the same holds for Specification.
            Information = dr.Table.Columns.Contains("Header") ? dr["Header"].ToString() : null;
            Information2 = dr.Table.Columns.Contains("Specification") ? dr["Specification"].ToString() : null;
            Vring = vring;
        }

        public double FlowWidth { get; set; }

        public double Dh { get; set; }

        public double PlateArea { get; set; }

        public double FlowLength { get; set; }

        public int MaxNoOfPlates { get; set; }

        public double Enlargement { get; set; }

        public double CoCurrHTCFactor { get; set; }

        public bool Dual { get; set; }

        public double DTMin { get; set; }

        public double PlateThickness { get; set; }

        public string Information { get; set; }

        public string Information2 { get; set; }

        public double MaxPressureDropVRing { get; set; }

        public double MinPressureDropVRing { get; set; }

        public VRingType Vring { get; set; }

        public double CNuCorrVAP { get; set; }

        public double xNuCorrVAP { get; set; }
    }

    /// <summary>
    /// Holds one channel's name, slit resistance and port diameters, plus two correlation sets,
    /// NuPr and Fp, each made of a count, a constant and parallel crit and exp arrays. The
    /// parameterless constructor leaves the counts at 0 and the arrays null.
    /// </summary>
    public class Ref_ChannelInfoType {
        private int channelid = 0;
        private int nupr_no = 0;
        private int fp_no = 0;
        private string channelname = null;
        private double slitresistance = 0;
        private double portdiadown = 0;
        private double portdiaup = 0;
        private double nupr_C = 0;
        private double fp_C = 0;
        private double[] nupr_crit = null;
        private double[] nupr_exp = null;
        private double[] fp_crit = null;
        private double[] fp_exp = null;
        private bool extrachannel = false;

        public Ref_ChannelInfoType() { }

        /// <summary>
        /// The arrays are stored as the caller's references, and their lengths are not checked
        /// against nupr_no or fp_no.
        /// </summary>
        public Ref_ChannelInfoType(int channelid, int nupr_no, int fp_no, string channelname, double slitresistance, double portdiadown,
            double portdiaup, double nupr_C, double fp_C, double[] nupr_crit, double[] nupr_exp,
            double[] fp_crit, double[] fp_exp, bool extrachannel) {
            // The get-only auto-properties can only be filled here.
            ChannelNo = channelid;
            NuPr_no = nupr_no;
            Fp_no = fp_no;
            ChannelName = channelname;
            SlitResistance = slitresistance;
            PortDiameterDown = portdiadown;
            PortDiameterUp = portdiaup;
            NuPr_C = nupr_C;
            Fp_C = fp_C;
            NuPr_crit = nupr_crit;
            NuPr_exp = nupr_exp;
            Fp_crit = fp_crit;
            Fp_exp = fp_exp;
            ExtraChannel = extrachannel;
        }

        /// <summary>
        /// Columns: ID, ChannelName, SlitResistance, PortDiaDown, PortDiaUp, NuPr_no, Fp_no, NuPr_C,
        /// Fp_C, ExtraChannel and the numbered correlation columns NuPr_crit1.., NuPr_exp1..,
        /// Fp_crit1.., Fp_exp1.. (one per correlation range).
        /// </summary>
        public Ref_ChannelInfoType(DataRow dr) {
            System.Func<string, double> d = c => dr.Table.Columns.Contains(c) && dr[c] != System.DBNull.Value
                ? System.Convert.ToDouble(dr[c], System.Globalization.CultureInfo.InvariantCulture) : 0;
            // The ID column becomes ChannelNo; this cast and the two count casts truncate any
            // fractional part.
            ChannelNo = (int)d("ID");
            NuPr_no = (int)d("NuPr_no");
            Fp_no = (int)d("Fp_no");
            ChannelName = dr.Table.Columns.Contains("ChannelName") ? dr["ChannelName"].ToString() : null;
            SlitResistance = d("SlitResistance");
            PortDiameterDown = d("PortDiaDown");
            PortDiameterUp = d("PortDiaUp");
            NuPr_C = d("NuPr_C");
            Fp_C = d("Fp_C");
            // NuPr_no sets the length of both NuPr arrays. The loop reads columns numbered from 1,
            // so NuPr_no = 3 reads NuPr_crit1..NuPr_crit3 and NuPr_exp1..NuPr_exp3 into indexes
            // 0..2. A missing column, such as NuPr_exp2, leaves 0 at index 1. A count of 0 gives
            // empty arrays, and a negative count throws OverflowException when the array is
            // created.
            NuPr_crit = new double[NuPr_no];
            NuPr_exp = new double[NuPr_no];
            for (int i = 0; i < NuPr_no; i++) { NuPr_crit[i] = d("NuPr_crit" + (i + 1)); NuPr_exp[i] = d("NuPr_exp" + (i + 1)); }
            // The Fp arrays follow the same numbering and length rules, driven by Fp_no.
            Fp_crit = new double[Fp_no];
            Fp_exp = new double[Fp_no];
            for (int i = 0; i < Fp_no; i++) { Fp_crit[i] = d("Fp_crit" + (i + 1)); Fp_exp[i] = d("Fp_exp" + (i + 1)); }
            // Follows the same rule as Dual in CBEInfoType: the value is false only when the
            // column is missing.
            ExtraChannel = dr.Table.Columns.Contains("ExtraChannel") && System.Convert.ToBoolean(dr["ExtraChannel"]);
        }

        public int ChannelNo { get; }

        public int NuPr_no { get; }

        public int Fp_no { get; }

        public string ChannelName { get; }

        public double SlitResistance { get; }

        /// <summary>
        /// PortDiameterDown is the only property of this class with a setter, so it alone can
        /// change after construction.
        /// </summary>
        public double PortDiameterDown { get; set; }

        public double PortDiameterUp { get; }

        public double NuPr_C { get; }

        public double Fp_C { get; }

        public double[] NuPr_crit { get; }

        public double[] Fp_crit { get; }

        public double[] NuPr_exp { get; }

        public double[] Fp_exp { get; }

        public bool ExtraChannel { get; }
    }

    /// <summary>
    /// Groups ReferenceTemp with four SideType values and LatentHeat; nothing here allocates the
    /// array or the SideType objects, so they stay null until a caller assigns them.
    /// </summary>
    public class FluidInfoType {
        public double[] ReferenceTemp;
        public SideType Viscosity;
        public SideType Density;
        public SideType SpecificHeat;
        public SideType Conductivity;
        public double LatentHeat;

        public FluidInfoType() { }
    }

    /// <summary>
    /// Every array here starts null and no code in this class sets its length; the scalars start at
    /// 0.
    /// </summary>
    public class ExtraInfoType {
        public double[] ReferenceTemp;
        public double[] ReynoldsNumber;
        public double[] FilmCoefficient;
        public double[] MeanWallTemp;
        public double[] PortPressureDrop;
        public double[] PortVelocity;
        public double[] ChannelVelocity;
        public double MinWallTempSecondary;
        public double VRingPressureDropMin;
        public double VRingPressureDropMax;

        public ExtraInfoType() { }
    }

    /// <summary>
    /// Holds three numbers, RefVapor, RefLiquid and Side2, which FluidInfoType uses once per
    /// property; all start at 0.
    /// </summary>
    public class SideType {
        private double refvapor = 0;
        private double refliquid = 0;
        private double side2 = 0;

        public SideType() { }

        public double RefVapor { get; set; }

        public double RefLiquid { get; set; }

        public double Side2 { get; set; }
    }

    /// <summary>
    /// Holds the ring data passed into CBEInfoType; Exist reads false and the numbers read 0 until
    /// a caller sets them.
    /// </summary>
    public class VRingType {
        public int VRingID;
        public int NoOrifice;
        public double Dorifice;
        public double Diameter;
        public bool Exist;
        public VRingType() { }
    }

    public class PortInfoType {
        public double[] Diameter;
        public double[] SurfaceConstant;
        public double Orifice;

        public PortInfoType() { }
    }

    public class StockInfoType {
        public int StockLength;
        public int[] Stock;
        public bool StockClac;

        public StockInfoType() { }
    }

    public class ChannelFluidFactorsType {
        public double cNuCorr;
        public double xNuCorr;
        public double cNuNoPCorr;
        public double cNuNoPRef;
        public double cNuMaxNoP;

        public ChannelFluidFactorsType() { }
    }

    public class TwoPhaseErrorMessageType {
        public int ErrorNumber;
        public string Info;
        public string DetailedInfo;

        public TwoPhaseErrorMessageType() { }
    }
}

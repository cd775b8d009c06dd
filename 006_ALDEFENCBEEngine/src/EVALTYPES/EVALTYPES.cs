/*
 * Declares three internal classes, Channel, CBE and VRing, each constructed from an integer ID and
 * a System.Data.DataSet. Each class exposes its values as public get/set auto-properties that any
 * caller in the assembly can overwrite. CBE ties a unit to its ring through its VRing property.
 * Compared with the CBEREF types, CBE adds Depth and Split, and VRing has two diameters.
 */
using System.Data;

namespace ALDEFEN.CBEEngine.EVALTYPES {
    /// <summary>
    /// Holds a channel's values as NoNu with CNu, CrNu and XNu, and NoFp with CFp, CrFp and XFp,
    /// plus ChannelVolume, which Ref_ChannelInfoType does not have.
    /// </summary>
    internal class Channel {
        // Members
        private string m_ChannelName;
        private bool m_ExtraChannel;
        private double m_PortDiameterDown;
        private double m_PortDiameterUp;
        private double m_ChannelVolume;
        private double m_SlitResistance;
        private int m_noNu;
        private int m_noFp;
        private int m_ChannelID;
        private double m_cNu;
        private double m_cFp;
        private double[] m_crNu;
        private double[] m_xNu;
        private double[] m_crFp;
        private double[] m_xFp;

        // Konstruktor
        public Channel(int channelid, DataSet ds) { }

        // Eigenschaften
        public string ChannelName { get; set; }

        public int ChannelID { get; set; }

        public bool ExtraChannel { get; set; }

        public double SlitResistance { get; set; }

        public double ChannelVolume { get; set; }

        public double PortDiameterUp { get; set; }

        public double PortDiameterDown { get; set; }

        public int NoFp { get; set; }

        public int NoNu { get; set; }

        public double CFp { get; set; }

        public double CNu { get; set; }

        public double[] XFp { get; set; }

        public double[] CrFp { get; set; }

        public double[] XNu { get; set; }

        public double[] CrNu { get; set; }
    }

    /// <summary>
    /// Carries Depth, Split and CBEID alongside the plate values, and keeps its ring as a VRing
    /// object rather than an ID.
    /// </summary>
    internal class CBE {
        // Members
        private int m_Split;
        private int m_Depth;
        private int m_CBEID;
        private double m_FlowLength;
        private double m_FlowWidth;
        private double m_PlateArea;
        private double m_Enlargement;
        private double m_PlateThickness;
        private double m_Dh;
        private double m_DTMin;
        private double m_CoCurrHTCFactor;
        private double m_MaxPresureDropVRing;
        private double m_MinPressureDropVRing;
        private string m_Information2;
        private VRing m_VRing;
        private bool m_Dual;

        // Konstruktor
        public CBE(int CBEid, DataSet ds) { }

        // Eigenschaften
        public int CBEID { get; set; }

        public int Depth { get; set; }

        public int Split { get; set; }

        public double DTMin { get; set; }

        public double Dh { get; set; }

        public double PlateThickness { get; set; }

        public double Enlargement { get; set; }

        public double PlateArea { get; set; }

        public double FlowWidth { get; set; }

        public double FlowLength { get; set; }

        public double MinPressureDropVRing { get; set; }

        public double MaxPresureDropVRing { get; set; }

        public double CoCurrHTCFactor { get; set; }

        public string Information2 { get; set; }

        /// <summary>
        /// Holds a reference to a VRing object, so the ring's values are read through it rather
        /// than copied into CBE.
        /// </summary>
        internal VRing VRing { get; set; }

        public bool Dual { get; set; }
    }

    /// <summary>
    /// Keeps DiameterIN and DiameterOUT where VRingType has a single Diameter, and has no Exist
    /// flag.
    /// </summary>
    internal class VRing {
        // Members
        private double m_Dorifice;
        private double m_DiameterIN;
        private double m_DiameterOUT;
        private int m_NoOrifice;
        private int m_VRingID;

        // Konstruktor
        public VRing(int vringid, DataSet ds) { }

        // Eigenschaftsauswertung
        public double DiameterOUT { get; set; }

        public double DiameterIN { get; set; }

        public double Dorifice { get; set; }

        public int NoOrifice { get; set; }

        public int VRingID { get; set; }
    }
}

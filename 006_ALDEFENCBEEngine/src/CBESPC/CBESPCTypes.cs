using ALDEFEN.Fluids;

namespace ALDEFEN.CBEEngine.CBESPC
{
    /// <summary>
    /// Calculation routine held by clsSPC and clsSPCStepWise (Calc_Normal, Calc_Mix, ...). It returns
    /// object so that both nested OutputCalcType results bind to it.
    /// </summary>
    public delegate object CalcDelegate();

    /// <summary>Architecture of the exchanger a cascade is rated for.</summary>
    public enum ExchangerTypeEnum
    {
        ChevronPlate,
        ALDEFEN
    }

    /// <summary>Cascade and stepwise geometry of a model (lengths in m).</summary>
    public partial class CBEInfoType
    {
        private double plateprojectedlength;

        /// <summary>True when both port sets of the exchanger are used (each side carries twice the flow).</summary>
        public bool FullConfig { get; set; }

        /// <summary>Projected flow length of a plate; PlateLength when not set.</summary>
        public double PlateProjectedLength
        {
            get { return plateprojectedlength > 0 ? plateprojectedlength : platelength; }
            set { plateprojectedlength = value; }
        }

        public ExchangerTypeEnum ExchangerType { get; set; }
        public string ModelID { get; set; }
        /// <summary>Share of high-angle (H) plates in the pack, 0..1.</summary>
        public double HPRatio { get; set; }
        public double PortDiameterIn { get; set; }
        public double PortDiameterOut { get; set; }
        /// <summary>Bore of the distributor inside the inlet port.</summary>
        public double IDistributor { get; set; }
        /// <summary>Highest friction per plate area the model allows before a warning.</summary>
        public double Max_Avg_Friction { get; set; }
        /// <summary>Dimple depth of a dimpled channel; 0 for none.</summary>
        public double DimpleDepth { get; set; }
        public bool OneSidedRifledTube { get; set; }
    }

    /// <summary>Flow split and stepwise geometry of one channel side.</summary>
    public partial class ChannelInfoType
    {
        /// <summary>Number of channels of this side.</summary>
        public int nChannels { get; set; }
        /// <summary>Mass flow of one channel, kg/s.</summary>
        public double PerChannelFlow { get; set; }
        /// <summary>Orifice diameter of the V-ring distributor of this side, m.</summary>
        public double vringOrifices { get; set; }
        /// <summary>Pitch of the dimples or corrugation, m.</summary>
        public double Pitch { get; set; }
        public double DimpleDepth { get; set; }
        /// <summary>Flow length of one circuit, m.</summary>
        public double LengthPerCircuit { get; set; }
    }

    /// <summary>Per-channel results of the test-point facade (CBEEngine.CoreCalculate).</summary>
    public partial class OutputSPCType
    {
        public SPCChannelResult[] Channel { get; set; }
        public SPCThermalCalcResult THERMALCALC_Primary { get; set; }
        /// <summary>Highest local heat flux, W/m².</summary>
        public object COMMAXCALC_Primary { get; set; }
        /// <summary>True when the exchanger was rated as a complex concentric arrangement.</summary>
        public object COMPLEXCONCENTRIC_Primary { get; set; }
        /// <summary>Orifice and V-ring pressure drops, Pa.</summary>
        public double DPOrifice { get; set; }
        public double DPVRing { get; set; }
    }

    /// <summary>Results of one side (channel group) of a rated exchanger (SI units).</summary>
    public class SPCChannelResult
    {
        public FluidState TemperatureOut { get; set; }
        public double ReynoldsMean { get; set; }
        public double MassVelocityMean { get; set; }
        public double NTU { get; set; }
        public double FanningFrictionFactor { get; set; }
        /// <summary>Share of the frictional drop in the total channel pressure drop.</summary>
        public double ForcedToTotalPD { get; set; }
        public double HydraulicDiameter { get; set; }
        public double TotalPressureDrop { get; set; }
        public ALDEFEN.CBEEngine.EVALTYPES.General.FlowRegimesType FlowRegime { get; set; }
        public double HeatTransferCoefficient { get; set; }
        public double PressureOut { get; set; }
        public double DensityOut { get; set; }
        public double DensityIn { get; set; }
        /// <summary>Relative deviation of the first from the last channel flow caused by the port pressure drop.</summary>
        public double Maldistribution { get; set; }
        /// <summary>Pumping power lost to friction, W.</summary>
        public double FrictionPower { get; set; }
        /// <summary>Heat gained by this side's fluid, W (negative for the hot side).</summary>
        public double HeatRate { get; set; }
        public double MassRate { get; set; }
        /// <summary>Mean port velocity, m/s.</summary>
        public double VelocityMean { get; set; }
    }

    /// <summary>Thermal result of a test-point rating.</summary>
    public class SPCThermalCalcResult
    {
        /// <summary>Duty computed from the rating, W.</summary>
        public double TotalHeatDuty { get; set; }
        /// <summary>Relative difference of the computed from the given duty.</summary>
        public double IterationDifference { get; set; }
        /// <summary>Overall heat transfer coefficient of the plate, W/(m² K).</summary>
        public double PlateHTC { get; set; }
    }
}

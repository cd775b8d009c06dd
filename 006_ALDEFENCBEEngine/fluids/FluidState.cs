namespace ALDEFEN.Fluids
{
    /// <summary>Phase of the current state of a Fluid.</summary>
    public enum FluidPhaseEnum
    {
        SubcooledLiquid = 0,
        TwoPhaseWetSaturated = 1,
        SuperheatedVapour = 2,
        Supercritical = 3
    }

    /// <summary>
    /// One thermodynamic state: temperature K, pressure Pa, specific enthalpy J/kg, mass quality.
    /// </summary>
    public class FluidState
    {
        public FluidState() { }

        public FluidState(double temperature, double pressure, double enthalpy, double quality)
        {
            Temperature = temperature;
            Pressure = pressure;
            Enthalpy = enthalpy;
            Quality = quality;
        }

        public double Temperature { get; set; }
        public double Pressure { get; set; }
        public double Enthalpy { get; set; }
        public double Quality { get; set; }
    }
}

namespace ALDEFEN.CBEEngine.STEPWISE
{
    /// <summary>
    /// Holds the fluid properties at one local point as plain values, with no unit conversion or
    /// range checks.
    /// </summary>
    public class LocalFluidProperties
    {
        private double density;
        private double viscosity;
        /// <summary>
        /// Stored on its own rather than worked out from viscosity, specific heat and conductivity,
        /// so all four must be set consistently by the caller.
        /// </summary>
        private double prandtlnumber;
        private double conductivity;
        private double specificheat;
        /// <summary>
        /// Gets or sets the density.
        /// </summary>
        /// <value>The density.</value>
        public double Density
        {
            get { return density; }
            set { density = value; }
        }
        /// <summary>
        /// Gets or sets the viscosity.
        /// </summary>
        /// <value>The viscosity.</value>
        public double Viscosity
        {
            get { return viscosity; }
            set { viscosity = value; }
        }
        /// <summary>
        /// Gets or sets the prandtl number.
        /// </summary>
        /// <value>The prandtl number.</value>
        public double PrandtlNumber
        {
            get { return prandtlnumber; }
            set { prandtlnumber = value; }
        }
        /// <summary>
        /// Gets or sets the conductivity.
        /// </summary>
        /// <value>The conductivity.</value>
        public double Conductivity
        {
            get { return conductivity; }
            set { conductivity = value; }
        }
        /// <summary>
        /// Gets or sets the specific heat.
        /// </summary>
        /// <value>The specific heat.</value>
        public double SpecificHeat
        {
            get { return specificheat; }
            set { specificheat = value; }
        }
    }
}

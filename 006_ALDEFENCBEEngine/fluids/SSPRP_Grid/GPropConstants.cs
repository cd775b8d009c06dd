namespace ALDEFEN.Fluids.SSPRP_Grid
{
    /// <summary>
    /// Indexes into Fluid.GenGrid, the property vector of the current state (SI units).
    /// </summary>
    public static class GPropConstants
    {
        /// <summary>Density, kg/m³.</summary>
        public const int PROP_RHO = 0;
        /// <summary>Kinematic viscosity, m²/s.</summary>
        public const int PROP_KV = 1;
        /// <summary>Nusselt number of the last channel calculation.</summary>
        public const int PROP_NU = 2;
        /// <summary>Specific heat capacity, J/(kg K).</summary>
        public const int PROP_CP = 3;
        /// <summary>Thermal conductivity, W/(m K).</summary>
        public const int PROP_LAMBDA = 4;
        /// <summary>Dynamic viscosity, Pa s.</summary>
        public const int PROP_MU = 5;
        /// <summary>Prandtl number.</summary>
        public const int PROP_PR = 6;
        /// <summary>Length of the GenGrid vector.</summary>
        public const int COUNT = 7;
    }

    /// <summary>Which pair of state variables the H/P setters of SSPRPGridFluid hold.</summary>
    public enum PVContentEnum
    {
        /// <summary>Enthalpy and pressure.</summary>
        HP = 0
    }

    /// <summary>
    /// Flow regime of a tube friction calculation. Value 0 is no regime, so a default-constructed
    /// value is neither laminar nor turbulent.
    /// </summary>
    public enum GPFlowRegimeEnum
    {
        Undefined = 0,
        Laminar = 1,
        TransitionToTurbulent = 2,
        Turbulent = 3
    }
}

namespace ALDEFEN.CBEEngine.CBEREF
{
    /// <summary>
    /// Calculation option enums
    /// </summary>
    public enum CalcOptionEnum
    {
        /// <summary>
        /// Design PM
        /// </summary>
        PM = 1,

        /// <summary>
        /// Design PP
        /// </summary>
        PP = 2,

        /// <summary>
        /// Calculate ratings per environment
        /// </summary>
        Rating = 3,
    }
}

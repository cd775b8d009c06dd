namespace ALDEFEN.CBEEngine.CBESPC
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
        /// Calculate ratings per section
        /// </summary>
        Rating = 3,

        /// <summary>
        /// Calculate performance per section
        /// </summary>
        Performance = 4,
    }
}

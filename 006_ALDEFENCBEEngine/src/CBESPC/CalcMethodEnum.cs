namespace ALDEFEN.CBEEngine.CBESPC
{
    /// <summary>
    /// Calculator function options
    /// </summary>
    public enum CalcMethodEnum
    {
        /// <summary>
        /// Normal calculation
        /// </summary>
        Normal = 1,

        /// <summary>
        /// Single mixture calculation
        /// </summary>
        SingleMix = 2,
    }
}

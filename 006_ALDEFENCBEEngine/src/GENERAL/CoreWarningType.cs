namespace ALDEFEN.CBEEngine.GENERAL
{
    /// <summary>
    /// Core warning types
    /// </summary>
    public enum CoreWarningType
    {
        /// <summary>
        /// Warning type
        /// </summary>
        Warning = 1,

        /// <summary>
        /// Information type
        /// </summary>
        Information = 2,
    }
}

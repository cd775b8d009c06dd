using System.Collections.Generic;

namespace ALDEFEN.CBEEngine.GENERAL
{
    /// <summary>
    /// Interface for CBE Runners output classes
    /// </summary>
    /// <typeparam name="K">Output Data Type</typeparam>
    public interface ICalcOutput<K>
    {
        /// <summary>
        /// List of Warnings
        /// </summary>
        List<Warning> Warnings { get; set; }

        /// <summary>
        /// Output Data
        /// </summary>
        K Message { get; set; }
    }
}

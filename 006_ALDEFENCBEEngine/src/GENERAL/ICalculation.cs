using System;

namespace ALDEFEN.CBEEngine.GENERAL
{
    /// <summary>
    /// Interface for calculator instances as runners for optimizing data
    /// </summary>
    /// <typeparam name="T">Data Type of input and output result</typeparam>
    public interface ICalculation<T> where T : new()
    {
        /// <summary>
        /// Perform calculation based on input data
        /// </summary>
        /// <returns>Return calculated result</returns>
        T Calculate();
    }
}

/*
 * Holds shared plain data: a Kelvin offset constant, and a property record whose three-element
 * arrays keep one value per reference temperature, next to a single latent heat and LMTD value.
 */
using ALDEFEN.CBEEngine.GENERAL;

namespace ALDEFEN.CBEEngine.CBESPC
{
    public class Parameters
    {
        /// <summary>
        /// Offset added to a Celsius temperature to give kelvin.
        /// </summary>
        public const double Kelvin = 273.15;
    }

    public class PropertiesType
    {
        public double[] RefTemp = new double[3];		// Corresponding (Wall, Mean, Bulk) Reference Temperature
        public double[] Viscosity = new double[3] {0, 0, 0};
        public double[] Density = new double[3] {0, 0, 0};
        public double[] SpecificHeat = new double[3] {0, 0, 0};
        public double[] Conductivity = new double[3] {0, 0, 0};
        public double[] Pr = new double[3] {0, 0, 0};		// Prandtl number
        public double[] yPr = new double[3] {0, 0, 0};		// Prn different exponents
        public double LatentHeat;
        public double LMTD;
    }



}

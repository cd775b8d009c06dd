/*
 * Holds extra calculation results as public fields, and OutputSPCType exposes this object through
 * its Extra property; every array starts null and has no fixed length until a caller assigns it.
 */
namespace ALDEFEN.CBEEngine.CBESPC
{
    public class ExtraType
    {
        public double[] RefTemp;
        public double[] Re;
        public double[] FilmCoefficient;
        public double[] MeanWallTemp;
        public double[] PortPressureDrop;
        public double[] PortVelocity;
        public double[] ChannelVelocity;
        public double[] ShearStress;
        public double[] MinTemp;
        public double[] MaxTemp;
        public double OverSurfacing;
        public double FoulingFactor;
        public double VRingPressureDropMin;
        public double VRingPressureDropMax;
    }
}

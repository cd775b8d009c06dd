/*
 * Declares the warning types for CBEREF as empty classes, so each condition is told apart only by
 * its runtime type. All but one derive from VAPWarning, which extends the shared Warning base and
 * adds nothing itself. The regions only group the classes and change nothing at run time.
 */
using ALDEFEN.CBEEngine.GENERAL;
using ALDEFEN.CBEEngine.MSG;

namespace ALDEFEN.CBEEngine.CBEREF
{
    /// <summary>
    /// Serves as an empty base between Warning and the VAP warnings, so code can pick out all of
    /// them with a single type test.
    /// </summary>
    public class VAPWarning : ALDEFEN.CBEEngine.GENERAL.Warning
    {
        #region General VAP Warnings

        #endregion
    }

    public class ThermosyphonWarning : VAPWarning
    {
    }

    public class BTypeHighNOPWarning : VAPWarning
    {
    }

    public class PartialFilmBoilingWarning : VAPWarning
    {
    }

    public class CompleteFilmBoilingWarning : VAPWarning
    {
    }

    public class LowVapPressureWarning : VAPWarning
    {
    }

    public class HighExitPortPressureDropWarning : VAPWarning
    {
    }

    public class VapSideMalDistributionWarning : VAPWarning
    {
    }

    public class VapOutletPortVelocityWarning : VAPWarning
    {
    }


    public class VapSecondaryPortVelocityWarning : VAPWarning
    {
    }

    public class VapPrimaryExitChannelVelocityWarning : VAPWarning
    {
    }

    public class VAPSecondaryMaldistributionWarning : VAPWarning
    {
    }

    public class VapVaporVelocityWarning : VAPWarning
    {
    }

    public class VapTooSmallTemperatureDifferenceWarning : VAPWarning
    {
    }

    public class PerfectDistributionWarning : VAPWarning
    {
    }

    public class VapVringPressureDropWarning : VAPWarning
    {
    }

    /// <summary>
    /// Derives straight from Warning rather than VAPWarning, so a test for VAPWarning does not
    /// match this type even though its neighbours do.
    /// </summary>
    public class LowVapVringPressureDropWarning : Warning
    {
    }

    public class VapSuperheatWarning : VAPWarning
    {
    }

    #region High Heat Flux Warnings
    public class VapHighHeatFluxWarning : VAPWarning
    {
    }
    #endregion

    #region Freezing Warnings
    public class VapSecondarySideFreezingWarning : VAPWarning
    {
    }
    #endregion

    #region Low Performance Warnings

    /// <summary>
    /// These three performance warnings, like every class here, only inherit and add no members of
    /// their own.
    /// </summary>
    public class F200TPerformanceWarning : VAPWarning
    {
    }

    public class F400TPerformanceWarning : VAPWarning
    {
    }

    public class ACH500PerformanceWarning : VAPWarning
    {
    }

    #endregion
}

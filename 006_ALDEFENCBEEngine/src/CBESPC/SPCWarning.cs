/*
 * Declares the SPC warning types as empty classes under one base, SPCWarning, which extends the
 * shared Warning type and adds nothing. Each of the twenty subclasses is told apart only by its
 * type.
 */
using ALDEFEN.CBEEngine.GENERAL;
namespace ALDEFEN.CBEEngine.CBESPC
{
    /// <summary>
    /// Because every subclass shares this base, code can test for any SPC warning with a single
    /// type check.
    /// </summary>
    public class SPCWarning : ALDEFEN.CBEEngine.GENERAL.Warning
    {

    }


    public class PrimaryPortVelocityWarning : SPCWarning
    {
    }

    public class SecondaryPortVelocityWarning : SPCWarning
    {
    }

    public class EqualNoofChannelsinSinglePassWarning : SPCWarning
    {
    }

    public class MaxNOPExceededWarning : SPCWarning
    {
    }

    public class MaxPassesExceededWarning : SPCWarning
    {
    }

    public class PrimarySideFreezingWarning : SPCWarning
    { 
    }

    /// <summary>
    /// This SecondarySideFreezingWarning belongs to the CBESPC namespace and is a different type
    /// from VapSecondarySideFreezingWarning in CBEREF, so a check against one does not match the
    /// other.
    /// </summary>
    public class SecondarySideFreezingWarning : SPCWarning
    { 
    }

    public class SinglePhaseCalcinTwoPhaseZoneWarning : SPCWarning
    {
    }

    public class MinimumDTWarning : SPCWarning
    { 
    }

    public class CalculatedTemperatureOutOfRangeWarning : SPCWarning
    { 
    }

    public class DesuperHeaterConnectionWarning : SPCWarning
    {
    }

    public class B649NOPWarning : SPCWarning
    { 
    }

    public class B427HSPWarning : SPCWarning
    { 
    }

    public class B427LSPWarning : SPCWarning
    { 
    }

    public class B427M1SPWarning : SPCWarning
    { 
    }

    public class B427M2SPWarning : SPCWarning
    { 
    }

    public class B439HSPWarning : SPCWarning
    { 
    }

    public class B439MSPWarning : SPCWarning
    {
    }

    public class B649HLowLMTDWarning : SPCWarning
    {
    }

    public class SingleMixOptionsWarning : SPCWarning
    {
    }


}

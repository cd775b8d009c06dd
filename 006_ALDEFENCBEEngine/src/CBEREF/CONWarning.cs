/*
 * Defines CONWarning, a warning base layered on the general Warning class, and twelve subclasses
 * derived from it. None of these classes adds fields or behaviour, and each constructor hands the
 * text body and message straight to Warning. The subclasses take only a text body and a message,
 * so each of their instances starts with the type CoreWarningType.Warning, though the WarningType
 * setter can change it later. The subclasses differ from one another only in their runtime type.
 */
using System;
using ALDEFEN.CBEEngine.GENERAL;


namespace ALDEFEN.CBEEngine.CBEREF
{
    /// <summary>
    /// Adds no state of its own, so being a CONWarning is the only thing its subclasses share
    /// beyond Warning; a type test against CONWarning therefore matches all twelve of them.
    /// </summary>
    public class CONWarning : ALDEFEN.CBEEngine.GENERAL.Warning
    {
        /// <summary>
        /// The warning type is left at the Warning default that the base two-argument constructor
        /// sets.
        /// </summary>
        public CONWarning(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }

        /// <summary>
        /// This is the only constructor here that lets a caller choose the warning type, because
        /// none of the subclasses exposes a matching one.
        /// </summary>
        public CONWarning(String warningtextbody, String warningmessage, CoreWarningType warningtype)
            : base(warningtextbody, warningmessage, warningtype)
        {
        }
    }


    /// <summary>
    /// Like every subclass below, this one only forwards to the two-argument base constructor, so
    /// its type starts as Warning.
    /// </summary>
    public class PressureDropMagnitudeWarning : CONWarning
    {
        public PressureDropMagnitudeWarning(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }
    }

    public class PrimaryInletPortVelocityWarningCON : CONWarning
    {
        public PrimaryInletPortVelocityWarningCON(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }
    }

    public class SecondaryInletPortVelocityWarningCON : CONWarning
    {
        public SecondaryInletPortVelocityWarningCON(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }
    }

    public class PrimaryChannelVelocityWarning : CONWarning
    {
        public PrimaryChannelVelocityWarning(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }
    }

    public class PortRecoveryWarning : CONWarning
    {
        public PortRecoveryWarning(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }
    }

    public class MalDistributionWarningCON : CONWarning
    {
        public MalDistributionWarningCON(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }
    }

    public class DoubleVaportInletWarning : CONWarning
    {
        public DoubleVaportInletWarning(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }
    }

    public class PressureDropforFullGasFlowWarning : CONWarning
    {
        public PressureDropforFullGasFlowWarning(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }
    }

    public class VeryHighHeatFluxWarning : CONWarning
    {
        public VeryHighHeatFluxWarning(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }
    }

    public class SecondarySideFreezingWarningCON : CONWarning
    {
        public SecondarySideFreezingWarningCON(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }
    }

    public class ProductSpecificHeatFluxWarning : CONWarning
    {
        public ProductSpecificHeatFluxWarning(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }
    }

    /// <summary>
    /// The type carries no data beyond what Warning holds, so its name is the only thing that tells
    /// it apart.
    /// </summary>
    public class B60LHWarning : CONWarning
    {
        public B60LHWarning(String warningtextbody, String warningmessage)
            : base(warningtextbody, warningmessage)
        {
        }
    }

}

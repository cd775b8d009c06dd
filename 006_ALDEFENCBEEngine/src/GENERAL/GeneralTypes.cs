using System;
using System.Text;

// The message namespace imported by CBEREF/VAPWarnings.cs; it holds no type the engine uses.
namespace ALDEFEN.CBEEngine.MSG { }

namespace ALDEFEN.CBEEngine.GENERAL.ENUM
{
    /// <summary>
    /// Calculation method given to the CBESPC.CBEInfoType row constructor; same members as the
    /// CBESPC and CBEREF enums.
    /// </summary>
    public enum CalcMethodEnum
    {
        Normal = 1,
        SingleMix = 2
    }
}

namespace ALDEFEN.CBEEngine.GENERAL
{
    /// <summary>Cross-section of a cascade channel.</summary>
    public enum XSectionType
    {
        Circular,
        ComplexConcentric
    }

    /// <summary>Warnings raised by the stepwise cascade rating.</summary>
    public enum WarningEnum
    {
        HTFrictionRatio,
        CTFrictionRatio,
        HeatCapacityRate_Exceeded
    }

    public static class GenericFunctions
    {
        /// <summary>
        /// A model ID reduced to the characters allowed in a key: letters, digits, '-' and '_'.
        /// Blanks become '_', every other character is dropped.
        /// </summary>
        public static string StripIllegalFromModelID(string modelid)
        {
            if (modelid == null) return string.Empty;
            StringBuilder strResult = new StringBuilder(modelid.Length);
            foreach (char c in modelid.Trim())
            {
                if (char.IsLetterOrDigit(c) || c == '-' || c == '_') strResult.Append(c);
                else if (c == ' ') strResult.Append('_');
            }
            return strResult.ToString();
        }
    }

    /// <summary>Constructors the derived warning families and the cascade rating need.</summary>
    public partial class Warning
    {
        /// <summary>
        /// Warning with no text, for the VAP and SPC warning classes that declare no constructor.
        /// </summary>
        protected Warning()
            : this(string.Empty, string.Empty, CoreWarningType.Warning)
        {
        }

        /// <summary>Cascade warning; detail names the step it was raised for.</summary>
        public Warning(WarningEnum warning, String detail)
            : this(WarningText(warning) + (string.IsNullOrEmpty(detail) ? "" : " (step " + detail + ")"), warning.ToString(), CoreWarningType.Warning)
        {
        }

        public Warning(WarningEnum warning)
            : this(warning, null)
        {
        }

        private static string WarningText(WarningEnum warning)
        {
            switch (warning)
            {
                case WarningEnum.HTFrictionRatio: return "Friction per plate area of the hot side exceeds the model limit";
                case WarningEnum.CTFrictionRatio: return "Friction per plate area of the cold side exceeds the model limit";
                default: return "The heat capacity rates of the two sides differ by more than allowed";
            }
        }
    }
}

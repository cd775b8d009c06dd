/*
 * Holds one set of inputs as plain get/set properties with no logic of its own: three arrays
 * (TliqExp, SuperHeat, MassFlowRef) and two scalars (LWT, MassFlowSecondary). It can be built
 * empty and then filled through the setters, or filled at once through the five-argument
 * constructor.
 */
namespace ALDEFEN.CBEEngine.CBEREF
{
    public class VAPTempProgramTrueDualType
    {
        /// <summary>
        /// Leaves the three arrays null and both doubles at 0 until the setters run.
        /// </summary>
        public VAPTempProgramTrueDualType()
        {
        }
        public VAPTempProgramTrueDualType
            (double[] tliqexp,
            double[] superheat,
            double lwt,
            double[] massflowref,
            double massflowsecondary)
        {
            // The arrays are kept by reference, so later edits to the caller's arrays show through
            // here. Nothing checks that they are non-null or of equal length.
            _tliqexp = tliqexp;
            _superheat = superheat;
            _lwt = lwt;
            _massflowref = massflowref;
            _massflowsecondary = massflowsecondary;
        }

        public double[]  TliqExp
        {
            set { _tliqexp = value; }
            get { return _tliqexp; }
        }

        public double[] SuperHeat
        {
            set { _superheat = value; }
            get { return _superheat; }
        }

        public double LWT
        {
            set { _lwt = value; }
            get { return _lwt; }
        }

        public double[] MassFlowRef
        {
            set { _massflowref = value; }
            get { return _massflowref; }
        }

        public double MassFlowSecondary
        {
            set { _massflowsecondary = value; }
            get { return _massflowsecondary; }
        }

        private double[] _tliqexp;
        private double[] _superheat;
        private double _lwt;
        private double[] _massflowref;
        private double _massflowsecondary;
    }
}

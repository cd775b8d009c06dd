using System.Collections.Generic;
using ALDEFEN.CBEEngine.GENERAL;

namespace ALDEFEN.CBEEngine.CBESPC
{
    /// <summary>
    /// Klasse für die Rückgabeparameter der SPC-Berechnung
    /// </summary>
    public partial class OutputSPCType:ICalcOutput<MessageType>
    {
        /// <summary>
        /// The message, fluid properties and extra data are the ICalcOutput members, typed to
        /// MessageType through the generic argument.
        /// </summary>
        private MessageType message;
        private PropertiesType fluidproperties;
        private ExtraType extra;
        /// <summary>
        /// These counts are public fields, so callers may write them directly or through the
        /// matching properties; both paths share the same storage.
        /// </summary>
        public int parallelunits, noofplates, _value;
        /// <summary>
        /// The properties below read and write these same public fields, so a change through either
        /// is seen by the other.
        /// </summary>
        public double heatload, heattransferarea, lmtd, kpredicted, krequired, kclean, oversurface, foulingfactor;
        /// <summary>
        /// Holds one pass count per entry; NoOfPasses hands out this array itself, so callers that
        /// change it change this object's state.
        /// </summary>
        public int[] noofpassses;
        /// <summary>
        /// A two-dimensional count grid, exposed by reference through NoOfChannels in the same way
        /// as the pass counts.
        /// </summary>
        public int[,] noofchannels;
        private bool exist;
        /// <summary>
        /// The per-entry arrays below are handed out by reference and are null until a caller
        /// assigns them.
        /// </summary>
        private double[] inlettemp;
        private double[] outlettemp;
        private double[] massflux;
        private double[] ntu;
        private double[] pressuredrop;
        private double[] wallviscosity;
        private double[] maxpressuredrop;
        private double[] portdiameter;
        private double[] portdiameterup;
        private double[] portdiameterdown;
        /// <summary>
        /// Stays null until assigned, so readers must handle a missing list as well as an empty
        /// one.
        /// </summary>
        private List<Warning> warnings;

        #region Konstruktoren

        /// <summary>
        /// Initializes a new instance of the <see cref="OutputSPCType"/> class.
        /// </summary>
        public OutputSPCType()
        {
        }

        #endregion

        #region ICalcOutput Members

        /// <summary>
        /// Gets or sets the message.
        /// </summary>
        /// <value>The message.</value>
        public MessageType Message
        {
            get { return message; }
            set { message = value; }
        }

        /// <summary>
        /// Gets or sets the fluid properties.
        /// </summary>
        /// <value>The fluid properties.</value>
        public PropertiesType FluidProperties
        {
            get { return fluidproperties; }
            set { fluidproperties = value; }
        }

        /// <summary>
        /// Gets or sets the extra.
        /// </summary>
        /// <value>The extra.</value>
        public ExtraType Extra
        {
            get { return extra; }
            set { extra = value; }
        }

        #endregion

        /// <summary>
        /// Gets or sets the parallel units.
        /// </summary>
        /// <value>The parallel units.</value>
        public int ParallelUnits
        {
            get { return parallelunits; }
            set { parallelunits = value; }
        }

        /// <summary>
        /// Gets or sets the no of plates.
        /// </summary>
        /// <value>The no of plates.</value>
        public int NoOfPlates
        {
            get { return noofplates; }
            set { noofplates = value; }
        }

        /// <summary>
        /// Gets or sets the _value.
        /// </summary>
        /// <value>The _value.</value>
        public int Value
        {
            // Value is a plain integer slot backed by the public _value field, with no range kept
            // here.
            get { return _value; }
            set { _value = value; }
        }

        /// <summary>
        /// Gets or sets the no of passses.
        /// </summary>
        /// <value>The no of passses.</value>
        public int[] NoOfPasses
        {
            // The field name carries three s's while the property is NoOfPasses; renaming one does
            // not rename the other.
            get { return noofpassses; }
            set { noofpassses = value; }
        }

        /// <summary>
        /// Gets or sets the no of channels.
        /// </summary>
        /// <value>The no of channels.</value>
        public int[,] NoOfChannels
        {
            get { return noofchannels; }
            set { noofchannels = value; }
        }

        /// <summary>
        /// Gets or sets the heat load.
        /// </summary>
        /// <value>The heat load.</value>
        public double HeatLoad
        {
            get { return heatload; }
            set { heatload = value; }
        }

        /// <summary>
        /// Gets or sets the heat transfer area.
        /// </summary>
        /// <value>The heat transfer area.</value>
        public double HeatTransferArea
        {
            get { return heattransferarea; }
            set { heattransferarea = value; }
        }

        /// <summary>
        /// Gets or sets the LMTD.
        /// </summary>
        /// <value>The LMTD.</value>
        public double LMTD
        {
            get { return lmtd; }
            set { lmtd = value; }
        }

        /// <summary>
        /// Gets or sets the kpredicted.
        /// </summary>
        /// <value>The kpredicted.</value>
        public double Kpredicted
        {
            get { return kpredicted; }
            set { kpredicted = value; }
        }

        /// <summary>
        /// Gets or sets the krequired.
        /// </summary>
        /// <value>The krequired.</value>
        public double Krequired
        {
            get { return krequired; }
            set { krequired = value; }
        }

        /// <summary>
        /// Gets or sets the kclean.
        /// </summary>
        /// <value>The kclean.</value>
        public double Kclean
        {
            get { return kclean; }
            set { kclean = value; }
        }

        /// <summary>
        /// Gets or sets the over surface.
        /// </summary>
        /// <value>The over surface.</value>
        public double OverSurface
        {
            get { return oversurface; }
            set { oversurface = value; }
        }

        /// <summary>
        /// Gets or sets the fouling factor.
        /// </summary>
        /// <value>The fouling factor.</value>
        public double FoulingFactor
        {
            get { return foulingfactor; }
            set { foulingfactor = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="OutputSPCType"/> is exist.
        /// </summary>
        /// <value><c>true</c> if exist; otherwise, <c>false</c>.</value>
        public bool Exist
        {
            get { return exist; }
            set { exist = value; }
        }

        /// <summary>
        /// Gets or sets the inlet temp.
        /// </summary>
        /// <value>The inlet temp.</value>
        public double[] InletTemp
        {
            get { return inlettemp; }
            set { inlettemp = value; }
        }

        /// <summary>
        /// Gets or sets the outlet temp.
        /// </summary>
        /// <value>The outlet temp.</value>
        public double[] OutletTemp
        {
            get { return outlettemp; }
            set { outlettemp = value; }
        }

        /// <summary>
        /// Gets or sets the mass flux.
        /// </summary>
        /// <value>The mass flux.</value>
        public double[] MassFlux
        {
            get { return massflux; }
            set { massflux = value; }
        }

        /// <summary>
        /// Gets or sets the NTU.
        /// </summary>
        /// <value>The NTU.</value>
        public double[] NTU
        {
            get { return ntu; }
            set { ntu = value; }
        }

        /// <summary>
        /// Gets or sets the pressure drop.
        /// </summary>
        /// <value>The pressure drop.</value>
        public double[] PressureDrop
        {
            get { return pressuredrop; }
            set { pressuredrop = value; }
        }

        /// <summary>
        /// Gets or sets the wall viscosity.
        /// </summary>
        /// <value>The wall viscosity.</value>
        public double[] WallViscosity
        {
            get { return wallviscosity; }
            set { wallviscosity = value; }
        }

        /// <summary>
        /// Gets or sets the max pressure drop.
        /// </summary>
        /// <value>The max pressure drop.</value>
        public double[] MaxPressureDrop
        {
            get { return maxpressuredrop; }
            set { maxpressuredrop = value; }
        }

        /// <summary>
        /// Gets or sets the port diameter.
        /// </summary>
        /// <value>The port diameter.</value>
        public double[] PortDiameter
        {
            get { return portdiameter; }
            set { portdiameter = value; }
        }

        /// <summary>
        /// Gets or sets the port diameter up.
        /// </summary>
        /// <value>The port diameter up.</value>
        public double[] PortDiameterUp
        {
            get { return portdiameterup; }
            set { portdiameterup = value; }
        }

        /// <summary>
        /// Gets or sets the port diameter down.
        /// </summary>
        /// <value>The port diameter down.</value>
        public double[] PortDiameterDown
        {
            get { return portdiameterdown; }
            set { portdiameterdown = value; }
        }

        /// <summary>
        /// Gets or sets the warnings.
        /// </summary>
        /// <value>The warnings.</value>
        public List<Warning> Warnings
        {
            get { return warnings; }
            set { warnings = value; }
        }
    }
}

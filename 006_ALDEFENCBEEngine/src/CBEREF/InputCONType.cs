using System;
using ALDEFEN.Fluids;
using ALDEFEN.CBEEngine.GENERAL;

namespace ALDEFEN.CBEEngine.CBEREF
{
    /// <summary>
    /// A general structure that holds the calculation inputs.
    /// </summary>
    public class InputCONType
    {
        #region State

        /// <summary>
        /// All references are stored exactly as passed, with no copy and no null check. The same
        /// objects are shared with whoever built this input.
        /// </summary>
        private CONTempProgramType  contempprogram;
        private CBEInfoType         cbeinfo;
        private PortInfoType        portinfo;
        private ChannelFluidFactorsType     channelfluidfactors;
        /// <summary>
        /// Holds one entry per channel, read alongside the per-side arrays of the temperature
        /// program.
        /// </summary>
        private Ref_ChannelInfoType[]       channelinfo;

        /// <summary>
        /// Holds the fluid objects in a fixed role order. Code that indexes it depends on that
        /// order.
        /// </summary>
        private Fluid[]             fluidobject;    // Array of fluid object (i.e., hot, cold and auxiliary)
        /// <summary>
        /// It has no constructor parameter and no setter, so it keeps its default value.
        /// </summary>
        private string              calcoption;     // Option to make a calculation; "All", "Dimension" or "Design"
        private bool                countercurrent; // Flag to show whether the plate flow pattern is counter-current
        private double              wallthermalconductivity;  // Thermal conductivity of plate material
        #endregion
        #region Constructors

        /// <summary>
        /// Constructor sets each field with corresponding value
        /// </summary>
        /// <param name="channelinfo">Array of channel informations</param>
        /// <param name="fluidobject">Array of fluid objects</param>
        /// <param name="contempprogram">Program code for condenser</param>
        /// <param name="cbeinfo">CBE information</param>
        /// <param name="portinfo">Port information</param>
        /// <param name="channelfluidfactors">Array of channel fluid factors</param>
        /// <param name="countercurrent">True = counter-current flow pattern; false = parallel flow pattern</param>
        /// <param name="wallthermalconductivity">Wall Thermal Conductivity</param>
        public InputCONType(
                Ref_ChannelInfoType[]           channelinfo,
                Fluid[]                         fluidobject,
                CONTempProgramType              contempprogram,
                CBEInfoType                     cbeinfo,
                PortInfoType                    portinfo,
                ChannelFluidFactorsType         channelfluidfactors,
                bool                            countercurrent,
                double                          wallthermalconductivity
            )
        {
            // The properties below only expose getters. Once built, the references cannot be
            // swapped, but the objects they point to can still be changed.
            this.channelinfo = channelinfo;
            this.fluidobject = fluidobject;
            this.contempprogram = contempprogram;
            this.cbeinfo = cbeinfo;
            this.portinfo = portinfo;
            this.channelfluidfactors = channelfluidfactors;
            this.countercurrent = countercurrent;
            this.wallthermalconductivity = wallthermalconductivity;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Temperature program of the condenser
        /// </summary>
        public CONTempProgramType ConTempProgram
        {
            // Returns the shared program instance. Call ObjectCopy on it before changing values
            // that must not leak back into this input.
            get { return contempprogram; }
        }

        /// <summary>
        /// Option to make a calculation; "All", "Dimension" or "Design"
        /// </summary>
        public string CalcOption
        {
            get { return calcoption; }
        }

        /// <summary>
        /// Flag to show whether the plate flow pattern is counter-current:
        /// true = counter-current flow pattern; false = parallel flow pattern;
        /// </summary>
        public bool CounterCurrent
        {
            get { return countercurrent; }
        }

        /// <summary>
        /// CBE information
        /// </summary>
        public CBEInfoType CBEInfo
        {
            get { return cbeinfo; }
        }

        /// <summary>
        /// Port information
        /// </summary>
        public PortInfoType PortInfo
        {
            get { return portinfo; }
        }

        /// <summary>
        /// Array of channel informations
        /// </summary>
        public Ref_ChannelInfoType[] ChannelInfo
        {
            get { return channelinfo; }
        }

        /// <summary>
        /// Array of fluid objects
        /// </summary>
        public Fluid[] FluidObject
        {
            get { return fluidobject; }
        }

        /// <summary>
        /// Getter for Wall Thermal Conductivity
        /// </summary>
        public double WallThermalConductivity
        {
            get { return this.wallthermalconductivity; }
        }

        /// <summary>
        /// Array of channel fluid factors
        /// </summary>
        public ChannelFluidFactorsType ChannelFluidFactors
        {
            get { return channelfluidfactors; }
        }
        #endregion
    }
}

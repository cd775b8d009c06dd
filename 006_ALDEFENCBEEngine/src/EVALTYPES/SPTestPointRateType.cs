/*
 * Wraps one rating run of the core engine for a single test point. The constructor opens the data
 * link on the given DataSet and builds a HeatExchanger configured from the ThermalInput table's
 * heat flow, inlet temperatures and pressures. It then reads a flow-direction flag from the
 * configuration string and builds the channel objects. CoreCalculate runs the engine once with
 * those objects, keeps the result in Output and turns it into a Hashtable of named values through
 * CreateOutput. Channel index 0 is read as the hot side and index 1 as the cold side throughout.
 */
using System;
using System.Collections;
using ALDEFEN.Fluids;

namespace ALDEFEN.CBEEngine.EVALTYPES
{
    public class SPTestPointRateType
    {
        /// <summary>
        /// Last engine result, assigned by CoreCalculate before CreateOutput runs on it.
        /// </summary>
        CBESPC.OutputSPCType m_Output;
        HeatExchanger m_HeatExchanger;
        /// <summary>
        /// Input table kept from construction; CreateOutput later reads EquivalentLength,
        /// HotOutletPressure, ColdOutletPressure and ColdOutPosition from it.
        /// </summary>
        Hashtable m_ThermalInput;

        Fluid[] FluidObjects;
        bool m_CounterCurrent;        
        CBESPC.ChannelInfoType[] ChannelObject;        

        #region Constructor
        public SPTestPointRateType(int modelid, System.Data.DataSet ds, Hashtable ThermalInput, Fluid[] FluidObjects)
            : base()
        {
            //Establishes connection to database and gets structure and dimension information
            General.DataExchange.SetConfigValue("DBSuffix", "");
            General.DataExchange.CreateDataLink(ds);

            HeatExchanger = new HeatExchanger(modelid, true, false);
            // The ThermalInput values are converted in a fixed order: heat flow, hot then cold
            // inlet temperature, then hot inlet, hot outlet, cold inlet and cold outlet pressure.
            HeatExchanger.CreateConfiguration(General.DataExchange.ConvertToDouble(ThermalInput["HeatFlow"]), General.DataExchange.ConvertToDouble(ThermalInput["HotInletTemperature"]), General.DataExchange.ConvertToDouble(ThermalInput["ColdInletTemperature"]), General.DataExchange.ConvertToDouble(ThermalInput["HotInletPressure"]), General.DataExchange.ConvertToDouble(ThermalInput["HotOutletPressure"]), General.DataExchange.ConvertToDouble(ThermalInput["ColdInletPressure"]), General.DataExchange.ConvertToDouble(ThermalInput["ColdOutletPressure"]));

            this.m_ThermalInput = ThermalInput;
            this.FluidObjects = FluidObjects;
            // Character index 4 of the returned configuration text sets the flag: 'Y' gives true,
            // any other character false.
            this.m_CounterCurrent = ((General.ConfigurationString(0, General.ConfigurationStringLength - 5))[4] == 'Y') ? true : false;
            // The channels are built after HeatExchanger is assigned, because ConstructChannel
            // takes it as an argument.
            ChannelObject = CBESPC.CBEEngine.ConstructChannel(new General.CBEGeometry(modelid), HeatExchanger);
        }        

        #endregion

        internal HeatExchanger HeatExchanger
        {
            get { return m_HeatExchanger; }
            set { m_HeatExchanger = value; }
        }
        internal CBESPC.OutputSPCType Output
        {
            get { return m_Output; }
            set { m_Output = value; }
        }

        #region Thermal Calculations
        /// <summary>
        /// Runs the engine once with the stored fluids, exchanger and channels, with false as the
        /// last argument. The result is kept in Output before CreateOutput runs, and CreateOutput
        /// then writes outlet pressures back into that same result object.
        /// </summary>
        public Hashtable CoreCalculate()
        {
            CBESPC.OutputSPCType output = CBESPC.CBEEngine.CoreCalculate(FluidObjects, m_HeatExchanger, ChannelObject, false);
            Output = output;
            Hashtable results = CreateOutput(output);

            return results;
        }

        /// <summary>
        /// Builds the result table from an engine result, reading Channel[0] as hot and Channel[1]
        /// as cold. It also changes the passed result by setting both channels' PressureOut. Keys
        /// go in through Hashtable.Add, which throws on a repeated key, so each key may be added
        /// only once; QMEAN is later replaced through the indexer instead.
        /// </summary>
        internal Hashtable CreateOutput(CBESPC.OutputSPCType output)
        {
            Hashtable OutputPrimary = new Hashtable();

            OutputPrimary.Add("InMaxFluxCalc", output.COMMAXCALC_Primary);

            OutputPrimary.Add("HotOutletTemperature", output.Channel[0].TemperatureOut.Temperature);

            OutputPrimary.Add("HotQMean", output.THERMALCALC_Primary.TotalHeatDuty);

            OutputPrimary.Add("HotResidual", output.THERMALCALC_Primary.IterationDifference);


            OutputPrimary.Add("HotReynolds", output.Channel[0].ReynoldsMean);
            OutputPrimary.Add("HotMassVelocity", output.Channel[0].MassVelocityMean);
            OutputPrimary.Add("HotNTU", output.Channel[0].NTU);
            OutputPrimary.Add("HotF", output.Channel[0].FanningFrictionFactor);

            OutputPrimary.Add("HotTForceDropRatio", output.Channel[0].ForcedToTotalPD);

            OutputPrimary.Add("HotHydraulicDiameter", output.Channel[0].HydraulicDiameter);

            // An EquivalentLength given in the input takes precedence over the first channel's
            // length per circuit.
            if (m_ThermalInput.ContainsKey("EquivalentLength"))
                OutputPrimary.Add("HotEquivalentLength", m_ThermalInput["EquivalentLength"]);
            else OutputPrimary.Add("HotEquivalentLength", ChannelObject[0].LengthPerCircuit);

            OutputPrimary.Add("HotpDMean", output.Channel[0].TotalPressureDrop);
            OutputPrimary.Add("HotFlowRegime", output.Channel[0].FlowRegime);
            // HotAlpha and ColdAlpha hold the reciprocal of each channel's heat transfer
            // coefficient; a coefficient of 0 gives double infinity.
            OutputPrimary.Add("HotAlpha", 1 / output.Channel[0].HeatTransferCoefficient);

            OutputPrimary.Add("COMPLEXCONCENTRIC_Primary", output.COMPLEXCONCENTRIC_Primary);
            OutputPrimary.Add("ColdAlpha", 1 / output.Channel[1].HeatTransferCoefficient);
            OutputPrimary.Add("ColdOutposition", 2);
            OutputPrimary.Add("HotInposition", 1);

            // Outlet pressure = head pressure + outlet-pressure input × 101325 + total pressure
            // drop + 980 × length per circuit. The next line then subtracts 980 × length / Gravity
            // × (outlet density − inlet density). Example: head 0, input 1, drop 5000, length 0.5
            // gives 101325 + 5000 + 490 = 106815 before that correction.
            output.Channel[0].PressureOut = FluidObjects[0].HeadPressure + Convert.ToDouble(m_ThermalInput["HotOutletPressure"]) * 101325 + output.Channel[0].TotalPressureDrop + 980 * ChannelObject[0].LengthPerCircuit;

            output.Channel[0].PressureOut -= (980 * ChannelObject[0].LengthPerCircuit / General.Constants.Gravity * (output.Channel[0].DensityOut - output.Channel[0].DensityIn));
            // The cold side uses the same two-step formula with Channel[1], FluidObjects[1] and
            // ColdOutletPressure.
            output.Channel[1].PressureOut = FluidObjects[1].HeadPressure + Convert.ToDouble(m_ThermalInput["ColdOutletPressure"]) * 101325 + output.Channel[1].TotalPressureDrop + 980 * ChannelObject[1].LengthPerCircuit;
            output.Channel[1].PressureOut -= (980 * ChannelObject[1].LengthPerCircuit / General.Constants.Gravity * (output.Channel[1].DensityOut - output.Channel[1].DensityIn));

            // These keys report the pressures just computed, so they must stay after the pressure
            // lines above.
            OutputPrimary.Add("HotOutletPressure", output.Channel[0].PressureOut);
            OutputPrimary.Add("ColdOutletPressure", output.Channel[1].PressureOut);

            OutputPrimary.Add("PlateAvgHTC", output.THERMALCALC_Primary.PlateHTC);

            OutputPrimary.Add("HotMaldist", output.Channel[0].Maldistribution);
            OutputPrimary.Add("ColdMaldist", output.Channel[1].Maldistribution);

            OutputPrimary.Add("HotFrictionPower", output.Channel[0].FrictionPower);
            OutputPrimary.Add("ColdFrictionPower", output.Channel[1].FrictionPower);


            // The fluid objects' current Enthalpy, as the engine run left it, is reported as the
            // outlet enthalpy.
            OutputPrimary.Add("HotEnthalpyOut", FluidObjects[0].Enthalpy);
            OutputPrimary.Add("ColdEnthalpyOut", FluidObjects[1].Enthalpy);
            // Inlet enthalpy is recovered from the outlet as h_out - Q / m, Q being the heat the side
            // takes up (negative on the hot side); a MassRate of 0 divides by zero.
            OutputPrimary.Add("HotEnthalpyIn", FluidObjects[0].Enthalpy - output.Channel[0].HeatRate / output.Channel[0].MassRate);
            OutputPrimary.Add("ColdEnthalpyIn", FluidObjects[1].Enthalpy - output.Channel[1].HeatRate / output.Channel[1].MassRate);


            OutputPrimary.Add("ColdQMean", output.Channel[1].HeatRate);
            // QMEAN starts as the hot-side mean duty.
            OutputPrimary.Add("QMEAN", Convert.ToDouble(OutputPrimary["HotQMean"]));

            // QMEAN switches to the cold-side heat rate only when the cold channel is two-phase
            // and ColdOutPosition converts to a positive integer. A missing key converts to 0 and
            // keeps the hot value.
            if ((output.Channel[1].FlowRegime == General.FlowRegimesType.TwoPhase) && (Convert.ToInt32(m_ThermalInput["ColdOutPosition"]) > 0))
            {
                OutputPrimary["QMEAN"] = Convert.ToDouble(OutputPrimary["ColdQMean"]);
            }

            OutputPrimary.Add("DPOrifice", output.DPOrifice);
            OutputPrimary.Add("DPVRing", output.DPVRing);

            OutputPrimary.Add("HotPortVelocity", output.Channel[0].VelocityMean);
            OutputPrimary.Add("ColdPortVelocity", output.Channel[1].VelocityMean);






            return OutputPrimary;
        }

        internal CBESPC.clsSPC CreateSinglePhaseCore()
        {
            return null;
        }

        #endregion
    }



}

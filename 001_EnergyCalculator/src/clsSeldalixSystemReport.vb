' Holds one set of refrigeration-cycle state points and system results for a report. The state
' points are pressure, saturation, temperature, enthalpy and flow at the condenser, evaporator,
' compressor and economizer ports. The results are capacities, fan powers, EER figures and
' compressor-exit enthalpy and discharge data. Nothing in the class computes, checks or links one
' value to another: each getter returns exactly what its setter last stored, and the constructor
' only sets the calling thread's culture. Callers fill an instance through the setters and later
' read the values back, and the shared module keeps instances of it in a list.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Globalization

Public Class clsSeldalixSystemReport

	''' <summary>
	''' Starts as an empty string, so ModelName reads as "" before it is assigned, unlike the other
	''' String fields, which start as Nothing.
	''' </summary>
	Private strModelName As String = ""
	Private intQuantity As Integer = 1
	Private bln_IsVICompressor As Boolean = False
	Private strRatingRefNo As String
	Private strRefrigerant As String
	Private intFrequency As Int32
	Private strApplicationType As String
	''' <summary>
	''' Every Double field starts at 0 and no setter rejects a value, so a state point that was
	''' never filled in reads as 0 instead of failing, and a reader cannot tell it from a genuine
	''' zero.
	''' </summary>
	Private dblPressureCondenserInlet As Double
	Private dblSaturationCondenserInlet As Double
	Private dblTotalEvaporatorCapacity As Double
	Private dblEnthalpyCondenserInlet As Double
	Private dblPressureCondenserOutlet As Double
	Private dblSaturationCondenserOutlet As Double
	Private dblLiquidTempCondenserOutlet As Double
	Private dblSubcoolingCondenserOutlet As Double
	Private dblEnthalpyCondenserOutlet As Double
	Private dblRefFlowRateCondenserOutlet As Double
	Private dblPressureEvaporatorInlet As Double
	Private dblSaturationEvaporatorInlet As Double
	Private dblLiquidTempEvaporatorInlet As Double
	Private dblSubcoolingEvaporatorInlet As Double
	Private dblEnthalpyEvaporatorInlet As Double
	Private dblPressureEvaporatorOutlet As Double
	Private dblSaturationEvaporatorOutlet As Double
	Private dblTemperatureEvaporatorOutlet As Double
	Private dblSuperHeatEvaporatorOutlet As Double
	Private dblEnthalpyEvaporatorOutlet As Double
	Private dblRefFlowRateEvaporatorOutlet As Double
	Private dblPressureCompressorInlet As Double
	Private dblSaturationCompressorInlet As Double
	Private dblReturnGasCompressorInlet As Double
	Private dblSuperHeatCompressorInlet As Double
	Private dblEnthalpyCompressorInlet As Double
	Private dblRefFlowRateCompressorInlet As Double
	Private dblPressureEconomizerInlet As Double
	Private dblSaturationEconomizerInlet As Double
	Private dblTemperatureEconomizerInlet As Double
	Private dblSuperHeatEconomizerInlet As Double
	Private dblEnthalpyEconomizerInlet As Double
	Private dblLoadEconomizerInlet As Double
	Private dblRefFlowRateEconomizerInlet As Double
	Private dblCompressorCapacity As Double
	Private dblSystemCapacity As Double
	Private dblCondenserHeatRejection As Double
	Private dblCompressorFanPower As Double
	Private dblEvaporatorFanPower As Double
	Private dblCondenserFanPower As Double
	Private dblTotalFanPower As Double
	Private dblCompressorEER As Double
	Private dblSystemEER As Double
	Private dblEnthalpyatStandardCondenserInletVapor As Double
	Private dblEnthalpyatStandardCondenserInletLiquid As Double
	''' <summary>
	''' The switch to en-US happens on every construction and stays in force afterwards for all code
	''' on this thread, not just this class. As a result, Double.ToString and Double.Parse then use
	''' a period: 1234.5 formats as "1234.5", where a comma-separator culture gives "1234,5". Any
	''' exception from CreateSpecificCulture or the assignment is caught and dropped, leaving the
	''' thread's previous culture in place.
	''' </summary>
	Sub New()
		Try
			Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
		Catch ex As Exception
			Dim strException As String = ""
		End Try
	End Sub

	Public Property ModelName() As String
		Get
			Return strModelName
		End Get
		Set(ByVal Value As String)
			strModelName = Value
		End Set
	End Property

	''' <summary>
	''' No setter updates a related property, so for example SubcoolingCondenserOutlet stays
	''' unchanged when SaturationCondenserOutlet or LiquidTempCondenserOutlet is set; a caller that
	''' changes one value must update the others itself.
	''' </summary>
	Public Property PressureCondenserInlet() As Double
		Get
			Return dblPressureCondenserInlet
		End Get
		Set(ByVal Value As Double)
			dblPressureCondenserInlet = Value
		End Set
	End Property
	Public Property SaturationCondenserInlet() As Double
		Get
			Return dblSaturationCondenserInlet
		End Get
		Set(ByVal Value As Double)
			dblSaturationCondenserInlet = Value
		End Set
	End Property
	''' <summary>
	''' Stored separately from CompressorCapacity and SystemCapacity further down; none of the three
	''' is derived from another here.
	''' </summary>
	Public Property TotalEvaporatorCapacity() As Double
		Get
			Return dblTotalEvaporatorCapacity
		End Get
		Set(ByVal Value As Double)
			dblTotalEvaporatorCapacity = Value
		End Set
	End Property
	Public Property EnthalpyCondenserInlet() As Double
		Get
			Return dblEnthalpyCondenserInlet
		End Get
		Set(ByVal Value As Double)
			dblEnthalpyCondenserInlet = Value
		End Set
	End Property
	Public Property PressureCondenserOutlet() As Double
		Get
			Return dblPressureCondenserOutlet
		End Get
		Set(ByVal Value As Double)
			dblPressureCondenserOutlet = Value
		End Set
	End Property
	Public Property SaturationCondenserOutlet() As Double
		Get
			Return dblSaturationCondenserOutlet
		End Get
		Set(ByVal Value As Double)
			dblSaturationCondenserOutlet = Value
		End Set
	End Property
	Public Property LiquidTempCondenserOutlet() As Double
		Get
			Return dblLiquidTempCondenserOutlet
		End Get
		Set(ByVal Value As Double)
			dblLiquidTempCondenserOutlet = Value
		End Set
	End Property
	Public Property SubcoolingCondenserOutlet() As Double
		Get
			Return dblSubcoolingCondenserOutlet
		End Get
		Set(ByVal Value As Double)
			dblSubcoolingCondenserOutlet = Value
		End Set
	End Property
	Public Property EnthalpyCondenserOutlet() As Double
		Get
			Return dblEnthalpyCondenserOutlet
		End Get
		Set(ByVal Value As Double)
			dblEnthalpyCondenserOutlet = Value
		End Set
	End Property
	''' <summary>
	''' Four ports each have their own flow-rate field (condenser outlet, evaporator outlet,
	''' compressor inlet, economizer inlet); they agree only if the caller writes matching numbers
	''' into each.
	''' </summary>
	Public Property RefFlowRateCondenserOutlet() As Double
		Get
			Return dblRefFlowRateCondenserOutlet
		End Get
		Set(ByVal Value As Double)
			dblRefFlowRateCondenserOutlet = Value
		End Set
	End Property

	''' <summary>
	''' The evaporator-inlet group mirrors the condenser-outlet group field for field (pressure,
	''' saturation, liquid temperature, subcooling, enthalpy) but has no flow-rate property.
	''' </summary>
	Public Property PressureEvaporatorInlet() As Double
		Get
			Return dblPressureEvaporatorInlet
		End Get
		Set(ByVal Value As Double)
			dblPressureEvaporatorInlet = Value
		End Set
	End Property
	Public Property SaturationEvaporatorInlet() As Double
		Get
			Return dblSaturationEvaporatorInlet
		End Get
		Set(ByVal Value As Double)
			dblSaturationEvaporatorInlet = Value
		End Set
	End Property
	Public Property LiquidTempEvaporatorInlet() As Double
		Get
			Return dblLiquidTempEvaporatorInlet
		End Get
		Set(ByVal Value As Double)
			dblLiquidTempEvaporatorInlet = Value
		End Set
	End Property
	Public Property SubcoolingEvaporatorInlet() As Double
		Get
			Return dblSubcoolingEvaporatorInlet
		End Get
		Set(ByVal Value As Double)
			dblSubcoolingEvaporatorInlet = Value
		End Set
	End Property
	Public Property EnthalpyEvaporatorInlet() As Double
		Get
			Return dblEnthalpyEvaporatorInlet
		End Get
		Set(ByVal Value As Double)
			dblEnthalpyEvaporatorInlet = Value
		End Set
	End Property

	''' <summary>
	''' The evaporator-outlet group uses a temperature and a superheat where the liquid-side groups
	''' use liquid temperature and subcooling, and it ends with its own flow rate.
	''' </summary>
	Public Property PressureEvaporatorOutlet() As Double
		Get
			Return dblPressureEvaporatorOutlet
		End Get
		Set(ByVal Value As Double)
			dblPressureEvaporatorOutlet = Value
		End Set
	End Property
	Public Property SaturationEvaporatorOutlet() As Double
		Get
			Return dblSaturationEvaporatorOutlet
		End Get
		Set(ByVal Value As Double)
			dblSaturationEvaporatorOutlet = Value
		End Set
	End Property
	Public Property TemperatureEvaporatorOutlet() As Double
		Get
			Return dblTemperatureEvaporatorOutlet
		End Get
		Set(ByVal Value As Double)
			dblTemperatureEvaporatorOutlet = Value
		End Set
	End Property
	Public Property SuperHeatEvaporatorOutlet() As Double
		Get
			Return dblSuperHeatEvaporatorOutlet
		End Get
		Set(ByVal Value As Double)
			dblSuperHeatEvaporatorOutlet = Value
		End Set
	End Property
	Public Property EnthalpyEvaporatorOutlet() As Double
		Get
			Return dblEnthalpyEvaporatorOutlet
		End Get
		Set(ByVal Value As Double)
			dblEnthalpyEvaporatorOutlet = Value
		End Set
	End Property
	Public Property RefFlowRateEvaporatorOutlet() As Double
		Get
			Return dblRefFlowRateEvaporatorOutlet
		End Get
		Set(ByVal Value As Double)
			dblRefFlowRateEvaporatorOutlet = Value
		End Set
	End Property

	''' <summary>
	''' The compressor-inlet group calls its temperature ReturnGasCompressorInlet; like the other
	''' groups it keeps pressure, saturation, superheat, enthalpy and flow rate as unrelated stored
	''' values.
	''' </summary>
	Public Property PressureCompressorInlet() As Double
		Get
			Return dblPressureCompressorInlet
		End Get
		Set(ByVal Value As Double)
			dblPressureCompressorInlet = Value
		End Set
	End Property
	Public Property SaturationCompressorInlet() As Double
		Get
			Return dblSaturationCompressorInlet
		End Get
		Set(ByVal Value As Double)
			dblSaturationCompressorInlet = Value
		End Set
	End Property
	Public Property ReturnGasCompressorInlet() As Double
		Get
			Return dblReturnGasCompressorInlet
		End Get
		Set(ByVal Value As Double)
			dblReturnGasCompressorInlet = Value
		End Set
	End Property
	Public Property SuperHeatCompressorInlet() As Double
		Get
			Return dblSuperHeatCompressorInlet
		End Get
		Set(ByVal Value As Double)
			dblSuperHeatCompressorInlet = Value
		End Set
	End Property
	Public Property EnthalpyCompressorInlet() As Double
		Get
			Return dblEnthalpyCompressorInlet
		End Get
		Set(ByVal Value As Double)
			dblEnthalpyCompressorInlet = Value
		End Set
	End Property
	Public Property RefFlowRateCompressorInlet() As Double
		Get
			Return dblRefFlowRateCompressorInlet
		End Get
		Set(ByVal Value As Double)
			dblRefFlowRateCompressorInlet = Value
		End Set
	End Property

	''' <summary>
	''' The economizer-inlet group is the only one with a load value (LoadEconomizerInlet),
	''' alongside pressure, saturation, temperature, superheat, enthalpy and flow rate.
	''' </summary>
	Public Property PressureEconomizerInlet() As Double
		Get
			Return dblPressureEconomizerInlet
		End Get
		Set(ByVal Value As Double)
			dblPressureEconomizerInlet = Value
		End Set
	End Property
	Public Property SaturationEconomizerInlet() As Double
		Get
			Return dblSaturationEconomizerInlet
		End Get
		Set(ByVal Value As Double)
			dblSaturationEconomizerInlet = Value
		End Set
	End Property
	Public Property TemperatureEconomizerInlet() As Double
		Get
			Return dblTemperatureEconomizerInlet
		End Get
		Set(ByVal Value As Double)
			dblTemperatureEconomizerInlet = Value
		End Set
	End Property
	Public Property SuperHeatEconomizerInlet() As Double
		Get
			Return dblSuperHeatEconomizerInlet
		End Get
		Set(ByVal Value As Double)
			dblSuperHeatEconomizerInlet = Value
		End Set
	End Property
	Public Property EnthalpyEconomizerInlet() As Double
		Get
			Return dblEnthalpyEconomizerInlet
		End Get
		Set(ByVal Value As Double)
			dblEnthalpyEconomizerInlet = Value
		End Set
	End Property
	Public Property LoadEconomizerInlet() As Double
		Get
			Return dblLoadEconomizerInlet
		End Get
		Set(ByVal Value As Double)
			dblLoadEconomizerInlet = Value
		End Set
	End Property
	Public Property RefFlowRateEconomizerInlet() As Double
		Get
			Return dblRefFlowRateEconomizerInlet
		End Get
		Set(ByVal Value As Double)
			dblRefFlowRateEconomizerInlet = Value
		End Set
	End Property
	''' <summary>
	''' From here on the properties hold results instead of port states: capacities, heat rejection,
	''' fan powers and EER values.
	''' </summary>
	Public Property CompressorCapacity() As Double
		Get
			Return dblCompressorCapacity
		End Get
		Set(ByVal Value As Double)
			dblCompressorCapacity = Value
		End Set
	End Property
	Public Property SystemCapacity() As Double
		Get
			Return dblSystemCapacity
		End Get
		Set(ByVal Value As Double)
			dblSystemCapacity = Value
		End Set
	End Property
	Public Property CondenserHeatRejection() As Double
		Get
			Return dblCondenserHeatRejection
		End Get
		Set(ByVal Value As Double)
			dblCondenserHeatRejection = Value
		End Set
	End Property
	Public Property CompressorFanPower() As Double
		Get
			Return dblCompressorFanPower
		End Get
		Set(ByVal Value As Double)
			dblCompressorFanPower = Value
		End Set
	End Property
	Public Property EvaporatorFanPower() As Double
		Get
			Return dblEvaporatorFanPower
		End Get
		Set(ByVal Value As Double)
			dblEvaporatorFanPower = Value
		End Set
	End Property
	Public Property CondenserFanPower() As Double
		Get
			Return dblCondenserFanPower
		End Get
		Set(ByVal Value As Double)
			dblCondenserFanPower = Value
		End Set
	End Property
	''' <summary>
	''' This value is stored, not summed: if a caller sets the three fan powers to 100, 200 and 300
	''' and never sets this property, it still reads 0.
	''' </summary>
	Public Property TotalFanPower() As Double
		Get
			Return dblTotalFanPower
		End Get
		Set(ByVal Value As Double)
			dblTotalFanPower = Value
		End Set
	End Property
	''' <summary>
	''' CompressorEER and SystemEER are likewise stored as given; neither is worked out from a
	''' capacity and a power here, so each stays 0 until assigned.
	''' </summary>
	Public Property CompressorEER() As Double
		Get
			Return dblCompressorEER
		End Get
		Set(ByVal Value As Double)
			dblCompressorEER = Value
		End Set
	End Property
	Public Property SystemEER() As Double
		Get
			Return dblSystemEER
		End Get
		Set(ByVal Value As Double)
			dblSystemEER = Value
		End Set
	End Property
	''' <summary>
	''' Two enthalpy values for a standard condenser-inlet state, one vapor and one liquid, kept
	''' apart from the actual EnthalpyCondenserInlet above.
	''' </summary>
	Public Property EnthalpyatStandardCondenserInletVapor() As Double
		Get
			Return dblEnthalpyatStandardCondenserInletVapor
		End Get
		Set(ByVal Value As Double)
			dblEnthalpyatStandardCondenserInletVapor = Value
		End Set
	End Property
	Public Property EnthalpyatStandardCondenserInletLiquid() As Double
		Get
			Return dblEnthalpyatStandardCondenserInletLiquid
		End Get
		Set(ByVal Value As Double)
			dblEnthalpyatStandardCondenserInletLiquid = Value
		End Set
	End Property

	''' <summary>
	''' A value type nested in the class and referenced as clsSeldalixSystemReport.TmyOutputs.
	''' Fields declared with Dim in a Structure are Public, and assigning an instance copies all
	''' nine fields, so changing the copy leaves the original as it was. ResultCode is a Single
	''' while the other eight are Double, and no member of this class holds a TmyOutputs.
	''' </summary>
	Structure TmyOutputs
		Dim Capacity As Double
		Dim Power As Double
		Dim Current As Double
		Dim Mdot As Double
		Dim EER As Double
		Dim Ps As Double
		Dim Pc As Double
		Dim EvapCap As Double
		Dim ResultCode As Single
	End Structure

	Private _dblIsentropicEffciency As Double
	Private _HXPartNumber As String
	Private _IdealEnthalpy_Hi As Double
	Private _ActualEnthalpyChange_Ha As Double
	Private _ActualEnthalpyAtCompressorExit_Hcga As Double
	Private _DischargeTempAtCompressorExit_Tdisc As Double
	''' <summary>
	''' Kept as text, not a number, so numeric use means parsing it, which on a thread set to en-US
	''' by the constructor expects a period as decimal separator.
	''' </summary>
	Private _OverDesignCapacity As String

	Public Property IsentropicEffciency() As Double
		Get
			Return _dblIsentropicEffciency
		End Get
		Set(ByVal value As Double)
			_dblIsentropicEffciency = value
		End Set
	End Property

	''' <summary>
	''' Returns Nothing until assigned, as does OverDesignCapacity.
	''' </summary>
	Public Property HXPartNumber() As String
		Get
			Return _HXPartNumber
		End Get
		Set(ByVal value As String)
			_HXPartNumber = value
		End Set
	End Property

	''' <summary>
	''' IdealEnthalpy_Hi, ActualEnthalpyChange_Ha, ActualEnthalpyAtCompressorExit_Hcga and
	''' DischargeTempAtCompressorExit_Tdisc are separate stored values; setting IsentropicEffciency
	''' recomputes none of them, and setting them leaves it unchanged.
	''' </summary>
	Public Property IdealEnthalpy_Hi() As Double
		Get
			Return _IdealEnthalpy_Hi
		End Get
		Set(ByVal value As Double)
			_IdealEnthalpy_Hi = value
		End Set
	End Property

	Public Property ActualEnthalpyChange_Ha() As Double
		Get
			Return _ActualEnthalpyChange_Ha
		End Get
		Set(ByVal value As Double)
			_ActualEnthalpyChange_Ha = value
		End Set
	End Property

	Public Property ActualEnthalpyAtCompressorExit_Hcga() As Double
		Get
			Return _ActualEnthalpyAtCompressorExit_Hcga
		End Get
		Set(ByVal value As Double)
			_ActualEnthalpyAtCompressorExit_Hcga = value
		End Set
	End Property

	Public Property DischargeTempAtCompressorExit_Tdisc() As Double
		Get
			Return _DischargeTempAtCompressorExit_Tdisc
		End Get
		Set(ByVal value As Double)
			_DischargeTempAtCompressorExit_Tdisc = value
		End Set
	End Property

	Public Property OverDesignCapacity() As String
		Get
			Return _OverDesignCapacity
		End Get
		Set(ByVal value As String)
			_OverDesignCapacity = value
		End Set
	End Property

End Class

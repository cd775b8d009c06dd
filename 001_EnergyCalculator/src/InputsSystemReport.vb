Imports System.Globalization

''' <summary>
''' Data holder for report inputs. Every field is public and set directly by callers without
''' validation.
''' </summary>
Public Class InputsSystemReport
    ''' <summary>
    ''' INT_Constant is a compile-time constant of the class, read as
    ''' InputsSystemReport.INT_Constant without needing an instance.
    ''' </summary>
    Public Const INT_Constant As Integer = 10
    ''' <summary>
    ''' Every String field starts as Nothing, not an empty string, until a caller assigns it, so
    ''' code reading a field that was never set must handle Nothing.
    ''' </summary>
    Public RatingRefNo As String
    Public Model As String
    Public PubCode As String
    Public PubCodeFile As String
    Public PubPerfNo As String
    Public ProdType As String
    Public Application As String
    Public ApprVoltageCodes As String
    Public Refrigerant As String
    Public ConstSuperHeat As String
    Public ConstRG As String
    Public DemCool As String
    Public Booster As String
    Public TwoStg As String
    Public TwoStgwSC As String
    Public MidDew As String
    Public CapacityCoeff As String
    Public PowerCoeff As String
    Public CurrentCoeff As String
    Public MFCoeff As String
    Public EnvString As String
    Public RestrictEnvString As String
    Public CFH As String
    Public EconBaseRRNo As String
    Public UseVoltCode As String
    Public ReportAtrributeScroll As String

    Public ReportAttributeVoltCode As String
    Public ReportAttributeRefirgerant As String
    Public Template As String

    Public ReportHeaderReturnGas As String
    Public ReportHeaderSubcooling As String
    Public ReportHeaderAmbient As String
    Public ReportFooterCode As String
    Public ReportFooterRatingRefNo As String
    Public ReportFooterNoteLine1 As String
    Public ReportFooterNoteLine2 As String
    Public EnvRestrictNotes As String
    Public EconomizerSettings As String
    Public RT_Template As String
    ''' <summary>
    ''' RoundingMethod starts at 0 until a caller assigns it.
    ''' </summary>
    Public RoundingMethod As Integer
    Public NominalVoltage As String
    ''' <summary>
    ''' The Decimal fields start at 0 until assigned, so an unset value such as MaxCond cannot be
    ''' told apart from one deliberately set to 0.
    ''' </summary>
    Public TestedVolts As Decimal
    Public Frequency As Decimal
    Public Phase As Decimal
    Public Subcool As Decimal
    Public SC_File As Decimal
    Public EvapSuperHeat As Decimal
    Public CompSuperheat As Decimal
    Public SH_File As Decimal
    Public ReturnGasTemp As Decimal
    Public RG_File As Decimal
    Public MinCond As Decimal
    Public MaxCond As Decimal
    Public MinEvap As Decimal
    Public MaxEvap As Decimal
    Public Ambient As Decimal
    Public Accuracy As Decimal
    Public CondenserSubcool As Decimal
    Public EconomizerTD As Decimal
    Public EconomizerSuperheat As Decimal
    Public EconCondenserSubcool As Decimal
    ''' <summary>
    ''' Both flags start False until a caller sets them.
    ''' </summary>
    Public EVIFlag As Boolean
    Public EnvRestrictFlag As Boolean
  ''' <summary>
  ''' The culture change applies only to the thread that runs this constructor and stays in effect
  ''' after the object is discarded, so building an instance on a worker thread leaves other
  ''' threads' cultures as they were.
  ''' </summary>
  Sub New()
    Try
      ' As in clsDischargeTemperature, constructing this sets the current thread's culture to
      ' en-US. Number formatting and parsing on that thread then use "." decimals, and a failure
      ' to set it is ignored.
      Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture("en-US")
    Catch ex As Exception
      Dim str As String = ""
    End Try
  End Sub
End Class

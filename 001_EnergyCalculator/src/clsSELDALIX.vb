' Sizes plate heat exchangers through an external program. Calculate first derives an inlet
' quality with objPerfDll, then CreateInputFile writes all inputs as one comma-separated line,
' RunSELDALIX runs the program and blocks until it exits, and ReadOutputFile parses its CSV into
' an Outputs array. These steps must run in that order, and the old output file is deleted before
' the run so that a run producing nothing cannot return an earlier run's results. The shared
' HxCount carries the last result index across calls and instances. Errors other than malformed
' output lines reach the caller.
#Region " Imports"

Imports CommonUtility.clsCommonUtility
Imports System.IO

#End Region

''' <summary>
''' Picks plate heat exchangers by writing a one-line input file, running RunSELDALIX.exe and reading
''' back its result rows. All file names are relative, so they resolve against the current working
''' directory.
''' </summary>
Public Class clsSELDALIX
    ''' <summary>
    ''' This is shared by all instances, so Calculate calls from any instance overwrite the same
    ''' value; it holds the highest result index, capped at 9.
    ''' </summary>
    Public Shared HxCount As Int32
     Private SeldalixInputFileName As String = "SELDALIXInput.daT", SeldalixOutputFileName As String = "SELDALIXOutput.csv"

#Region "Public structures"
   ''' <summary>
   ''' CreateInputFile writes these fields in exactly this declaration order, so the program's
   ''' column layout depends on it; Calculate overwrites HeatExInletQuality and IsUpstreamExtraction
   ''' before the file is written.
   ''' </summary>
   Public Structure Inputs
        Dim CondTemp As Single
        Dim HeatExSuperHeat As Single
        Dim EvaporatorMassFlow As Single
        Dim HeatExDewPoint As Single
        ''' <summary>
        ''' CounterCurrent is written as the text True or False, whereas IsMetric and
        ''' IsUpstreamExtraction are written as 0 or 1.
        ''' </summary>
        Dim CounterCurrent As Boolean
        Dim MaxEvapPresDrop As Single
        Dim MaxLiquidPresDrop As Single
        Dim CondSubcool As Single
        Dim DesiredSubcool As Single
        ''' <summary>
        ''' A refrigerant name that contains a comma would shift every following column in the input
        ''' line.
        ''' </summary>
        Dim Refrigerant As String
        Dim HeatExInletQuality As Single
        Dim EvapTemp As Double
        Dim InjMassFlow As Double
        Dim IsMetric As Boolean
        Dim IsUpstreamExtraction As Boolean
    End Structure
    ''' <summary>
    ''' Each element holds one exchanger row of the output CSV, filled from columns 0 to 16 in field
    ''' order; an element with no row keeps default values, so its hasResult is False and its
    ''' strings are Nothing.
    ''' </summary>
    Public Structure Outputs
        Dim ExchangerName As String
        Dim HeatLoad As String
        Dim HeatExInletTemp As Single
        Dim HeatExOutletTemp As Single
        Dim HeatExMassFlow As Single
        Dim HeatExPresDrop As Single
        Dim HeatExTemp As Single
        Dim LiquidInletTemp As Single
        Dim LiquidOutletTemp As Single
        Dim LiquidMassFlow As Single
        Dim LiquidPresDrop As Single
        Dim Warnings As String
        Dim Plates As Int32
        Dim ParallelUnits As Int32
        Dim Dimensions As String
        Dim ConnSizeType As String
        Dim hasResult As Boolean
    End Structure
#End Region
    ''' <summary>
    ''' The en-US culture gives the numbers concatenated into the input file a period as decimal
    ''' separator, and makes the implicit text-to-number conversions in ReadOutputFile parse them
    ''' the same way, as long as those calls run on this thread.
    ''' </summary>
    Public Sub New()
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim strError As String = ""
        End Try
    End Sub

#Region "Private subs (initiate and delete seldalix input and output files)"
    Private Sub InitiateSELDALIX()
        Try
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "Public subs (shared methods)"
    ''' <summary>
    ''' Both parameters are ByRef: the caller's Inputs come back with HeatExInletQuality and
    ''' IsUpstreamExtraction replaced, and OutputArray is replaced by a new ten-element array.
    ''' </summary>
    Public Sub Calculate(ByRef InputArray As clsSELDALIX.Inputs, ByRef OutputArray As clsSELDALIX.Outputs())
        Try
            Dim Presssure, Enthalpy, quality As Double
            ' Quality is found from the bubble pressure at EvapTemp and the liquid enthalpy at
            ' DesiredSubcool, and it replaces any quality the caller supplied.
            Presssure = objPerfDll.P_Bubble_(InputArray.Refrigerant, InputArray.EvapTemp)
            Enthalpy = objPerfDll.Enthalpy_L_(InputArray.Refrigerant, InputArray.DesiredSubcool)
            quality = objPerfDll.Quality(Presssure, Enthalpy, InputArray.Refrigerant)
            InputArray.HeatExInletQuality = quality
            ' The flag is taken from the unqualified IsUpstreamExtraction in scope, not from the
            ' value already held in InputArray.
            If IsUpstreamExtraction Then
                InputArray.IsUpstreamExtraction = True
            Else
                InputArray.IsUpstreamExtraction = False
            End If

            CreateInputFile(InputArray)
            If File.Exists(SeldalixOutputFileName) Then
                File.Delete(SeldalixOutputFileName)
            End If
            RunSELDALIX()
            OutputArray = ReadOutputFile(SeldalixOutputFileName)
            ' ReadOutputFile always returns ten elements, so this is 9 after every successful
            ' call, even when fewer rows were read.
            HxCount = OutputArray.Length - 1
            If HxCount > 9 Then
                HxCount = 9
            End If


        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Deleting first and then opening in append mode leaves the file holding only this call's
    ''' single line.
    ''' </summary>
    Public Sub CreateInputFile(ByVal objInputEntity As clsSELDALIX.Inputs)
        '*** Making a use of a stream Writer object
        Try
            If File.Exists(SeldalixInputFileName) Then
                File.Delete(SeldalixInputFileName)
            End If
            Dim objWriter As StreamWriter
            '*** Create a new text file or open one if already present
            objWriter = New StreamWriter(SeldalixInputFileName, True)

            '*** Write a line to the file
            objWriter.WriteLine(objInputEntity.CondTemp & "," & objInputEntity.HeatExSuperHeat & "," & objInputEntity.EvaporatorMassFlow & "," & objInputEntity.HeatExDewPoint & "," & objInputEntity.CounterCurrent & "," & objInputEntity.MaxEvapPresDrop & "," & objInputEntity.MaxLiquidPresDrop & "," & objInputEntity.CondSubcool & "," & objInputEntity.DesiredSubcool & "," & objInputEntity.Refrigerant & "," & objInputEntity.HeatExInletQuality & "," & objInputEntity.EvapTemp & "," & objInputEntity.InjMassFlow & "," & Convert.ToByte(objInputEntity.IsMetric) & "," & Convert.ToByte(objInputEntity.IsUpstreamExtraction))
            '*** Tidy up
            objWriter.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' WaitForExit has no timeout, so the calling thread blocks for as long as the program runs;
    ''' the exit code is not read, so success is judged only by whether the output file appears.
    ''' </summary>
    Private Sub RunSELDALIX()
        Try
            Dim prc As New Process
            prc.StartInfo.FileName = "RunSELDALIX.exe"
            prc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            prc.StartInfo.CreateNoWindow = False
            prc.Start()
            prc.WaitForExit()
            prc.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    Private Function ReadOutputFile(ByVal FileName As String) As clsSELDALIX.Outputs()
        Dim OutputArray(9) As clsSELDALIX.Outputs
        Try
            If File.Exists(FileName) Then
                Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FileName)
                    MyReader.TextFieldType = FileIO.FieldType.Delimited
                    MyReader.Delimiters = New String() {","}
                    ' The first line is read and discarded as a header.
                    MyReader.ReadLine()
                    Dim i As Integer = 0
                    ' At most ten data rows are read, and any further rows are ignored.
                    While Not MyReader.EndOfData AndAlso i < OutputArray.Length
                        Try
                            Dim line = MyReader.ReadFields()
                            ' A first field that does not start with B is treated as an error
                            ' message from the program; this exception is not a
                            ' MalformedLineException, so the inner handler does not catch it, and
                            ' it ends the read and reaches the caller.
                            If Not line(0).StartsWith("B") Then
                                Throw New Exception(line(0))
                            End If
                            ' Text fields become Single, Int32 and Boolean through VB's implicit
                            ' conversions under the current culture; a non-numeric field or a row
                            ' with fewer than 17 fields throws and ends the whole read.
                            OutputArray(i).ExchangerName = line(0)
                            OutputArray(i).HeatLoad = line(1)
                            OutputArray(i).HeatExInletTemp = line(2)
                            OutputArray(i).HeatExOutletTemp = line(3)
                            OutputArray(i).HeatExMassFlow = line(4)
                            OutputArray(i).HeatExPresDrop = line(5)
                            OutputArray(i).HeatExTemp = line(6)
                            OutputArray(i).LiquidInletTemp = line(7)
                            OutputArray(i).LiquidOutletTemp = line(8)
                            OutputArray(i).LiquidMassFlow = line(9)
                            OutputArray(i).LiquidPresDrop = line(10)
                            OutputArray(i).Warnings = line(11)
                            OutputArray(i).Plates = line(12)
                            OutputArray(i).ParallelUnits = line(13)
                            OutputArray(i).Dimensions = line(14)
                            OutputArray(i).ConnSizeType = line(15)
                            OutputArray(i).hasResult = line(16)
                            ' The index advances only after a whole row succeeds, so a malformed
                            ' line that is skipped leaves no gap in the array.
                            i = i + 1
                        Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException

                        End Try
                    End While
                End Using
            Else
                Throw New Exception("No matching SELDALIX HX information found")
            End If
            Return OutputArray
        Catch ex As Exception
            Throw ex
        End Try
    End Function


#End Region

End Class

' Works out a rating point for one model row. CalculateCapacityEER reads the model, refrigerant
' and rating-table coefficients from the first row of a DataTable. It derives return gas
' temperature and superheat, looks up refrigerant pressures, enthalpies and specific volume
' through objPerfDll, and passes them to CalcCustCap_FE to get capacity, power and their ratios as
' strings. GetData fills the shared InputData record with return gas, superheat, subcooling and
' economizer settings, taken from file fields, from GlobalPerfConditions or from fixed defaults.
' Both methods read ReturnGasTemp and the suction settings from GlobalPerfConditions.
' CalculateCapacityEER turns objPerfDll's MetricUnits off for metric users and restores the
' earlier flag in its Finally block.
#Region "PerformanceData"

Partial Public Class PerformanceData

#Region " Get Capacity and EER "

    ''' <summary>
    ''' Returns a five-item String array; the function has no As clause, so callers receive it as
    ''' Object. Item 0 is capacity and item 1 is power. Item 2 is element 9 of the CalcCustCap_FE
    ''' result, item 3 is capacity over power, and item 4 is item 2 divided by item 3. Only row 0 of
    ''' dtInput is read, so an empty table throws at the first Rows(0) access.
    ''' </summary>
    Public Function CalculateCapacityEER(ByVal dtInput As DataTable, PerfConditions As PerformanceData.PerformanceConditions)
        Dim FinalArray(4) As String

        PerfConditions.Model = dtInput.Rows(0).Item("FC_Model").ToString
        PerfConditions.ModelType = dtInput.Rows(0).Item("Type").ToString
        PerfConditions.RatingRefNo = dtInput.Rows(0).Item("FC_RatingRefNo").ToString

        Dim CapacityCond(9) As Double
        Dim tmpCol As String
        Dim tmpIdx1 As Integer

        Dim Z As String
        Dim RatingRefNumber As String
        Dim ReturnGasTemp As Double
        Dim SuctionSuperheat As String
        Dim SuctionSuperheatTemp As Double
        Dim EvapSuperheat As Double
        Dim Tcd As Double   'Subcooling Temp
        Dim Ted As Double   'evap
        Dim PressCon As Double
        Dim PressEvap As Double
        Dim RefType As String
        Dim Frequency As String
        Dim Hi, HI1, VI, Hig As Double
        Dim LiquidTemp As Double
        Dim VflasCond(9), WflasEvap(9), Mflas(9) As Double
        Dim RetTable() As Double
        Dim cur_string As String
        Dim Cur_column As DataColumn
        ' Captured before the Try so the Finally block can put MetricUnits back to this value
        ' after the metric branch below switches it off.
        Dim blnMetricUnits As Boolean = CommonUtility.clsCommonUtility.objPerfDll.MetricUnits

        Try

            Z = ""
            RatingRefNumber = ""
            ReturnGasTemp = 0
            SuctionSuperheat = ""
            SuctionSuperheatTemp = 0
            EvapSuperheat = 0

            ' Both IsCompressor branches apply the same rule, and Format rounds each derived value
            ' to one decimal. For a rated condition, GlobalPerfConditions.ReturnGasTemp is the
            ' return gas temperature and the superheat is derived from it. Otherwise the same
            ' field is read as a superheat and the return gas temperature is derived. Example with
            ' Te 20: rated, a global 65 gives superheat 45.0; not rated, a global 20 gives return
            ' gas 40.0.
            If GlobalPerfConditions.IsCompressor = True Then
                If PerfConditions.Condition = enumCondition.Rated Then
                    'return gas temp       
                    ReturnGasTemp = GlobalPerfConditions.ReturnGasTemp
                    'Suction superheat Temp
                    SuctionSuperheatTemp = Format((Val(ReturnGasTemp) - PerfConditions.Te), "0.0")
                    EvapSuperheat = SuctionSuperheatTemp
                    SuctionSuperheat = "RG"
                Else
                    EvapSuperheat = GlobalPerfConditions.ReturnGasTemp
                    ReturnGasTemp = Format((Val(PerfConditions.Te) + EvapSuperheat), "0.0")
                    SuctionSuperheatTemp = EvapSuperheat
                    SuctionSuperheat = "SH"
                End If

            ElseIf GlobalPerfConditions.IsCompressor = False Then
                If PerfConditions.Condition = enumCondition.Rated Then
                    'return gas temp       
                    ReturnGasTemp = GlobalPerfConditions.ReturnGasTemp
                    'Suction superheat Temp
                    SuctionSuperheatTemp = Format((Val(ReturnGasTemp) - PerfConditions.Te), "0.0")
                    EvapSuperheat = SuctionSuperheatTemp
                    SuctionSuperheat = "RG"
                Else
                    EvapSuperheat = GlobalPerfConditions.ReturnGasTemp
                    ReturnGasTemp = Format((Val(PerfConditions.Te) + EvapSuperheat), "0.0")
                    SuctionSuperheatTemp = EvapSuperheat
                    SuctionSuperheat = "SH"
                End If
            End If

            ' CalcCustCap_FE evaluates the rating polynomials in F and IP units, so a metric caller's
            ' temperatures and differences go to F and the properties are taken with MetricUnits off
            ' until the end; UseMetric still brings the results back in the user's units.
            Dim TeF As Double = PerfConditions.Te, TcF As Double = PerfConditions.Tc, SubcoolF As Double = PerfConditions.SubcoolingTemp
            ' Absolute temperatures and temperature differences use separate conversions, since a
            ' difference carries no offset. Each conversion here passes 0 as the last argument to
            ' take the metric value to F.
            If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Metric Then
                TeF = CommonUtility.UnitConversion.UnitConvert(TeF, CommonUtility.UConversion.Temperature, 0)
                TcF = CommonUtility.UnitConversion.UnitConvert(TcF, CommonUtility.UConversion.Temperature, 0)
                SubcoolF = CommonUtility.UnitConversion.UnitConvert(SubcoolF, CommonUtility.UConversion.TemperatureDifference, 0)
                ReturnGasTemp = CommonUtility.UnitConversion.UnitConvert(ReturnGasTemp, CommonUtility.UConversion.Temperature, 0)
                EvapSuperheat = CommonUtility.UnitConversion.UnitConvert(EvapSuperheat, CommonUtility.UConversion.TemperatureDifference, 0)
                CommonUtility.clsCommonUtility.objPerfDll.MetricUnits = False
            End If
            RefType = dtInput.Rows(0).Item("FC_Refrigerant").ToString
            Frequency = dtInput.Rows(0).Item("FC_frequency").ToString

            ' These are the rating table's subcooling and return gas reference values. They are
            ' read as text and converted with CDbl, so a blank or non-numeric cell throws; the
            ' Finally block still restores MetricUnits.
            Tcd = CDbl(dtInput.Rows(0).Item("RT_subcool").ToString)
            Ted = CDbl(dtInput.Rows(0).Item("RT_ReturnGasTemp").ToString)
            '**********LINE 1 END HEAR********

            '*************LINE 2 START HERE *****************
            '  CapacityCond

            For Each Cur_column In dtInput.Columns
                cur_string = Cur_column.ColumnName
                ' Picks up coefficient columns named like RT_C3. The letter after the first
                ' underscore chooses the array (C, W, A or M) and the next digit is the index, so
                ' RT_C3 lands in CapacityCond(3). Each array covers indices 0 to 9. Other letters
                ' are ignored, and a non-digit in the last place makes CInt throw. Longer names
                ' such as RT_subcool fail the length test.
                If cur_string.Length = 5 And cur_string.IndexOf("RT_") >= 0 Then
                    tmpCol = cur_string.Substring(cur_string.IndexOf("_") + 1, 1)
                    tmpIdx1 = CInt(cur_string.Substring(cur_string.IndexOf("_") + 2, 1))
                    Select Case tmpCol
                        Case "C"
                            CapacityCond(tmpIdx1) = dtInput.Rows(0).Item(cur_string)
                        Case "W"
                            WflasEvap(tmpIdx1) = dtInput.Rows(0).Item(cur_string)
                        Case "A"
                            VflasCond(tmpIdx1) = dtInput.Rows(0).Item(cur_string)
                        Case "M"
                            Mflas(tmpIdx1) = dtInput.Rows(0).Item(cur_string)
                    End Select
                End If
            Next


            '**********LINE2 END HERE**********

            '*************LINE 3 START HERE*****************
            PressCon = CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(RefType.Split("-"c).GetValue(0).ToString, TcF)

            ' Every property call passes the refrigerant text up to its first hyphen, so ABC-1
            ' becomes ABC. PressCon above is the dew pressure at the condensing temperature and
            ' this is the dew pressure at the evaporating temperature, both taken from the F
            ' inputs.
            PressEvap = CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(RefType.Split("-"c).GetValue(0).ToString, TeF)

            ' Vapour enthalpy at the return gas temperature and the evaporating pressure; VI below
            ' is the specific volume at the same state.
            Hi = CommonUtility.clsCommonUtility.objPerfDll.Enthalpy_V_(RefType.Split("-"c).GetValue(0).ToString, ReturnGasTemp, PressEvap) 'Enthalpy condition

            ' Liquid temperature is condensing temperature minus subcooling. For example, Tc 120 F
            ' with 10 F subcooling gives 110 F, and Hig is the liquid enthalpy there.
            LiquidTemp = Val(TcF - SubcoolF)

            Hig = CommonUtility.clsCommonUtility.objPerfDll.Enthalpy_L_(RefType.Split("-"c).GetValue(0).ToString, LiquidTemp) 'Liquid Enhalpy Condition

            VI = CommonUtility.clsCommonUtility.objPerfDll.Vapor_Vol_(RefType.Split("-"c).GetValue(0).ToString, ReturnGasTemp, PressEvap) 'Specific Volume

            ' Vapour enthalpy at the useful superheat: Te plus the superheat, at the evaporating pressure.
            HI1 = CommonUtility.clsCommonUtility.objPerfDll.Enthalpy_V_(RefType.Split("-"c).GetValue(0).ToString, Val(TeF + EvapSuperheat), PressEvap) ' Enthalpy at the useful superheat

            ' Receives the F-based temperatures, the table reference points Tcd and Ted, the C and
            ' W coefficient arrays and the properties computed above. UseMetric and the user
            ' capacity and mass-flow units decide the units of the results. Elements 1, 2 and 9 of
            ' the returned array are used below.
            RetTable = CommonUtility.clsCommonUtility.objPerfDll.CalcCustCap_FE(RefType.Split("-"c).GetValue(0).ToString, TeF, TcF,
                                                                                ReturnGasTemp, SubcoolF,
                                                                                 0, 0, "A", Frequency, Tcd, Ted,
                                                                                 CapacityCond, WflasEvap, CommonUtility.clsCommonUtility.UseMetric, CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow,
                                                                                EvapSuperheat, PressCon, PressEvap, Hi, Hig, VI, HI1, 0, "", 0)
            'This Function Calcuate the Capacity And Power from Cost Rating Tables
            'Cap,Power,TotPower,COP


            FinalArray(0) = RetTable(1)
            FinalArray(1) = RetTable(2)

            ' FinalArray holds strings, so the division converts the stored text back to Double
            ' before COPRound rounds it to one place. For example, 12000 and 1000 give 12 before
            ' rounding. A zero power yields infinity or NaN from Double division rather than an
            ' exception.
            FinalArray(3) = CommonUtility.clsCommonUtility.objPerfDll.COPRound(FinalArray(0) / FinalArray(1), 1)

            FinalArray(2) = RetTable(9)
            ' Depends on item 3 already being set, since item 4 divides element 9 of the result by
            ' the capacity/power ratio.
            FinalArray(4) = CommonUtility.clsCommonUtility.objPerfDll.COPRound(FinalArray(2) / FinalArray(3), 1)

        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on success and on failure, so an exception does not leave objPerfDll with
            ' MetricUnits switched off.
            CommonUtility.clsCommonUtility.objPerfDll.MetricUnits = blnMetricUnits
        End Try
        Return FinalArray

    End Function
#End Region

    ''' <summary>
    ''' An exception ends this method and is rethrown to the caller. InputData fields set before the
    ''' failure keep their new values.
    ''' </summary>
    Private Sub GetData(ByVal dtInput As DataTable)
        Dim ReturnGasTemp, SuctionSuperheatTemp As Double
        Dim Z As String
        Dim Y As String
        Try
            SuctionSuperheatTemp = 0
            ReturnGasTemp = 0
            Z = ""
            Y = ""
            Y = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, "E", "S")

            ' With default suction settings, values come from the file fields RG_File, SH_File and
            ' SC_File, which are held in F and converted for metric users. Any other setting
            ' copies the global conditions without conversion.
            If GlobalPerfConditions.SuctionCondition = enumSuctionCondition.DefaultSettings Then
                ' ConstRG starting with y or Y after trimming means a constant return gas
                ' temperature. Return gas is RG_File, and CompSuperheat is return gas minus Te,
                ' rounded to one decimal. IIf evaluates both arms, so UnitConvert runs even for
                ' English units.
                If InputData.ConstRG.Trim.ToLower.StartsWith("y") Then
                    InputData.ReturnGasTemp = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, InputData.RG_File, CommonUtility.UnitConversion.UnitConvert(InputData.RG_File, CommonUtility.UConversion.TEMP_F_C, 1))
                    'return gas temp       
                    InputData.CompSuperheat = Format((Val(InputData.ReturnGasTemp) - GlobalPerfConditions.Te), "0.0")

                    InputData.EvapSuperHeat = GlobalPerfConditions.EvapSuperheat

                    InputData.Subcool = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, Format(InputData.SC_File, "0.0"), CommonUtility.UnitConversion.UnitConvert(Format(InputData.SC_File, "0.0"), CommonUtility.UConversion.TEMPDIFF_F_C, 1))
                Else
                    ' Here SH_File is a superheat difference, converted as a difference and stored
                    ' in ReturnGasTemp, while CompSuperheat gets Te plus that value. For example,
                    ' Te 20 and SH_File 20 give ReturnGasTemp 20 and CompSuperheat 40.0.
                    InputData.ReturnGasTemp = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, InputData.SH_File, CommonUtility.UnitConversion.UnitConvert(InputData.SH_File, CommonUtility.UConversion.TEMPDIFF_F_C, 1))
                    InputData.CompSuperheat = Format((Val(GlobalPerfConditions.Te) + InputData.ReturnGasTemp), "0.0")
                    InputData.EvapSuperHeat = GlobalPerfConditions.EvapSuperheat
                    InputData.Subcool = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, Format(InputData.SC_File, "0.0"), CommonUtility.UnitConversion.UnitConvert(Format(InputData.SC_File, "0.0"), CommonUtility.UConversion.TEMPDIFF_F_C, 1))
                End If
                ' An economized run copies its settings from EconConditions. With EVIFlag set,
                ' Subcool is forced to 0, overwriting the value stored just above.
                If CommonUtility.clsCommonUtility.IsEconomized Then
                    InputData.EconCondenserSubcool = EconConditions.EconSubcooling
                    InputData.EconomizerSuperheat = EconConditions.EconSuperheat
                    InputData.EconomizerTD = EconConditions.EconDeltaT
                    If InputData.EVIFlag Then
                        InputData.Subcool = 0
                    End If
                    ' EconSettings "0" maps to Auto and "1" to Const SC. Any other text, the empty
                    ' string included, maps to Const Liq.
                    If (EconConditions.EconSettings = "0") Then
                        InputData.EconomizerSettings = "Auto"
                    ElseIf (EconConditions.EconSettings = "1") Then
                        InputData.EconomizerSettings = "Const SC"
                    Else
                        InputData.EconomizerSettings = "Const Liq"
                    End If

                Else
                    ' Without an economizer, the defaults are 0 subcooling and 10 F of superheat
                    ' and temperature difference, each converted as a difference for metric users.
                    InputData.EconCondenserSubcool = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, 0, CommonUtility.UnitConversion.UnitConvert(0, CommonUtility.UConversion.TEMPDIFF_F_C, 1))

                    InputData.EconomizerSuperheat = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, 10, CommonUtility.UnitConversion.UnitConvert(10, CommonUtility.UConversion.TEMPDIFF_F_C, 1))
                    InputData.EconomizerTD = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, 10, CommonUtility.UnitConversion.UnitConvert(10, CommonUtility.UConversion.TEMPDIFF_F_C, 1))

                    InputData.EconomizerSettings = "Auto"
                End If
            Else
                ' Both IsCompressor branches are identical, so only the suction condition matters.
                ' Constant return gas gives CompSuperheat as return gas minus Te. Any other
                ' setting treats GlobalPerfConditions.ReturnGasTemp as a superheat and stores Te
                ' plus it in CompSuperheat.
                If GlobalPerfConditions.IsCompressor Then
                    If GlobalPerfConditions.SuctionCondition = enumSuctionCondition.ConstantReturnGas Then
                        InputData.ReturnGasTemp = GlobalPerfConditions.ReturnGasTemp
                        'return gas temp       
                        InputData.CompSuperheat = Format((Val(InputData.ReturnGasTemp) - GlobalPerfConditions.Te), "0.0")
                        InputData.EvapSuperHeat = GlobalPerfConditions.EvapSuperheat
                        InputData.Subcool = Format(GlobalPerfConditions.SubcoolingTemp, "0.0")
                    Else
                        InputData.ReturnGasTemp = GlobalPerfConditions.ReturnGasTemp
                        InputData.CompSuperheat = Format((Val(GlobalPerfConditions.Te) + InputData.ReturnGasTemp), "0.0")
                        InputData.EvapSuperHeat = GlobalPerfConditions.EvapSuperheat
                        InputData.Subcool = Format(GlobalPerfConditions.SubcoolingTemp, "0.0")
                    End If

                ElseIf Not GlobalPerfConditions.IsCompressor Then
                    If GlobalPerfConditions.SuctionCondition = enumSuctionCondition.ConstantReturnGas Then
                        InputData.ReturnGasTemp = GlobalPerfConditions.ReturnGasTemp
                        'return gas temp       
                        InputData.CompSuperheat = Format((Val(InputData.ReturnGasTemp) - GlobalPerfConditions.Te), "0.0")
                        InputData.EvapSuperHeat = GlobalPerfConditions.EvapSuperheat
                        InputData.Subcool = Format(GlobalPerfConditions.SubcoolingTemp, "0.0")
                    Else
                        InputData.ReturnGasTemp = GlobalPerfConditions.ReturnGasTemp
                        InputData.CompSuperheat = Format((Val(GlobalPerfConditions.Te) + InputData.ReturnGasTemp), "0.0")
                        InputData.EvapSuperHeat = GlobalPerfConditions.EvapSuperheat
                        InputData.Subcool = Format(GlobalPerfConditions.SubcoolingTemp, "0.0")
                    End If

                End If

                ' Economizer handling matches the default-settings branch, including the EVIFlag
                ' override of Subcool and the EconSettings mapping.
                If CommonUtility.clsCommonUtility.IsEconomized Then
                    InputData.EconCondenserSubcool = EconConditions.EconSubcooling
                    InputData.EconomizerSuperheat = EconConditions.EconSuperheat
                    InputData.EconomizerTD = EconConditions.EconDeltaT
                    If InputData.EVIFlag Then
                        InputData.Subcool = 0
                    End If
                    If (EconConditions.EconSettings = "0") Then
                        InputData.EconomizerSettings = "Auto"
                    ElseIf (EconConditions.EconSettings = "1") Then
                        InputData.EconomizerSettings = "Const SC"
                    Else
                        InputData.EconomizerSettings = "Const Liq"
                    End If

                Else
                    InputData.EconCondenserSubcool = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, 0, CommonUtility.UnitConversion.UnitConvert(0, CommonUtility.UConversion.TEMPDIFF_F_C, 1))
                    InputData.EconomizerSuperheat = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, 10, CommonUtility.UnitConversion.UnitConvert(10, CommonUtility.UConversion.TEMPDIFF_F_C, 1))
                    InputData.EconomizerTD = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, 10, CommonUtility.UnitConversion.UnitConvert(10, CommonUtility.UConversion.TEMPDIFF_F_C, 1))
                    InputData.EconomizerSettings = "Auto"
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class

#End Region

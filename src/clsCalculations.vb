' Evaluates ten-term cubic polynomials in evaporating and condensing temperature, snaps values to
' display steps that depend on unit type and size, and turns a voltage code into a current scaling
' factor. myRound picks a step size from one of the private round* helpers and a decimal count,
' then rounds the value to a multiple of that step. DetermineAmpFactor_ either divides the tested
' voltage by a fixed nominal voltage for listed codes, or fetches a voltage description through
' objclsTemplates. In that second path it splits the description into words with CutFirstWord and
' hands up to three voltages and the frequency to clsCalc_Ratingvalues.
Partial Public Class clsCalculations

    ''' <summary>
    ''' Created once per clsCalculations instance. DetermineAmpFactor_ uses it to look up the
    ''' voltage description for codes that are not in its fixed list.
    ''' </summary>
    Dim objclsTemplates As New clsTemplates
    Dim objclsRefrigProps As New clsRefrigProps

    Public blnForceCalc As Boolean = False

    Public blnUseNewSITEquation As Boolean = False
    Public blnIncDLT As Boolean = False
    Public ProdType As String
    Public AppCode As String
    Public AmbientTemp As String
    Public Model As String
    Public blnIsMetricForDischargeTemp As Boolean = False
    ''' <summary>
    ''' CStr(False) gives the text "False", so this String field starts out as that word and not as
    ''' an empty string.
    ''' </summary>
    Public MFUnitsForDischargeTemp As String = CStr(False)
    Private blnFromRatingTable As Boolean = False

    ''' <summary>
    ''' Sums coeff(0) through coeff(9) times 1, E, C, E², E·C, C², E³, C·E², E·C² and C³, where E is
    ''' evaporating and C is condensing temperature. coeff needs at least ten elements or indexing
    ''' throws. Example: coeff(0)=1000, coeff(1)=20 and the rest 0, with E=10, gives 1000+200=1200.
    ''' The Double result comes back boxed as Object.
    ''' </summary>
    Public Function Calc10(ByVal mvarEvapTemp As Double, ByVal mvarCondTemp As Double, ByRef coeff As Double()) As Object
        Calc10 = coeff(0) _
            + coeff(1) * mvarEvapTemp _
            + coeff(2) * mvarCondTemp _
            + coeff(3) * mvarEvapTemp ^ 2 _
            + coeff(4) * (mvarEvapTemp * mvarCondTemp) _
            + coeff(5) * mvarCondTemp ^ 2 _
            + coeff(6) * mvarEvapTemp ^ 3 _
            + coeff(7) * (mvarCondTemp * mvarEvapTemp ^ 2) _
            + coeff(8) * (mvarEvapTemp * mvarCondTemp ^ 2) _
            + coeff(9) * mvarCondTemp ^ 3
    End Function

    'The following function has not been unit tested yet since it's not used in the Selection studio.
    Public Function ARICalc(ByVal mvarEvapTemp As Double, ByVal mvarCondTemp As Double, ByRef coeff As Long()) As Object
        ' Same ten-term polynomial as Calc10, but with Long coefficients. Each Long is multiplied
        ' by a Double temperature, and ^ always yields Double, so the sum is a Double with its
        ' fractional part kept, boxed as Object.
        ARICalc = coeff(0) _
            + coeff(1) * mvarEvapTemp _
            + coeff(2) * mvarCondTemp _
            + coeff(3) * mvarEvapTemp ^ 2 _
            + coeff(4) * (mvarEvapTemp * mvarCondTemp) _
            + coeff(5) * mvarCondTemp ^ 2 _
            + coeff(6) * mvarEvapTemp ^ 3 _
            + coeff(7) * (mvarCondTemp * mvarEvapTemp ^ 2) _
            + coeff(8) * (mvarEvapTemp * mvarCondTemp ^ 2) _
            + coeff(9) * mvarCondTemp ^ 3
    End Function

    ''' <summary>
    ''' Snaps Value to the nearest multiple of a step from the matching round* helper, then rounds
    ''' to lNumberofDecimals places. Example for UnitType 1 with method 0 and Value 12345: the step
    ''' is 100, 12345/100=123.45 becomes 123, and ×100 gives 12300 with 0 decimals. With method 1,
    ''' 73.26 has step 0.1, so 732.6 becomes 733 and ×0.1 gives 73.3.
    ''' </summary>
    Public Function myRound(ByVal Value As Double, ByVal UnitType As Integer, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim lNumberofDecimals As Integer
        Dim UnitFactor As Double

        ' UnitType codes 1 to 12 are handled. Any other code leaves UnitFactor at 0 and
        ' lNumberofDecimals at 0, so the value is only rounded to a whole number.
        Select Case UnitType
            Case Is = 1 'Capacity btuh
                ' Under method 1, values up to 150 get a step of 0.1 or 0.5 and so need one
                ' decimal. Larger values get a step of at least 1. Under method 0 the decimal
                ' count stays 0, which fits because the smallest method-0 capacity step is 1.
                If RoundingMethod = 1 Then
                    '----------------- 1.444
                    If (Value <= 150) Then
                        lNumberofDecimals = 1
                    Else
                        lNumberofDecimals = 0
                    End If
                End If

                UnitFactor = roundCapacityBTU(Value, RoundingMethod)
            Case Is = 2 'Capacity Kcal/hour
                '----------------- 1.444
                If RoundingMethod = 1 Then
                    '----------------- 1.444
                    If (Value <= 150) Then
                        lNumberofDecimals = 1
                    Else
                        lNumberofDecimals = 0
                    End If
                End If

                UnitFactor = roundCapacityKcal(Value, RoundingMethod)
            Case Is = 3 'Capacity Watts
                If RoundingMethod = 1 Then
                    '----------------- 1.444
                    If (Value <= 150) Then
                        lNumberofDecimals = 1
                    Else
                        lNumberofDecimals = 0
                    End If
                End If

                UnitFactor = roundCapacityWatts(Value, RoundingMethod)
            Case Is = 4 'COP
                ' COP always uses a 0.01 step and two decimals. RoundingMethod is not passed on
                ' here.
                lNumberofDecimals = 2

                UnitFactor = roundCOP(Value, 0)
            Case Is = 5   'Efficiency
                ' Efficiency uses a 0.05 step with two decimals under method 1, and a 0.1 step
                ' with one decimal otherwise. The decimal count matches the step so the snapped
                ' value is not cut short.
                If RoundingMethod = 1 Then
                    lNumberofDecimals = 2
                Else
                    lNumberofDecimals = 1
                End If

                UnitFactor = roundEfficiency(Value, RoundingMethod)
            Case Is = 6 'Mass flow grams
                ' Mass flow in grams keeps one decimal for every rounding method, so method-0
                ' steps of 0.1 below 63 still show.
                lNumberofDecimals = 1

                UnitFactor = roundMassFlowGrams(Value, RoundingMethod)
            Case Is = 7 'Mass flow kg/min
                ' One decimal is enough here because the smallest method-0 step for this unit is
                ' 0.5.
                lNumberofDecimals = 1

                UnitFactor = roundMassFlowKg(Value, RoundingMethod)
            Case Is = 8    'Mass flow lbs/min
                '----------------- 1.444
                If RoundingMethod = 1 Then
                    '----------------- 1.444
                    If (Value <= 150) Then
                        lNumberofDecimals = 1
                    Else
                        lNumberofDecimals = 0
                    End If
                End If

                UnitFactor = roundMassFlowLbs(Value, RoundingMethod)
            Case Is = 9 'Power Watts
                If RoundingMethod = 1 Then
                    '----------------- 1.444
                    If (Value <= 150) Then
                        lNumberofDecimals = 1
                    Else
                        lNumberofDecimals = 0
                    End If
                End If

                UnitFactor = roundPowerWatts(Value, RoundingMethod)
            ' Celsius snaps to 0.1 and Fahrenheit to 1, whatever RoundingMethod is.
            Case Is = 10  'Temperature Celsius
                lNumberofDecimals = 1

                UnitFactor = roundTempCelsius(Value)
            Case Is = 11    'Temperature Fahrenheit
                lNumberofDecimals = 0

                UnitFactor = roundTempFahrenheit(Value)
            Case Is = 12
                ' Same step and decimal pairing as efficiency: 0.05 with two decimals, or 0.1 with
                ' one, chosen by roundCurrent.
                If RoundingMethod = 1 Then
                    lNumberofDecimals = 2
                Else
                    lNumberofDecimals = 1
                End If

                UnitFactor = roundCurrent(Value, RoundingMethod)
        End Select

        ' For a Double, Nothing is 0, so this test is true only when no Case matched. Every helper
        ' returns a positive step for any value.
        If UnitFactor = Nothing Then
            myRound = Math.Round(Value, lNumberofDecimals)
        Else
            ' Math.Round without a MidpointRounding argument rounds halves to even, so 2.5 steps
            ' becomes 2 steps. The outer round removes floating error from multiplying by a
            ' fractional step, such as 733×0.1 not being exactly 73.3.
            myRound = Math.Round(Math.Round(Value / UnitFactor, 0) * UnitFactor, lNumberofDecimals)
        End If

    End Function


    ''' <summary>
    ''' Returns a step size, not a rounded value; myRound does the snapping. Bounds are inclusive,
    ''' so under method 1 a value of 1000 gets step 1 and 1000.5 gets step 5. Under method 0, 50000
    ''' gets 100 and 50001 gets 500. Negative values fall into the first branch.
    ''' </summary>
    Private Function roundCapacityBTU(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim divider As Double = 0
        If RoundingMethod = 1 Then
            If (Value <= 75) Then
                divider = 0.1 'nearest 0.1

            ElseIf (Value <= 150) Then
                divider = 0.5 'nearest 0.5
            ElseIf (Value <= 1000) Then
                divider = 1 'nearest 1
            ElseIf (Value <= 2000) Then
                divider = 5 'nearest 5
            ElseIf (Value <= 10000) Then
                divider = 10 'nearest 10
            ElseIf (Value <= 20000) Then
                divider = 50 'nearest  50
            ElseIf (Value <= 100000) Then
                divider = 100 'nearest 100
            ElseIf (Value <= 200000) Then
                divider = 500
            Else
                divider = 1000
            End If
        Else
            If (Value <= 1000) Then
                divider = 1 'nearest 1
            ElseIf (Value <= 10000) Then
                divider = 10 'nearest 10
            ElseIf (Value <= 50000) Then
                divider = 100 'nearest 100
            ElseIf (Value <= 100000) Then
                divider = 500
            Else
                divider = 1000
            End If
        End If

        roundCapacityBTU = divider
    End Function

    ''' <summary>
    ''' The method-1 table matches roundCapacityBTU. The method-0 bounds are 2500, 13000 and 25000,
    ''' and the largest step is 250.
    ''' </summary>
    Private Function roundCapacityKcal(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim divider As Double = 0
        If RoundingMethod = 1 Then
            If (Value <= 75) Then
                divider = 0.1 'nearest 0.1
            ElseIf (Value <= 150) Then
                divider = 0.5 'nearest 0.5
            ElseIf (Value <= 1000) Then
                divider = 1 'nearest 1
            ElseIf (Value <= 2000) Then
                divider = 5 'nearest 5
            ElseIf (Value <= 10000) Then
                divider = 10 'nearest 10
            ElseIf (Value <= 20000) Then
                divider = 50 'nearest  50
            ElseIf (Value <= 100000) Then
                divider = 100 'nearest 100
            ElseIf (Value <= 200000) Then
                divider = 500
            Else
                divider = 1000
            End If
        Else
            If (Value <= 2500) Then
                divider = 1
            ElseIf (Value <= 13000) Then
                divider = 10
            ElseIf (Value <= 25000) Then
                divider = 100
            Else
                divider = 250
            End If
        End If
        roundCapacityKcal = divider
    End Function

    ''' <summary>
    ''' The method-1 table matches the other capacity helpers. The method-0 steps are 1, 5, 50, 100
    ''' and 500, split at 300, 2900, 15000 and 30000.
    ''' </summary>
    Private Function roundCapacityWatts(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim divider As Double = 0
        If RoundingMethod = 1 Then
            If (Value <= 75) Then
                divider = 0.1 'nearest 0.1
            ElseIf (Value <= 150) Then
                divider = 0.5 'nearest 0.5
            ElseIf (Value <= 1000) Then
                divider = 1 'nearest 1
            ElseIf (Value <= 2000) Then
                divider = 5 'nearest 5
            ElseIf (Value <= 10000) Then
                divider = 10 'nearest 10
            ElseIf (Value <= 20000) Then
                divider = 50 'nearest  50
            ElseIf (Value <= 100000) Then
                divider = 100 'nearest 100
            ElseIf (Value <= 200000) Then
                divider = 500
            Else
                divider = 1000
            End If
        Else
            If (Value <= 300) Then
                divider = 1
            ElseIf (Value <= 2900) Then
                divider = 5
            ElseIf (Value <= 15000) Then
                divider = 50
            ElseIf (Value <= 30000) Then
                divider = 100
            Else
                divider = 500
            End If
        End If
        roundCapacityWatts = divider
    End Function

    ''' <summary>
    ''' A constant 0.01 step; both arguments are ignored.
    ''' </summary>
    Private Function roundCOP(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        roundCOP = 0.01
    End Function

    Private Function roundEfficiency(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        If RoundingMethod = 1 Then
            roundEfficiency = 0.05
        Else
            roundEfficiency = 0.1
        End If
    End Function

    ''' <summary>
    ''' The method-0 table goes down to a 0.1 step below 63 and tops out at 10 above 1260.
    ''' </summary>
    Private Function roundMassFlowGrams(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim divider As Double = 0
        If RoundingMethod = 1 Then
            If (Value <= 75) Then
                divider = 0.1 'nearest 0.1
            ElseIf (Value <= 150) Then
                divider = 0.5 'nearest 0.5
            ElseIf (Value <= 1000) Then
                divider = 1 'nearest 1
            ElseIf (Value <= 2000) Then
                divider = 5 'nearest 5
            ElseIf (Value <= 10000) Then
                divider = 10 'nearest 10
            ElseIf (Value <= 20000) Then
                divider = 50 'nearest  50
            ElseIf (Value <= 100000) Then
                divider = 100 'nearest 100
            ElseIf (Value <= 200000) Then
                divider = 500
            Else
                divider = 1000
            End If
        Else
            If (Value <= 63) Then
                divider = 0.1 'nearest 0.1
            ElseIf (Value <= 125) Then
                divider = 0.5 'nearest 0.5
            ElseIf (Value <= 630) Then
                divider = 1 'nearest 1
            ElseIf (Value <= 1260) Then
                divider = 5 'nearest 5
            Else
                divider = 10 'nearest 10
            End If
        End If
        roundMassFlowGrams = divider
    End Function

    ''' <summary>
    ''' The method-0 step never goes below 0.5 and reaches 50 above 4530.
    ''' </summary>
    Private Function roundMassFlowKg(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim divider As Double = 0
        If RoundingMethod = 1 Then
            If (Value <= 75) Then
                divider = 0.1 'nearest 0.1
            ElseIf (Value <= 150) Then
                divider = 0.5 'nearest 0.5
            ElseIf (Value <= 1000) Then
                divider = 1 'nearest 1
            ElseIf (Value <= 2000) Then
                divider = 5 'nearest 5
            ElseIf (Value <= 10000) Then
                divider = 10 'nearest 10
            ElseIf (Value <= 20000) Then
                divider = 50 'nearest  50
            ElseIf (Value <= 100000) Then
                divider = 100 'nearest 100
            ElseIf (Value <= 200000) Then
                divider = 500
            Else
                divider = 1000
            End If
        Else
            If (Value <= 230) Then
                divider = 0.5
            ElseIf (Value <= 450) Then
                divider = 1
            ElseIf (Value <= 2270) Then
                divider = 5
            ElseIf (Value <= 4530) Then
                divider = 10
            Else
                divider = 50
            End If
        End If
        roundMassFlowKg = divider
    End Function

    ''' <summary>
    ''' The method-0 steps run 1, 5, 10, 50 and 100, split at 500, 1000, 5000 and 10000.
    ''' </summary>
    Private Function roundMassFlowLbs(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim divider As Double = 0
        If RoundingMethod = 1 Then
            If (Value <= 75) Then
                divider = 0.1 'nearest 0.1
            ElseIf (Value <= 150) Then
                divider = 0.5 'nearest 0.5
            ElseIf (Value <= 1000) Then
                divider = 1 'nearest 1
            ElseIf (Value <= 2000) Then
                divider = 5 'nearest 5
            ElseIf (Value <= 10000) Then
                divider = 10 'nearest 10
            ElseIf (Value <= 20000) Then
                divider = 50 'nearest  50
            ElseIf (Value <= 100000) Then
                divider = 100 'nearest 100
            ElseIf (Value <= 200000) Then
                divider = 500
            Else
                divider = 1000
            End If
        Else
            If (Value <= 500) Then
                divider = 1
            ElseIf (Value <= 1000) Then
                divider = 5
            ElseIf (Value <= 5000) Then
                divider = 10
            ElseIf (Value <= 10000) Then
                divider = 50
            Else
                divider = 100
            End If
        End If
        roundMassFlowLbs = divider
    End Function

    ''' <summary>
    ''' The method-0 steps are 1 up to 1000, then 10, 50 and 100, split at 5000 and 10000.
    ''' </summary>
    Private Function roundPowerWatts(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim divider As Double = 0
        If RoundingMethod = 1 Then
            If (Value <= 75) Then
                divider = 0.1 'nearest 0.1
            ElseIf (Value <= 150) Then
                divider = 0.5 'nearest 0.5
            ElseIf (Value <= 1000) Then
                divider = 1 'nearest 1
            ElseIf (Value <= 2000) Then
                divider = 5 'nearest 5
            ElseIf (Value <= 10000) Then
                divider = 10 'nearest 10
            ElseIf (Value <= 20000) Then
                divider = 50 'nearest  50
            ElseIf (Value <= 100000) Then
                divider = 100 'nearest 100
            ElseIf (Value <= 200000) Then
                divider = 500
            Else
                divider = 1000
            End If
        Else
            If (Value <= 1000) Then
                divider = 1
            ElseIf (Value <= 5000) Then
                divider = 10
            ElseIf (Value <= 10000) Then
                divider = 50
            Else
                divider = 100
            End If
        End If

        roundPowerWatts = divider
    End Function

    ''' <summary>
    ''' A fixed 0.1 step whatever the value.
    ''' </summary>
    Private Function roundTempCelsius(ByVal Value As Double) As Double
        roundTempCelsius = 0.1
    End Function

    Private Function roundTempFahrenheit(ByVal Value As Double) As Double
        roundTempFahrenheit = 1
    End Function

    ''' <summary>
    ''' 0.05 under method 1, otherwise 0.1. Value is not consulted.
    ''' </summary>
    Private Function roundCurrent(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        If RoundingMethod = 1 Then
            roundCurrent = 0.05
        Else
            roundCurrent = 0.1
        End If
    End Function

    ''' <summary>
    ''' Returns TestedVoltage divided by a nominal voltage, for example 208/230≈0.904 for "TWK
    ''' 208/230-3-60". The division of Long values with / produces a Double.
    ''' </summary>
    Public Function DetermineAmpFactor_(ByVal TestedVoltage As Long, ByVal Freq As Long, ByVal UseVoltCode As String, ByVal Phase As Integer, ByVal ProdType As String) As Double
        Dim InputVoltCode As String
        Dim ampPhase As Long
        Dim ampfreq As Long
        Dim clsCalcRatingValues As clsCalc_Ratingvalues
        Dim VoltComp As String
        Dim idx As Single
        Dim str As String
        Dim VoltTemp As String
        Dim first_Volt, second_Volt, third_Volt As Long

        ' Only the first three characters choose the path, but the fixed list below must match the
        ' whole UseVoltCode exactly, spacing included. A code whose third character is K, N, 8 or
        ' L but that matches no Case returns 0, the default Double.
        InputVoltCode = Left(UseVoltCode, 3)

        If Right(InputVoltCode, 1) = "K" Or Right(InputVoltCode, 1) = "N" Or Right(InputVoltCode, 1) = "8" Or Right(InputVoltCode, 1) = "L" Then
            Select Case (UseVoltCode)
                Case "TWK    208/230-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 230
                Case "TWK    460-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 460
                Case "TSK    208/230-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 230
                Case "TSK    460-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 460

                Case "TWK    200-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 200
                Case "TWK    400-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 400
                Case "TSK    200-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 200
                Case "TSK    400-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 400
                Case "TSK    380/400-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 400

                Case "TSN    230-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 230
                Case "TSN    460-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 460
                Case "TSK    380/400-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 400

                Case "TSN    200-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 200
                Case "TSN    400-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 400

                Case "ES8    200/220-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 200
                Case "ES8    380-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 380

                Case "ES8    200-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 200
                Case "ES8    346-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 346

                Case "EW8    200/220-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 200
                Case "EW8    380-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 380

                Case "EW8    200-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 200
                Case "EW8    346-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 346

                Case "ESL    380/420-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 380

                Case "ESL    210/240-3-50"
                    ' For this code the divisor is 220, although the code string lists 210 and
                    ' 240.
                    DetermineAmpFactor_ = TestedVoltage / 220

                Case "VIL    380/420-3-50"
                    ' For this code the result is 1 whatever TestedVoltage is.
                    DetermineAmpFactor_ = 1

                ' Both the three-space and four-space spellings of the EWL 220/240 code divide by
                ' 220.
                Case "EWL   220/240-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 220
                Case "EWL    380/420-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 380

                Case "EWL    220/240-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 220

                Case "EWL    380-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 380
                Case "EWL    380-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 380

                Case "EWL    460-3-60"
                    DetermineAmpFactor_ = TestedVoltage / 460
                Case "EWL    460-1-60"
                    DetermineAmpFactor_ = TestedVoltage / 460


                Case "EWL    460-3-50"
                    DetermineAmpFactor_ = TestedVoltage / 460
                Case "EWL    460-1-50"
                    DetermineAmpFactor_ = TestedVoltage / 460

            End Select
        Else
            ' The looked-up description depends on the code prefix, frequency, phase and product
            ' type. An empty result gives a factor of 0.
            VoltComp = objclsTemplates.DetermineVoltageValue_(InputVoltCode, CStr(Freq), CStr(Phase), ProdType)
            If Len(VoltComp) = 0 Then
                DetermineAmpFactor_ = 0
            Else
                ' Turns each "-" into "," and drops spaces, since Trim of a single space is empty.
                ' For example, "208/230-3-60" becomes "208/230,3,60". VoltTemp starts as Nothing,
                ' which & treats as an empty string.
                For idx = 1 To Len(VoltComp)
                    If Mid(VoltComp, idx, 1) = "-" Then
                        VoltTemp = VoltTemp & ","
                    Else
                        VoltTemp = VoltTemp & Trim(Mid(VoltComp, idx, 1))
                    End If
                Next

                VoltComp = VoltTemp
                first_Volt = 0 'Volt #1
                second_Volt = 0 'Volt #2
                third_Volt = 0 'Volt #3
                ampfreq = 0
                ' Tokens "60" and "50" set the frequency, and "1" and "3" set the phase. Any other
                ' positive number read before a frequency counts as a voltage. For "208/230,3,60"
                ' the voltages are 208 then 230, giving first_Volt 230, second_Volt 208 and third_Volt
                ' 0. Numbers after the frequency are ignored, and a voltage written exactly as 50,
                ' 60, 1 or 3 is taken as frequency or phase.
                Do While Len(Trim(VoltComp)) > 0
                    ' VoltComp is passed as both ByRef arguments. CutFirstWord copies s before
                    ' writing Remainder, so each call returns the first word and leaves the rest
                    ' in VoltComp. Each call uses up one separator, so the loop ends.
                    str = CutFirstWord(VoltComp, VoltComp)
                    Select Case str
                        Case "60", "50"
                            ampfreq = CLng(str)
                        Case "1", "3"
                            ampPhase = CLng(str)
                        Case Else
                            ' Val reads the leading number of the word, so "230V" counts as 230.
                            ' Words that give 0, and any word after the frequency, are skipped.
                            If Val(str) > 0 And ampfreq = 0 Then
                                ' The voltages shift through three slots: first_Volt always holds
                                ' the newest, older ones move down, and a fourth voltage drops the
                                ' oldest.
                                If first_Volt = 0 Then
                                    first_Volt = CLng(Val(str))
                                ElseIf second_Volt = 0 Then

                                    second_Volt = first_Volt 'Volt #1 is currently stored in first_Volt and it must be put into second_Volt, because first_Volt will be used to store the last number that was read.
                                    first_Volt = CLng(Val(str))
                                Else

                                    third_Volt = second_Volt 'Volt #2 is stored in second_Volt, and it must move to third_Volt because it is impossible to store three numbers at one time.
                                    second_Volt = first_Volt 'Volt #1 is stored in first_Volt and it must be transferred to second_Volt.
                                    first_Volt = CLng(Val(str))
                                End If
                            End If
                    End Select
                Loop

                clsCalcRatingValues = New clsCalc_Ratingvalues

                ' When no voltage was read, the factor is 1.
                If (first_Volt + second_Volt + third_Volt = 0) Then
                    DetermineAmpFactor_ = 1
                Else
                    ' The voltages are passed oldest first: for "208/230,3,60" that is 0, 208,
                    ' 230, followed by frequency 60 and the tested voltage.
                    DetermineAmpFactor_ = clsCalcRatingValues.DetermineAmpFactor(third_Volt, second_Volt, first_Volt, ampfreq, TestedVoltage)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Straight-line interpolation through (x1,y1) and (x2,y2). Example: x1=0, y1=10, x2=10, y2=30
    ''' and x=4 gives 2×4+10=18. When x1 equals x2, the Single division gives infinity or NaN and
    ''' does not throw.
    ''' </summary>
    Public Shared Function yfromeq(ByVal x As Single, ByVal y1 As Single, ByVal y2 As Single, ByVal x1 As Single, ByVal x2 As Single) As Single
        yfromeq = ((y2 - y1) / (x2 - x1)) * (x - x1) + y1
    End Function


    ''' <summary>
    ''' Splits off the first word of s and writes the trimmed rest to Remainder. The separator is
    ''' chosen by priority, not by position: a "/" anywhere wins over "\", then ",", then space,
    ''' then tab. So "230,3/60" splits into "230,3" and "60". With no separator, the whole trimmed
    ''' string is returned and Remainder becomes empty.
    ''' </summary>
    Private Function CutFirstWord(ByRef s As String, ByRef Remainder As String) As String
        Dim s2 As String
        Dim i As Integer

        ' s2 is a trimmed copy, so Remainder can safely point to the same variable as s, and
        ' leading blanks never produce an empty first word.
        s2 = Trim(s)
        i = InStr(s2, "/")                ' The "/" is an alternative "space"
        If (i = 0) Then
            i = InStr(s2, "\")               ' The "\" is an alternative "space"
        End If
        If (i = 0) Then
            i = InStr(s2, ",")               ' The "," is an alternative "space"
        End If
        If (i = 0) Then
            i = InStr(s2, " ")
        End If
        If (i = 0) Then
            i = InStr(s2, Chr(9))
        End If
        If i = 0 Then
            CutFirstWord = s2
            Remainder = ""
        Else
            CutFirstWord = Left(s2, i - 1)
            Remainder = Trim(Mid(s2, i + 1))
        End If
        ' A word that starts with a double quote loses its first and last characters, so "230" in
        ' quotes becomes 230.
        If Left(CutFirstWord, 1) = Chr(34) Then   '"
            CutFirstWord = Mid(CutFirstWord, 2, Len(CutFirstWord) - 2)
        End If
    End Function

End Class

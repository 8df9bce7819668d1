Option Strict On
Option Explicit On


Partial Public Class clsTemplates

    ''' <summary>
    ''' Returns 1 when Te/Tc lies outside the envelope in EnvString, otherwise 0, the default of the
    ''' function-name variable. EnvString must begin and end with "|". Each segment between bars
    ''' holds ";"-separated groups of four: point index (1 to 50), Ttl, Tth, abrupt flag.
    ''' </summary>
    Public Function outsideEnv_(ByVal Te As Double, ByVal Tc As Double, ByVal EnvRestrictFlag As Single, ByVal EnvString As String) As Single
        'This set of subroutines and functions checks for the saturation temperature min and max
        'x1 is a dummy variable
        Dim dummy As String = ""
        ' Holds at most 100 tokens, i.e. 25 points of four tokens; more raises an index error.
        Dim EnvData(0 To 100) As String
        'EnvData(0, 0) = temperature, (0,1) = Low Te, (0,2) = High Te, (0, 3) = abrupt change flag
        Dim x1 As String
        Dim Tfl As Double
        Dim Tfl1 As Integer
        Dim Tfh As Double
        Dim Tfh1 As Integer
        Dim Tel As Double
        Dim Tel1 As Integer
        Dim Teh As Double
        Dim Teh1 As Integer
        Dim Ttl() As Double
        Dim Tth() As Double
        ReDim Ttl(50)
        ReDim Tth(50)
        Dim Abrupt() As Single
        ReDim Abrupt(50)
        Dim d As Integer
        Dim EnvSize As Integer = 0
        Dim Te_low As Double
        Dim Te_low1 As Integer
        Dim Te_high As Double
        Dim Te_high1 As Integer
        Dim Tc_low As Double
        Dim Tc_low1 As Integer
        Dim Tc_high As Double
        Dim Tc_high1 As Integer
        Dim d_high As Integer
        Dim d_high1 As Integer
        Dim d_low As Integer
        Dim d_low1 As Integer
        Dim yfromeqA As Double
        Dim i As Integer
        Dim jj As Integer
        Dim CurNoPoints As Single

        ' The first character of each segment is dropped and text after the final "|" is never
        ' parsed, so both bars are required.
        For d = 1 To Len(EnvString)
            If Mid(EnvString, d, 1) = "|" Then
                If Len(dummy) <> 0 Then
                    x1 = Right(dummy, Len(dummy) - 1)
                    x1 = ";" & x1 & ";"
                    Dim string1 As String = ""
                    For jj = 1 To Len(x1)
                        If Mid(x1, jj, 1) = ";" Then
                            If Len(string1) <> 0 Then
                                EnvSize = EnvSize + 1
                                EnvData(EnvSize) = Right(string1, Len(string1) - 1)
                                string1 = ""
                            End If
                        End If
                        string1 = string1 & Mid(x1, jj, 1)
                    Next
                    dummy = ""
                End If
            End If
            dummy = dummy & Mid(EnvString, d, 1)
        Next
        ' CurNoPoints ends as the index of the last group, so groups must appear in index order.
        ' For example, "|1;40;80;0|2;45;90;1|" gives 2.
        For i = 1 To EnvSize Step 4
            Ttl(CInt(EnvData(i))) = CDbl(EnvData(i + 1))
            Tth(CInt(EnvData(i))) = CDbl(EnvData(i + 2))
            Abrupt(CInt(EnvData(i))) = CSng(EnvData(i + 3))
            CurNoPoints = CSng(EnvData(i))  'count for number of points
        Next
        'Abrupt = 1 means there is an abrupt change
        If EnvRestrictFlag = 1 Then
            ' Te and Tc are ByVal copies, so the caller's values are unchanged. The nudge makes a
            ' point lying exactly on the upper Te or Tc limit count as outside.
            Te = Te + 0.000001
            Tc = Tc + 0.000001
        Else
        End If
        Te_high = Ttl(1)
        Te_low = Ttl(1)
        Tc_high = Tth(1)
        Tc_low = Tth(1)
        ' Te_high and Tc_high end as the smallest Ttl and Tth, and Te_low and Tc_low as the
        ' largest.
        For jj = 2 To CInt(CurNoPoints)
            If Ttl(jj) < Te_high Then
                Te_high = Ttl(jj)
                Te_high1 = jj
            End If
            If Ttl(jj) > Te_low Then
                Te_low = Ttl(jj)
                Te_low1 = jj
            End If
            If Tth(jj) < Tc_high Then
                Tc_high = Tth(jj)
                Tc_high1 = jj
            Else
            End If
            If Tth(jj) > Tc_low Then
                Tc_low = Tth(jj)
                Tc_low1 = jj
            Else
            End If
        Next
        'this part checks to see if we are outside the envelopes.  Need to look for exceptions where there is an abrupt change.  If abrupt change exists we need to look at higher value curve seperately from the lower value curve.
        If Te < Te_high Or Te > Te_low Or Tc < Tc_high Or Tc > Tc_low Then
            outsideEnv_ = 1
        Else
            ' Among Abrupt = 0 points, finds the last with Ttl <= Te and the first with Ttl > Te,
            ' and likewise among Abrupt = 1 points. These bracket Te only when points are listed
            ' in ascending Ttl order.
            For jj = 1 To CInt(CurNoPoints)
                If Te >= Ttl(jj) And Abrupt(jj) = 0 And Ttl(jj) <> Te_low Then
                    Tfh = Ttl(jj)
                    Tfh1 = jj
                    d_low1 = 1
                End If
                If Te < Ttl(jj) And Abrupt(jj) = 0 And d_high <> 1 Then
                    Tel = Ttl(jj)
                    Tel1 = jj
                    d_high = 1
                End If
                If d_high = 1 Then
                Else
                    Tel = Te_low
                    Tel1 = Te_low1
                End If

                If Te >= Ttl(jj) And Abrupt(jj) = 1 And Ttl(jj) <> Te_low Then
                    Tfl = Ttl(jj)
                    Tfl1 = jj
                    d_high1 = 1
                End If
                If Te < Ttl(jj) And Abrupt(jj) = 1 And d_low <> 1 Then
                    Teh = Ttl(jj)
                    Teh1 = jj
                    d_low = 1
                End If
                If d_low = 1 Then
                Else
                    Teh = Te_low
                    Teh1 = jj
                End If
            Next  'loop through values of max/min saturation temperatures

            ' The non-abrupt bracket gives the lower Tc limit at Te. It is skipped when both
            ' bracket points share one Tth.
            If Tth(Tfh1) <> Tth(Tel1) Then
                yfromeqA = clsCalculations.yfromeq(CSng(Te), CSng(Tth(Tfh1)), CSng(Tth(Tel1)), CSng(Ttl(Tfh1)), CSng(Ttl(Tel1)))

                If Tc < yfromeqA Then
                    outsideEnv_ = 1
                    GoTo line4
                End If
            End If
            ' The abrupt bracket gives the upper Tc limit. When its two Tth values are equal, the
            ' limit is that flat Tth, checked below.
            If Tth(Tfl1) <> Tth(Teh1) Then
                yfromeqA = clsCalculations.yfromeq(CSng(Te), CSng(Tth(Tfl1)), CSng(Tth(Teh1)), CSng(Ttl(Tfl1)), CSng(Ttl(Teh1)))
                If Tc > yfromeqA Then
                    outsideEnv_ = 1
                    GoTo line4
                End If
            End If
            If Tth(Tfl1) = Tth(Teh1) Then
                If Tc > Tth(Tfl1) Then
                    outsideEnv_ = 1
                End If
            End If
        End If
line4:
        Return outsideEnv_

    End Function


    ''' <summary>
    ''' Examines the Compressor Model string to see if it is for NIST's
    ''' Compspec simulation program.  Examines for ZZ models, models with
    ''' an "M" in the fifth position, or the ZR90K model.
    ''' </summary>
    ''' <param name="Model">Compressor Model String</param>
    ''' <returns>True if Compressive Model string indicates
    ''' NIST Compspec Simulation, false otherwise.</returns>
    ''' <history>
    ''' Jan 2015 the "ZR90K" special compressor model added.  This describes an
    ''' actual compressor designed for specifically for R-32, and the condenser
    ''' temperature of 95 deg-F is also specific for R-32 technology.
    ''' </history>
    Private Function CheckForSpecter(ByVal Model As String) As Boolean

        ' Mid returns "" when the start is past the end, so short model strings simply fail each
        ' test.
        If Mid(Model, 1, 2) = "ZZ" Then
            Return (True)
        End If
        If Mid(Model, 5, 1) = "M" Then
            Return (True)
        End If
        ' Prefix match, so "ZR90K" followed by any suffix also counts.
        If Mid(Model, 1, 5) = "ZR90K" Then
            Return (True)
        End If

        Return (False)

    End Function

End Class

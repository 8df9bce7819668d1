' Rates refrigeration capacity, EER and mass flow at custom conditions from polynomial
' coefficients in evaporating and condensing temperature, with all refrigerant properties and unit
' conversions coming from objclsRefrigProps. CalcCoeff_ fits ten such coefficients to tabulated
' points by least squares. The two CalcCustCap functions pass coefficient arrays for capacity (cc)
' and power (ww) to Calc10, correct the rated capacity for return gas and subcooling that differ
' from the file's values, and pack the results into a Double array. For 407C they first move
' pressures or temperatures to midpoint values, so those steps must run before Calc10 and the
' lookups that use Pevap or Ps. FindSoln turns a liquid enthalpy back into a temperature by
' bisection, and TEER_ gives an ideal EER from an isentropic compression.
Option Strict Off
Option Explicit On
Imports System.Math
Partial Public Class clsCalculations
	
	'Find the solution with the bisection method
	'*****************
	'Bisection variables
	'BiUpper = upper bound
	'BiLower = lower bound
	'BiMid   = midpoint of interval
	'BiAb    = absolute value of relative error
	'BiPrec  = precision
	'BiMaxIt  = max number of iterations
	'BiIterNum = iteration number
	'BiSign = product of function values at ends of interval, determines sign of interval
	'**************s
	Public Function FindSoln(ByVal refr As String, ByVal x As Double) As Object

		Dim BiUpper, BiLower, BiMid, BiAb, BiSign As Double
		Dim BiPrec As Double
		Dim BiMaxIt As Integer
		Dim BiIterNum As Integer
		' Searches the temperature interval from -100 to 160 for the point where Enthalpy_L(refr,
		' T) equals x. If both ends give the same sign, every step takes the Else branch, so the
		' result creeps toward 160.
		BiLower = -100
		BiUpper = 160
		BiPrec = 0.01
		BiMaxIt = 1000
		BiIterNum = 0
		' Starting BiAb just above BiPrec forces the first pass of the loop; BiPrec is a
		' percentage, since BiAb is scaled by 100 below.
		BiAb = 1.1 * BiPrec
		Do While (BiAb > BiPrec) And (BiIterNum < BiMaxIt)
			BiMid = (BiLower + BiUpper) / 2
			BiIterNum = BiIterNum + 1
			' Relative width of the current interval in percent, measured before halving: on the
			' first pass (160 - (-100)) / 60 * 100 is about 433. When the bounds sum to zero, the
			' previous BiAb is kept, which avoids a division by zero.
			If BiLower + BiUpper <> 0 Then BiAb = System.Math.Abs((BiUpper - BiLower) / (BiLower + BiUpper)) * 100
			' A negative product puts the root between BiLower and BiMid, so the upper bound moves
			' down; a positive one moves the lower bound up; an exact zero means BiMid is the root
			' and ends the loop.
			BiSign = (objclsRefrigProps.Enthalpy_L(refr, BiLower) - x) * (objclsRefrigProps.Enthalpy_L(refr, BiMid) - x)
			If BiSign = 0 Then
				BiAb = 0
			ElseIf BiSign < 0 Then
				BiUpper = BiMid
			Else
				BiLower = BiMid
			End If
		Loop
		' Returns the last midpoint, also when the loop stops on BiMaxIt; the value is boxed as
		' Object.
		FindSoln = BiMid
	End Function

	Public Sub Wait(ByRef Seconds As Single)
	End Sub

	''' <summary>
	''' Results has indices 0 to 6. Slots 1 to 3 hold rounded capacity, EER or COP, and mass flow,
	''' slots 4 to 6 the same values unrounded, and slot 0 stays zero.
	''' </summary>
	Public Function CalcCustCap_E(ByVal myrefr As String, ByVal myTe As Single, ByVal myTc As Single, ByVal myRG As Single, ByVal mySC As Single, ByVal mychkUseDefaults As Integer, ByVal myConvMid_Dew As Integer, ByVal myUseVoltCode As String, ByVal myFreq As Long, ByVal mySC_File As Single, ByVal myRG_File As Single, ByRef cc() As Double, ByRef ww() As Double, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, Optional ByVal CFH As Double = 0, Optional ByVal ProdType As String = "", Optional ByVal RoundingMethod As Integer = 0) As Double()
		Dim Capacity, EER, MassFlow As Double
		Dim Pevap As Double
		Dim DeltaH, CapRated, DeltaHFile, DeltaHGas, hBubbleEvap, hDewEvap, hLiqSC, hGasRG, hLiq, hGasRGFile, hLiqFile As Double
		Dim LiqTempFile, LiqTemp As Single
		Dim PDewEvap, PBubEvap, PMidEvap, PDewCond, PBubCond, PMidCond, Pcond, Power, TBubEvap, TDewEvap, TInlet, TMidEvap, TBubCond, TMidCond, TLiq, OrigTc, OrigTe, VolRG, VolRGFile As Double
		Dim Results(6) As Double
		' For every refrigerant but 704A, condensing and evaporating pressures start as dew
		' pressures at myTc and myTe; the branches below may replace them.
		If myrefr <> "704A" Then
			Pcond = objclsRefrigProps.P_Dew(myrefr, myTc)
			Pevap = objclsRefrigProps.P_Dew(myrefr, myTe)
		End If
		' For 407C without midpoint conversion, Pcond becomes the mean of dew and bubble pressures
		' at myTc, and Pevap becomes a pressure matching the mean of the evaporator inlet and dew
		' temperatures.
		If myrefr = "407C" And Not myConvMid_Dew = 1 Then
			PDewCond = objclsRefrigProps.P_Dew(myrefr, myTc)
			PBubCond = objclsRefrigProps.P_Bubble(myrefr, myTc)
			PMidCond = (PDewCond + PBubCond) / 2
			Pcond = PMidCond
			PDewEvap = objclsRefrigProps.P_Dew(myrefr, myTe)
			PBubEvap = objclsRefrigProps.P_Bubble(myrefr, myTe)
			PMidEvap = (PDewEvap + PBubEvap) / 2
			Pevap = PMidEvap
			' Liquid leaves the condenser at the bubble temperature for the condenser dew
			' pressure, less mySC of subcooling.
			TBubCond = objclsRefrigProps.T_Bubble(myrefr, PDewCond)
			TLiq = TBubCond - mySC
			hLiqSC = objclsRefrigProps.Enthalpy_L(myrefr, TLiq)
			TBubEvap = objclsRefrigProps.T_Bubble(myrefr, PDewEvap)
			TDewEvap = objclsRefrigProps.T_Dew(myrefr, PDewEvap)
			hBubbleEvap = objclsRefrigProps.Enthalpy_L(myrefr, TBubEvap)
			hDewEvap = objclsRefrigProps.Enthalpy_V(myrefr, TDewEvap, PDewEvap)
			' Interpolates the evaporator inlet temperature linearly in enthalpy across the glide.
			' With TBubEvap -10, TDewEvap -4 and hLiqSC a quarter of the way from hBubbleEvap to
			' hDewEvap, TInlet is -8.5, and TMidEvap is then (-8.5 + -4) / 2 = -6.25.
			TInlet = (hLiqSC - hBubbleEvap) / (hDewEvap - hBubbleEvap) * (TDewEvap - TBubEvap) + TBubEvap
			TMidEvap = (TInlet + TDewEvap) / 2
			' The final evaporating pressure averages the bubble pressure at that mid temperature
			' with the dew pressure, replacing PMidEvap.
			Pevap = (objclsRefrigProps.P_Bubble(myrefr, TMidEvap) + PDewEvap) / 2
		End If
		' With myConvMid_Dew = 1, myTe and myTc are replaced by midpoint temperatures before
		' Calc10 runs. Pevap keeps the dew pressure at the original myTe set above, and later uses
		' of myTc, such as LiqTempFile, see the midpoint value.
		If myConvMid_Dew = 1 Then
			PDewCond = objclsRefrigProps.P_Dew(myrefr, myTc)
			PBubCond = objclsRefrigProps.P_Bubble(myrefr, myTc)
			PMidCond = (PDewCond + PBubCond) / 2
			PDewEvap = objclsRefrigProps.P_Dew(myrefr, myTe)
			TBubCond = objclsRefrigProps.T_Bubble(myrefr, PDewCond)
			' The condensing midpoint is the average of the liquid bubble temperature and the
			' given dew temperature myTc.
			TMidCond = (TBubCond + myTc) / 2
			TLiq = TBubCond - mySC
			hLiqSC = objclsRefrigProps.Enthalpy_L(myrefr, TLiq)
			TBubEvap = objclsRefrigProps.T_Bubble(myrefr, PDewEvap)
			TDewEvap = objclsRefrigProps.T_Dew(myrefr, PDewEvap)
			hBubbleEvap = objclsRefrigProps.Enthalpy_L(myrefr, TBubEvap)
			hDewEvap = objclsRefrigProps.Enthalpy_V(myrefr, TDewEvap, PDewEvap)
			TInlet = (hLiqSC - hBubbleEvap) / (hDewEvap - hBubbleEvap) * (TDewEvap - TBubEvap) + TBubEvap
			TMidEvap = (TInlet + TDewEvap) / 2
			OrigTe = myTe
			OrigTc = myTc
			myTe = CSng(TMidEvap)
			myTc = CSng(TMidCond)
		End If
		' Rated capacity and power come from Calc10 at the same (myTe, myTc), using cc and ww
		' respectively.
		CapRated = CDbl(Calc10(myTe, myTc, cc))
		If myrefr = "704A" Then
			' For 704A, capacity is rounded to one decimal and sent through a text format and back
			' to Double.
			CapRated = CDbl(Format(System.Math.Round(CapRated, 1), "###.00"))
		End If
		Power = CDbl(Calc10(myTe, myTc, ww))
		If myrefr = "704A" Then
			' Power is rounded to one decimal, and the "####" format then rounds it to a whole
			' number: 1234.56 becomes 1234.6 and then 1235.
			Power = CDbl(Format(System.Math.Round(Power, 1), "####"))
		End If
		' The correction to the requested return gas myRG and subcooling mySC runs only when
		' mychkUseDefaults is 0. Gas enthalpies and volumes are taken at Pevap, while liquid
		' enthalpies depend only on temperature.
		If mychkUseDefaults = 0 Then
			LiqTempFile = myTc - mySC_File
			LiqTemp = myTc - mySC
			hGasRG = objclsRefrigProps.Enthalpy_V(myrefr, myRG, Pevap)
			hGasRGFile = objclsRefrigProps.Enthalpy_V(myrefr, myRG_File, Pevap)
			hLiqFile = objclsRefrigProps.Enthalpy_L(myrefr, LiqTempFile)
			hLiq = objclsRefrigProps.Enthalpy_L(myrefr, LiqTemp)
			DeltaH = hGasRG - hLiq
			DeltaHGas = hGasRGFile - hGasRG
			DeltaHFile = hGasRGFile - hLiqFile
			VolRGFile = objclsRefrigProps.Vapor_Vol(myrefr, myRG_File, Pevap)
			VolRG = objclsRefrigProps.Vapor_Vol(myrefr, myRG, Pevap)
			If CFH = 0 Then
				' Rated mass flow is rated capacity over the file's enthalpy difference, scaled by
				' the ratio of specific volumes. Example: CapRated 10000 and DeltaHFile 80 give
				' 125; VolRGFile 1.0 over VolRG 1.25 gives 100; with DeltaH 90 that is Capacity
				' 9000, and with Power 1000 an EER of 9.
				MassFlow = CapRated / DeltaHFile
				MassFlow = MassFlow * VolRGFile / VolRG
				Capacity = System.Math.Round(MassFlow * DeltaH, 0)
				EER = System.Math.Round(Capacity / Power, 2)
			Else
				Dim FlowFactor As Double
				' With a CFH value, the rated volume flow is compared to CFH and flowcf supplies a
				' factor for that ratio. Since FlowRatio * CFH equals VolFlow, Capacity works out
				' to VolFlow * FlowFactor * DeltaH / VolRG.
				Dim VolFlow As Double = CapRated / DeltaHFile * VolRGFile
				Dim FlowRatio As Double = VolFlow / CFH
				' A zero or negative ratio leaves the function before any result is assigned, so
				' the caller receives Nothing instead of an array.
				If FlowRatio <= 0 Then Exit Function
				FlowFactor = flowcf(ProdType, myrefr, myRG_File, myRG, FlowRatio)
				Capacity = System.Math.Round(FlowRatio * FlowFactor * DeltaH * CFH / VolRG, 0)
				EER = System.Math.Round(Capacity / Power, 2)
			End If
		End If
		If UseMetric Then
			' LCase makes the unit names case-insensitive; a unit matching no Case leaves its
			' slots at zero.
			Select Case LCase(CapUnits)
				Case "watts"
					Results(4) = CDbl(objclsRefrigProps.Cnvrt(Capacity, "BTUHtoW"))
					Results(1) = myRound(Results(4), 3, RoundingMethod)
				Case "kcal/hr"
					Results(4) = CDbl(objclsRefrigProps.Cnvrt(Capacity, "BTUHtokCalh"))
					Results(1) = myRound(Results(4), 2, RoundingMethod)
			End Select
			Select Case LCase(MFUnits)
				Case "g/s"
					Results(6) = CDbl(objclsRefrigProps.Cnvrt(MassFlow, "LBHtoGS"))
					Results(3) = myRound(Results(6), 6, RoundingMethod)
				Case "kg/hr"
					Results(6) = CDbl(objclsRefrigProps.Cnvrt(MassFlow, "LBStoKGH"))
					Results(3) = myRound(Results(6), 7, RoundingMethod)
			End Select
			Results(5) = CDbl(objclsRefrigProps.Cnvrt(EER, "EERtoCOP"))
			Results(2) = myRound(Results(5), 4, RoundingMethod)
		Else
			' In non-metric output, slots 4 to 6 keep the computed values and slots 1 to 3 hold
			' them after myRound.
			Results(1) = myRound(Capacity, 1, RoundingMethod)
			Results(2) = myRound(EER, 5, RoundingMethod)
			Results(3) = myRound(MassFlow, 8, RoundingMethod)
			Results(4) = Capacity
			Results(5) = EER
			Results(6) = MassFlow
		End If
		CalcCustCap_E = Results
	End Function

	''' <summary>
	''' Fits Value as a cubic in evaporating temperature E and condensing temperature C with ten
	''' terms in the order 1, E, C, E^2, EC, C^2, E^3, E^2C, EC^2, C^3. It builds the least-squares
	''' normal equations and solves them by Gaussian elimination. Points are read from index 1 to
	''' Number, and Coeff(1) to Coeff(10) come back in the same term order.
	''' </summary>
	Public Function CalcCoeff_(ByRef EvapTemp() As Double, ByRef CondTemp() As Double, ByRef Value() As Double, ByVal Number As Long) As Double()
		Dim PivotFlag As Boolean
		Dim NormMat(25, 25) As Double
		Dim Rhs(100) As Double
		Dim Col, Pt, CopyRow, SwapCol, CopyCol, Row, NextRow, BackRow As Long
		Dim StartCol As Double
		Dim PivotRow As Long
		Dim WorkMat(10, 10) As Double
		Dim MinPivot As Double
		Dim Size, Order As Long
		Dim Factor As Double
		Dim ElimRow As Long
		Dim Accum, SN, SE1, SE1C1, SE1C1V, SE1C2V, SE1C2, SE1C3, SE1C4, SE1C5, SE1V, SE2, SE2C1, SE2C1V, SE2C2, SE2C3, SE2C4, SE2V, SE3, SE3C1, SE3C2, SE3C3, SE3V, SE4, SE4C1, SE4C2, SE5, SE5C1, SE5C2, SE6, SC1, SC1V, SC2, SC2V, SC3, SC3V, SC4, SC5, SC6, SV As Double
		Dim SwapMat(10, 10) As Double
		Dim SwapRhs(10) As Double
		Dim Coeff(10) As Double
		SwapCol = 0
		SN = 0
		SE1 = 0
		SE2 = 0
		SE3 = 0
		SE4 = 0
		SE5 = 0
		SE6 = 0
		SE1C1 = 0
		SE2C1 = 0
		SE3C1 = 0
		SE4C1 = 0
		SE5C1 = 0
		SE1C2 = 0
		SE2C2 = 0
		SE3C2 = 0
		SE4C2 = 0
		SE5C2 = 0
		SE1C3 = 0
		SE2C3 = 0
		SE3C3 = 0
		SE1C4 = 0
		SE2C4 = 0
		SE1C5 = 0
		SC1 = 0
		SC2 = 0
		SC3 = 0
		SC4 = 0
		SC5 = 0
		SC6 = 0
		SV = 0
		SE1V = 0
		SE2V = 0
		SC1V = 0
		SE1C1V = 0
		SE2C1V = 0
		SC2V = 0
		SE1C2V = 0
		SE3V = 0
		SC3V = 0
		Dim E1, E3, E5, E4, E6, E2, C1, C3, C5, C4, C6, C2, Y1 As Double
		' Each point adds its products to the running sums: SE2C1 sums E^2 times C, and a trailing
		' V means the product is also multiplied by Value.
		For Pt = 1 To Number
			E1 = EvapTemp(Pt)
			E2 = EvapTemp(Pt) * E1
			E3 = EvapTemp(Pt) * E2
			E4 = EvapTemp(Pt) * E3
			E5 = EvapTemp(Pt) * E4
			E6 = EvapTemp(Pt) * E5
			C1 = CondTemp(Pt)
			C2 = CondTemp(Pt) * C1
			C3 = CondTemp(Pt) * C2
			C4 = CondTemp(Pt) * C3
			C5 = CondTemp(Pt) * C4
			C6 = CondTemp(Pt) * C5
			Y1 = Value(Pt)
			SN = SN + 1
			SE1 = SE1 + E1
			SE2 = SE2 + E2
			SE3 = SE3 + E3
			SE4 = SE4 + E4
			SE5 = SE5 + E5
			SE6 = SE6 + E6
			SE1C1 = SE1C1 + E1 * C1
			SE2C1 = SE2C1 + E2 * C1
			SE3C1 = SE3C1 + E3 * C1
			SE4C1 = SE4C1 + E4 * C1
			SE5C1 = SE5C1 + E5 * C1
			SE1C2 = SE1C2 + E1 * C2
			SE2C2 = SE2C2 + E2 * C2
			SE3C2 = SE3C2 + E3 * C2
			SE4C2 = SE4C2 + E4 * C2
			SE1C3 = SE1C3 + E1 * C3
			SE2C3 = SE2C3 + E2 * C3
			SE3C3 = SE3C3 + E3 * C3
			SE1C4 = SE1C4 + E1 * C4
			SE2C4 = SE2C4 + E2 * C4
			SE1C5 = SE1C5 + E1 * C5
			SC1 = SC1 + C1
			SC2 = SC2 + C2
			SC3 = SC3 + C3
			SC4 = SC4 + C4
			SC5 = SC5 + C5
			SC6 = SC6 + C6
			SV = SV + Y1
			SE1V = SE1V + E1 * Y1
			SE2V = SE2V + E2 * Y1
			SE3V = SE3V + E3 * Y1
			SC1V = SC1V + C1 * Y1
			SE1C1V = SE1C1V + E1 * C1 * Y1
			SE2C1V = SE2C1V + E2 * C1 * Y1
			SC2V = SC2V + C2 * Y1
			SC3V = SC3V + C3 * Y1
			SE1C2V = SE1C2V + E1 * C2 * Y1
		Next Pt
		' Rhs(i) is the sum of term i times Value, and NormMat(i, j) is the sum of term i times
		' term j, so the matrix is symmetric. For example, row 4 is the E^2 term, and NormMat(4,
		' 5) sums E^2 times EC, which is SE3C1.
		Rhs(1) = SV
		Rhs(2) = SE1V
		Rhs(3) = SC1V
		Rhs(4) = SE2V
		Rhs(5) = SE1C1V
		Rhs(6) = SC2V
		Rhs(7) = SE3V
		Rhs(8) = SE2C1V
		Rhs(9) = SE1C2V
		Rhs(10) = SC3V
		NormMat(1, 1) = SN
		NormMat(1, 2) = SE1
		NormMat(1, 3) = SC1
		NormMat(1, 4) = SE2
		NormMat(1, 5) = SE1C1
		NormMat(1, 6) = SC2
		NormMat(1, 7) = SE3
		NormMat(1, 8) = SE2C1
		NormMat(1, 9) = SE1C2
		NormMat(1, 10) = SC3
		NormMat(2, 1) = SE1
		NormMat(2, 2) = SE2
		NormMat(2, 3) = SE1C1
		NormMat(2, 4) = SE3
		NormMat(2, 5) = SE2C1
		NormMat(2, 6) = SE1C2
		NormMat(2, 7) = SE4
		NormMat(2, 8) = SE3C1
		NormMat(2, 9) = SE2C2
		NormMat(2, 10) = SE1C3
		NormMat(3, 1) = SC1
		NormMat(3, 2) = SE1C1
		NormMat(3, 3) = SC2
		NormMat(3, 4) = SE2C1
		NormMat(3, 5) = SE1C2
		NormMat(3, 6) = SC3
		NormMat(3, 7) = SE3C1
		NormMat(3, 8) = SE2C2
		NormMat(3, 9) = SE1C3
		NormMat(3, 10) = SC4
		NormMat(4, 1) = SE2
		NormMat(4, 2) = SE3
		NormMat(4, 3) = SE2C1
		NormMat(4, 4) = SE4
		NormMat(4, 5) = SE3C1
		NormMat(4, 6) = SE2C2
		NormMat(4, 7) = SE5
		NormMat(4, 8) = SE4C1
		NormMat(4, 9) = SE3C2
		NormMat(4, 10) = SE2C3
		NormMat(5, 1) = SE1C1
		NormMat(5, 2) = SE2C1
		NormMat(5, 3) = SE1C2
		NormMat(5, 4) = SE3C1
		NormMat(5, 5) = SE2C2
		NormMat(5, 6) = SE1C3
		NormMat(5, 7) = SE4C1
		NormMat(5, 8) = SE3C2
		NormMat(5, 9) = SE2C3
		NormMat(5, 10) = SE1C4
		NormMat(6, 1) = SC2
		NormMat(6, 2) = SE1C2
		NormMat(6, 3) = SC3
		NormMat(6, 4) = SE2C2
		NormMat(6, 5) = SE1C3
		NormMat(6, 6) = SC4
		NormMat(6, 7) = SE3C2
		NormMat(6, 8) = SE2C3
		NormMat(6, 9) = SE1C4
		NormMat(6, 10) = SC5
		NormMat(7, 1) = SE3
		NormMat(7, 2) = SE4
		NormMat(7, 3) = SE3C1
		NormMat(7, 4) = SE5
		NormMat(7, 5) = SE4C1
		NormMat(7, 6) = SE3C2
		NormMat(7, 7) = SE6
		NormMat(7, 8) = SE5C1
		NormMat(7, 9) = SE4C2
		NormMat(7, 10) = SE3C3
		NormMat(8, 1) = SE2C1
		NormMat(8, 2) = SE3C1
		NormMat(8, 3) = SE2C2
		NormMat(8, 4) = SE4C1
		NormMat(8, 5) = SE3C2
		NormMat(8, 6) = SE2C3
		NormMat(8, 7) = SE5C1
		NormMat(8, 8) = SE4C2
		NormMat(8, 9) = SE3C3
		NormMat(8, 10) = SE2C4
		NormMat(9, 1) = SE1C2
		NormMat(9, 2) = SE2C2
		NormMat(9, 3) = SE1C3
		NormMat(9, 4) = SE3C2
		NormMat(9, 5) = SE2C3
		NormMat(9, 6) = SE1C4
		NormMat(9, 7) = SE4C2
		NormMat(9, 8) = SE3C3
		NormMat(9, 9) = SE2C4
		NormMat(9, 10) = SE1C5
		NormMat(10, 1) = SC3
		NormMat(10, 2) = SE1C3
		NormMat(10, 3) = SC4
		NormMat(10, 4) = SE2C3
		NormMat(10, 5) = SE1C4
		NormMat(10, 6) = SC5
		NormMat(10, 7) = SE3C3
		NormMat(10, 8) = SE2C4
		NormMat(10, 9) = SE1C5
		NormMat(10, 10) = SC6
		Order = 10
		Size = Order
		' Elimination works on WorkMat so NormMat stays intact; only indices 1 to 10 of these
		' arrays are used.
		For CopyRow = 1 To 10
			For CopyCol = 1 To 10
				WorkMat(CopyRow, CopyCol) = NormMat(CopyRow, CopyCol)
			Next CopyCol
		Next CopyRow
		For Row = 1 To Size
			PivotRow = Row
			MinPivot = 1000
			Do
				If System.Math.Abs(WorkMat(Row, Row)) < MinPivot Then
					MinPivot = System.Math.Abs(WorkMat(Row, Row))
				End If
				If System.Math.Abs(WorkMat(Row, Row)) <= 0.001 And PivotFlag Then
					PivotRow = PivotRow + Pt
					If PivotRow > Size Then
						PivotFlag = False
					End If
				End If
				' At a diagonal of 1e-12 or less, a later row is tried as pivot, with PivotRow
				' stepping by Pt. Once it passes Size, the function exits with no result and the
				' caller gets Nothing. With Number = 0 every sum is zero, so row 1 runs out of
				' candidates and exits.
				If System.Math.Abs(WorkMat(Row, Row)) <= 1.0E-12 Then
					PivotRow = PivotRow + Pt
					If PivotRow > Size Then
						PivotFlag = False
						Exit Function
					End If
					' If the candidate row also has a near-zero entry in this column, Continue Do
					' repeats the test and moves PivotRow on again.
					If System.Math.Abs(WorkMat(PivotRow, Row)) <= 1.0E-12 Then
						Continue Do
					End If
					' Swaps the right-hand sides and the remaining columns of the two rows;
					' columns left of Row are already zero in both.
					SwapRhs(Row) = Rhs(Row)
					Rhs(Row) = Rhs(PivotRow)
					Rhs(PivotRow) = SwapRhs(Row)
					For SwapCol = Row To Size
						SwapMat(Row, SwapCol) = WorkMat(Row, SwapCol)
						WorkMat(Row, SwapCol) = WorkMat(PivotRow, SwapCol)
						WorkMat(PivotRow, SwapCol) = SwapMat(Row, SwapCol)
					Next SwapCol
				End If
				Exit Do
			Loop
			' Subtracts a multiple of the pivot row from every row below it, zeroing column Row,
			' and updates the right-hand side with the same factor.
			NextRow = Row + 1
			If Row < Size Then
				For ElimRow = NextRow To Size
					Factor = WorkMat(ElimRow, Row) / WorkMat(Row, Row)
					Rhs(ElimRow) = Rhs(ElimRow) - Rhs(Row) * Factor
					For Col = Row To Size
						WorkMat(ElimRow, Col) = WorkMat(ElimRow, Col) - WorkMat(Row, Col) * Factor
					Next Col
				Next ElimRow
			End If
		Next Row
		' Back substitution runs from the last row upward; each coefficient uses the already
		' solved coefficients to its right.
		BackRow = Size
		Do
			Accum = 0
			If BackRow < Size Then
				StartCol = BackRow + 1
				For Col = StartCol To Size
					Accum = Accum + WorkMat(BackRow, Col) * Coeff(Col)
				Next Col
			End If
			Coeff(BackRow) = (Rhs(BackRow) - Accum) / WorkMat(BackRow, BackRow)
			If BackRow <= 1 Then Exit Do
			BackRow = BackRow - 1
		Loop
		' Coeff(0) is never set and stays zero.
		CalcCoeff_ = Coeff
	End Function

	''' <summary>
	''' Ideal EER: suction is at return gas temperature RG and evaporator dew pressure and is
	''' compressed at constant entropy to the condenser dew pressure, with liquid at Tc - SC.
	''' </summary>
	Public Function TEER_(ByVal Te As Double, ByVal Tc As Double, ByVal RG As Double, ByVal SC As Double, ByVal myrefr As String) As Object
		Dim hSuction, hDischarge, hLiq, TLiq As Double
		Dim Pcond As Double = objclsRefrigProps.P_Dew(myrefr, Tc)
		Dim Pevap As Double = objclsRefrigProps.P_Dew(myrefr, Te)
		TLiq = Tc - SC
		hLiq = objclsRefrigProps.Enthalpy_L(myrefr, TLiq)
		' The discharge state has the suction entropy at Pcond, which gives the isentropic
		' discharge temperature and enthalpy.
		Dim sSuction As Double = objclsRefrigProps.Entropy_V(myrefr, RG, Pevap)
		Dim TDischarge As Double = objclsRefrigProps.T_ps(myrefr, Pcond, sSuction)
		hDischarge = objclsRefrigProps.Enthalpy_V(myrefr, TDischarge, Pcond)
		hSuction = objclsRefrigProps.Enthalpy_V(myrefr, RG, Pevap)
		' Refrigerating effect over compression work is a coefficient of performance; the WtoBTUH
		' conversion of the numerator turns it into an EER, rounded to two decimals.
		TEER_ = System.Math.Round(objclsRefrigProps.Cnvrt(hSuction - hLiq, "WtoBTUH") / (hDischarge - hSuction), 2)
	End Function

	''' <summary>
	''' Follows CalcCustCap_E, but the caller supplies the pressures Pc and Ps and the new-condition
	''' enthalpies and volume. Results gains slot 9 for useful capacity.
	''' </summary>
	Public Function CalcCustCap_FE_(ByVal myrefr As String, ByVal myTe As Single, ByVal myTc As Single, ByVal myRG As Single, ByVal mySC As Single, ByVal mychkUseDefaults As Integer, ByVal myConvMid_Dew As Integer, ByVal myUseVoltCode As String, ByVal myFreq As Long, ByVal mySC_File As Single, ByVal myRG_File As Single, ByRef cc() As Double, ByRef ww() As Double, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, ByVal myUsefulSH As Double, ByVal Pc As Double, ByVal Ps As Double, ByVal hNewRG As Double, ByVal hNewSC As Double, ByVal vNewRG As Double, ByVal hNewUSH As Double, Optional ByVal CFH As Double = 0, Optional ByVal ProdType As String = "", Optional ByVal RoundingMethod As Integer = 0) As Double()
		Dim Capacity, DeltaH, EER, MassFlow As Double
		Dim CapRated, DeltaHFile, DeltaHGas, UsefulCap, hBubbleEvap, hDewEvap, hLiqSC, hGasRGFile, hLiqFile As Double
		Dim LiqTempFile As Single
		Dim PDewEvap, PBubEvap, PMidEvap, PDewCond, PBubCond, PMidCond, Power, TBubEvap, TDewEvap, TInlet, TMidEvap, TBubCond, TLiq, VolRGFile As Double
		Dim Results(9) As Double
		' Only for 407C without midpoint conversion are the given pressures replaced, using the
		' same midpoint steps as CalcCustCap_E; Ps then feeds the file-condition lookups below.
		If myrefr = "407C" And Not myConvMid_Dew = 1 Then
			PDewCond = objclsRefrigProps.P_Dew(myrefr, myTc)
			PBubCond = objclsRefrigProps.P_Bubble(myrefr, myTc)
			PMidCond = (PDewCond + PBubCond) / 2
			Pc = PMidCond
			PDewEvap = objclsRefrigProps.P_Dew(myrefr, myTe)
			PBubEvap = objclsRefrigProps.P_Bubble(myrefr, myTe)
			PMidEvap = (PDewEvap + PBubEvap) / 2
			Ps = PMidEvap
			TBubCond = objclsRefrigProps.T_Bubble(myrefr, PDewCond)
			TLiq = TBubCond - mySC
			hLiqSC = objclsRefrigProps.Enthalpy_L(myrefr, TLiq)
			TBubEvap = objclsRefrigProps.T_Bubble(myrefr, PDewEvap)
			TDewEvap = objclsRefrigProps.T_Dew(myrefr, PDewEvap)
			hBubbleEvap = objclsRefrigProps.Enthalpy_L(myrefr, TBubEvap)
			hDewEvap = objclsRefrigProps.Enthalpy_V(myrefr, TDewEvap, PDewEvap)
			TInlet = (hLiqSC - hBubbleEvap) / (hDewEvap - hBubbleEvap) * (TDewEvap - TBubEvap) + TBubEvap
			TMidEvap = (TInlet + TDewEvap) / 2
			Ps = (objclsRefrigProps.P_Bubble(myrefr, TMidEvap) + PDewEvap) / 2
		End If
		CapRated = CDbl(Calc10(myTe, myTc, cc))
		If myrefr = "704A" Then
			CapRated = CDbl(Format(System.Math.Round(CapRated, 1), "###.00"))
		End If
		Power = CDbl(Calc10(myTe, myTc, ww))
		If myrefr = "704A" Then
			Power = CDbl(Format(System.Math.Round(Power, 1), "####"))
		End If
		If mychkUseDefaults = 0 Then
			LiqTempFile = myTc - mySC_File
			hGasRGFile = objclsRefrigProps.Enthalpy_V(myrefr, myRG_File, Ps)
			hLiqFile = objclsRefrigProps.Enthalpy_L(myrefr, LiqTempFile)
			' The capacity difference uses the caller's hNewRG and hNewSC, and vNewRG takes the
			' place of a looked-up return-gas volume in the mass-flow scaling.
			DeltaH = hNewRG - hNewSC
			DeltaHGas = hGasRGFile - hNewRG
			DeltaHFile = hGasRGFile - hLiqFile
			VolRGFile = objclsRefrigProps.Vapor_Vol(myrefr, myRG_File, Ps)
			MassFlow = CapRated / DeltaHFile
			MassFlow = MassFlow * VolRGFile / vNewRG
			Capacity = System.Math.Round(MassFlow * DeltaH, 0)
			EER = System.Math.Round(Capacity / Power, 2)
			' Useful capacity applies the same mass flow to the enthalpy rise up to hNewUSH
			' instead of up to the return gas state.
			UsefulCap = MassFlow * (hNewUSH - hNewSC)
		End If
		If UseMetric Then
			Select Case LCase(CapUnits)
				Case "watts"
					Results(4) = CDbl(objclsRefrigProps.Cnvrt(Capacity, "BTUHtoW"))
					Results(1) = myRound(Results(4), 3, RoundingMethod)
				Case "kcal/hr"
					Results(4) = CDbl(objclsRefrigProps.Cnvrt(Capacity, "BTUHtokCalh"))
					Results(1) = myRound(Results(4), 2, RoundingMethod)
					' For kcal/hr, useful capacity is converted and rounded into slot 9 alongside
					' the capacity.
					Results(9) = myRound(CDbl(objclsRefrigProps.Cnvrt(UsefulCap, "BTUHtokCalh")), 2, RoundingMethod)
			End Select
			Select Case LCase(MFUnits)
				Case "g/s"
					Results(6) = CDbl(objclsRefrigProps.Cnvrt(MassFlow, "LBHtoGS"))
					Results(3) = myRound(Results(6), 6, RoundingMethod)
				Case "kg/hr"
					Results(6) = CDbl(objclsRefrigProps.Cnvrt(MassFlow, "LBStoKGH"))
					Results(3) = myRound(Results(6), 7, RoundingMethod)
			End Select
			Results(5) = CDbl(objclsRefrigProps.Cnvrt(EER, "EERtoCOP"))
			Results(2) = myRound(Results(5), 4, RoundingMethod)
		Else
			Results(1) = myRound(Capacity, 1, RoundingMethod)
			Results(2) = myRound(EER, 5, RoundingMethod)
			Results(3) = myRound(MassFlow, 8, RoundingMethod)
			Results(4) = Capacity
			Results(5) = EER
			Results(6) = MassFlow
			' Slot 9 holds the rounded useful capacity in non-metric output; slots 7 and 8 are not
			' written.
			Results(9) = myRound(UsefulCap, 1, RoundingMethod)
		End If
		CalcCustCap_FE_ = Results
	End Function

End Class

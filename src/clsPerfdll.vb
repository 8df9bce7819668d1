' Exposes refrigerant property lookups, performance calculations and rating-table header and
' template assembly to COM callers, mostly by forwarding to three helper objects that each
' instance owns. When MetricUnits is set, the property wrappers convert metric inputs to °F and
' psi before calling the property helper, then convert the results back. Several methods share
' state through the property helper's BPT value. LiquidTemp and SubCooling write it.
' CalcDewPtCondEvapTemp and CalcMidPtCondEvapTemp read it through the BPT property right after
' calling LiquidTemp. SelectTemplate, SelectTemplateFromDB and TableHeaders return pipe-delimited
' strings that callers split by position, so field order is part of the contract.
Option Strict Off
Option Explicit On

''' <summary>
''' ComClass publishes the class to COM under the three fixed GUID constants below. Changing any of
''' them gives the class a new COM identity, so clients bound to the old IDs will no longer find it.
''' </summary>
<ComClass(clsPerfdll.ClassId, clsPerfdll.InterfaceId, clsPerfdll.EventsId)> Public Class clsPerfdll

	Public Const ClassId As String = "6bd5275a-989d-46b7-9bbd-c651f3de327f"
	Public Const InterfaceId As String = "3ac3ae32-57ea-4fe8-8f91-4b49e2ad26bc"
	Public Const EventsId As String = "3cb53956-4acc-4d8f-990c-620e5ba750ee"

	''' <summary>
	''' Template helper behind SelectTemplate's per-application sort lookups, the voltage list,
	''' DetermineVoltageValue, outsideEnv and the voltage text rebuilt in TableHeaders.
	''' </summary>
	Private objclsTemplates As New clsTemplates

	''' <summary>
	''' Property helper that every thermodynamic wrapper calls. It also holds the BPT value that
	''' LiquidTemp and SubCooling write and that the dew/mid-point solvers read back.
	''' </summary>
	Private objclsRefrigProps As New clsRefrigProps
	''' <summary>
	''' Calculation helper. The settings properties below store their values on this object, so a
	''' setting made once applies to every later calculation on the same instance.
	''' </summary>
	Private objclsCalculations As New clsCalculations


	''' <summary>
	''' Returns the bubble-point temperature most recently stored by LiquidTemp or SubCooling. It is
	''' in °C when metric mode was on during that call and in °F otherwise, and it stays stale until
	''' one of them runs again.
	''' </summary>
	Public ReadOnly Property BPT() As Double
		Get
			BPT = objclsRefrigProps.BPT
		End Get
	End Property
	''' <summary>
	''' Starts False, so every wrapper works in imperial units until a caller sets MetricUnits.
	''' </summary>
	Dim blnMetricUnits As Boolean
	Public Property MetricUnits() As Boolean
		Get
			MetricUnits = blnMetricUnits
		End Get
		Set(ByVal Value As Boolean)
			blnMetricUnits = Value
		End Set
	End Property

	''' <summary>
	''' This and the following read/write properties hold no state of their own. They read and write
	''' fields of objclsCalculations directly.
	''' </summary>
	Public Property IncludeDLT() As Boolean
		Get
			IncludeDLT = objclsCalculations.blnIncDLT
		End Get
		Set(ByVal value As Boolean)
			objclsCalculations.blnIncDLT = value
		End Set
	End Property


	Public Property ProdType() As String
		Get
			ProdType = objclsCalculations.ProdType
		End Get
		Set(ByVal value As String)
			objclsCalculations.ProdType = value
		End Set
	End Property

	Public Property AmbientTemp() As String
		Get
			AmbientTemp = objclsCalculations.AmbientTemp
		End Get
		Set(ByVal value As String)
			objclsCalculations.AmbientTemp = value
		End Set
	End Property

	Public Property AppCode() As String
		Get
			AppCode = objclsCalculations.AppCode
		End Get
		Set(ByVal value As String)
			objclsCalculations.AppCode = value
		End Set
	End Property

	Public Property Model() As String
		Get
			Model = objclsCalculations.Model
		End Get
		Set(ByVal value As String)
			objclsCalculations.Model = value
		End Set
	End Property
	Public ReadOnly Property CriticalTemp() As Double
		Get
			CriticalTemp = objclsRefrigProps.CriticalTemp
		End Get
	End Property

	Public ReadOnly Property CriticalPress() As Double
		Get
			CriticalPress = objclsRefrigProps.CriticalPress
		End Get
	End Property
	Public ReadOnly Property MolarMass() As Double
		Get
			MolarMass = objclsRefrigProps.MolarMass
		End Get
	End Property

	Public Property ForceCalculate() As Boolean
		Get
			ForceCalculate = objclsCalculations.blnForceCalc
		End Get
		Set(ByVal Value As Boolean)
			objclsCalculations.blnForceCalc = Value
		End Set
	End Property

	Public Property UseNewSITEquation() As Boolean
		Get
			UseNewSITEquation = objclsCalculations.blnUseNewSITEquation
		End Get
		Set(ByVal Value As Boolean)
			objclsCalculations.blnUseNewSITEquation = Value
		End Set
	End Property

	''' <summary>
	''' Pure pass-through. The Object result is whatever TEER_ produces, with no unit conversion
	''' applied here.
	''' </summary>
	Public Function TEER(ByVal Te As Double, ByVal Tc As Double, ByVal RG As Double, ByVal SC As Double, ByVal myrefr As String) As Object
		TEER = objclsCalculations.TEER_(Te, Tc, RG, SC, myrefr)
	End Function
	Public Function COPRound(ByVal Value As Double, ByVal UnitType As Integer) As Double
		' The third argument to myRound is always 0 from this entry point. Only the value and unit
		' type vary.
		COPRound = objclsCalculations.myRound(Value, UnitType, 0)
	End Function
	''' <summary>
	''' The arrays are passed ByRef straight through, so any changes the inner routine makes to them
	''' are visible to the caller.
	''' </summary>
	Public Function CalcCoeff(ByRef EvapTemp() As Double, ByRef CondTemp() As Double, ByRef Value() As Double, ByVal Number As Long) As Double()
		CalcCoeff = objclsCalculations.CalcCoeff_(EvapTemp, CondTemp, Value, Number)
	End Function
	Public Function RatingTable(ByVal Te As String, ByVal Tc As String, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, _
	   ByVal FirstHalf As String, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, ByVal cc0 As String, ByVal EconBaseRRNo As String, ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double, ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, ByVal UseTemplate As String, Optional ByVal RoundingMethod As Integer = 0, Optional ByVal Model As String = "", Optional ByVal IsTranscritical As Boolean = False, Optional ByVal dblDischargePress As Double = 1305) As String
		' Forwards all arguments in declaration order. The optional defaults, such as a discharge
		' pressure of 1305, reach RatingTable_ unchanged when the caller omits them.
		RatingTable = objclsCalculations.RatingTable_(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, EnvelopeRestrictionNotes, FirstHalf, UseMetric, CapUnits, MFUnits, cc0, EconBaseRRNo, CondSC, TD, ESH, cmbAutoSC, chkEconomizer, UseTemplate, RoundingMethod, Model, IsTranscritical, dblDischargePress)
	End Function

	Public Function PerfVals(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal UseTemplate As String = "") As String
		PerfVals = objclsCalculations.PerfVals_(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, EnvelopeRestrictionNotes, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod, UseTemplate)
	End Function
	Public Function PerfVals_NoEnvelope(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal UseTemplate As String = "") As String
		PerfVals_NoEnvelope = objclsCalculations.PerfVals_NoEnvelope(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, EnvelopeRestrictionNotes, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod, UseTemplate)
	End Function
	Public Function PerfValsG(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0) As String
		PerfValsG = objclsCalculations.PerfValsG_(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, EnvelopeRestrictionNotes, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod)
	End Function
	Public Function PerfVals_Vapor(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal SIT_c As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double, ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, ByVal EconBaseRRNo As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByRef EnvelopeRestrictionNotes As String = "")
		' EnvelopeRestrictionNotes is ByRef in both signatures, so notes written by the inner
		' routine flow back to the caller. With no As clause, the result is returned as Object.
		PerfVals_Vapor = objclsCalculations.PerfVals_Vapor_(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, SIT_c, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, CondSC, TD, ESH, cmbAutoSC, chkEconomizer, EconBaseRRNo, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod, EnvelopeRestrictionNotes)
	End Function
	Public Function PerfVals_Vapor1(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal SIT_c As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double, ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, ByVal EconBaseRRNo As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal Model As String = "")
		' Same inputs as PerfVals_Vapor plus Model. The last inner argument is always an empty
		' string here, so no envelope notes are passed in or returned.
		PerfVals_Vapor1 = objclsCalculations.PerfVals_Vapor1_(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, SIT_c, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, CondSC, TD, ESH, cmbAutoSC, chkEconomizer, EconBaseRRNo, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod, Model, "")
	End Function
	Public Function PerfVals_CO2(ByVal TestedVolts As String, ByVal Freq As Integer, ByVal UseVoltCode As String, ByVal phase As Integer, ByVal ProdType As String, ByVal dblRG_File As Double, ByVal dblSH_File As Double, ByVal ConstSH As String, ByVal dblEvapTemp As Double, ByVal dblCondTemp As Double, ByVal dblSHTemp As Double, ByVal dblRGTemp As Double, ByVal dblSubcooling As Double, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal dblEvapSH As Double, ByVal strEnvString As String, ByVal RestrictEnvString As String, ByVal IsTranscritical As Boolean, ByVal dblDischargePress As Double, ByVal IsMetric As Boolean, ByVal strCapUnit As String, ByVal strMFUnit As String, Optional ByVal IsAuto As Boolean = False) As Object
		' TestedVolts is a String on this entry point, unlike the other PerfVals variants. The
		' final argument to PerfVals_CO2_ is fixed at False.
		PerfVals_CO2 = objclsCalculations.PerfVals_CO2_(TestedVolts, Freq, UseVoltCode, phase, ProdType, dblRG_File, dblSH_File, ConstSH, dblEvapTemp, dblCondTemp, dblSHTemp, dblRGTemp, dblSubcooling, ww, aa, mm, dblEvapSH, strEnvString, RestrictEnvString, IsTranscritical, dblDischargePress, IsMetric, strCapUnit, strMFUnit, IsAuto, False)
	End Function
	''' <summary>
	''' Builds "|field0|field1|field2|field3|" from the template sort chosen by Application, with
	''' "Null" when field3 is empty. It then appends the voltage list, each entry followed by "|".
	''' The same voltage entries are appended to ReportAttributeVoltCode, which is not cleared
	''' first. When the voltage list reports -1, the whole result becomes "|0|0|0|0|" and
	''' ReportAttributeVoltCode is emptied.
	''' </summary>
	Public Function SelectTemplate(ByVal Application As String, ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Booster As String, ByVal DemCool As String, ByVal TwoStgwSC As String, ByVal TwoStg As String, ByVal AllVoltages As String, ByVal Phase As String, ByVal TestedVolts As Double, ByVal Frequency As String, ByVal UseVoltCode As String, Optional ByRef ReportAttributeVoltCode As String = "") As String
		Dim data() As String
		Dim Voltage() As String
		Dim blanks As Boolean
		Dim tmpVoltCodes As String
		Dim Count As Integer
		Dim blnSentZB_RFT_KVE_RRT_AF_AR As Boolean
		Dim OrigRefrigerant As String
		Dim strReturnData As String

		data = Nothing
		Voltage = Nothing
		blanks = Nothing
		tmpVoltCodes = "Null"
		blnSentZB_RFT_KVE_RRT_AF_AR = False
		'this is to handle ZB*K5 and RFT and RRT and AF and AR in mid dew point
		OrigRefrigerant = Refrigerant
		' For ZB models with K5 after the first character, ZF models with KVE for MV or LT, and
		' RFT, RRT, AF or AR models, a 448A, 449A or 450A request is looked up as 407A. The flag
		' makes the 407A text in data(1) get swapped back to the requested refrigerant after the
		' sort.
		If Not ((Model.ToUpper.StartsWith("ZB") And InStr(1, Model, "K5") > 1) Or (Model.ToUpper.StartsWith("ZF") And InStr(3, Model, "KVE") > 1 And Application = "MV") Or (Model.ToUpper.StartsWith("ZF") And InStr(3, Model, "KVE") > 1 And Application = "LT") Or Model.ToUpper.StartsWith("RFT") Or Model.ToUpper.StartsWith("RRT") Or Model.ToUpper.StartsWith("AF") Or Model.ToUpper.StartsWith("AR")) And (Refrigerant.ToUpper = "448A" Or Refrigerant.ToUpper = "449A" Or Refrigerant.ToUpper = "450A") Then
			Refrigerant = "407A"
			blnSentZB_RFT_KVE_RRT_AF_AR = True
		End If
		'this is to handle RST in Dew Point
		If Model.ToUpper.StartsWith("RST") And (Application = "MD" Or Application = "MT") And (OrigRefrigerant.ToUpper = "448A" Or OrigRefrigerant.ToUpper = "449A") Then
			' RST models in MD or MT with 448A or 449A keep the requested refrigerant and clear
			' the swap flag, so no 407A replacement happens for them.
			Refrigerant = OrigRefrigerant
			blnSentZB_RFT_KVE_RRT_AF_AR = False
		End If

		Dim rTable As clsTemplates = objclsTemplates
		' The tc application, matched case-insensitively, skips the sort methods entirely. It uses
		' a fixed header record and appends only the voltage entries.
		If Application.ToLower = "tc" Then
			strReturnData = "|TC_744_Discus|R-744|Semi-Hermetic |Null|"

			If Not blanks = True Then
				Voltage = rTable.ModelBoxVoltageValues(AllVoltages, Phase, ProdType, TestedVolts, Frequency, Model, UseVoltCode)
			End If
			' Voltage is a String array. Option Strict Off lets its count cell be compared with
			' -1, the value that signals no usable voltage list.
			If Voltage(0) = -1 Then
				GoTo RetVoltages
			End If
			' Voltage(0) holds a count n, and the loop copies cells 0 through 2n+1. For example, n
			' = 2 appends six entries: the count followed by five more cells.
			For Count = 0 To Voltage(0) * 2 + 1
				strReturnData = strReturnData & Voltage(Count) & "|"
				ReportAttributeVoltCode = ReportAttributeVoltCode & Voltage(Count) & "|"
			Next Count
			Return strReturnData
		End If

		' Application is trimmed before matching, and each group of codes routes to one sort
		' method. Later code reads data(0) through data(3), so every sort result must have at
		' least four elements.
		Select Case Trim(Application)
			Case "AC", "AB", "AH", "AL", "AS", "A6", "A3", "A5", "A2", "A7", "AO", "AP", "AE", "AV", "A4", "WC", "W4"
				data = rTable.AC_Sort(ProdType, Refrigerant, Model, Application)

			Case "AI"
				data = rTable.AI_Sort(ProdType, Refrigerant)

			Case "HT", "H5", "H3", "H7", "HV", "HG", "HD", "HW"
				data = rTable.HT_Sort(ProdType, Refrigerant, Model, Application)

			Case "LL"
				data = rTable.LL_Sort(ProdType, Refrigerant, Model)

			Case "LT", "BS", "LD", "LA", "LS"
				data = rTable.LT_Sort(ProdType, Refrigerant, Booster, DemCool, Model, TwoStgwSC, TwoStg, Application)

			Case "ML"
				data = rTable.ML_Sort(ProdType, Refrigerant, Model)

			Case "MT", "MV", "MM", "MD"
				data = rTable.MT_Sort(ProdType, Refrigerant, Model, Application)

			Case "M5"
				data = rTable.M5_Sort(ProdType, Refrigerant, Model)

			Case "EM", "EA"
				data = rTable.EM_Sort(ProdType, Refrigerant, Model)

			Case "XL"
				data = rTable.XL_Sort(ProdType, Refrigerant, TwoStgwSC, TwoStg, Model)

			Case "MC"
				data = rTable.MC_Sort(ProdType, Refrigerant)

			Case "LC"
				data = rTable.LC_Sort(ProdType, Refrigerant)

			Case "CY"
				data = rTable.CY_Sort(ProdType, Refrigerant)

			Case "LV", "LM"
				data = rTable.LV_Sort(ProdType, Refrigerant, Application, Model)

			Case "HP", "HI", "HE", "HA", "HB", "HC", "HH"
				data = rTable.HP_Sort(ProdType, Refrigerant, Model, Application)

			Case "X2", "X3"
				data = rTable.X2_Sort(ProdType, Refrigerant, Application)

			Case "O4", "O5"
				data = rTable.OX_Sort(ProdType, Refrigerant, Booster, DemCool, Model, TwoStgwSC, TwoStg)

			Case "CA"
				data = rTable.CA_Sort(ProdType, Refrigerant, Model, TwoStgwSC)

			Case "CL"
				data = rTable.CL_Sort(ProdType, Refrigerant, Model, TwoStgwSC)

			Case "CM"
				data = rTable.CM_Sort(ProdType, Refrigerant, Model, TwoStgwSC)

			Case "V1", "V2", "V3", "V4", "V5"
				data = rTable.VX_Sort(ProdType, Refrigerant, Model, Application)

			Case "TC"
			Case "HL"
				data = rTable.HL_Sort(ProdType, Refrigerant, Model, Application)
			Case "HR"
				data = rTable.HR_Sort(ProdType, Refrigerant, Model, Application)
			Case Else
				' Unknown application codes take whatever record myErrorFunction returns and still
				' go through the same formatting below.
				data = rTable.myErrorFunction()
		End Select
		If Not blanks = True Then
			Voltage = rTable.ModelBoxVoltageValues(AllVoltages, Phase, ProdType, TestedVolts, Frequency, Model, UseVoltCode)
		End If
		' Restores the requested refrigerant name in the label after a 407A lookup. For example, a
		' 448A request would turn a label containing 407A into one containing 448A.
		If blnSentZB_RFT_KVE_RRT_AF_AR And Not (data(1) Is Nothing) Then
			data(1) = data(1).Replace("407A", OrigRefrigerant)
		End If
		' An empty fourth field is written as the literal Null, so callers can always expect five
		' pipe-separated header fields.
		If data(3) = "" Then
			strReturnData = "|" & data(0) & "|" & data(1) & "|" & data(2) & "|Null|"
		Else
			strReturnData = "|" & data(0) & "|" & data(1) & "|" & data(2) & "|" & data(3) & "|"
		End If

		If Voltage(0) = -1 Then GoTo RetVoltages
		For Count = 0 To Voltage(0) * 2 + 1
			strReturnData = strReturnData & Voltage(Count) & "|"
			ReportAttributeVoltCode = ReportAttributeVoltCode & Voltage(Count) & "|"
		Next Count
		rTable = Nothing
		Return strReturnData
' Failure exit shared by both voltage checks. It discards any header fields already built and
' returns the all-zero record.
RetVoltages:
		ReportAttributeVoltCode = ""
		strReturnData = "|0|0|0|0|"
		Return strReturnData
	End Function
	''' <summary>
	''' Maps an exact, case-sensitive refrigerant code to its class label. Any code not listed,
	''' including a name with an R- prefix, falls back to "HFC". Only an exception returns an empty
	''' string.
	''' </summary>
	Public Function SelectRefType(ByVal Refrigerant As String) As String
		Try
			Select Case Refrigerant
				Case "12", "502"
					SelectRefType = "CFC"
				Case "134A", "32", "404A", "407A", "407C", "407F", "407H", "410A", "417A", "507"
					SelectRefType = "HFC"
				Case "22"
					SelectRefType = "HCFC"
				Case "290"
					SelectRefType = "HC"
				Case "448A", "449A", "450A", "513A"
					SelectRefType = "HFO"
				Case "704"
					SelectRefType = "He"
				Case "717"
					SelectRefType = "NH3"
				Case "744"
					SelectRefType = "R"
				Case Else
					SelectRefType = "HFC"
			End Select
		Catch ex As Exception
			SelectRefType = ""
		End Try
	End Function
	''' <summary>
	''' Re-labels SelectTemplate's output with a caller-supplied template id, refrigerant category
	''' and a product label chosen by ProdType. The voltage entries are kept. A missing, empty or
	''' "0" Template, or any exception, yields "|0|0|0|0|".
	''' </summary>
	Public Function SelectTemplateFromDB(ByVal Application As String, ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Booster As String, ByVal DemCool As String, ByVal TwoStgwSC As String, ByVal TwoStg As String, ByVal AllVoltages As String, ByVal Phase As String, ByVal TestedVolts As Double, ByVal Frequency As String, ByVal UseVoltCode As String, ByVal Template As String) As String
		Dim strVoltageCodes As String
		strVoltageCodes = String.Empty

		Dim strCompRefigId As String
		Dim strCategory As String
		Dim compVoltCode As String

		strCompRefigId = String.Empty
		strCategory = String.Empty
		compVoltCode = String.Empty
		Dim ReportAttributeVoltCode As String = ""
		Dim strReturnString As String

		Try
			' The voltage code passed to SelectTemplate is the model's last three characters. A
			' model shorter than three characters makes Substring throw, and the catch then
			' returns the zero record.
			strReturnString = SelectTemplate(Application, ProdType, Refrigerant, Model, Booster, DemCool, TwoStgwSC, TwoStg, AllVoltages, Phase, TestedVolts, Frequency, Model.Substring(Model.Length - 3), ReportAttributeVoltCode)
			Dim arrSelectTemplate() As String
			' The leading pipe makes element 0 empty, so element 4 is the fourth header field. For
			' example, "|T|R|N|V|" splits into "", T, R, N, V.
			arrSelectTemplate = strReturnString.Split("|")

			If Template IsNot Nothing Then
				If Not Template = "" And Not Template = "0" Then
					strCompRefigId = Template
					compVoltCode = arrSelectTemplate(4)
					Dim companyName As String

					' Picks the display label from ProdType alone. Codes not listed share the
					' default label.
					Select Case ProdType
						Case "A"
							companyName = "DORVINO®"
						Case "B"
							companyName = "SCREW COMPRESSOR"
						Case "C"
							companyName = "VALRERIX SCROLL®"
						Case "D"
							companyName = "DISCUS® COMPRESSOR"
						Case "H"
							companyName = "DORVINO®"
						Case "S"
							companyName = "RENVEDEX®"
						Case "V"
							companyName = "VALTEMEX®"
						Case "Z"
							companyName = "VALRERIX SCROLL®"
						Case Else
							companyName = "VALRERIX SCROLL®"
					End Select
					' For ProdType S, models containing 4mtl or 4msl in any case override the
					' label chosen above.
					If ProdType = "S" And (Model.ToLower.Contains("4mtl") Or Model.ToLower.Contains("4msl")) Then
						companyName = "VALRERIX™"
					End If

					' Category is the refrigerant class, a hyphen, then the code, so "404A"
					' becomes "HFC-404A". The HFC fallback only applies if SelectRefType caught an
					' exception.
					If Not SelectRefType(Refrigerant) = "" Then
						strCategory = SelectRefType(Refrigerant) & "-" & Refrigerant
					Else
						strCategory = "HFC" & "-" & Refrigerant
					End If

					If compVoltCode = "" Then
						strVoltageCodes = "|" & strCompRefigId & "|" & strCategory & "|" & companyName & "|" & "Null" & "|"
					Else
						strVoltageCodes = "|" & strCompRefigId & "|" & strCategory & "|" & companyName & "|" & compVoltCode & "|"
					End If

					' Replaces SelectTemplate's header with the rebuilt one but appends the
					' voltage entries that SelectTemplate collected into ReportAttributeVoltCode.
					strReturnString = strVoltageCodes & ReportAttributeVoltCode
				Else
					strReturnString = "|0|0|0|0|"
				End If
			Else
				strReturnString = "|0|0|0|0|"
			End If

		Catch ex As Exception
			' Clears the partially filled voltage text so a failure never returns half a record.
			ReportAttributeVoltCode = ""
			strReturnString = "|0|0|0|0|"
		End Try

		Return strReturnString
	End Function
	Public Function DetermineVoltageValue(ByVal Volts As String, ByVal Hertz As String, ByVal Phase As String, ByVal ProdType As String) As String
		DetermineVoltageValue = objclsTemplates.DetermineVoltageValue_(Volts, Hertz, Phase, ProdType)
	End Function
	Public Function DetermineAmpFactor(ByRef TestedVoltage As Long, ByRef Freq As Long, ByRef VoltageCode As String, ByVal Phase As Integer, ByVal ProdType As String) As Double
		' Voltage and frequency are ByRef, so the inner routine may change the caller's values.
		DetermineAmpFactor = objclsCalculations.DetermineAmpFactor_(TestedVoltage, Freq, VoltageCode, Phase, ProdType)
		' A zero factor is reported as 1, so TableHeaders can divide TestedVolts by the result
		' without a divide-by-zero.
		If DetermineAmpFactor = 0 Then DetermineAmpFactor = 1
	End Function
	Public Function outsideEnv(ByVal Te As Double, ByVal Tc As Double, ByVal EnvRestrictFlag As Single, ByVal EnvString As String) As Single
		' Forwards to the template helper unchanged. No unit conversion is applied to Te or Tc.
		outsideEnv = objclsTemplates.outsideEnv_(Te, Tc, EnvRestrictFlag, EnvString)
	End Function
	Public Function T_Dew_(ByVal refr As String, ByVal P As Double) As Double
		' In metric mode, P is converted from Pa to psi and then multiplied by 100000. The
		' caller's value is therefore treated as bar, matching the division by 100000 that the
		' pressure-returning wrappers apply on output.
		If blnMetricUnits Then
			P = CDbl(objclsRefrigProps.Cnvrt(P, "PAtoPSI"))
			P = P * 100 * 1000
		End If
		T_Dew_ = objclsRefrigProps.T_Dew(refr, P)
		If blnMetricUnits Then
			' The property helper returns °F, which is converted to °C only in metric mode.
			T_Dew_ = CDbl(objclsRefrigProps.Cnvrt(T_Dew_, "FtoC"))
		End If
	End Function
	Public Function P_Bubble_(ByVal refr As String, ByVal T As Double) As Double
		If blnMetricUnits Then
			T = CDbl(objclsRefrigProps.Cnvrt(T, "CtoF"))
		End If
		P_Bubble_ = objclsRefrigProps.P_Bubble(refr, T)
		' Converts the psi result to Pa, then divides by 100000, so a metric caller receives bar.
		' This is the inverse of the input scaling used in T_Dew_.
		If blnMetricUnits Then
			P_Bubble_ = CDbl(objclsRefrigProps.Cnvrt(P_Bubble_, "PSItoPA"))
			P_Bubble_ = P_Bubble_ / 100000
		End If
	End Function
	''' <summary>
	''' Both T and P are converted in metric mode. Entropy comes back per pound per degree Rankine
	''' and is converted to kJ per kg per kelvin.
	''' </summary>
	Public Function Entropy_V_(ByVal refr As String, ByVal T As Double, ByVal P As Double) As Double
		If blnMetricUnits Then
			T = CDbl(objclsRefrigProps.Cnvrt(T, "CtoF"))
			P = CDbl(objclsRefrigProps.Cnvrt(P, "PAtoPSI"))
			P = P * 100 * 1000
		End If
		Entropy_V_ = objclsRefrigProps.Entropy_V(refr, T, P)
		If blnMetricUnits Then
			Entropy_V_ = CDbl(objclsRefrigProps.Cnvrt(Entropy_V_, "BTULBRtoKJKGK"))
		End If
	End Function
	''' <summary>
	''' Entropy is converted from the metric unit to the imperial one before the call, so S and P
	''' must both be metric when MetricUnits is set.
	''' </summary>
	Public Function T_ps_(ByVal refr As String, ByVal P As Double, ByVal S As Double) As Double
		If blnMetricUnits Then
			S = CDbl(objclsRefrigProps.Cnvrt(S, "KJKGKtoBTULBR"))
			P = CDbl(objclsRefrigProps.Cnvrt(P, "PAtoPSI"))
			P = P * 100 * 1000
		End If
		T_ps_ = objclsRefrigProps.T_ps(refr, P, S)
		If blnMetricUnits Then
			T_ps_ = CDbl(objclsRefrigProps.Cnvrt(T_ps_, "FtoC"))
		End If
	End Function
	''' <summary>
	''' Only T is converted on input. The specific volume result is converted from cubic feet per
	''' pound to cubic metres per kilogram.
	''' </summary>
	Public Function V_Liq_(ByVal refr As String, ByVal T As Double) As Double
		If blnMetricUnits Then
			T = CDbl(objclsRefrigProps.Cnvrt(T, "CtoF"))
		End If
		V_Liq_ = objclsRefrigProps.V_Liq(refr, T)
		If blnMetricUnits Then
			V_Liq_ = CDbl(objclsRefrigProps.Cnvrt(V_Liq_, "CUFTLBtoM3KG"))
		End If
	End Function
	''' <summary>
	''' Uses the same bar-scaled pressure input as T_Dew_, but returns the bubble rather than the
	''' dew temperature.
	''' </summary>
	Public Function T_Bubble_(ByVal refr As String, ByVal P As Double) As Double
		If blnMetricUnits Then
			P = CDbl(objclsRefrigProps.Cnvrt(P, "PAtoPSI"))
			P = P * 100 * 1000
		End If
		T_Bubble_ = objclsRefrigProps.T_Bubble(refr, P)
		If blnMetricUnits Then
			T_Bubble_ = CDbl(objclsRefrigProps.Cnvrt(T_Bubble_, "FtoC"))
		End If
	End Function
	''' <summary>
	''' Liquid enthalpy depends on temperature alone here. Btu per pound is converted to kJ per kg
	''' in metric mode.
	''' </summary>
	Public Function Enthalpy_L_(ByVal refr As String, ByVal T As Double) As Double
		If blnMetricUnits Then
			T = CDbl(objclsRefrigProps.Cnvrt(T, "CtoF"))
		End If
		Enthalpy_L_ = objclsRefrigProps.Enthalpy_L(refr, T)
		If blnMetricUnits Then
			Enthalpy_L_ = CDbl(objclsRefrigProps.Cnvrt(Enthalpy_L_, "BTULBtoKJKG"))
		End If
	End Function
	''' <summary>
	''' Only T is converted. P reaches the property helper exactly as the caller gave it, in either
	''' unit mode.
	''' </summary>
	Public Function Enthalpy_SystemReport(ByVal refr As String, ByVal T As Double, ByVal P As Double) As Double
		If blnMetricUnits Then
			T = CDbl(objclsRefrigProps.Cnvrt(T, "CtoF"))
		End If
		Enthalpy_SystemReport = objclsRefrigProps.Enthalpy_SystemReport(refr, T, P)
		If blnMetricUnits Then
			Enthalpy_SystemReport = CDbl(objclsRefrigProps.Cnvrt(Enthalpy_SystemReport, "BTULBtoKJKG"))
		End If
	End Function
	''' <summary>
	''' As in Enthalpy_SystemReport, only T is converted and P is passed as given.
	''' </summary>
	Public Function Enthalpy_V_(ByVal refr As String, ByVal T As Double, ByVal P As Double) As Double
		If blnMetricUnits Then
			T = CDbl(objclsRefrigProps.Cnvrt(T, "CtoF"))
		End If
		Enthalpy_V_ = objclsRefrigProps.Enthalpy_V(refr, T, P)
		If blnMetricUnits Then
			Enthalpy_V_ = CDbl(objclsRefrigProps.Cnvrt(Enthalpy_V_, "BTULBtoKJKG"))
		End If
	End Function
	''' <summary>
	''' Overload without a pressure argument. It calls the property helper's two-argument
	''' Enthalpy_V.
	''' </summary>
	Public Function Enthalpy_V_(ByVal refr As String, ByVal T As Double) As Double
		If blnMetricUnits Then
			T = CDbl(objclsRefrigProps.Cnvrt(T, "CtoF"))
		End If
		Enthalpy_V_ = objclsRefrigProps.Enthalpy_V(refr, T)
		If blnMetricUnits Then
			Enthalpy_V_ = CDbl(objclsRefrigProps.Cnvrt(Enthalpy_V_, "BTULBtoKJKG"))
		End If
	End Function

	''' <summary>
	''' Both T and P are converted. The volume result is converted from cubic feet per pound to
	''' cubic metres per kilogram.
	''' </summary>
	Public Function Vapor_Vol_(ByVal refr As String, ByVal T As Double, ByVal P As Double) As Double
		If blnMetricUnits Then
			T = CDbl(objclsRefrigProps.Cnvrt(T, "CtoF"))
			P = CDbl(objclsRefrigProps.Cnvrt(P, "PAtoPSI"))
			P = P * 100 * 1000
		End If
		Vapor_Vol_ = objclsRefrigProps.Vapor_Vol(refr, T, P)
		If blnMetricUnits Then
			Vapor_Vol_ = CDbl(objclsRefrigProps.Cnvrt(Vapor_Vol_, "CUFTLBtoM3KG"))
		End If
	End Function
	''' <summary>
	''' Dew-side counterpart of P_Bubble_, with the same °C input and bar output in metric mode.
	''' </summary>
	Public Function P_Dew_(ByVal refr As String, ByVal T As Double) As Double
		If blnMetricUnits Then
			T = CDbl(objclsRefrigProps.Cnvrt(T, "CtoF"))
		End If
		P_Dew_ = objclsRefrigProps.P_Dew(refr, T)
		If blnMetricUnits Then
			P_Dew_ = CDbl(objclsRefrigProps.Cnvrt(P_Dew_, "PSItoPA"))
			P_Dew_ = P_Dew_ / 100000
		End If
	End Function
	''' <summary>
	''' E is passed as given in both modes. Only the pressure is rescaled.
	''' </summary>
	Public Function Quality(ByVal P As Double, ByVal E As Double, ByVal refr As String) As Double
		If blnMetricUnits Then
			E = E
			P = CDbl(objclsRefrigProps.Cnvrt(P, "PAtoPSI"))
			P = P * 100 * 1000
		End If
		' Quality is not returned directly. SpecificHeat_pe has to run first so that the helper's
		' Quality property reflects this pressure and enthalpy, so these two lines must stay in
		' this order.
		objclsRefrigProps.SpecificHeat_pe(P, E, refr)
		Quality = objclsRefrigProps.Quality
	End Function
	Public Function E_tp(ByVal T As Double, ByVal P As Double, ByVal refr As String) As Double
		If blnMetricUnits Then
			T = CDbl(objclsRefrigProps.Cnvrt(T, "CtoF"))
			P = CDbl(objclsRefrigProps.Cnvrt(P, "PAtoPSI"))
			P = P * 100 * 1000
		End If
		' Temperature and pressure in, enthalpy out, converted from Btu per pound to kJ per kg in
		' metric mode.
		E_tp = objclsRefrigProps.E_tp(T, P, refr)
		If blnMetricUnits Then
			E_tp = CDbl(objclsRefrigProps.Cnvrt(E_tp, "BTULBtoKJKG"))
		End If
	End Function
	Public Function S_tp(ByVal T As Double, ByVal P As Double, ByVal refr As String) As Double
		If blnMetricUnits Then
			T = CDbl(objclsRefrigProps.Cnvrt(T, "CtoF"))
			P = CDbl(objclsRefrigProps.Cnvrt(P, "PAtoPSI"))
			P = P * 100 * 1000
		End If
		' Entropy counterpart of E_tp, with the same input conversions.
		S_tp = objclsRefrigProps.S_tp(T, P, refr)
		If blnMetricUnits Then
			S_tp = CDbl(objclsRefrigProps.Cnvrt(S_tp, "BTULBRtoKJKGK"))
		End If
	End Function
	''' <summary>
	''' SpecificHeat is an optional ByRef output. In metric mode it is multiplied by the same fixed
	''' factor, 408.374, that SpecificHeat_pe applies.
	''' </summary>
	Public Function T_pe(ByVal P As Double, ByVal E As Double, ByVal refr As String, Optional ByRef SpecificHeat As Double = 0) As Double
		If blnMetricUnits Then
			E = CDbl(objclsRefrigProps.Cnvrt(E, "KJKGtoBTULB"))
			P = CDbl(objclsRefrigProps.Cnvrt(P, "PAtoPSI"))
			P = P * 100 * 1000
		End If
		T_pe = objclsRefrigProps.T_pe(P, E, refr, SpecificHeat)
		If blnMetricUnits Then
			T_pe = CDbl(objclsRefrigProps.Cnvrt(T_pe, "FtoC"))
			' The ByRef specific heat is scaled only after the call, because the helper fills it
			' in imperial units.
			SpecificHeat = SpecificHeat * 408.374
		End If
	End Function
	''' <summary>
	''' Same conversions as T_pe's inputs. Only the specific heat is returned, scaled by 408.374 in
	''' metric mode.
	''' </summary>
	Public Function SpecificHeat_pe(ByVal P As Double, ByVal E As Double, ByVal refr As String) As Double
		If blnMetricUnits Then
			E = CDbl(objclsRefrigProps.Cnvrt(E, "KJKGtoBTULB"))
			P = CDbl(objclsRefrigProps.Cnvrt(P, "PAtoPSI"))
			P = P * 100 * 1000
		End If
		SpecificHeat_pe = objclsRefrigProps.SpecificHeat_pe(P, E, refr)
		If blnMetricUnits Then
			SpecificHeat_pe = SpecificHeat_pe * 408.374
		End If
	End Function
	''' <summary>
	''' P is the only input that gets converted. E, S and D are ByRef outputs filled by the property
	''' helper and converted after the call, so any values the caller puts in them are not converted
	''' first.
	''' </summary>
	Public Sub ThermalQty(ByVal refr As String, ByVal P As Double, ByVal PHASE As Integer, ByRef E As Double, ByRef S As Double, ByRef D As Double)
		If blnMetricUnits Then
			P = CDbl(objclsRefrigProps.Cnvrt(P, "PAtoPSI"))
			P = P * 100 * 1000
		End If
		objclsRefrigProps.ThermalQty(refr, P, PHASE, E, S, D)
		If blnMetricUnits Then
			E = CDbl(objclsRefrigProps.Cnvrt(E, "BTULBtoKJKG"))
			S = CDbl(objclsRefrigProps.Cnvrt(S, "BTULBRtoKJKGK"))
			D = CDbl(objclsRefrigProps.Cnvrt(D, "M3KGtoCUFTLB"))
		End If
	End Sub
	''' <summary>
	''' Entropy and pressure in, enthalpy out, with the same metric handling as T_ps_.
	''' </summary>
	Public Function E_ps(ByVal P As Double, ByVal S As Double, ByVal refr As String) As Double
		If blnMetricUnits Then
			S = CDbl(objclsRefrigProps.Cnvrt(S, "KJKGKtoBTULBR"))
			P = CDbl(objclsRefrigProps.Cnvrt(P, "PAtoPSI"))
			P = P * 100 * 1000
		End If
		E_ps = objclsRefrigProps.E_ps(P, S, refr)
		If blnMetricUnits Then
			E_ps = CDbl(objclsRefrigProps.Cnvrt(E_ps, "BTULBtoKJKG"))
		End If
	End Function
	''' <summary>
	''' Computes the bubble point at the condensing temperature's dew pressure, subtracts SC, and
	''' returns the result as text with one decimal. It stores that bubble point in the property
	''' helper's BPT, which the dew/mid-point solvers read after calling this. ET is not used. On an
	''' exception it returns Nothing.
	''' </summary>
	Public Function LiquidTemp(ByVal CT As Double, ByVal ET As Double, ByVal SC As Double, ByVal Ref As String) As String
		'This function calculates the temperature of the liquid.
		Dim BPT1, LiqTemp As Double
		Dim myLiquidTempFormat As String
		Try
			If blnMetricUnits Then
				If Ref.Contains("744") Then
					objclsRefrigProps.BPT = CT
					' With refrigerant 744 at or above the limit, BPT is set to the given
					' condensing temperature. "0.0" is returned before any property call.
					If CT >= 30.98 Then 'transcritical temp for Refrigerant 744
						LiquidTemp = "0.0"
						Exit Function
					End If
					' CT is converted to °F for the property calls. SC is not converted, because
					' it is subtracted from a bubble point that has already been converted back to
					' °C.
					CT = objclsRefrigProps.Cnvrt(CT, "CtoF")
				Else
					CT = objclsRefrigProps.Cnvrt(CT, "CtoF")
				End If
			Else
				If Ref.Contains("744") Then
					objclsRefrigProps.BPT = CT
					If CT >= 87.76 Then 'transcritical temp for Refrigerant 744
						LiquidTemp = "0.0"
						Exit Function
					End If
				End If
			End If
			Dim DewPress As Double
			' Dew pressure at the condensing temperature, then the bubble temperature at that same
			' pressure. For a zeotropic blend, this pair gives the temperature glide across the
			' condenser.
			DewPress = objclsRefrigProps.P_Dew(Ref, CT)
			BPT1 = objclsRefrigProps.T_Bubble(Ref, DewPress)
			If blnMetricUnits Then
				' BPT is stored in the caller's units, so in metric mode it holds °C.
				objclsRefrigProps.BPT = objclsRefrigProps.Cnvrt(BPT1, "FtoC")
				BPT1 = objclsRefrigProps.BPT
			Else
				objclsRefrigProps.BPT = BPT1
			End If
			' For example, a bubble point of 95.0 °F with SC 10 returns "85.0".
			LiqTemp = BPT1 - SC
			myLiquidTempFormat = Format(LiqTemp, "0.0")
			LiquidTemp = myLiquidTempFormat
		Catch ex As Exception
		End Try
	End Function
	''' <summary>
	''' Inverse of LiquidTemp: subcooling equals bubble point minus the given liquid temperature LT.
	''' For example, a 95.0 °F bubble point with LT 85 gives "10.0". It also overwrites BPT, ET is
	''' unused, and an exception returns Nothing.
	''' </summary>
	Public Function SubCooling(ByVal CT As Double, ByVal ET As Double, ByVal LT As Double, ByVal Ref As String) As String
		'This function calculates the subcooling.
		Dim BPT1, SC0 As Double
		Dim mySubCoolingFormat As String
		Dim DewPress As Double
		Try
			If blnMetricUnits Then
				CT = objclsRefrigProps.Cnvrt(CT, "CtoF")
			End If
			DewPress = objclsRefrigProps.P_Dew(Ref, CT)
			BPT1 = objclsRefrigProps.T_Bubble(Ref, DewPress)
			If blnMetricUnits Then
				objclsRefrigProps.BPT = objclsRefrigProps.Cnvrt(BPT1, "FtoC")
				BPT1 = objclsRefrigProps.BPT
			Else
				objclsRefrigProps.BPT = BPT1
			End If
			SC0 = BPT1 - LT
			mySubCoolingFormat = Format(SC0, "0.0")
			SubCooling = mySubCoolingFormat
		Catch ex As Exception
		End Try
	End Function
	''' <summary>
	''' No refrigerant argument is taken, so the property helper's current refrigerant applies. An
	''' exception returns 0.
	''' </summary>
	Public Function E_P_Bubble(ByVal P As Double) As Double
		Try
			If blnMetricUnits Then
				P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
				P = P * 100 * 1000
			End If
			E_P_Bubble = objclsRefrigProps.E_P_Bubble_(P)
			If blnMetricUnits Then
				E_P_Bubble = objclsRefrigProps.Cnvrt(E_P_Bubble, "BTULBtoKJKG")
			End If
		Catch ex As Exception

		End Try
	End Function

	''' <summary>
	''' Dew-side counterpart of E_P_Bubble, with the same conversions and 0 on an exception.
	''' </summary>
	Public Function E_P_Dew(ByVal P As Double) As Double
		Try
			If blnMetricUnits Then
				P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
				P = P * 100 * 1000
			End If
			E_P_Dew = objclsRefrigProps.E_P_Dew_(P)
			If blnMetricUnits Then
				E_P_Dew = objclsRefrigProps.Cnvrt(E_P_Dew, "BTULBtoKJKG")
			End If
		Catch ex As Exception

		End Try
	End Function

	Public Function SuperHeatVolume(ByVal T As Double, ByVal P As Double) As Double
		Try
			If blnMetricUnits Then
				T = objclsRefrigProps.Cnvrt(T, "CtoF")
				P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
				P = P * 100 * 1000
			End If
			' The inputs are converted in metric mode but the volume is returned without
			' conversion back. An exception returns 0.
			SuperHeatVolume = objclsRefrigProps.Vapor_Vol("", T, P)
		Catch ex As Exception

		End Try
	End Function
	''' <summary>
	''' Returns True when the setup succeeded. MetricUnits is left unchanged.
	''' </summary>
	Public Function InitializeRefProps() As Boolean
		' The result comes only from the flag set by InitializeRefProp10. blnSuccess starts False,
		' so it stays False unless the helper sets it.
		Dim blnSuccess As Boolean = False
		objclsRefrigProps.InitializeRefProp10(blnSuccess)
		Return blnSuccess
	End Function
	Public Sub SetRefrigerant(ByVal RefrigerantName As String)
		' Blank or whitespace-only names are ignored, which leaves the previously set refrigerant
		' in place.
		If RefrigerantName.Trim.Length = 0 Then Exit Sub
		' Hyphens are removed before the name is passed on, so "R-404A" is set as "R404A".
		If RefrigerantName.Contains("-") Then RefrigerantName = RefrigerantName.Replace("-", "")
		objclsRefrigProps.SetRefrigerant10(RefrigerantName, False)
	End Sub


	Public Function CalcCustCapE(ByVal myrefr As String, ByVal myTe As Single, ByVal myTc As Single, ByVal myRG As Single, ByVal mySC As Single, ByVal mychkUseDefaults As Integer, ByVal myConvMid_Dew As Integer, ByVal myUseVoltCode As String, ByVal myFreq As Long, ByVal mySC_File As Single, ByVal myRG_File As Single, ByRef cc() As Double, ByRef ww() As Double, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, Optional ByVal CFH As Double = 0, Optional ByVal ProdType As String = "", Optional ByVal RoundingMethod As Integer = 0) As Double()
		' The cc and ww arrays are passed ByRef, so the inner routine can modify them. The result
		' array is returned as produced.
		CalcCustCapE = objclsCalculations.CalcCustCap_E(myrefr, myTe, myTc, myRG, mySC, mychkUseDefaults, myConvMid_Dew, myUseVoltCode, myFreq, mySC_File, myRG_File, cc, ww, UseMetric, CapUnits, MFUnits, CFH, ProdType, RoundingMethod)
	End Function

	Public Function CalcCustCap(ByVal myrefr As String, ByVal myTe As Single, ByVal myTc As Single, ByVal myRG As Single, ByVal mySC As Single, ByVal mychkUseDefaults As Integer, ByVal myConvMid_Dew As Integer, ByVal myUseVoltCode As String, ByVal myFreq As Long, ByVal mySC_File As Single, ByVal myRG_File As Single, ByVal cc As String, ByVal ww As String, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, ByVal myUsefulSH As Double, ByVal Pc As Double, ByVal Ps As Double, ByVal hNewRG As Double, ByVal hNewSC As Double, ByVal vNewRG As Double, Optional ByVal CFH As Double = 0, Optional ByVal ProdType As String = "", Optional ByVal RoundingMethod As Integer = 0) As String
		' CalcCustCap_ receives literal 0, "" and 0 as its last three arguments.
		CalcCustCap = objclsCalculations.CalcCustCap_(myrefr, myTe, myTc, myRG, mySC, mychkUseDefaults, myConvMid_Dew, myUseVoltCode, myFreq, mySC_File, myRG_File, cc, ww, UseMetric, CapUnits, MFUnits, myUsefulSH, Pc, Ps, hNewRG, hNewSC, vNewRG, 0, "", 0)
	End Function
	Public Function TableHeaders(ByVal ModelNo As String, ByVal refr As String, ByVal Defaults As String, ByVal myApplication As String, ByVal MidDewFlag As String, ByVal ConstSH As String, ByVal UseVoltCode As String, ByVal VoltageText As String, ByVal PubPerfNo As String, ByVal SC As Double, ByVal SC_File As Double, ByVal RGSH As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConvMid_Dew As Boolean, ByVal AmbTemp As Double, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, ByVal EnvelopeRestrictionNotes As String, ByVal TwoStgwSC As String, ByVal chkEconomizer As Single, ByVal Booster As String, ByVal GetRatingTableHeader4 As String, ByVal Line1 As String, ByVal Accuracy As Single, ByVal Freq As Integer, ByVal Phase As Integer, ByVal ProdType As String, Optional ByVal TestedVolts As Double = 0) As String
		Dim TempSH As Double
		Dim strEnvRestrictNotes, Line3, strConverted_AmbTemp, strConverted_SC, sngCondSetting, Footertext2, PlRev, strSHType, Model, myVoltCode As String
		Dim EnvRestrict As Single
		Dim RetString As String
		' IsNothing is tested first, so a missing note string counts the same as an empty one and
		' leads to "Null" in the notes field.
		If IsNothing(EnvelopeRestrictionNotes) Or EnvelopeRestrictionNotes = "" Then
			EnvRestrict = 0
		Else
			EnvRestrict = 1
		End If
		If UseMetric = True Then
			' In metric mode the return-gas file value is an absolute temperature and uses a full
			' F-to-C conversion. Superheat and subcooling are differences, so they are only scaled
			' by 5/9. For example, 15 °F subcooling becomes 8.3.
			RG_File = CDbl(Math.Round(objclsRefrigProps.Cnvrt(RG_File, "FtoC"), 1))

			SH_File = Math.Round(SH_File * 5 / 9, 1)
			SC_File = Math.Round(SC_File * 5 / 9, 1)
		End If
		If Defaults = "Y" Then
			' With defaults on, SC takes the file value, which is already converted in metric
			' mode. Both unit branches below can therefore print SC and get the file value.
			SC = SC_File
			If Not (UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES") Then
				TempSH = RG_File
			End If
		ElseIf Defaults = "RG" Then
			TempSH = RGSH
		End If
		If UseMetric = False Then
			If Defaults = "Y" Then
				strConverted_SC = CStr(SC_File) & " °F Subcooling"
			Else
				strConverted_SC = CStr(SC) & " °F Subcooling"
			End If
			' For boosters, the subcooling line names a liquid temperature instead of subcooling,
			' keeping the same number.
			If Booster = "Yes" Or Booster = "Y" Then
				If Defaults = "Y" Then
					strConverted_SC = CStr(SC_File) & " °F Liquid"
				Else
					strConverted_SC = CStr(SC) & " °F Liquid"
				End If
			End If
			' A non-default run, or one with no economizer, labels the caller's RGSH according to
			' Defaults. If Defaults is neither RG nor SH in this branch, the superheat field is
			' left empty. Otherwise the file superheat or return-gas value is used, depending on
			' ConstSH.
			If Defaults <> "Y" Or chkEconomizer = 0 Then
				If Defaults = "RG" Then
					strSHType = CStr(RGSH) & " °F Return Gas"
				ElseIf Defaults = "SH" Then
					strSHType = CStr(RGSH) & " °F Superheat"
				End If
			ElseIf UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
				strSHType = CStr(SH_File) & " °F Superheat"
			Else
				strSHType = CStr(RG_File) & " °F Return Gas"
			End If
			strConverted_AmbTemp = CStr(AmbTemp) & " °F Ambient Air Over"
			' 704A replaces the legend, blanks the superheat field and prints a fixed
			' cooling-water line.
			If refr = "704A" Then
				Line3 = "C:Mass Flow(lbs/hr), P:Power(Watts), A:Current(Amps), M:Oil Flow(GPM), E:N/A, %:N/A"
				strSHType = " "
				strConverted_SC = "77 °F   Cooling Water"
			Else
				If ProdType = "V" Then
					Line3 = "C:Capacity(Tons), HP:Horsepower, M:Mass Flow(lbs/hr), %:Isentropic Efficiency(%)"
				Else
					Line3 = "C:Capacity(Btu/hr), P:Power(Watts), A:Current(Amps), M:Mass Flow(lbs/hr), E:EER(Btu/Watt-hr), %:Isentropic Efficiency(%)"
				End If
			End If
			' For these application codes, the last legend entry becomes a liquid temperature
			' instead of isentropic efficiency. With economizer flag 1, the subcooling line shows
			' "Actual Subcooling" instead of a number.
			If myApplication = "LV" Or myApplication = "MV" Or myApplication = "HV" Or myApplication = "MM" Or myApplication = "LM" Or myApplication = "HG" Or myApplication = "HI" Or myApplication = "AE" Or myApplication = "HE" Then
				If ProdType = "V" Then
					Line3 = "C:Capacity(Tons), HP:Horsepower, M:Mass Flow(lbs/hr), %:Isentropic Efficiency(%)"
				Else
					Line3 = "C:Capacity(Btu/hr), P:Power(Watts), A:Current(Amps), M:Mass Flow(lbs/hr), E:EER(Btu/Watt-hr), L:Liquid Temp (°F)"
				End If

				If chkEconomizer = 1 Then
					strConverted_SC = "Actual Subcooling"
				Else
					strConverted_SC = CStr(SC) & " °F Subcooling"
				End If
			End If
			' Only 407C without mid-to-dew conversion uses MidDewFlag. M gives mid-point labels
			' and D gives dew-point labels. Any other flag leaves both labels unset.
			If refr = "407C" And Not ConvMid_Dew = True Then
				If MidDewFlag = "M" Then
					sngCondSetting = "Evaporating Temperature  °F (Mid Pt Pressure, psig)"
					Footertext2 = " Condensing Temperature °F (Mid Pt Pressure, psig)"
				ElseIf MidDewFlag = "D" Then
					sngCondSetting = "Evaporating Temperature  °F (Sat Dew Pt Pressure, psig)"
					Footertext2 = " Condensing Temperature °F (Sat Dew Pt Pressure, psig)"
				End If
			Else
				sngCondSetting = "Evaporating Temperature  °F (Sat Dew Pt Pressure, psig)"
				Footertext2 = " Condensing Temperature °F (Sat Dew Pt Pressure, psig)"
			End If
			' 704A overrides the temperature labels with pressure labels, whatever the 407C
			' settings.
			If refr = "704A" Then
				sngCondSetting = "                            Suction Pressure, psig"
				Footertext2 = " Discharge Pressure, psig"
			End If
		Else
			'1 atm = 14.696 lbs/in**2 = 29.13 in HG at 32F = 760 mm at 32 F  = 1.0332kg/cm**2 = 101325 pa = 1.0132 bar
			strConverted_SC = CStr(SC) & " K Subcooling"
			If Defaults <> "Y" Or chkEconomizer = 0 Then
				If Defaults = "RG" Then
					strSHType = CStr(RGSH) & " C Return Gas"
				ElseIf Defaults = "SH" Then
					strSHType = CStr(RGSH) & " K Superheat"
				End If
			ElseIf UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
				strSHType = CStr(SH_File) & " K Superheat"
			Else
				strSHType = CStr(RG_File) & " C Return Gas"
			End If

			' AmbTemp always arrives in °F and is converted here to °C at one decimal only for
			' display.
			strConverted_AmbTemp = CStr(Math.Round(objclsRefrigProps.Cnvrt(AmbTemp, "FtoC"), 1)) & " C Ambient Air Over"
			' Normalizes the spelling of two capacity units, in any case, before they go into the
			' legend. Other units pass through as given, while mass-flow units are lowercased.
			If LCase(CapUnits) = "watts" Then
				CapUnits = "Watts"
			End If
			If LCase(CapUnits) = "kcal/hr" Then
				CapUnits = "kCal/hr"
			End If
			MFUnits = LCase(MFUnits)
			If ProdType = "V" Then
				Line3 = "C:Capacity(Tons), HP:Horsepower, M:Mass Flow(lbs/hr), %:Isentropic Efficiency(%)"
			Else
				Line3 = "C:Capacity(" & CapUnits & "), P:Power(W), A:Current(Amps), M:Mass Flow(" & MFUnits & "), E:COP(W/W), %:Isentropic Efficiency(%)"
			End If
			If myApplication = "LV" Or myApplication = "MV" Or myApplication = "HV" Or myApplication = "MM" Or myApplication = "LM" Or myApplication = "HG" Or myApplication = "HI" Or myApplication = "HE" Or myApplication = "AE" Then
				If ProdType = "V" Then
					Line3 = "C:Capacity(Tons), HP:Horsepower, M:Mass Flow(lbs/hr), %:Isentropic Efficiency(%)"
				Else
					Line3 = "C:Capacity(" & CapUnits & "), P:Power(W), A:Current(Amps), M:Mass Flow(" & MFUnits & "), E:COP(W/W), L:Liquid Temp (C)"
				End If

				If chkEconomizer = 1 Then
					strConverted_SC = "Actual Subcooling"
				Else
					strConverted_SC = CStr(SC) & " K Subcooling"
				End If
			End If

			If refr = "407C" And ConvMid_Dew = False Then
				If MidDewFlag = "M" Then
					sngCondSetting = "Evaporating Temperature  C (Mid Pt Pressure, bar)"
					Footertext2 = " Condensing Temperature C (Mid Pt Pressure, bar)"
				ElseIf MidDewFlag = "D" Then
					sngCondSetting = "Evaporating Temperature  C (Sat Dew Pt Pressure, bar)"
					Footertext2 = " Condensing Temperature C (Sat Dew Pt Pressure, bar)"
				End If
			Else
				sngCondSetting = "Evaporating Temperature  C (Sat Dew Pt Pressure, bar)"
				Footertext2 = " Condensing Temperature C (Sat Dew Pt Pressure, bar)"
			End If
		End If
		' These application overrides run after both unit branches, so they replace any subcooling
		' text set above.
		If myApplication = "X2" Then
			strConverted_SC = "Actual Subcooling"
		End If
		If myApplication = "XL" Then
			If TwoStgwSC = "Y" Or UCase(TwoStgwSC) = "YES" Then
				strConverted_SC = "Maximum Subcooling"
			End If
		End If
		' Uses the same default/economizer test as the superheat label. Anything other than
		' defaults with a nonzero economizer flag gets the fixed ±10% non-standard text instead of
		' the Accuracy value.
		If Defaults <> "Y" Or chkEconomizer = 0 Then
			PlRev = "NON-STANDARD CONDITIONS: Nominal Performance Values (±10%) based on 72 hours run-in.  Subject to change without notice."
		Else
			PlRev = "Nominal Performance Values (±" & Accuracy & "%) based on 72 hours run-in.  Subject to change without notice."
		End If
		Dim Current As Double
		' No current is shown when TestedVolts is 0 or the code starts with "42C". DetermineAmpFactor
		' maps a factor of 0 to 1. Example: 460 V with a factor of 2 prints "Current @ 230 V".
		If TestedVolts = 0 Then
		ElseIf Not Left(UseVoltCode, 3) = "42C" Then
			Current = Math.Round(TestedVolts / DetermineAmpFactor(TestedVolts, Freq, UseVoltCode, Phase, ProdType), 0)
			PlRev = PlRev & "  Current @ " & Current & " V"
		End If
		' The flag set at the top decides whether the caller's notes or the literal Null fill the
		' notes field.
		If EnvRestrict = 1 Then
			strEnvRestrictNotes = EnvelopeRestrictionNotes
		Else
			strEnvRestrictNotes = "Null"
		End If
		' And binds tighter than Or, so each pair reads as that application with a zero economizer
		' flag. In those cases header 4 is forced to Null.
		If myApplication = "LV" And chkEconomizer = 0 Or myApplication = "MV" And chkEconomizer = 0 Or myApplication = "HV" And chkEconomizer = 0 _
			Or myApplication = "MM" And chkEconomizer = 0 Or myApplication = "LM" And chkEconomizer = 0 Or myApplication = "HG" And chkEconomizer = 0 Or myApplication = "HI" And chkEconomizer = 0 _
			Or myApplication = "HE" And chkEconomizer = 0 _
			Or myApplication = "AE" And chkEconomizer = 0 Then
			GetRatingTableHeader4 = "Null"
		End If
		' XEX keeps the model number. Any other code replaces the model's last three characters
		' with the code's first three. For example, "M100TFD" with a code starting "PFV" becomes
		' "M100PFV".
		If UseVoltCode = "XEX" Then
			Model = ModelNo
		Else
			Model = Mid(ModelNo, 1, Len(ModelNo) - 3) & Left(UseVoltCode, 3)
		End If

		' 407C gets a Mid Pt or Dew Pt suffix on Line1. Mid-to-dew conversion then replaces the
		' whole line with a fixed dew-point title.
		If refr = "407C" Then
			If MidDewFlag = "M" Then
				Line1 = Line1 & " - Mid Pt"
			ElseIf MidDewFlag = "D" Then
				Line1 = Line1 & " - Dew Pt"
			End If
		End If
		If refr = "407C" And ConvMid_Dew = True Then
			Line1 = "HFC-407C - Dew Pt"
		End If
		If UseVoltCode = "XEX" Then
			myVoltCode = ""
			PubPerfNo = PubPerfNo
		Else
			' Codes whose text from the third character already matches one of these formatted
			' voltage strings are kept. Others are rebuilt as their first three characters, four
			' spaces and the first 13 characters of the template helper's voltage text, then
			' trimmed.
			If Mid(UseVoltCode, 3, 13) = "K    460-3-60" Or Mid(UseVoltCode, 3, 13) = "K    400-3-50" Or Mid(UseVoltCode, 3, 17) = "K    208/230-3-60" Or Mid(UseVoltCode, 3, 13) = "K    200-3-50" Or Mid(UseVoltCode, 3, 13) = "N    230-3-60" Or Mid(UseVoltCode, 3, 13) = "N    460-3-60" Or Mid(UseVoltCode, 3, 13) = "N    200-3-50" Or Mid(UseVoltCode, 3, 13) = "N    400-3-50" Or Mid(UseVoltCode, 3, 13) = "8    380-3-60" Or Mid(UseVoltCode, 3, 17) = "8    200/220-3-60" Or Mid(UseVoltCode, 3, 13) = "8    200-3-50" Or Mid(UseVoltCode, 3, 13) = "8    346-3-50" Or Mid(UseVoltCode, 3, 17) = "L    380/420-3-50" Or Mid(UseVoltCode, 3, 17) = "L    210/240-3-50" Then
				'do nothing
			Else
				UseVoltCode = Trim(Left(UseVoltCode, 3) & "    " & Left(objclsTemplates.DetermineVoltageValue_(Left(UseVoltCode, 3), Freq, Phase, ProdType), 13))
			End If
			myVoltCode = UseVoltCode
			' The publication number gets a hyphen and the three-character code prefix, unless the
			' code is XEX.
			PubPerfNo = PubPerfNo & "-" & Left(UseVoltCode, 3)
		End If

		' The field order here is the contract with callers that split on "|". The leading and
		' trailing pipes make elements 0 and 14 empty.
		RetString = "|" & Model & "|" & strSHType & "|" & strConverted_SC & "|" & strConverted_AmbTemp & "|" & PubPerfNo & "|" & Line3 & "|" & strEnvRestrictNotes & "|" & sngCondSetting & "|" & Footertext2 & "|" & GetRatingTableHeader4 & "|" & Line1 & "|" & myVoltCode & "|" & PlRev & "|"
		TableHeaders = RetString
	End Function
	Public Sub SetPath(ByVal strpath As String)
		' Both paths are built by string concatenation, so a trailing backslash on strpath
		' produces a doubled separator.
		FluidsDirectory = strpath & "\fluids\"
		MixturesDirectory = strpath & "\mixtures\"
	End Sub

	''' <summary>
	''' As with InitializeRefProps, MetricUnits is left unchanged.
	''' </summary>
	Public Function InitializeRefProps_Standard(ByVal Refrigerant As String) As Boolean
		Dim blnSuccess As Boolean = False
		' Unlike InitializeRefProps, this setup takes the refrigerant name and reports success
		' through the same ByRef flag pattern.
		objclsRefrigProps.InitializeRefProp(Refrigerant, blnSuccess)
		Return blnSuccess
	End Function

	Public Function CalcCustCap_FE(ByVal myrefr As String, ByVal myTe As Single, ByVal myTc As Single, ByVal myRG As Single, ByVal mySC As Single, ByVal mychkUseDefaults As Integer, ByVal myConvMid_Dew As Integer, ByVal myUseVoltCode As String, ByVal myFreq As Long, ByVal mySC_File As Single, ByVal myRG_File As Single, ByRef cc() As Double, ByRef ww() As Double, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, ByVal myUsefulSH As Double, ByVal Pc As Double, ByVal Ps As Double, ByVal hNewRG As Double, ByVal hNewSC As Double, ByVal vNewRG As Double, ByVal hNewUSH As Double, Optional ByVal CFH As Double = 0, Optional ByVal ProdType As String = "", Optional ByVal RoundingMethod As Integer = 0) As Double()

		' cc and ww are ByRef arrays passed through, and the last three inner arguments are
		' literal 0, "" and 0.
		CalcCustCap_FE = objclsCalculations.CalcCustCap_FE_(myrefr, myTe, myTc, myRG, mySC, mychkUseDefaults, myConvMid_Dew, myUseVoltCode, myFreq, mySC_File, myRG_File, cc, ww, UseMetric, CapUnits, MFUnits, myUsefulSH, Pc, Ps, hNewRG, hNewSC, vNewRG, hNewUSH, 0, "", 0)
	End Function

	Public Function flowcf_(ByVal ProdType As String, ByVal refr As String, ByVal rgtemp As Double, ByVal agtemp As Double, ByVal vol As Double) As Double
		' Straight pass-through with no unit conversion.
		flowcf_ = objclsCalculations.flowcf(ProdType, refr, rgtemp, agtemp, vol)
	End Function

	''' <summary>
	''' Solves for dew-point evaporating and condensing temperatures from mid-point values and
	''' returns "evapDew|condDew", each rounded to one decimal. MetricUnits is switched off for the
	''' whole search so the inner wrappers work in °F. It is switched back on the success path, and
	''' by the catch, which returns Nothing on an exception.
	''' </summary>
	Public Function CalcDewPtCondEvapTemp(ByVal midPtCondTemp As Double, ByVal midPtEvapTemp As Double, ByVal subcoolingTemp As Double, ByVal blnIsLiq As Boolean) As String
		Dim strRetCalDewPt As String
		Dim dblConvFactor, CondTemp, midPtDewEvapTemp, enthalpy As Double
		' Remembers the caller's unit mode. Metric mode is switched off for the search and
		' restored at the end.
		Dim blnIsMetric As Boolean = MetricUnits

		' Temperatures use the full C-to-F conversion. Subcooling does too when it is a liquid
		' temperature (blnIsLiq), but is only scaled by 1.8 when it is a difference. For example,
		' 40 °C liquid becomes 104 °F, while 5 K becomes 9 °F.
		If MetricUnits = True Then
			MetricUnits = False
			midPtEvapTemp = 1.8 * (midPtEvapTemp) + 32
			midPtCondTemp = 1.8 * (midPtCondTemp) + 32
			If blnIsLiq Then
				subcoolingTemp = 1.8 * (subcoolingTemp) + 32
			Else
				subcoolingTemp = subcoolingTemp * 1.8
			End If
		End If
		' The first guess for the dew condensing temperature is 5 degrees above the mid-point
		' value. The search below only moves the guess downward.
		Dim differenceRelBtweenMiddewPt As Double = midPtCondTemp + 5
		Try
			'guess
			'This loop guesses an EvapTemp and makes various calculations to find the correct midPt Critical temp
			dblConvFactor = 1
			' Each pass averages the guessed dew temperature with its bubble point to estimate the
			' mid-point. It then lowers the guess by half the error until the error is 0.005 or
			' less. For example, with a constant 8 °F glide and a mid-point of 100: 105 gives 101,
			' then 104.5 gives 100.5, converging on 104.
			Do Until dblConvFactor <= 0.005
				' Called only for its side effect of setting BPT. With metric mode off, BPT is in
				' °F, as the averaging needs.
				LiquidTemp(differenceRelBtweenMiddewPt, midPtEvapTemp, 0, "")
				CondTemp = (differenceRelBtweenMiddewPt + BPT) / 2
				dblConvFactor = CondTemp - midPtCondTemp
				If dblConvFactor <= 0.005 Then
					Exit Do
				End If
				Dim differenceConvFactor As Double = dblConvFactor / 2
				'set differenceRelBtweenMiddewPt to lower
				differenceRelBtweenMiddewPt = differenceRelBtweenMiddewPt - differenceConvFactor
			Loop
			Dim tempConstantsubCooling As Double
			' The liquid enthalpy comes from either the given liquid temperature or the bubble
			' point minus the subcooling. BPT here is the bubble point from the last search pass.
			If blnIsLiq Then
				tempConstantsubCooling = subcoolingTemp
			Else
				tempConstantsubCooling = BPT - subcoolingTemp
			End If
			enthalpy = Enthalpy_L_("", tempConstantsubCooling)
			' Solves the evaporating side with the same downward search, using the liquid enthalpy
			' found above.
			midPtDewEvapTemp = CalculateEvapDewPtTemp(midPtEvapTemp, enthalpy)
			' Converts both results back to °C before rounding, so metric output is rounded in °C.
			If blnIsMetric Then
				MetricUnits = True
				midPtDewEvapTemp = (midPtDewEvapTemp - 32) / 1.8
				differenceRelBtweenMiddewPt = (differenceRelBtweenMiddewPt - 32) / 1.8
			End If
			strRetCalDewPt = Math.Round(midPtDewEvapTemp, 1) & "|" & Math.Round(differenceRelBtweenMiddewPt, 1)
			Return strRetCalDewPt
		Catch ex As Exception
			' Restores the unit mode on failure. The function then ends without a return value, so
			' the caller receives Nothing.
			MetricUnits = blnIsMetric

		End Try

	End Function

	''' <summary>
	''' Finds the dew evaporating temperature whose mid-point, the average of the dew temperature
	''' and the temperature at its dew pressure for the given liquid enthalpy, matches
	''' midPtEvapTemp. The wrappers it calls honour MetricUnits, so callers turn metric mode off
	''' first. An exception returns 0.
	''' </summary>
	Private Function CalculateEvapDewPtTemp(ByVal midPtEvapTemp As Double, ByVal enthalpy As Double) As Double
		Dim P1Dew, HvEvapDewPt, EvapDewPt, dblConvFactorEvap, Pt As Double
		Dim differenceRelBtweenMiddewPt As Double = midPtEvapTemp + 5
		Try
			Dim differenceConvFactorEvap As Double
			dblConvFactorEvap = 1
			Do Until dblConvFactorEvap <= 0.005
				P1Dew = P_Dew_("", differenceRelBtweenMiddewPt)
				' The temperature at the dew pressure for the given liquid enthalpy. This is the
				' lower end of the evaporating range that is averaged with the dew guess.
				HvEvapDewPt = T_pe(P1Dew, enthalpy, "")
				EvapDewPt = (HvEvapDewPt + differenceRelBtweenMiddewPt) / 2
				dblConvFactorEvap = EvapDewPt - midPtEvapTemp
				If dblConvFactorEvap <= 0.005 Then
					Exit Do
				End If
				differenceConvFactorEvap = dblConvFactorEvap / 2
				' Like the condensing search, the guess only ever decreases. It starts 5 degrees
				' above the target and steps down by half the current error.
				differenceRelBtweenMiddewPt = differenceRelBtweenMiddewPt - differenceConvFactorEvap
			Loop
			Pt = differenceRelBtweenMiddewPt
			Return Pt
		Catch ex As Exception
			Return 0
		End Try
	End Function

	''' <summary>
	''' A direct, non-iterative conversion from dew-point to mid-point values, returning
	''' "evapMid|condMid". The mid condensing temperature is the average of the dew temperature and
	''' the bubble point BPT left by LiquidTemp. Values are rounded to one decimal in °F, before
	''' conversion back. Metric results are therefore not re-rounded. MetricUnits is restored if an
	''' exception is caught.
	''' </summary>
	Public Function CalcMidPtCondEvapTemp(ByVal DewPtCondTemp As Double, ByVal DewPtEvapTemp As Double, ByVal subcoolingTemp As Double, ByVal strRef As String, ByVal blnIsLiq As Boolean) As String
		Dim strRetCalMidPt As String
		' Starts False and is set only when metric mode was on, so the catch below restores
		' exactly the mode that was found on entry.
		Dim blnIsMetric As Boolean = False
		Dim enthalpy, BPT1, MidPtCondTemp, midPtDewEvapTemp As Double
		Try
			If MetricUnits = True Then
				blnIsMetric = True
				MetricUnits = False
				DewPtEvapTemp = 1.8 * (DewPtEvapTemp) + 32
				DewPtCondTemp = 1.8 * (DewPtCondTemp) + 32
				If blnIsLiq Then
					subcoolingTemp = 1.8 * (subcoolingTemp) + 32
				Else
					subcoolingTemp = subcoolingTemp * 1.8
				End If
			End If

			' Called only to set BPT. Here the real refrigerant name is passed, and with metric
			' mode off BPT is in °F.
			LiquidTemp(DewPtCondTemp, DewPtEvapTemp, 0, strRef)
			BPT1 = BPT

			' Mid condensing temperature is the average of dew and bubble. For example, a 100 °F
			' dew and a 92 °F bubble give 96.0.
			MidPtCondTemp = System.Math.Round((DewPtCondTemp + BPT) / 2, 1)

			Dim P1 As Double
			' The evaporating dew pressure is looked up with an empty refrigerant name, while T_pe
			' below uses strRef.
			P1 = P_Dew_("", DewPtEvapTemp)
			Dim HvDewPt As Double
			Dim tempConstantsubCooling As Double

			If blnIsLiq Then
				tempConstantsubCooling = subcoolingTemp
			Else
				tempConstantsubCooling = (BPT - subcoolingTemp)
			End If
			enthalpy = Enthalpy_L_("", tempConstantsubCooling)
			' The temperature at the evaporating dew pressure for the liquid's enthalpy. Averaging
			' it with the dew temperature gives the mid-point, so 20 °F and 16 °F give 18.0.
			HvDewPt = T_pe(P1, enthalpy, strRef)
			midPtDewEvapTemp = (HvDewPt + DewPtEvapTemp) / 2
			midPtDewEvapTemp = Math.Round(midPtDewEvapTemp, 1)

			If blnIsMetric Then
				MetricUnits = True
				midPtDewEvapTemp = (midPtDewEvapTemp - 32) / 1.8
				MidPtCondTemp = (MidPtCondTemp - 32) / 1.8
			End If

			strRetCalMidPt = midPtDewEvapTemp & "|" & MidPtCondTemp
			Return strRetCalMidPt

		Catch ex As Exception
			MetricUnits = blnIsMetric

		End Try

	End Function

	''' <summary>
	''' Returns the inner result, or "NA" when the call throws.
	''' </summary>
	Public Function CalcDischargeTemp(ByVal strRefrigerant As String, ByVal dblEvapTemp As Double, ByVal dblCondTemp As Double, ByVal dblRG As Double, _
									  ByVal dblSubcooling As Double, ByVal dblRefrigerantMassFlowRate As Double, ByVal intCapacity As Integer, ByVal intPower As Integer, _
									  ByVal strProductType As String, ByVal dblAmbientTemp As String, ByVal strAppCode As String, ByVal Model As String, Optional ByVal IsEVI As Boolean = False, Optional ByVal dblSET As Double = 0, Optional ByVal dblCondenserExitSubcooling As Double = 0, Optional ByVal dblInjectionFlowRate As Double = 0, Optional ByVal dblInjectionPressure As Double = 0) As String
		Try
			Return objclsCalculations.CalcDischargeTemp_(strRefrigerant, dblEvapTemp, dblCondTemp, dblRG, _
						dblSubcooling, dblRefrigerantMassFlowRate, intCapacity, intPower, strProductType, _
						dblAmbientTemp, strAppCode, Model, IsEVI, dblSET, dblCondenserExitSubcooling, dblInjectionFlowRate, _
						dblInjectionPressure)

		Catch ex As Exception
			Return "NA"
		End Try
	End Function

	''' <summary>
	''' Finds the bubble point at the condensing dew pressure and subtracts SC_In to get a liquid
	''' temperature. Its enthalpy then drives the same evaporating search used by
	''' CalcDewPtCondEvapTemp. The first two property calls bypass the unit wrappers, while the
	''' enthalpy and search calls go through them. The result is returned as Object, or "" when an
	''' exception is caught.
	''' </summary>
	Public Function CalcEvapDewTemp(ByVal Ref As String, ByVal TcDew As Double, ByVal SC_In As Double, ByVal TeMid As Double)
		Try
			Dim BPT1, TcMid, Enthalpy, P1 As Double
			P1 = objclsRefrigProps.P_Dew(Ref, TcDew)

			BPT1 = objclsRefrigProps.T_Bubble(Ref, CDbl(P1))
			' For example, a 95 °F bubble point with SC_In 10 gives 85 °F. That temperature, not a
			' mid-point value, sets the enthalpy that is passed on.
			TcMid = BPT1 - SC_In

			Enthalpy = Enthalpy_L_("", TcMid)
			CalcEvapDewTemp = CalculateEvapDewPtTemp(TeMid, Enthalpy)

		Catch ex As Exception
			CalcEvapDewTemp = ""
		End Try
	End Function
End Class

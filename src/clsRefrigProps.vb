' Wraps REFPROP fluid-property routines in a COM-visible class that takes and returns English
' units: °F, psia, BTU/lb, BTU/lb-°R and ft³/lb. A caller first loads fluid data with
' InitializeRefProp10 or InitializeRefProp, then picks a refrigerant with SetRefrigerant10. That
' call fills the shared composition array mf and refreshes the critical constants, and the
' property methods then work on that loaded fluid. Each property method converts its inputs with
' Cnvrt to kelvin, kPa and molar units (using the molar mass wm), calls REFPROP routines that
' write into shared variables such as Dl, Dv, h, q, ierr and herr, and converts the answer back. A
' nonzero ierr is mostly reported as -999. Because results sit in shared variables, Quality and
' MassFraction1 reflect whichever call ran last.
Option Explicit On

''' <summary>
''' The three GUID constants below tie this class, its interface and its events interface to COM;
''' registered clients find the class by these values, so they must stay fixed.
''' </summary>
<ComClass(clsRefrigProps.ClassId, clsRefrigProps.InterfaceId, clsRefrigProps.EventsId)> _
Public Class clsRefrigProps

    ''' <summary>
    ''' Class GUID; InterfaceId and EventsId follow the same rule and must differ from it and from
    ''' each other.
    ''' </summary>
    Public Const ClassId As String = "9fd70fff-3108-4f5c-ae7c-c85625f3c947"
    Public Const InterfaceId As String = "6d7c98dc-82af-496d-a49d-bc6922b0f6b7"
    Public Const EventsId As String = "c96dd0af-f9a3-4360-8ac0-3d980f074bf9"

#Region "Class Properties"


    ''' <summary>
    ''' Only BPT reads and writes this; nothing in the class computes a bubble-point temperature
    ''' into it.
    ''' </summary>
    Private m_BubblePointTemp As Double
    ''' <summary>
    ''' Critical temperature (°F), critical pressure (psia) and molar mass (g/mol) of the loaded
    ''' fluid, rewritten by CritTemp_Press_ at the end of each SetRefrigerant10 call and 0 before
    ''' the first one.
    ''' </summary>
    Private m_CritTemp As Double
    Private m_CritPress As Double
    Private m_MolarMass As Double
    ''' <summary>
    ''' Normalized refrigerant name from the last SetRefrigerant10 or SetRefrigerant call; after
    ''' SetRefrigerant10, Refrigerant_Prev always ends equal to it.
    ''' </summary>
    Public Refrigerant_Curr As String
    Public Refrigerant_Prev As String
    ''' <summary>
    ''' Fluid file or mixture name handed to SETFLUIDSdll or SETMIXTUREdll by SetRefrigerant10, with
    ''' size holding its character length for the DLL's string-length argument.
    ''' </summary>
    Private hfldnme As String = String.Empty
    Private size As Long
#End Region

#Region "Clsrefrig Shared Functions"

    'Procedure: GetDewPoint

    Public Function P_Dew(ByVal Refrigerant As Object, ByVal Temperature As Object) As Double
        ' Dew-point pressure at a saturation temperature in °F. SATTdll with kph 2 solves the
        ' vapor side and returns pressure in kPa, so ×1000 gives Pa before the psia conversion.
        ' Example: 689.476 kPa → 689476 Pa → 689476 / 6894.7573 ≈ 100 psia.
        Dim Result As Double
        On Error GoTo P_Dew_Err
        Dim NewTemperature As Double

        ' Example: 77 °F → (77 − 32) / 1.8 + 273.15 = 298.15 K.
        NewTemperature = Cnvrt(Temperature, "FtoK")
        Call SATTdll(NewTemperature, mf(1), 2, Result, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        P_Dew = Cnvrt(Result * 1000, "PAtoPSI")
        ' The -999 replaces the converted value; a runtime error jumps to the empty label, so the
        ' function then returns 0.
        If ierr <> 0 Then P_Dew = -999
        Exit Function

P_Dew_Err:
    End Function
#End Region

#Region "Clsrefrig Shared Functions"

    'Procedure: GetLiqVol

    Public Function V_Liq(ByVal Refrigerant As Object, ByVal Temperature As Object) As Double
        ' Saturated-liquid specific volume at a °F temperature. SATTdll with kph 1 gives liquid
        ' molar density Dl in mol/L, and multiplying by wm in g/mol turns it into kg/m³.
        Dim td As Double
        On Error GoTo V_Liq_Err
        td = Cnvrt(Temperature, "FtoK")
        Call SATTdll(td, mf(1), 1, p, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        Call WMOLdll(mf(1), wm)
        ' Dl is shared, so after this line it holds kg/m³ rather than mol/L until the next REFPROP
        ' call rewrites it.
        Dl = Dl * wm
        ' Example: Dl 10 mol/L × wm 100 g/mol = 1000 kg/m³ → 0.001 m³/kg → 0.001 / 0.06242795 ≈
        ' 0.0160 ft³/lb.
        V_Liq = Cnvrt(1 / Dl, "M3KGtoCUFTLB")
        If ierr <> 0 Then V_Liq = -999
        Exit Function

V_Liq_Err:
    End Function
#End Region

#Region "Clsrefrig Shared Functions"

    'Procedure: GetBubblePoint

    Public Function P_Bubble(ByVal Refrigerant As Object, ByVal Temperature As Object) As Double
        ' Bubble-point pressure at a °F temperature: the same path as P_Dew, but kph 1 solves on
        ' the liquid side.
        Dim Result As Double
        Dim NewTemperature As Double
        On Error GoTo P_Bubble_Err
        NewTemperature = Cnvrt(Temperature, "FtoK")
        Call SATTdll(NewTemperature, mf(1), 1, Result, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        If ierr <> 0 Then Result = -999
        P_Bubble = Cnvrt(Result * 1000, "PAtoPSI")
        Exit Function

P_Bubble_Err:
    End Function
#End Region

    Public Function Enthalpy_L(ByVal Refrigerant As String, ByVal Temperature As Double) As Double
        ' Saturated-liquid enthalpy at a °F temperature. SATTdll gives the liquid density Dl,
        ' ENTHALdll evaluates molar enthalpy in J/mol at that temperature and density, and
        ' dividing by wm gives kJ/kg. Example: 20000 J/mol / 100 g/mol = 200 kJ/kg → 200 / 2.326 ≈
        ' 86.0 BTU/lb.
        Dim Result As Double
        Dim NewTemperature As Double
        On Error GoTo Enthalpy_L_Err
        NewTemperature = Cnvrt(Temperature, "FtoK")
        Call SATTdll(NewTemperature, mf(1), 1, p, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        Call ENTHALdll(NewTemperature, Dl, mf(1), Result)
        Call WMOLdll(mf(1), wm)
        Result = Result / wm
        Enthalpy_L = Cnvrt(Result, "KJKGtoBTULB")
        Exit Function

Enthalpy_L_Err:
    End Function


    Public Function Enthalpy_V(ByVal Refrigerant As String, ByVal Temperature As Double) As Double
        ' Saturated-vapor enthalpy: kph 2 makes SATTdll fill Dv, and ENTHALdll is evaluated at
        ' that vapor density instead of Dl.
        Dim Result As Double
        Dim NewTemperature As Double
        On Error GoTo Enthalpy_V_Err
        NewTemperature = Cnvrt(Temperature, "FtoK")
        Call SATTdll(NewTemperature, mf(1), 2, p, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        Call ENTHALdll(NewTemperature, Dv, mf(1), Result)
        Call WMOLdll(mf(1), wm)
        Result = Result / wm
        If ierr <> 0 Then Result = -999
        Enthalpy_V = Cnvrt(Result, "KJKGtoBTULB")
        Exit Function

Enthalpy_V_Err:
    End Function


    Public Function T_ps(ByVal Refrigerant As String, ByVal Pressure As Double, ByVal Entropy As Double) As Double
        ' Temperature (°F) from pressure (psia) and entropy (BTU/lb-°R) through the PSFLSHdll
        ' flash. Entropy becomes kJ/kg-K and then J/mol-K via wm, and pressure becomes kPa,
        ' matching REFPROP's molar inputs.
        Dim i As Double
        ' Extra declarations/functions for REFPROP calls.
        Dim Delta As Double
        On Error GoTo T_ps_Err

        Entropy = Cnvrt(Entropy, "BTULBRtoKJKGK")
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        wm = 0
        Call WMOLdll(mf(1), wm)
        Entropy = Entropy * wm
        ' Zeroing every flash output first means the flash starts from zeros rather than from
        ' values left in the shared variables by an earlier call.
        Delta = 0
        d = 0
        Dl = 0
        Dv = 0
        q = 0
        e = 0
        h = 0
        cvcalc = 0
        cpcalc = 0
        w = 0
        ierr = 0
        herr = ""
        ' Up to three flash attempts, leaving the loop at the first success; if all three fail,
        ' ierr stays nonzero and the result becomes -999.
        For i = 0 To 2
            Call PSFLSHdll(Pressure, Entropy, mf(1), Delta, d, Dl, Dv, xliq(1), xvap(1), q, e, h, cvcalc, cpcalc, w, ierr, herr, 255)
            If ierr = 0 Then Exit For
        Next

        ' PSFLSHdll wrote the temperature in kelvin into Delta.
        T_ps = Cnvrt(Delta, "KtoF")
        If ierr <> 0 Then T_ps = -999
        Exit Function

T_ps_Err:
    End Function

    Public Function E_ps(ByVal Pressure As Double, ByVal Entropy As Double, ByVal Refrigerant As String) As Double
        ' Enthalpy (BTU/lb) from pressure (psia) and entropy (BTU/lb-°R). For some refrigerants,
        ' when the pressure–entropy flash fails, a temperature–entropy flash is tried instead.
        Dim PRound As Double
        Dim i As Double

        ' Extra declarations/functions for REFPROP calls.
        Dim Infinity As Double
        On Error GoTo E_ps_Err

        Entropy = Cnvrt(Entropy, "BTULBRtoKJKGK")
        ' Pressure is rounded to 0.1 kPa before the flash: 100 psia → 689.4757 kPa → 689.5.
        Pressure = Math.Round(CDbl(Cnvrt(Pressure, "PSItoPA")) / 1000, 1)
        wm = 0
        Call WMOLdll(mf(1), wm)
        ' Molar entropy is rounded to 0.1 J/mol-K as well, so nearby inputs give identical flash
        ' calls.
        Entropy = Math.Round(Entropy * wm, 1)
        Infinity = 0
        d = 0
        Dl = 0
        Dv = 0
        q = 0
        e = 0
        h = 0
        cvcalc = 0
        cpcalc = 0
        w = 0
        ierr = 0
        herr = CStr(0)
        If Refrigerant = "744" Or Refrigerant.Contains("448") Or Refrigerant.Contains("450") Then
            For i = 0 To 2
                Call PSFLSHdll(Pressure, Entropy, mf(1), Infinity, d, Dl, Dv, xliq(1), xvap(1), q, e, h, cvcalc, cpcalc, w, ierr, herr, 255)
                ' In each failed pass, the shared outputs are reset, SATPdll with kph 2 puts the
                ' dew temperature at this pressure into Infinity, and TSFLSHdll (kr 1) computes h
                ' from that temperature and the entropy. The next pass tries PSFLSHdll again;
                ' after the third pass, h and ierr are whatever TSFLSHdll left.
                If ierr = 0 Then Exit For
                ' Make inputs into REFPROP bogus.
                Infinity = 0
                d = 0
                Dl = 0
                Dv = 0
                q = 0
                e = 0
                h = 0
                cvcalc = 0
                cpcalc = 0
                w = 0
                ierr = 0
                herr = CStr(0)
                ' Use SATP to get Dl and Dv.
                Call SATPdll(Pressure, mf(1), 2, Infinity, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
                ' Call TSFLSHdll to calculate the properties from temperature and entropy.
                Call TSFLSHdll(Infinity, Entropy, mf(1), 1, PRound, d, Dl, Dv, xliq(1), xvap(1), q, e, h, cvcalc, cpcalc, w, ierr, herr, 255)
            Next
        Else
            Call PSFLSHdll(Pressure, Entropy, mf(1), Infinity, d, Dl, Dv, xliq(1), xvap(1), q, e, h, cvcalc, cpcalc, w, ierr, herr, 255)
        End If

        ' Get mass specific enthalpy from REFPROP output.
        h = h / wm
        E_ps = Cnvrt(h, "KJKGtoBTULB")
        If ierr <> 0 Then E_ps = -999
        Exit Function

E_ps_Err:
    End Function

    Public Function SpecificHeat_pe(ByVal Pressure As Double, ByVal Enthalpy As Double, ByVal Refrigerant As String) As Double
        ' Isobaric specific heat from pressure (psia) and enthalpy (BTU/lb). The enthalpy is
        ' converted to J/mol so PHFLSHdll can flash on pressure and enthalpy, with up to three
        ' attempts.
        Dim i As Double
        On Error GoTo SpecificHeat_pe_Err

        Enthalpy = Cnvrt(Enthalpy, "BTULBtoKJKG")
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        wm = 0
        Call WMOLdll(mf(1), wm)
        Enthalpy = Enthalpy * wm
        t = 0
        d = 0
        Dl = 0
        Dv = 0
        q = 0
        e = 0
        s = 0
        cvcalc = 0
        cpcalc = 0
        w = 0
        ierr = 0
        herr = ""
        For i = 0 To 2
            Call PHFLSHdll(Pressure, Enthalpy, mf(1), t, d, Dl, Dv, xliq(1), xvap(1), q, e, s, cvcalc, cpcalc, w, ierr, herr, 255)
            If ierr = 0 Then Exit For
        Next

        ' cpcalc in J/mol-K ÷ (4.184 × wm) gives cal/g-K, which is numerically close to BTU/lb-°F.
        ' Example: 120 / (4.184 × 102) ≈ 0.281.
        SpecificHeat_pe = cpcalc * (4.184 * wm) ^ -1
        If ierr <> 0 Then SpecificHeat_pe = -999
        Exit Function

' A trapped runtime error returns 0, not -999.
SpecificHeat_pe_Err:
        Exit Function
    End Function

    Public Function T_pe(ByVal Pressure As Double, ByVal Enthalpy As Double, ByVal Refrigerant As String, Optional ByRef SpecificHeat As Double = 0) As Double
        ' Temperature (°F) from pressure (psia) and enthalpy (BTU/lb), using the same
        ' pressure–enthalpy flash as SpecificHeat_pe. It also hands back cp through the optional
        ' ByRef SpecificHeat.
        Dim i As Double
        On Error GoTo T_pe_Err

        ' The shared h holds the molar enthalpy input here, so any earlier enthalpy result kept in
        ' h is replaced.
        h = Cnvrt(Enthalpy, "BTULBtoKJKG")
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        wm = 0
        Call WMOLdll(mf(1), wm)
        h = h * wm
        t = 0
        d = 0
        Dl = 0
        Dv = 0
        q = 0
        e = 0
        s = 0
        cvcalc = 0
        cpcalc = 0
        w = 0
        ierr = 0
        herr = ""
        For i = 0 To 2
            Call PHFLSHdll(Pressure, h, mf(1), t, d, Dl, Dv, xliq(1), xvap(1), q, e, s, cvcalc, cpcalc, w, ierr, herr, 255)
            If ierr = 0 Then Exit For
        Next

        ' SpecificHeat is assigned whether or not the flash succeeded; only the returned
        ' temperature is replaced by -999 on failure.
        SpecificHeat = cpcalc * (4.184 * wm) ^ -1
        T_pe = Cnvrt(t, "KtoF")
        If ierr <> 0 Then T_pe = -999
        Exit Function

T_pe_Err:
        Exit Function
    End Function

    ''' <summary>
    ''' Saturated enthalpy, entropy and density at a psia pressure, with Phase 1 for the bubble side
    ''' and 2 for the dew side. SATPdll gives the saturation temperature and both phase densities,
    ''' and THERMdll evaluates the chosen phase.
    ''' </summary>
    Public Sub ThermalQty(ByVal Refrigerant As String, ByVal Pressure As Double, ByVal Phase As Integer, ByRef Enthalpy As Double, ByRef Entropy As Double, ByRef Density As Double)
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        Call SATPdll(Pressure, mf(1), Phase, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        ' Phase 2 uses the vapor density and sets the shared q to 1, so Quality then reads 1; any
        ' other Phase uses Dl and leaves q unchanged.
        If Phase = 2 Then
            d = Dv
            q = 1
        Else
            d = Dl
        End If
        ' THERMdll overwrites the local Pressure with the pressure it computes; the ByVal caller
        ' value is unaffected.
        Call THERMdll(t, d, mf(1), Pressure, e, h, s, cvcalc, cpcalc, w, hjt)
        Call WMOLdll(mf(1), wm)
        Enthalpy = h / wm
        Entropy = s / wm
        Density = d * wm
        Enthalpy = Cnvrt(Enthalpy, "KJKGtoBTULB")
        Entropy = Cnvrt(Entropy, "KJKGKtoBTULBR")
        ' d × wm is kg/m³, and multiplying by 0.06242795 turns it into lb/ft³. Example: 1000 kg/m³
        ' → 62.43 lb/ft³.
        Density = Cnvrt(Density, "CUFTLBtoM3KG")
    End Sub

    Public Function E_tp(ByVal Temperature As Double, ByVal Pressure As Double, ByVal Refrigerant As String) As Double
        ' Enthalpy at a °F temperature and psia pressure. TPRHOdll with kph 2 solves for the
        ' vapor-root density (kguess 0, so no starting density is supplied), and ENTHALdll
        ' evaluates at it. An exception is caught and the function returns 0.
        Dim NewTemperature As Double
        Dim NewPressure As Double

        Try
            NewTemperature = Cnvrt(Temperature, "FtoK")
            NewPressure = Cnvrt(Pressure, "PSItoPA") / 1000
            Call TPRHOdll(NewTemperature, NewPressure, mf(1), 2, 0, d, ierr, herr, 255)
            Call ENTHALdll(NewTemperature, d, mf(1), h)
            Call WMOLdll(mf(1), wm)
            Dv = Dv * wm
            h = h / wm
            If ierr <> 0 Then h = -999
            E_tp = Cnvrt(h, "KJKGtoBTULB")
        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    Public Function S_tp(ByVal Temperature As Double, ByVal Pressure As Double, ByVal Refrigerant As String) As Double
        ' Entropy at a °F temperature and psia pressure by the same vapor-root density search,
        ' with ENTROdll in place of ENTHALdll and the result converted to BTU/lb-°R.
        Dim NewTemperature As Double
        Dim NewPressure As Double
        Try
            NewTemperature = Cnvrt(Temperature, "FtoK")
            NewPressure = Cnvrt(Pressure, "PSItoPA") / 1000
            Call TPRHOdll(NewTemperature, NewPressure, mf(1), 2, 0, d, ierr, herr, 255)
            Call ENTROdll(NewTemperature, d, mf(1), s)
            Call WMOLdll(mf(1), wm)
            Dv = Dv * wm
            s = s / wm
            If ierr <> 0 Then s = -999
            S_tp = Cnvrt(s, "KJKGKtoBTULBR")
        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    Public Function T_Bubble(ByVal Refrigerant As String, ByVal Pressure As Double) As Double
        ' Bubble temperature at a psia pressure: SATPdll with kph 1 returns the saturation
        ' temperature in kelvin, converted to °F.
        Dim Result As Double
        Dim NewPressure As Double
        On Error GoTo T_Bubble_Err

        NewPressure = Cnvrt(Pressure, "PSItoPA") / 1000
        Call SATPdll(NewPressure, mf(1), 1, Result, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        If ierr <> 0 Then Result = -999
        T_Bubble = Cnvrt(Result, "KtoF")
        Exit Function

T_Bubble_Err:
    End Function

    Public Function T_Dew(ByVal Refrigerant As String, ByVal Pressure As Double) As Double
        ' Dew temperature at a psia pressure: SATPdll with kph 2, with -999 applied after the °F
        ' conversion.
        Dim Result As Double
        Dim NewPressure As Double
        On Error GoTo T_Dew_Err

        NewPressure = Cnvrt(Pressure, "PSItoPA") / 1000
        Call SATPdll(NewPressure, mf(1), 2, Result, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        T_Dew = Cnvrt(Result, "KtoF")
        If ierr <> 0 Then T_Dew = -999
        Exit Function

T_Dew_Err:
    End Function

    ''' <summary>
    ''' With a pressure given, the full TPFLSHdll flash returns the enthalpy of whatever state
    ''' exists at that temperature and pressure, such as superheated vapor, rather than a saturation
    ''' value.
    ''' </summary>
    Public Function Enthalpy_V(ByVal Refrigerant As String, ByVal Temperature As Double, ByVal Pressure As Double) As Double
        ' Returns enthalpy at outlet (not enthalpy at saturation).
        Dim hh As Double
        ' Extra declarations/functions for REFPROP calls.
        Dim NewTemperature As Double, NewPressure As Double
        On Error GoTo Enthalpy_V_Err

        NewTemperature = Cnvrt(Temperature, "FtoK")
        NewPressure = Cnvrt(Pressure, "PSItoPA") / 1000
        ' Besides the local hh, the flash overwrites the shared d, Dl, Dv, q, e, s and herr, so
        ' Quality afterwards reflects this state.
        Call TPFLSHdll(NewTemperature, NewPressure, mf(1), d, Dl, Dv, xliq(1), xvap(1), q, e, hh, s, cv, cp, w, ierr, herr, 255)
        Call WMOLdll(mf(1), wm)
        hh = hh / wm
        If ierr <> 0 Then hh = -999
        Enthalpy_V = Cnvrt(hh, "KJKGtoBTULB")
        Exit Function

Enthalpy_V_Err:
    End Function


    ''' <summary>
    ''' Computes exactly as the three-argument Enthalpy_V: one temperature–pressure flash, molar
    ''' enthalpy ÷ wm, converted to BTU/lb.
    ''' </summary>
    Public Function Enthalpy_SystemReport(ByVal Refrigerant As String, ByVal Temperature As Double, ByVal Pressure As Double) As Double
        ' Returns enthalpy for the system report (not enthalpy at saturation).
        Dim hh As Double
        ' Extra declarations/functions for REFPROP calls.
        Dim NewTemperature As Double, NewPressure As Double
        On Error GoTo Enthalpy_System_Report_Err

        NewTemperature = Cnvrt(Temperature, "FtoK")
        NewPressure = Cnvrt(Pressure, "PSItoPA") / 1000
        Call TPFLSHdll(NewTemperature, NewPressure, mf(1), d, Dl, Dv, xliq(1), xvap(1), q, e, hh, s, cv, cp, w, ierr, herr, 255)
        Call WMOLdll(mf(1), wm)
        hh = hh / wm
        If ierr <> 0 Then hh = -999
        Enthalpy_SystemReport = Cnvrt(hh, "KJKGtoBTULB")
        Exit Function

Enthalpy_System_Report_Err:
    End Function


    ' Procedure: GetVapVol

    Public Function Vapor_Vol(ByVal Refrigerant As String, ByVal Temperature As Double, ByVal Pressure As Double) As Double
        ' Returns specific volume at the given temperature and pressure.
        ' Extra declarations/functions for REFPROP calls.
        Dim NewTemperature As Double, NewPressure As Double
        ' Uses the vapor-phase density Dv from the temperature–pressure flash; × wm gives kg/m³,
        ' and its inverse is m³/kg before conversion to ft³/lb.
        On Error GoTo Vapor_Vol_Err

        NewTemperature = Cnvrt(Temperature, "FtoK")
        NewPressure = Cnvrt(Pressure, "PSItoPA") / 1000
        Call TPFLSHdll(NewTemperature, NewPressure, mf(1), d, Dl, Dv, xliq(1), xvap(1), q, e, h, s, cv, cp, w, ierr, herr, 255)
        Call WMOLdll(mf(1), wm)
        Dv = Dv * wm
        If ierr <> 0 Then Dv = -999
        Vapor_Vol = Cnvrt(1 / Dv, "M3KGtoCUFTLB")
        Exit Function

Vapor_Vol_Err:
    End Function


    ' Procedure: GetVapEntropy

    Public Function Entropy_V(ByVal Refrigerant As String, ByVal Temperature As Double, ByVal Pressure As Double) As Double
        ' Vapor entropy at a °F temperature and psia pressure, using TPRHOdll's vapor root (kph 2)
        ' and then ENTROdll.
        Dim VapEntropy As Double, PresEntropy As Double
        ' Extra declarations/functions for REFPROP calls.
        Dim NewTemperature As Double, NewPressure As Double
        On Error GoTo Entropy_V_Err

        NewTemperature = Cnvrt(Temperature, "FtoK")
        NewPressure = Cnvrt(Pressure, "PSItoPA") / 1000
        Call TPRHOdll(NewTemperature, NewPressure, mf(1), 2, 0, d, ierr, herr, 255)
        Call ENTROdll(NewTemperature, d, mf(1), VapEntropy)
        Call WMOLdll(mf(1), wm)
        VapEntropy = VapEntropy / wm
        If ierr <> 0 Then VapEntropy = -999
        ' PresEntropy is fixed at 0, so the sum below is just the vapor entropy.
        PresEntropy = 0
        ' Division by 4.1868 converts kJ/kg-K to BTU/lb-°R. Example: 1.75 kJ/kg-K → 0.418
        ' BTU/lb-°R.
        Entropy_V = Cnvrt(VapEntropy + PresEntropy, "KJKGKtoBTULBR")
        Exit Function

Entropy_V_Err:
    End Function


    ' Procedure: Cnvrt

    Public Function Cnvrt(ByVal Inpt As Double, ByVal conv As String) As Object
        'conv: letters to denote units: first - input unit, second - output unit
        '
        'Temperature conversions:
        'C - Celcius, F - Farenheit, K - Kelvin, R - Rankine
        '
        'Pressure conversions:
        'B - Bar, P - PSI (pressure per square inch absolute not gauge), A - Pa (pascal)
        '
        'Density conversions:
        'M - M3 (meters cubed), K - Kg (kilograms), C - CuFt (cubic feet), L - Lb (pounds)
        '
        'Energy and Enthalpy conversions:
        'BTU - English units, K - KJoules kilo joules
        '
        'Entropy conversions:
        'B - English units, K - KJoules kilo joules
        '
        'Speed of sound conversions:
        'M - Meters per second ,F - Feet per second
        '
        'W conversions:
        'W - Watts, KW - Kilowatts, BTUH - BTU/h
        '
        'Volumetric flow rate:
        'M3S - meters cubed per second, CFTH - cubic feet per hour
        '
        'EER (energy efficiency ratio) to COP
        '
        'Mass flow conversions:
        'L - lbs, K - Kgs, S - 1/seconds, H - 1/hours
        '

        Dim OutputValue As Double

        ' conv must match a case exactly, including letter case. An unrecognized code returns -1,
        ' which cannot be told apart from a genuine -1 result. The Double result is returned boxed
        ' as Object.
        Select Case conv
            Case Is = "CtoF"
                OutputValue = 1.8 * Inpt + 32
            Case Is = "FtoC"
                OutputValue = (Inpt - 32) / 1.8
            Case Is = "CtoK"
                OutputValue = Inpt + 273.15
            Case Is = "KtoC"
                OutputValue = Inpt - 273.15
            Case Is = "CtoR"
                OutputValue = (Inpt + 273.15) * 1.8
            Case Is = "RtoC"
                OutputValue = Inpt / 1.8 - 273.15
            Case Is = "KtoR"
                OutputValue = Inpt * 1.8
            Case Is = "RtoK"
                OutputValue = Inpt / 1.8
            Case Is = "M3KGtoCUFTLB"
                OutputValue = Inpt / 0.06242795
            Case Is = "CUFTLBtoM3KG"
                OutputValue = Inpt * 0.06242795
            Case Is = "KGM3toLBCUFT"
                OutputValue = Inpt / 16.01847
            Case Is = "LBCUFTtoKGM3"
                OutputValue = Inpt * 16.01847
            Case Is = "BARtoPSI"
                OutputValue = Inpt / 0.0689474
            Case Is = "PSItoBAR"
                OutputValue = Inpt * 0.0689474
            Case Is = "KJKGtoBTULB"
                OutputValue = Inpt / 2.326
            Case Is = "BTULBtoKJKG"
                OutputValue = Inpt * 2.326
            Case Is = "KJKGKtoBTULBR"
                OutputValue = Inpt / 4.1868
            Case Is = "BTULBRtoKJKGK"
                OutputValue = Inpt * 4.1868
            Case Is = "MStoFTSEC"
                OutputValue = Inpt / 0.3048
            Case Is = "FTSECtoMS"
                OutputValue = Inpt * 0.3048
            Case Is = "WtoKW"
                OutputValue = Inpt / 1000
            Case Is = "KWtoW"
                OutputValue = Inpt * 1000
            Case Is = "KWtoBTUH"
                OutputValue = Inpt / 0.00029307112
            Case Is = "BTUHtoKW"
                OutputValue = Inpt * 0.00029307112
            Case Is = "WtoBTUH"
                OutputValue = Inpt / 0.29307112
            Case Is = "BTUHtoW"
                OutputValue = Inpt * 0.29307112
            Case Is = "BTUHtokCalh" ' BTU/Hr to kcal/Hr
                OutputValue = Inpt * 0.251995697896749
            Case Is = "M3StoCFTH"
                OutputValue = Inpt / 0.00000787
            Case Is = "CFTHtoM3S"
                OutputValue = Inpt * 0.00000787
            Case Is = "EERtoCOP"
                OutputValue = Inpt * 0.29307112
            Case Is = "COPtoEER"
                OutputValue = Inpt / 0.29307112
            Case Is = "LBStoKGS"
                OutputValue = Inpt * 0.45359 / 60
            Case Is = "LBStoKGH"
                OutputValue = Inpt * 0.45359
            Case Is = "KGStoLBS"
                OutputValue = Inpt / 0.45359
            Case Is = "LBHtoKGS"
                OutputValue = Inpt * 0.000125997
            Case Is = "LBHtoGS"
                OutputValue = Inpt * 0.125997
            Case Is = "KGStoLBH"
                OutputValue = Inpt / 0.000125997
            Case Is = "KtoF"
                ' Example: 300 K → 1.8 × 26.85 + 32 = 80.33 °F.
                OutputValue = 1.8 * (Inpt - 273.15) + 32
            Case Is = "FtoK"
                OutputValue = (Inpt - 32) / 1.8 + 273.15
            Case Is = "PSItoPA"
                ' Example: 14.696 psi × 6894.757 ≈ 101325 Pa. Callers divide by 1000 to reach the
                ' kPa REFPROP expects.
                OutputValue = Inpt * 6894.7572932
            Case Is = "PSItoMPA"
                OutputValue = Inpt * 0.0068947572932
            Case Is = "PAtoPSI"
                OutputValue = Inpt / 6894.7572932
            Case Is = "GPMtoM3H"
                OutputValue = Inpt * 0.22712470704
            Case Is = "KGHtoLBH"
                OutputValue = Inpt * 2.20462
            Case Is = "GStoLBH"
                OutputValue = Inpt / 0.125997
            Case Else
                OutputValue = -1
        End Select

        Cnvrt = OutputValue
    End Function


    ' Procedure: frig

    Public Function Frig(ByVal Refrigerant As String) As String
        ' Maps refrigerant name to a valid name for REFPROP. Returns the name
        ' unchanged if this program doesn't handle the refrigerant it's given.
        Refrigerant = Trim(UCase(Refrigerant))
        ' Input is trimmed, upper-cased and stripped of dashes first. Example: " r-410a " →
        ' "R-410A" → "R410A".
        If Refrigerant.Contains("-") Then
            Refrigerant = Refrigerant.Replace("-", "")
        End If
        ' Only bare numbers in this list gain the "R" prefix: "22" → "R22". A name already
        ' starting with R, such as "R22", is not in the list and comes back unchanged, as does
        ' "600A".
        If (Refrigerant = "22" Or Refrigerant = "134A" Or Refrigerant = "404A" Or _
            Refrigerant = "502" Or Refrigerant = "12" Or Refrigerant = "507" Or _
            Refrigerant = "407C" Or Refrigerant = "410A" Or Refrigerant = "11" Or _
            Refrigerant = "290" Or Refrigerant = "23" Or Refrigerant = "407A" Or _
            Refrigerant = "407H" Or Refrigerant = "744" Or Refrigerant = "717" Or _
            Refrigerant = "407F" Or Refrigerant = "448A" Or Refrigerant = "449A" Or _
            Refrigerant = "452B" Or Refrigerant = "454B" Or Refrigerant = "450A" Or _
            Refrigerant = "452A" Or Refrigerant = "32" Or _
            Refrigerant = "513A") Then
            Frig = "R" + Refrigerant
        Else
            Frig = Refrigerant
        End If
    End Function



    Public Sub InitializeRefProp10(ByRef blnSuccess As Boolean)
        'Sets up Refprop files for both refrigerant name and mole fractions
        ' Extra declarations/functions for REFPROP calls.
        Dim hfld As String
        ' Loads the whole 19-component fluid set once and then selects R22 as the default.
        ' blnSuccess reports whether setup was accepted.
        Dim refprop_directory As Long
        Try
            refprop_directory = RefpropDirectory.Length
            ' The second argument is 255 minus the digit count of the directory length. Example: a
            ' 40-character directory gives "40", two digits, so 253.
            Call SETPATHdll(RefpropDirectory, 255 - (refprop_directory.ToString.Length))
            ' Pipe-separated component files. Their order fixes the component indices REFPROP
            ' uses, and nc below must equal their count, 19.
            hfld = FluidsDirectory & "PROPANE.FLD|" & _
            "R32.FLD|" & _
            "R125.FLD|" & _
            "R134A.FLD|" & _
            "R143A.FLD|" & _
            "R12.FLD|" & _
            "R22.FLD|" & _
            "ISOBUTAN.FLD|" & _
            "CO2.FLD|" & _
            "AMMONIA.FLD|" & _
            "R123.FLD|" & _
            "BUTANE.FLD|" & _
            "R115.FLD|" & _
            "R152A.FLD|" & _
            "R124.FLD|" & _
            "R142B.FLD|" & _
            "R1233ZDE.FLD|" & _
            "R1234YF.FLD|" & _
            "R1234ZEE.FLD"
            nc = 19
            hfmix = FluidsDirectory & "HMX.BNC"
            hrf = "ASH"
            ierr = 0
            herr = ""
            ' HMX.BNC supplies the mixing rules and "ASH" the reference state for enthalpy and
            ' entropy.
            Call SETUPdll(nc, hfld, hfmix, hrf, ierr, herr, 10000, 255, 3, 255)
            ' Error 117 is accepted as success alongside 0; any other code leaves blnSuccess False
            ' and skips the default refrigerant.
            If ierr = 0 Or ierr = 117 Then
                'Set default refrigerant with initialisation
                SetRefrigerant10("R22", True)
                blnSuccess = True
            Else
                blnSuccess = False
            End If

        Catch ex As Exception
            blnSuccess = False
            ex.ToString()
        End Try
    End Sub


    Public Sub SetRefrigerant10(ByVal RefrigerantName As String, Optional ByVal IsInitRefprop As Boolean = False)
        ' Uses SETMIXTURE for blends and SETFLUIDS for pure refrigerants.
        ' Note: Composition must be set prior to calling this subroutine.
        Dim n As Integer

        Try

            ' Frig normalizes the name, so "410a" arrives as "R410A". The case labels below must
            ' match that uppercase form.
            RefrigerantName = Frig(RefrigerantName)
            Refrigerant_Curr = RefrigerantName
            If Refrigerant_Prev <> Refrigerant_Curr Then
                Refrigerant_Prev = Refrigerant_Curr
            End If

            ' Clearing mf(0) through mf(20) means a blend never keeps fractions from a previously
            ' loaded fluid with more components.
            For n = 0 To 20
                mf(n) = 0
            Next
            ierr = 0
            Select Case RefrigerantName
                ' Pure fluids map to REFPROP file names. Most just append ".FLD" ("R32" →
                ' "R32.FLD"), while these four use the chemical file names.
                Case "R12", "R22", "R32", "R134a", "R134A", "R123", "R290", "R600A", "R744", "R717"
                    ' REFPROP fluid file names for the pure refrigerants.
                    Select Case RefrigerantName
                        Case "R290"
                            hfldnme = "PROPANE.FLD"
                        Case "R600A"
                            hfldnme = "ISOBUTAN.FLD"
                        Case "R744"
                            hfldnme = "CO2.FLD"
                        Case "R717"
                            hfldnme = "AMMONIA.FLD"
                        Case Else
                            hfldnme = RefrigerantName & ".FLD"
                    End Select
                    size = hfldnme.Length
                    Call SETFLUIDSdll(hfldnme, ierr, size)
                Case "R404A", "R407C", "R410A", "R422D", "R507A", "R507", "R422A", _
                     "R417A", "R427A", "R407A", "R407F", "R502", "R401A", _
                     "R401B", "R402A", "R402B", "R408A", "R409A", "R448A", "R449A", "R450A", _
                     "R452A", "R452B", "R454B", "R513A", "R407H"
                    ' "R507" becomes "R507A" with no extension; every other blend becomes, for
                    ' example, "R410A.mix".
                    If Refrigerant_Curr = "R507" Then
                        hfldnme = RefrigerantName & "A"
                    Else
                        hfldnme = RefrigerantName & ".mix"
                    End If
                    size = hfldnme.Length
                    ierr = 0
                    ' SETMIXTUREdll reads the mixture file and writes its composition into mf
                    ' starting at mf(1).
                    Call SETMIXTUREdll(hfldnme, mf(1), ierr, size)
                ' Any other name makes no fluid call, so the reference and critical-point calls
                ' below act on whatever REFPROP already has loaded.
                Case Else
            End Select
            'Call SETREF.  We need to set n=2 to force this routine to calculate hRef and sRef.
            'Otherwise we always get spurious results when we calculate the heat content
            '  of the fluid.  We only need to make this call once to force REFPROP to
            '  set this up.
            Call SETREFdll(hrf, 2, mf(1), hRef, sRef, TRef, pRef, ierr, herr, 3, 255)
            ' Force refprop to run SATSPLN on set of coefficients.
            Call SATSPLNdll(mf(1), ierr, herr, 255)
            ' Updates CriticalTemp, CriticalPress and MolarMass for the fluid just selected.
            Call CritTemp_Press_()


        Catch ex As Exception
            ' Unlike the other methods here, failures are passed back to the caller rather than
            ' swallowed.
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Sets up only the named refrigerant's components. SetRefrigerant builds the shared hfld list,
    ''' nc and mf, and SETUPdll then loads exactly those files.
    ''' </summary>
    Public Sub InitializeRefProp(ByVal RefrigerantName As String, Optional ByRef blnSuccess As Boolean = False)
        'NOTE: GAS must be initialized first - The Gas must be initialized first,
        'otherwise ALL following calls to properties procedures will return a ierr > 0
        'if initialization was successful, ierr will equal 0
        Try
            'set the refrigerant name here - this refrigerant name will be used in all subsequent calls
            SetRefrigerant(RefrigerantName, hfld, hmxnme)
            'Kind of hard coding
            hfmix = FluidsDirectory & "HMX.BNC"
            hrf = "ASH"
            ierr = -1
            herr = ""
            'Call SETREF.  We need to set n=2 to force this routine to calculate hRef and sRef.
            'Otherwise we always get spurious results when we calculate the heat content
            '  of the fluid.  We only need to make this call once to force REFPROP to
            '  set this up.
            Call SETUPdll(nc, hfld, hfmix, hrf, ierr, herr, 10000, 255, 3, 255)
            ' Only ierr 0 counts as success here; InitializeRefProp10 also accepts 117. An
            ' exception leaves blnSuccess at whatever value it already had.
            If ierr = 0 Then blnSuccess = True

            If ierr = 0 Then
                hRef = 0
                sRef = 0
                TRef = 0
                pRef = 0
                ierr = -1
                herr = ""
                ' The reference outputs are zeroed, and ierr preset to -1, before SETREFdll
                ' computes the reference state for the new composition.
                Call SETREFdll(hrf, 2, mf(1), hRef, sRef, TRef, pRef, ierr, herr, 3, 255)
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Maps a refrigerant name to its REFPROP component files (hfld), mixture file (hmxnme),
    ''' component count (nc) and mole fractions in mf(1..nc).
    ''' </summary>
    Public Sub SetRefrigerant(ByVal RefrigerantName As String, ByRef hfld As String, Optional ByRef hmxnme As String = "")
        Dim n As Integer
        Try

            '    Setup rates of mole fraction of Refrigerant
            '    to be used in mass fraction determination
            '  refer to readme.txt in REFPROP mxrules directory
            Refrigerant_Curr = RefrigerantName
            ' mf is cleared first, so pure fluids end with all fractions 0 and smaller blends
            ' leave no fractions from an earlier blend.
            For n = 0 To 20
                mf(n) = 0
            Next

            ' The prefix is added before dashes are removed: "22" → "R22", and "R-404A" → "R404A"
            ' below.
            If Not RefrigerantName.StartsWith("R") Then
                RefrigerantName = "R" & RefrigerantName
            End If

            If RefrigerantName.Contains("-") Then
                RefrigerantName = RefrigerantName.Replace("-", "")
            End If

            ' Matching is case-sensitive, which is why both "R134a" and "R134A" appear. An
            ' unmatched name leaves hfld, hmxnme and nc as they were, with mf all zero.
            Select Case RefrigerantName
                Case Is = "R12"
                    ' Pure fluids are a single file with a trailing pipe and nc = 1.
                    hfld = FluidsDirectory + "R12.FLD|"
                    nc = 1
                Case Is = "R22"
                    hfld = FluidsDirectory + "R22.FLD|"
                    nc = 1
                Case Is = "R32"  'R32
                    hfld = FluidsDirectory + "R32.FLD|"
                    nc = 1
                Case Is = "R134a"  'R134a
                    hfld = FluidsDirectory + "R134A.FLD|"
                    nc = 1
                Case Is = "R134A"  'R134a
                    hfld = FluidsDirectory + "R134A.FLD|"
                    nc = 1
                Case Is = "R123"  ' R123
                    hfld = FluidsDirectory + "R123.FLD|"
                    nc = 1
                Case Is = "R290"  'Propane
                    hfld = FluidsDirectory + "PROPANE.FLD|"
                    nc = 1
                Case Is = "R600a"  'R600a
                    hfld = FluidsDirectory + "ISOBUTAN.FLD|"
                    nc = 1
                Case Is = "R744"  'R744
                    hfld = FluidsDirectory + "CO2.FLD|"
                    nc = 1
                Case Is = "R717"  'R717
                    hfld = FluidsDirectory + "AMMONIA.FLD|"
                    nc = 1

                Case Is = "R404A"
                    ' 404A consists of 125, 134a and 143a.
                    hmxnme = MixturesDirectory + "R404A.mix"
                    ' Component files appear in the same order as the mf indices. The fractions
                    ' are molar: for R410A, 0.6976 + 0.3024 = 1.
                    hfld = FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R134A.FLD|" + FluidsDirectory + "R143A.FLD|"
                    mf(1) = 0.357816784026318
                    mf(2) = 0.0382639950410712
                    mf(3) = 0.603919220932611
                    nc = 3
                Case Is = "R407C"
                    ' 407C consists of 32, 125 and 134a.
                    hmxnme = MixturesDirectory + "R407C.mix"
                    hfld = FluidsDirectory + "R32.FLD|" + FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R134A.FLD|"
                    mf(1) = 0.381109419953993
                    mf(2) = 0.179558888662016
                    mf(3) = 0.439331691383991
                    nc = 3
                Case Is = "R410A"
                    '    32, 125
                    hmxnme = MixturesDirectory + "R410A.mix"
                    hfld = FluidsDirectory + "R32.FLD|" + FluidsDirectory + "R125.FLD|"
                    mf(1) = 0.697614699375863
                    mf(2) = 0.302385300624138
                    nc = 2
                Case Is = "R422D"
                    '   125, 134a, 600a
                    hmxnme = MixturesDirectory + "R422D.mix"
                    hfld = FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R134A.FLD|" + FluidsDirectory + "ISOBUTAN.FLD|"
                    mf(1) = 0.596291711495645
                    mf(2) = 0.339399053279791
                    mf(3) = 0.064309235224564
                    nc = 3
                Case Is = "R507A"
                    '   125, 143a
                    hmxnme = MixturesDirectory + "R507A.mix"
                    hfld = FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R143A.FLD|"
                    mf(1) = 0.411839711774438
                    mf(2) = 0.588160288225562
                    nc = 2
                Case Is = "R507"
                    '   125, 143a
                    hmxnme = MixturesDirectory + "R507A.mix"
                    ' R507 is treated as R507A, with the same files and fractions.
                    hfld = FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R143A.FLD|"
                    mf(1) = 0.411839711774438
                    mf(2) = 0.588160288225562
                    nc = 2
                Case Is = "R513A"

                    hmxnme = MixturesDirectory + "R513A.mix"

                    hfld = FluidsDirectory + "R1234YF.FLD|" + FluidsDirectory + "R134A.FLD|"

                    mf(1) = 0.532425755929735  '1234YF

                    mf(2) = 0.467574244070265     '134a

                    nc = 2
                Case Is = "R422A"
                    ' Composition for R422A assuming that it consists of 125, 134a and 600a.
                    hmxnme = MixturesDirectory + "R422A.mix"
                    hfld = FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R134A.FLD|" + FluidsDirectory + "ISOBUTAN.FLD|"
                    mf(1) = 0.805501067600345
                    mf(2) = 0.128043250123554
                    mf(3) = 0.0664556822761011
                    nc = 3
                Case Is = "R417A"
                    '   125, 134a, 600
                    hmxnme = MixturesDirectory + "R417A.mix"
                    hfld = FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R134A.FLD|" + FluidsDirectory + "BUTANE.FLD|"
                    mf(1) = 0.414456113615123
                    mf(2) = 0.523100248809492
                    mf(3) = 0.0624436375753851
                    nc = 3
                Case Is = "R427A"
                    '   32, 125, 143a, 134a

                    hmxnme = MixturesDirectory + "R427A.mix"

                    hfld = FluidsDirectory + "R32.FLD|" + FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R143A.FLD|" + FluidsDirectory + "R134A.FLD|"

                    mf(1) = 0.260775797534104

                    mf(2) = 0.188391404795509

                    mf(3) = 0.107618901019853

                    mf(4) = 0.443213896650535

                    nc = 4
                Case Is = "R407A"
                    '   32, 125, 134a
                    hmxnme = MixturesDirectory + "R407A.MIX"
                    hfld = FluidsDirectory + "R32.FLD|" + FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R134A.FLD|"
                    mf(1) = 0.346419854360797
                    mf(2) = 0.300315552114308
                    mf(3) = 0.353264593524896
                    nc = 3
                Case Is = "R502"
                    ' 502 consists of:
                    '   22: 48.8%, 115: 51.2% by mass
                    hmxnme = MixturesDirectory + "R502.MIX"
                    hfld = FluidsDirectory + "R22.FLD|" + FluidsDirectory + "R115.FLD|"
                    ' The 48.8/51.2 mass split becomes these mole fractions. Example: 48.8 / 86.47
                    ' = 0.564 mol of R22 and 51.2 / 154.47 = 0.331 mol of R115, so 0.564 / 0.895 ≈
                    ' 0.630 for R22.
                    mf(1) = 0.629994467193889
                    mf(2) = 0.370005532806111
                    nc = 2
                Case Is = "R401A"
                    hmxnme = MixturesDirectory + "R401A.MIX"
                    hfld = FluidsDirectory + "R22.FLD|" + FluidsDirectory + "R152A.FLD|" + FluidsDirectory + "R124.FLD|"
                    mf(1) = 0.578854210704231
                    mf(2) = 0.185871453986601
                    mf(3) = 0.235274335309169
                    nc = 3
                Case Is = "R401B"
                    hmxnme = MixturesDirectory + "R401B.MIX"
                    hfld = FluidsDirectory + "R22.FLD|" + FluidsDirectory + "R152A.FLD|" + FluidsDirectory + "R124.FLD|"
                    mf(1) = 0.654924685341436
                    mf(2) = 0.154607382276918
                    mf(3) = 0.190467932381646
                    nc = 3
                Case Is = "R402A"
                    hmxnme = MixturesDirectory + "R402A.MIX"
                    hfld = FluidsDirectory + "R125.FLD|" + FluidsDirectory + "PROPANE.FLD|" + FluidsDirectory + "R22.FLD|"
                    mf(1) = 0.507659889396724
                    mf(2) = 0.0460590346231213
                    mf(3) = 0.446281075980154
                    nc = 3
                Case Is = "R402B"
                    hmxnme = MixturesDirectory + "R402B.MIX"
                    hfld = FluidsDirectory + "R125.FLD|" + FluidsDirectory + "PROPANE.FLD|" + FluidsDirectory + "R22.FLD|"
                    mf(1) = 0.299858744498276
                    mf(2) = 0.0429562491180057
                    mf(3) = 0.657185006383719
                    nc = 3
                Case Is = "R408A"
                    hmxnme = MixturesDirectory + "R408A.MIX"
                    hfld = FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R143A.FLD|" + FluidsDirectory + "R22.FLD|"
                    mf(1) = 0.0507496395780536
                    mf(2) = 0.476277681499092
                    mf(3) = 0.472972678922854
                    nc = 3
                Case Is = "R409A"
                    hmxnme = MixturesDirectory + "R409A.MIX"
                    hfld = FluidsDirectory + "R22.FLD|" + FluidsDirectory + "R124.FLD|" + FluidsDirectory + "R142B.FLD|"
                    mf(1) = 0.676088021274302
                    mf(2) = 0.178481953421098
                    mf(3) = 0.1454300253046
                    nc = 3
                Case Is = "R407F"
                    hmxnme = MixturesDirectory + "R407F.mix"
                    hfld = FluidsDirectory + "R134A.FLD|" + FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R32.FLD|"
                    mf(1) = 0.321696210133311
                    mf(2) = 0.205109095413331
                    mf(3) = 0.473194694453358
                    nc = 3
                Case Is = "R407H"
                    hmxnme = MixturesDirectory + "R407H.mix"
                    hfld = FluidsDirectory + "R32.FLD|" + FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R134A.FLD|"
                    mf(1) = 0.494142500802254
                    mf(2) = 0.098856483908074
                    mf(3) = 0.407001015289672
                    nc = 3
                Case Is = "R448A"
                    hmxnme = MixturesDirectory + "R448A.mix"
                    ' Five component files here, so nc must be 5 and mf(1) through mf(5) follow
                    ' this file order.
                    hfld = FluidsDirectory + "R32.FLD|" + FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R134A.FLD|" + FluidsDirectory + "R1234YF.FLD|" + FluidsDirectory + "R1234ZE.FLD|"

                    mf(1) = 0.431218200546681  '32

                    mf(2) = 0.186914130857002     '125

                    mf(3) = 0.177586673023415     '134a

                    mf(4) = 0.151319255979928     '1234YF

                    mf(5) = 0.0529617395929749      '1234ZE

                    nc = 5
                Case Is = "R449A"
                    hmxnme = MixturesDirectory + "R449A.mix"
                    hfld = FluidsDirectory + "R32.FLD|" + FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R1234YF.FLD|" + FluidsDirectory + "R134A.FLD|"

                    mf(1) = 0.407364566995509  '32

                    mf(2) = 0.179481207732065     '125

                    mf(3) = 0.193480840388364     '1234YF

                    mf(4) = 0.219673384884062     '134a

                    nc = 4

                Case Is = "R450A"

                    hmxnme = MixturesDirectory + "R450A.mix"

                    hfld = FluidsDirectory + "R134A.FLD|" + FluidsDirectory + "R1234ZE.FLD|"

                    mf(1) = 0.447322067369848   '134a

                    mf(2) = 0.552677932630152      '1234ZE

                    nc = 2


                Case Is = "R452B"

                    hmxnme = MixturesDirectory + "R452B.mix"

                    hfld = FluidsDirectory + "R32.FLD|" + FluidsDirectory + "R125.FLD|" + FluidsDirectory + "R1234YF.FLD|"

                    mf(1) = 0.818120887848959     '32

                    mf(2) = 0.0370497917282089     '125

                    mf(3) = 0.144829320422832     '1234YF

                    nc = 3


                Case Is = "R454B"
                    hmxnme = MixturesDirectory + "R454B.mix"

                    hfld = FluidsDirectory + "R32.FLD|" + FluidsDirectory + "R1234YF.FLD|"

                    mf(1) = 0.829247912869081   '32

                    mf(2) = 0.170752087130919     '1234YF

                    nc = 2
            End Select
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

#Region "Phased out 10.0"

    ''' <summary>
    ''' Saturated-liquid enthalpy at a psia pressure. SATPdll (kph 1) gives the bubble temperature
    ''' and Dl, and ENTHALdll evaluates there. ierr is not checked, and exceptions return 0.
    ''' </summary>
    Public Function E_P_Bubble_(ByVal Pressure As Double) As Double
        Try

            ' Writes the shared p and t, so later readers of those variables see this pressure and
            ' temperature.
            p = Cnvrt(Pressure, "PSItoPA") / 1000
            Call SATPdll(p, mf(1), 1, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
            Call ENTHALdll(t, Dl, mf(1), h)
            Call WMOLdll(mf(1), wm)
            h = h / wm
            E_P_Bubble_ = Cnvrt(h, "KJKGtoBTULB")
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Saturated-vapor counterpart of E_P_Bubble_: kph 2 and the vapor density Dv.
    ''' </summary>
    Public Function E_P_Dew_(ByVal Pressure As Double) As Double
        Try

            p = Cnvrt(Pressure, "PSItoPA") / 1000
            Call SATPdll(p, mf(1), 2, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
            Call ENTHALdll(t, Dv, mf(1), h)
            Call WMOLdll(mf(1), wm)
            h = h / wm
            E_P_Dew_ = Cnvrt(h, "KJKGtoBTULB")
        Catch ex As Exception

        End Try

    End Function

    Public Function SuperHeatVolume_(ByVal Temperature As Double, ByVal Pressure As Double) As Double
        Dim NewTemperature As Double

        Dim NewPressure As Double

        Try

            NewTemperature = Cnvrt(Temperature, "FtoK")

            NewPressure = Cnvrt(Pressure, "PSItoPA") / 1000

            ' Unlike Vapor_Vol, this uses the bulk density d from the flash rather than Dv, so in
            ' the two-phase region it gives the mixture's specific volume.
            Call TPFLSHdll(NewTemperature, NewPressure, mf(1), d, Dl, Dv, xliq(1), xvap(1), q, e, h, s, cv, cp, w, ierr, herr, 255)

            Call WMOLdll(mf(1), wm)

            ' d × molar mass gives the mass density in kg/m3, which is inverted to give the
            ' specific volume.
            d = d * wm

            SuperHeatVolume_ = Cnvrt(1 / d, "M3KGtoCUFTLB")

        Catch ex As Exception

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Reads the loaded fluid's critical point and molar mass into the backing fields. On an
    ''' exception the previous values stay in place.
    ''' </summary>
    Public Sub CritTemp_Press_()
        Try

            ierr = 0

            wm = 0

            ' CRITPdll returns the critical temperature in kelvin, the pressure in kPa and the
            ' density in mol/L into the shared t, p and d.
            Call CRITPdll(mf(1), t, p, d, ierr, herr, 255)

            Call WMOLdll(mf(1), wm)

            m_CritTemp = Cnvrt(t, "KtoF")
            ' ×1000 turns kPa into Pa before the psia conversion. Example: 4990 kPa → 4990000 /
            ' 6894.757 ≈ 723.7 psia.
            m_CritPress = Cnvrt(p * 1000, "PAtoPSI")
            m_MolarMass = wm

        Catch ex As Exception

        End Try

    End Sub


#Region "Public properties"

    Public ReadOnly Property MassFraction1() As Double
        Get
            ' First entry of the shared composition array, as last written by SetRefrigerant or
            ' SETMIXTUREdll, or cleared to 0 by SetRefrigerant10.
            Return mf(1)
        End Get
    End Property

    Public ReadOnly Property Quality() As Double
        Get
            ' Shared quality left by the last flash call. ThermalQty sets it to 1 when Phase is 2.
            Return q
        End Get
    End Property

    Public Property BPT() As Double
        Get
            ' A plain stored value with no validation or unit conversion.
            Return m_BubblePointTemp
        End Get
        Set(ByVal value As Double)
            m_BubblePointTemp = value
        End Set
    End Property

    Public ReadOnly Property CriticalTemp() As Double
        Get
            ' Value in °F from the last CritTemp_Press_ run.
            Return m_CritTemp
        End Get
    End Property

    Public ReadOnly Property CriticalPress() As Double
        Get
            ' Value in psia from the last CritTemp_Press_ run.
            Return m_CritPress
        End Get
    End Property

    Public ReadOnly Property MolarMass() As Double
        Get
            ' Molar mass in g/mol as reported by WMOLdll in the last CritTemp_Press_ run.
            Return m_MolarMass
        End Get
    End Property


#End Region

End Class

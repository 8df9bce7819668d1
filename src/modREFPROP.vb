''' <summary>
''' The REFPROP routines that clsRefrigProps calls, bound to the native library REFPRP64.DLL, and
''' the shared state they read and fill. Doubles and integer flags go by reference, strings by
''' value (Mono does not marshal a ByRef String here), and the trailing string lengths by value.
''' Passing mf(1), xliq(1) or xvap(1) hands the routine the array from element 1 on.
''' </summary>
Module modREFPROP

    ''' <summary>
    ''' Composition arrays run from 0 to 20, and the routines receive them from element 1 on, which
    ''' leaves 20 slots for mole fractions or phase compositions.
    ''' </summary>
    Public mf(20), xliq(20), xvap(20) As Double
    ''' <summary>
    ''' ierr is the error code the routines write back; nc is the component count handed to SETUPdll
    ''' by reference.
    ''' </summary>
    Public ierr, nc As Integer
    ''' <summary>
    ''' Fluid, mixture, reference-state and error strings; each goes by value together with a length
    ''' argument at the end of the call.
    ''' </summary>
    Public herr, hfld, hfmix, hrf, hmxnme As String
    ''' <summary>
    ''' Results shared with the wrappers: molar mass, densities, quality and the caloric properties
    ''' that the flash and THERMdll routines fill.
    ''' </summary>
    Public wm, d, Dl, Dv, q, e, h, s, t, p, cv, cp, cvcalc, cpcalc, w, hjt As Double
    ''' <summary>
    ''' Reference-state values, in the same roles as h0, s0, t0 and p0 of SETREFdll.
    ''' </summary>
    Public hRef, sRef, TRef, pRef As Double
    ''' <summary>
    ''' Starts as the application's base directory; FluidsDirectory and MixturesDirectory get no
    ''' default and stay Nothing until assigned.
    ''' </summary>
    Public RefpropDirectory As String = AppDomain.CurrentDomain.BaseDirectory
    Public FluidsDirectory, MixturesDirectory As String

    ''' <summary>
    ''' The path goes by value, and ln gives its length as a separate trailing argument.
    ''' </summary>
    Declare Sub SETPATHdll Lib "REFPRP64.DLL" (ByVal hpth As String, ByVal ln As Integer)
    ''' <summary>
    ''' The four trailing lengths follow the order of the four strings: hfld, hfmix, hrf, then herr.
    ''' </summary>
    Declare Sub SETUPdll Lib "REFPRP64.DLL" (ByRef nc As Integer, ByVal hfld As String, ByVal hfmix As String, ByVal hrf As String, ByRef ierr As Integer, ByVal herr As String, ByVal ln1 As Integer, ByVal ln2 As Integer, ByVal ln3 As Integer, ByVal ln4 As Integer)
    Declare Sub SETFLUIDSdll Lib "REFPRP64.DLL" (ByVal hfld As String, ByRef ierr As Integer, ByVal ln As Integer)
    ''' <summary>
    ''' z receives the mixture's mole fractions, so it is passed as mf(1) with room for 20
    ''' components.
    ''' </summary>
    Declare Sub SETMIXTUREdll Lib "REFPRP64.DLL" (ByVal hmxnme As String, ByRef z As Double, ByRef ierr As Integer, ByVal ln As Integer)
    ''' <summary>
    ''' The two trailing lengths belong to hrf and herr, in that order.
    ''' </summary>
    Declare Sub SETREFdll Lib "REFPRP64.DLL" (ByVal hrf As String, ByRef ixflag As Integer, ByRef x0 As Double, ByRef h0 As Double, ByRef s0 As Double, ByRef t0 As Double, ByRef p0 As Double, ByRef ierr As Integer, ByVal herr As String, ByVal ln1 As Integer, ByVal ln2 As Integer)
    Declare Sub SATSPLNdll Lib "REFPRP64.DLL" (ByRef z As Double, ByRef ierr As Integer, ByVal herr As String, ByVal ln As Integer)
    Declare Sub CRITPdll Lib "REFPRP64.DLL" (ByRef z As Double, ByRef tc As Double, ByRef pc As Double, ByRef Dc As Double, ByRef ierr As Integer, ByVal herr As String, ByVal ln As Integer)
    Declare Sub WMOLdll Lib "REFPRP64.DLL" (ByRef z As Double, ByRef wmm As Double)
    ''' <summary>
    ''' kph picks the saturation branch; x and y take the liquid and vapor compositions, so callers
    ''' pass xliq(1) and xvap(1).
    ''' </summary>
    Declare Sub SATTdll Lib "REFPRP64.DLL" (ByRef t As Double, ByRef z As Double, ByRef kph As Integer, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef x As Double, ByRef y As Double, ByRef ierr As Integer, ByVal herr As String, ByVal ln As Integer)
    Declare Sub SATPdll Lib "REFPRP64.DLL" (ByRef p As Double, ByRef z As Double, ByRef kph As Integer, ByRef t As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef x As Double, ByRef y As Double, ByRef ierr As Integer, ByVal herr As String, ByVal ln As Integer)
    ''' <summary>
    ''' Given t and p, the flash fills every other ByRef argument, including both phase compositions
    ''' and the quality q.
    ''' </summary>
    Declare Sub TPFLSHdll Lib "REFPRP64.DLL" (ByRef t As Double, ByRef p As Double, ByRef z As Double, ByRef D As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef x As Double, ByRef y As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByVal herr As String, ByVal ln As Integer)
    Declare Sub PHFLSHdll Lib "REFPRP64.DLL" (ByRef p As Double, ByRef h As Double, ByRef z As Double, ByRef t As Double, ByRef D As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef x As Double, ByRef y As Double, ByRef q As Double, ByRef e As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByVal herr As String, ByVal ln As Integer)
    Declare Sub PSFLSHdll Lib "REFPRP64.DLL" (ByRef p As Double, ByRef s As Double, ByRef z As Double, ByRef t As Double, ByRef D As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef x As Double, ByRef y As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByVal herr As String, ByVal ln As Integer)
    ''' <summary>
    ''' kr chooses among the roots, since a temperature and entropy pair can match more than one
    ''' state.
    ''' </summary>
    Declare Sub TSFLSHdll Lib "REFPRP64.DLL" (ByRef t As Double, ByRef s As Double, ByRef z As Double, ByRef kr As Integer, ByRef p As Double, ByRef D As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef x As Double, ByRef y As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByVal herr As String, ByVal ln As Integer)
    ''' <summary>
    ''' Takes no ierr or herr, so there is no trailing string length; it works from a known t and D
    ''' rather than solving for them.
    ''' </summary>
    Declare Sub THERMdll Lib "REFPRP64.DLL" (ByRef t As Double, ByRef D As Double, ByRef z As Double, ByRef p As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef hjt As Double)
    ''' <summary>
    ''' kguess tells the routine whether D already holds a starting value.
    ''' </summary>
    Declare Sub TPRHOdll Lib "REFPRP64.DLL" (ByRef t As Double, ByRef p As Double, ByRef z As Double, ByRef kph As Integer, ByRef kguess As Integer, ByRef D As Double, ByRef ierr As Integer, ByVal herr As String, ByVal ln As Integer)
    ''' <summary>
    ''' Like THERMdll, ENTHALdll and ENTROdll return no error code.
    ''' </summary>
    Declare Sub ENTHALdll Lib "REFPRP64.DLL" (ByRef t As Double, ByRef D As Double, ByRef z As Double, ByRef h As Double)
    Declare Sub ENTROdll Lib "REFPRP64.DLL" (ByRef t As Double, ByRef D As Double, ByRef z As Double, ByRef s As Double)

End Module

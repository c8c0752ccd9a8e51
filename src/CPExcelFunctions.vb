Option Strict Off
Option Explicit On
Imports System
Imports System.IO
Imports ExcelDna.Integration

''' <summary>
''' The external C++ dll has problems with Interop, so move
''' the data that must be shared into a separate class.
''' </summary>
Public Module CPExcelFunctions


#Region "Class Variables"
    ''' <summary>
    ''' Cached COM object of the add-in, found by CopyGlobals. While it is Nothing, each CopyGlobals
    ''' call repeats the search through Excel's COMAddIns. It is private and is assigned only inside
    ''' that Nothing test, so once it holds an object it is reused for as long as the module stays
    ''' loaded. Every shared value this module needs (app name and directory, units, output
    ''' settings, fluids) is read through it.
    ''' </summary>
    Private SharedObject As ISharedObject

    ''' <summary>
    ''' Category under which every function in this module appears in Excel's Insert Function
    ''' dialog. Each ExcelFunction attribute here passes this constant, so changing it moves the
    ''' whole set to a new category.
    ''' </summary>
    Private Const CPCategory As String = "Chempak"
    ''' <summary>
    ''' Label and help text for the single property-type argument of CPParameterDescription and
    ''' CPParameterUnits. That argument may be a property name as text or a number, because
    ''' ParsePropertyType accepts both.
    ''' </summary>
    Private Const CPPropertyName As String = "Property Type"
    Private Const CPPropertyDesc As String = "The type of the specified property"
    ''' <summary>
    ''' Labels and descriptions for the two known properties. Every two-property wrapper and CPProp
    ''' use these same constants, so editing one relabels that argument in all of those functions at
    ''' once. They only change what Excel's argument dialog shows, not how the values are parsed.
    ''' </summary>
    Private Const CPProperty1ValueName As String = "Property 1 Value"
    Private Const CPProperty1ValueDesc As String = "The value of the first known property"
    Private Const CPProperty1TypeName As String = "Property 1 Type"
    Private Const CPProperty1TypeDesc As String = "The type of the first known property"
    Private Const CPProperty2ValueName As String = "Property 2 Value"
    Private Const CPProperty2ValueDesc As String = "The value of the second known property"
    Private Const CPProperty2TypeName As String = "Property 2 Type"
    Private Const CPProperty2TypeDesc As String = "The type of the second known property"
    ''' <summary>
    ''' Label for CPProp's fifth argument. Only CPProp shows it, because the named wrappers fix the
    ''' target themselves.
    ''' </summary>
    Private Const CPTargetPropertyName As String = "Target Property Value"
    Private Const CPTargetPropertyDesc As String = "The type of the property being calculated"
    ''' <summary>
    ''' Label for the optional fluid argument. CPPropCheck enforces what the description says: a
    ''' blank or whitespace-only name is accepted only when exactly one fluid has been added, and
    ''' otherwise the call returns CPErr_NoFluidSpecified.
    ''' </summary>
    Private Const CPFluidNameName As String = "Fluid Name"
    Private Const CPFluidNameDesc As String = "The name of the fluid to be used in calculation. Only needed if more than one fluid has been added"
    ''' <summary>
    ''' Label for the optional mixture argument of the three mixture component functions.
    ''' MixtureComponentCheck ignores this argument when only one fluid has been added.
    ''' </summary>
    Private Const CPMixtureNameName As String = "Mixture Name"
    Private Const CPMixtureNameDesc As String = "The name of the mixture to be used in calculation. Only needed if more than one fluid has been added"
    ''' <summary>
    ''' Component names are compared against the FluidName of each entry in the chosen mixture's
    ''' CPMixture list, not against the aliases.
    ''' </summary>
    Private Const CPComponentNameName As String = "Component Name"
    Private Const CPComponentNameDesc As String = "The name of the mixture component to be used in calculation."
    ''' <summary>
    ''' CPFluid takes this index one-based and subtracts one before indexing ExcelFluids, so 1
    ''' selects the first fluid.
    ''' </summary>
    Private Const CPFluidIndexName As String = "Fluid Index"
    Private Const CPFluidIndexDesc As String = "The index of the fluid in the Select Fluids window (starting from 1)"
    ''' <summary>
    ''' Error texts returned to the cell in place of a value. Each one starts with the same
    ''' three-asterisk prefix, as do the error literals written inline further down, so these
    ''' messages can be told apart from results by that prefix.
    ''' </summary>
    Private Const CPErr_NoFluidsAdded As String = "*** Error - No fluids added"
    Private Const CPErr_NoFluidSpecified As String = "*** Error - No fluid specified"
    Private Const CPErr_NoMixtureSpecified As String = "*** Error - No mixture specified"
    Private Const CPErr_NotMixture As String = "*** Error - Not a mixture"
    Private Const CPErr_NotPureFluid As String = "*** Error - Not a pure fluid"
    Private Const CPErr_OutOfBounds As String = "*** Error - Index out of bounds"
    ''' <summary>
    ''' Returned by the functions that test InitializedAddIn after CopyGlobals and find it still
    ''' False, for example when no matching COM add-in was found.
    ''' </summary>
    Private Const CPErr_Uninitialized As String = "*** Error - Chempak not initialized"

    ' We need to copy most of the CPWCOMP globals back and forth to keep the
    ' (very old) code working. 
    ' Type A Global Variables
    Private A As Single
    ''' <summary>
    ''' Each private field from here down to the arrays has a namesake in CPWCOMP.
    ''' LoadChempakDataIntoExcelDna fills them from CPWCOMP, and LoadChempakDataIntoCPWCOMP writes
    ''' them back. A field copied in one routine but not the other either stays at its default
    ''' (zero, False or Nothing) here, or never reaches CPWCOMP.
    ''' </summary>
    Private A0 As Single
    Private A1 As Single
    Private A2 As Single
    Private A3 As Single
    Private AC As Single
    Private AHP As Single
    ''' <summary>
    ''' AJ1 to AJ5 are Double while the fields around them are Single. The copy routines assign into
    ''' whatever type is declared here, so switching a field between Single and Double changes the
    ''' precision that passes through both copies.
    ''' </summary>
    Private AJ1 As Double
    Private AJ2 As Double
    Private AJ3 As Double
    Private AJ4 As Double
    Private AJ5 As Double
    ''' <summary>
    ''' A Boolean among the numeric fields. It is copied in both directions like the others, so the
    ''' value CPWCOMP holds after CP_Setup is the value LoadChempakDataIntoCPWCOMP would write back.
    ''' </summary>
    Private AllowCPDiskWrite As Boolean
    Private AT As Double
    Private AT2 As Double
    ' Type B Global Variables
    Private B As Single
    Private BE As Single
    Private BHP As Single
    Private BulkModulus As Single
    ' Type C Global Variables
    Private C1 As Single
    Private C2 As Single
    Private C3 As Single
    Private CHP As Single
    Private CP As Single
    Private CP0 As Single
    Private CV As Single
    Private CV0 As Single
    ' Type D Global Variables
    Private D1 As Single
    Private D12 As Single
    Private D13 As Single
    Private D14 As Single
    Private D2 As Single
    Private D23 As Single
    Private D24 As Single
    Private D3 As Single
    Private D34 As Single
    Private D4 As Single
    Private D5 As Single
    Private DCP As Single
    Private DCV As Single
    Private DD As Single
    Private DEL As Single
    Private DEL2 As Single
    Private DEL3 As Single
    Private DELG As Single
    Private DELH As Single
    Private DG1 As Single
    Private DG2 As Single
    Private DG3 As Single
    Private DG4 As Single
    Private DGG1 As Single
    Private DGG2 As Single
    Private DGG3 As Single
    Private DGG4 As Single
    Private DH As Double
    Private DHP As Single
    Private DHZERO As Single
    Private DM As Single
    Private DN As Single
    Private DPM As Single
    Private DS As Single
    Private DSZERO As Single
    Private DT As Single
    Private DTAB As Single
    Private DTACT As Single
    Private DTRED As Single
    Private DTREF As Single
    Private DU As Double
    Private DUM As Single
    Private Dum1 As Single
    Private Dum2 As Single
    Private DUM3 As Single
    Private DUM4 As Single
    Private DUM5 As Single
    Private DUMA As Single
    Private DUMB As Single
    Private DUMC As Single
    Private DUZERO As Single
    ' Ranges for E
    Private E0 As Single
    Private EC As Single
    Private EE As Single
    Private EHP As Single
    Private ERW As Double
    Private ES1 As Single
    Private ES2 As Single
    Private ES3 As Single
    Private ESLBE As Single
    Private ESLBESAT As Single
    Private ESLCP As Single
    Private ESLCPSAT As Single
    Private ESLCV As Single
    Private ESLCVSAT As Single
    Private ESLH As Single
    Private ESLHSAT As Single
    Private ESLS As Single
    Private ESLSSAT As Single
    Private ESLU As Single
    Private ESLUSAT As Single
    Private ESLV As Single
    Private ESLVSAT As Single
    Private ESLZ As Single
    Private ESLZSAT As Single
    Private ESVBE As Single
    Private ESVCP As Single
    Private ESVCV As Single
    Private ESVH As Single
    Private ESVS As Single
    Private ESVU As Single
    Private ESVV As Single
    Private ESVZ As Single
    Private EW As Single
    ' Type F Global Variables
    Private F As Single
    Private FDX As Single
    Private FHP As Single
    Private FileNum As Integer
    Private FileNumCP0 As Integer
    Private FileNumCP18 As Integer
    ''' <summary>
    ''' FM is a String. The copy routines move string fields by plain assignment, so a Nothing in
    ''' CPWCOMP stays Nothing here.
    ''' </summary>
    Private FM As String
    Private FP As Single
    Private FP0 As Single
    Private FQ As Single
    Private FQ0 As Single
    Private FRAC As Single
    Private FX As Single
    Private FY As Single
    ' Type G Global Variables
    Private G As Single
    Private G1 As Single
    Private G2 As Single
    Private G3 As Single
    Private G4 As Single
    Private GA As Single
    Private GammaCoefficient As Single
    Private GG1 As Single
    Private GG2 As Single
    Private GG3 As Single
    Private GG4 As Single
    ' Type H Global Variables
    Private H As Single
    Private H0 As Single
    Private H0ZERO As Single
    Private HC As Single
    ' Type I Variables
    Private I1 As Short
    Private I2 As Short
    Private I3 As Short
    Private I4 As Short
    Private IC As Short
    Private IC15 As Object
    Private IC16 As Short
    Private ICALCVAR2 As Short
    Private ICAT As Short
    Private ICATSLC As Short
    Private ICRIT As Short
    Private IG1 As Short
    Private IG2 As Short
    Private IG3 As Short
    Private IG4 As Short
    Private IGG1 As Short
    Private IGG2 As Short
    Private IGG3 As Short
    Private IGG4 As Short
    Private II As Short
    Private ILCRIT As Short
    Private ILIQ As Short
    Private IMAX As Short
    Private IMXLIQ As Short
    Private INDIC As Short
    Private IP3 As Short
    Private IPROP As Short
    Private IR As Short
    Private IR3 As Short
    Private IRSLC As Short
    Private ITab As Short
    Private ITR As Short
    Private ITRAP As Short
    Private IVCRIT As Short
    Private IWT As Short
    Private IZERO As Single
    ' J variables
    Private J2 As Short
    Private JCLICK As Short
    Private JCT As Short
    Private JFM As Short
    Private JLST As Short
    Private JMAX As Short
    Private JMIXINDIC As Short
    Private JNP As Single
    Private JNT As Single
    Private JNUM As Short
    Private JPH As Short
    Private JPL As Short
    Private JPL2 As Short
    Private JPRINT As Short
    Private JSAT As Short
    Private JSAT2 As Short
    Private JSCALE As Short
    Private JST As Short
    Private JTAB As Short
    Private JZERO As Single
    ' Type K Global Variables
    Private K0 As Single
    ''' <summary>
    ''' KK1 and KKSTR are strings inside an otherwise numeric block, and they are copied by plain
    ''' assignment like FM.
    ''' </summary>
    Private KK1 As String
    Private KKSTR As String
    ' Type L Global Variables
    Private L As Single
    Private L1 As Single
    Private L2 As Single
    Private L3 As Single
    Private L4 As Single
    Private LAM As Single
    Private LBE As Single
    Private LCP As Single
    Private LCV As Single
    Private LGA As Single
    Private LH As Single
    Private LK As Single
    Private LKA0 As Single
    Private LKA1 As Single
    Private LKA2 As Single
    Private LKA3 As Single
    Private LKB0 As Single
    Private LKB1 As Single
    Private LKB2 As Single
    Private LKB3 As Single
    Private LKC0 As Single
    Private LKC1 As Single
    Private LKC2 As Single
    Private LKC3 As Single
    Private LMA As Single
    Private LMB As Single
    Private LMC As Single
    Private LMU As Single
    Private lp As Single
    Private LP1SR As Single
    Private LP2SR As Single
    Private LP3SR As Single
    Private LPR As Single
    Private LPRL As Single
    Private LPS As Single
    Private LPSR As Single
    Private LR As Double
    Private LRH As Single
    Private LS As Single
    Private LT As Double
    Private LU As Single
    Private LV As Single
    Private LZ As Single
    ' Type M Global Variables
    Private m As Single
    Private MHP As Single
    Private MU As Single
    Private MW As Single
    Private MXFORM As String
    Private MXNAME As String
    ' Type N Global Variables
    Private N01 As Single
    Private N02 As Single
    Private N03 As Single
    Private N04 As Single
    Private N1 As Single
    Private n2 As Single
    Private n3 As Single
    Private N4 As Single
    Private NHP As Single
    Private NLP As Single
    Private NRA As Single
    Private NUM As Single
    Private NumComponentsInMixture As Integer
    ' Type O Variables
    Private OM As Single
    Private OMR As Single
    Private OMRAT As Single
    Private OMW As Single
    ' TYPE P Variables
    Private P As Single
    Private P1 As Single
    Private P1SAT As Single
    Private P1SR As Single
    Private P2 As Single
    Private P2SAT As Single
    Private P2SR As Single
    Private P3 As Single
    Private P3SAT As Single
    Private P3SR As Single
    Private P4 As Single
    Private PB As Single
    Private PC As Single
    Private PCVK As Single
    Private PCVMU As Single
    Private PCW As Single
    Private PDEL As Single
    Private PHP As Single
    Private PI As Single
    Private PMAX As Single
    Private PMIN As Single
    Private PR As Single
    Private PR2 As Single
    Private PR3 As Single
    Private PR4 As Single
    Private PRMU As Single
    Private PRSAT As Single
    Private PRTR As Single
    Private PSat As Single
    Private PSR As Single
    Private PW As Single
    Private PZERO As Single
    ' Type Q Global Variables
    Private Q As Double
    Private Q1 As Double
    Private Q2 As Double
    Private Q3 As Double
    Private Q4 As Double
    Private Q5 As Double
    Private QHP As Single
    Private QP As Single
    Private Quality As Single
    ' Type R Global Variables
    Private R As Single
    Private R0 As Single
    Private RCW As Single
    Private RDW As Single
    Private RRW As Double
    Private RW As Double
    Private RW2 As Double
    Private RW3 As Double
    ' Type S Global Variables
    Private s As Single
    Private S0 As Single
    Private S0ZERO As Single
    Private S1 As Single
    Private S2 As Single
    Private SC As Single
    Private SG As Single
    Private SonicVelocity As Single
    Private SS As Single
    Private Sum As Single
    Private SUM1 As Single
    Private Sum2 As Single
    Private SUM3 As Single
    ' Type T Global Variables
    Private T As Single
    Private T0 As Single
    Private T1 As Single
    Private T2 As Single
    Private T3SAT As Single
    Private TA As Single
    Private TAU As Double
    Private TAU2 As Double
    Private TB As Single
    Private TB0 As Single
    Private TB2 As Single
    Private TC As Single
    Private TCVK As Single
    Private TCVMU As Single
    Private TCW As Single
    Private TDEL As Single
    Private TDW As Single
    Private TF As Single
    Private THI As Single
    Private TLACT As Single
    Private TLMAX As Single
    Private TLO As Single
    Private TLOR As Single
    Private TLRED As Single
    Private TMAX As Single
    Private TMIN As Single
    Private TMXMAX As Single
    Private TMXMIN As Single
    Private TQW As Single
    Private TR As Single
    Private TR1 As Single
    Private TR2 As Single
    Private TR3 As Single
    Private TR4 As Single
    Private TRMU As Single
    Private TSat As Single
    Private TVMAX As Single
    Private TW As Double
    Private TZERO As Single
    ' Type U Global Variables
    Private U As Single
    Private U0 As Single
    Private U0ZERO As Single
    Private U2 As Double
    Private U3 As Double
    Private U4 As Double
    Private UUU As Double
    ' Type V Global Variables
    Private V As Single
    Private V1L As Single
    Private V1LSAT As Single
    Private V1V As Single
    Private V2L As Single
    Private V2LSAT As Single
    Private V2V As Single
    Private V3L As Single
    Private V3LSAT As Single
    Private V3V As Single
    Private VBE As Single
    Private VC As Single
    Private VCP As Single
    Private VCV As Single
    Private VCVK As Single
    Private VCVMU As Single
    Private VGA As Single
    Private VH As Single
    Private VK As Single
    Private VL As Single
    Private VMU As Single
    Private VPRL As Single
    Private VR As Single
    Private VS As Single
    Private VU As Single
    Private VV As Single
    Private VZ As Single
    ' Type X Variables
    Private x As Single
    Private XF As Single
    Private XFACT As Single
    Private XXX As Short
    Private XZ As String
    ' Type Y Variables
    Private YFACT As Single
    Private YHP As Single
    ' Type Z Global Variables
    Private Z As Single
    Private Z1 As Single
    Private Z1L As Single
    Private Z1LSAT As Single
    Private Z1V As Single
    Private Z1VSAT As Single
    Private Z2 As Single
    Private Z2L As Single
    Private Z2LSAT As Single
    Private Z2V As Single
    Private Z2VSAT As Single
    Private Z3L As Single
    Private Z3LSAT As Single
    Private Z3V As Single
    Private Z3VSAT As Single
    Private ZC As Single
    Private ZCVK As Single
    Private ZCVMU As Single
    Private ZL As Single
    Private ZRA As Single
    Private ZV As Single

    ' Single dimension variables
    Private AHPS(2) As Single
    Private ALP(7) As Single
    Private B1(2) As Single
    Private B2(2) As Single
    Private B3(2) As Single
    Private B4(2) As Single
    Private BBS(2) As Single
    Private BETA(2) As Single
    Private BHPS(2) As Single
    Private C1S(2) As Single
    Private C2S(2) As Single
    Private C3S(2) As Single
    Private C4S(2) As Single
    ''' <summary>
    ''' String arrays such as CATS, FMS and NAMES go through Array.Copy like the numeric ones. The
    ''' copy moves string references, and .NET strings cannot be changed in place.
    ''' </summary>
    Private CATS(17) As String
    Private CCS(2) As Single
    Private CHPS(2) As Single
    Private CP0S(11) As Single
    Private CW(10) As Single
    Private D1S(2) As Single
    Private D2S(2) As Single
    Private DBB(2) As Single
    Private DCC(2) As Single
    Private DCPS(3) As Single
    Private DCVS(3) As Single
    Private DDD(2) As Single
    Private DDS(2) As Single
    Private DFDT(2) As Single
    Private DFDV(2) As Single
    Private DHPS(2) As Single
    Private DHS(3) As Double
    Private DPDT(2) As Single
    Private DPDV(2) As Single
    Private DSS(3) As Single
    Private DUS(3) As Double
    Private DVDT(2) As Single
    ''' <summary>
    ''' ECS holds four Object elements, unlike the typed arrays around it. Array.Copy between it and
    ''' CPWCOMP.ECS therefore works element by element on Object values.
    ''' </summary>
    Private ECS(3) As Object
    Private EES(2) As Single
    Private EHA(7) As Single
    Private EHB(4) As Single
    Private EHC(9) As Single
    Private EHPHS(4) As Single
    Private EHTHS(4) As Single
    Private ETERM(2) As Single
    Private FFW(8) As Single
    Private FHPS(2) As Single
    Private FI(20) As Single
    Private FMS(15) As String
    Private FPS(4) As Single
    Private FRMS(10) As String
    Private FT(4) As Single
    Private Gamma(2) As Single
    Private GTERM(2) As Single
    Private H0S(11) As Single
    Private ICLOC(17) As Short
    Private ICMAX(17) As Short
    Private ICS(17) As Short
    Private ILoc(4) As Short
    Private IRS(10) As Short
    Private IU(13) As Short
    Private IUMAX(13) As Short
    Private IXV2(21) As Single
    Private JCTMIX(10) As Short
    Private JFV2(21) As Short
    Private JPL2MIX(10) As Short
    Private JPLMIX(10) As Short
    Private LCPS(11) As Single
    Private LHS(11) As Single
    Private LKS(11) As Single
    Private LMAS(5) As Single
    Private LMBS(5) As Single
    Private LMCS(8) As Single
    Private LMUS(11) As Single
    Private LRB5S(3) As Single
    Private LRBS(5) As Single
    Private LRCS(2) As Single
    Private LRHS(11) As Single
    Private LSS(11) As Single
    Private MFORMS(10) As String
    Private MNAMES(10) As String
    Private MWMIX(10) As Single
    Private MXCP0F(11) As Single
    Private MXH0F(11) As Single
    Private MXLCPF(11) As Single
    Private MXLKF(11) As Single
    Private MXLMUF(11) As Single
    Private MXLRHF(11) As Single
    Private MXPVPF(11) As Single
    Private MXS0F(11) As Single
    Private MXSGF(11) As Single
    Private MXVKF(11) As Single
    Private MXVMUF(11) As Single
    Private NAMES(10) As String
    Private OMMIX(10) As Single
    Private PCMIX(10) As Single
    Private PCON(6) As Single
    Private PERTOT(2) As Single
    Private PH(2) As String
    Private PTAB(35) As Single
    Private PVPS(11) As Single
    Private RLABEL1(2) As String
    Private RLABEL2(2) As String
    Private RLABEL3(2) As String
    Private RLABEL4(2) As String
    Private RLABEL5(6) As String
    Private RPROP(6) As String
    Private RQW(8) As Double
    Private S0S(11) As Single
    Private SAT(2) As String
    Private SGS(11) As Single
    Private SRC1(5) As String
    Private SRC2(20) As String
    Private SYNS(5) As String
    Private TBMIX(10) As Single
    Private TCMIX(10) As Single
    Private TCON(4) As Single
    Private THIMIX(10) As Single
    Private THMIX(10) As Single
    Private TLOMIX(10) As Single
    Private TPW(10) As Double
    Private TRSAT(22) As Single
    Private TTAB(50) As Single
    Private U0S(11) As Single
    Private VCLK(10) As Single
    Private VCMIX(10) As Single
    Private VKS(11) As Single
    Private VMUS(11) As Single
    Private VR1(3) As Single
    Private VR2(2) As Single
    Private VR3(2) As Single
    Private VR4(2) As Single
    Private VR5(2) As Single
    Private VR6(2) As Single
    Private VR7(2) As Single
    Private XFACTMIX(10) As Single
    Private XSV2(21) As Single
    Private YFACTMIX(10) As Single
    Private YW(7) As Double
    Private YW1(7) As Double
    Private YW2(7) As Double
    Private ZCLK(10) As Single
    Private ZCMIX(10) As Single
    Private ZRAMIX(10) As Single
    Private ZW(8) As Double
    Private ZW1(8) As Double
    Private ZW2(8) As Double
    Private ZZ(2) As Single

    ' 2 dimensional variables
    Private ARR(4, 4) As Single
    Private AW(10, 7) As Single
    Private D7W(8, 7) As Single
    Private D8W(8, 7) As Single
    Private IXV1(2, 21) As Short
    Private JCTS(17, 120) As Short
    Private JFV1(2, 21) As Short
    Private KU(13, 6) As Single
    Private MCP0(10, 11) As Single
    Private MH0(10, 11) As Single
    Private MLCP(10, 11) As Single
    Private MLK(10, 11) As Single
    Private MLMU(10, 11) As Single
    Private MLRH(10, 11) As Single
    Private MPVP(10, 11) As Single
    Private MS0(10, 11) As Single
    Private MVK(10, 11) As Single
    Private MVMU(10, 11) As Single
    Private MXLCPACT(10, 11) As Single
    Private MXLCPRED(10, 11) As Single
    Private MXLKACT(10, 11) As Single
    Private MXLKRED(10, 11) As Single
    Private MXLMUACT(10, 11) As Single
    Private MXLMURED(10, 11) As Single
    Private MXLRHACT(10, 11) As Single
    Private MXLRHRED(10, 11) As Single
    Private PER(2, 10) As Single
    Private Phi(11, 11) As Single
    Private RPW(8, 2) As Double
    Private UU(13, 6) As String
    Private VLSATS(3, 22) As Single
    Private XSV1(2, 21) As Single
    Private ZVSATS(3, 22) As Single
#End Region

#Region "Define globals that single dims - if needed - Load these into CPHydrocarbon after InitialSetup"

    ''' <summary>
    ''' Pulls shared state from the add-in's COM object into this module's globals. Every
    ''' function that needs fluids, units or initialization state calls it first. The COM object
    ''' is located once and kept in SharedObject. Most values are then fetched only while still
    ''' unset. ParameterData, MixtureBasis, ExcelFluidsObject and DemoType are fetched on every
    ''' call, so changes made through the add-in reach the worksheet functions at the next call.
    ''' </summary>
    Private Sub CopyGlobals()
        ' Everything below runs in one Try. An exception part-way leaves the values already
        ' fetched in place and the later ones as they were, and the caller continues with that
        ' mix, guided only by InitializedAddIn.
        Try
            If SharedObject Is Nothing Then
                ' ExcelDnaUtil.Application returns Excel's Application object for the running
                ' instance. This is only needed while SharedObject is still Nothing.
                Dim ExcelApp As Microsoft.Office.Interop.Excel.Application = ExcelDna.Integration.ExcelDnaUtil.Application
                ' 12/19/2011 - Chempak makes extensive use of the global variables in CPWCOMP
                ' But, it is in a .lib that cannot be exposed to Excel DNA or accessed from COM
                ' So we need to copy values between these variables and the CP 

                ' This line will fail if you are not using our own COM class (like if you run this
                ' code directly within Visual Studio instead of as a separately installed AddIn
                ' Create a new CPExcelFunctions class, and set the SharedObject variable to your class.
                Dim ChempakAddIn As Microsoft.Office.Core.COMAddIn = Nothing
                ' Loop through the COMAddins to find the Chempak class 
                ' 12/19/2011 - Implementing Loop this way as iterating through personal.xls causes problems in Excel 2007 (works fine in Excel 2010)
                For Each AddIn As Microsoft.Office.Core.COMAddIn In ExcelApp.COMAddIns
                    ' The description is upper-cased before the Contains test, so the searched
                    ' text matches in any letter case. The first add-in whose description contains
                    ' it is taken, and Exit For ends the scan there even if a later add-in would
                    ' also match.
                    If AddIn.Description.ToUpper().Contains("CHEMPAK") Then
                        ChempakAddIn = AddIn
                        Exit For
                    End If
                Next
                ' No matching COM add-in leaves SharedObject as Nothing, so the whole search
                ' runs again on the next call. Meanwhile InitializedAddIn is False, and every
                ' function returns the uninitialized error text.
                If ChempakAddIn Is Nothing Then
                    ExcelApp.StatusBar = "Chempak not initialized"
                    InitializedAddIn = False
                    Exit Sub
                End If
                ' Resets the status bar text from an earlier not-initialized message once the
                ' add-in entry has been found.
                ExcelApp.StatusBar = "Ready"
                ' COMAddIn.Object returns the object the add-in exposes through COM. With Option
                ' Strict Off, assigning it to an ISharedObject variable is a run-time conversion.
                ' An object that does not support the interface raises InvalidCastException, which
                ' the Catch below reports.
                SharedObject = ChempakAddIn.Object
                ' In this branch InitializedAddIn is left as it was, and SharedObject stays
                ' Nothing, so the search repeats on the next call.
                If SharedObject Is Nothing Then
                    ExcelApp.StatusBar = "Chempak not initialized"
                    Exit Sub
                End If
                ExcelApp.StatusBar = "Ready"
            End If
            ' AppName is fetched only while it is Nothing, so the first successful call fixes it
            ' for the session.
            If AppName Is Nothing Then AppName = SharedObject.GetAppName()
            ' EXE_Mode is requested only while it is False. A True answer is kept from then on,
            ' while a False one is requested again on every call.
            If Not EXE_Mode Then EXE_Mode = SharedObject.GetEXEMode()
            ' Initialization state is polled on each call until the add-in reports True, and then
            ' it is no longer requested. While it is False the method stops here, before AppDir,
            ' units, output settings and fluids are fetched, and the functions that check it
            ' return CPErr_Uninitialized.
            If Not InitializedAddIn Then
                InitializedAddIn = SharedObject.GetInitializationState()
                If InitializedAddIn = False Then Exit Sub
            End If

            ' The app directory is fetched once and passed straight to GlobalMod.SetDllDirectory
            ' in the same step. That call therefore happens only on the call that first finds
            ' AppDir to be Nothing.
            If AppDir Is Nothing Then
                AppDir = SharedObject.GetAppDir()
                GlobalMod.SetDllDirectory(AppDir)
            End If
            ' AppVersion is fetched once. CPVersion reads it by character position, so the string
            ' the add-in returns must be at least five characters long.
            If AppVersion Is Nothing Then AppVersion = SharedObject.GetAppVersion()

            If PathObj Is Nothing Then PathObjObject = SharedObject.GetPathObjObject()

            ' ParameterData is fetched on every call. A change of preferred units in the add-in
            ' therefore reaches CPParameterUnits, and the unit strings CPProp passes to the
            ' calculation, at the next recalculation.
            ParameterData = SharedObject.GetParameterData()

            ' MixtureBasis is also refreshed on every call. CPMixtureBasis reads it without
            ' calling CopyGlobals itself, so it shows the value left by the most recent function
            ' that did.
            MixtureBasis = SharedObject.GetMixtureBasis()

            ' Output settings are parsed only on a call where the first slot is still Nothing.
            ' After that the parsed entries are reused as they are, so later changes on the add-in
            ' side are not read in here.
            If PropOutputParams(0) Is Nothing Then
                ' Serialize a string array into a delimited string and pass it back
                Dim PropOutputParamsStr As String = SharedObject.GetPropOutputParamsStr()
                ' The add-in sends all settings as one string joined with the | character. For
                ' example, a string with three |-separated pieces splits into three elements,
                ' indices 0 to 2.
                Dim aryPropOutputParamsStr() As String = PropOutputParamsStr.Split(New Char() {"|"c})
                For i As Integer = 0 To aryPropOutputParamsStr.Length - 1
                    ' Piece i is parsed into PropOutputParams(i). The order of the pieces must
                    ' therefore follow the numeric order of the property enum, because
                    ' CPParameterDescription, CPParameterUnits, CPProp and CPPropBasic all index
                    ' PropOutputParams by an enum value.
                    PropOutputParams(i) = AddInRoutines.ParseCOutputParamString(aryPropOutputParamsStr(i))
                Next
            End If

            ' Only important for ExcelDna Routines -- Calling COM routines in C# are performed via proxies
            ' So there is no issue passing in object, while ParameterData does not implement a custom interface
            ' In ExcelDna, however, it is much more efficient to pass in the object, so we will do it descrete
            ' MUCH harder in C++ - don't even try
            ExcelFluidsObject = SharedObject.GetExcelFluidsObject()

            DemoType = SharedObject.GetDemoType()

        Catch Ex As Exception
            ' Exceptions go to Common.ShowErrorMessage with the module and method name and are not
            ' passed on. Callers never get an exception from CopyGlobals and rely on
            ' InitializedAddIn and their own checks instead.
            Common.ShowErrorMessage(Ex, "CPExcelFunctions", "CopyGlobals")
        End Try

    End Sub

    ''' <summary>
    ''' Linear search of ExcelFluids by exact FluidName. It returns the first match's zero-based
    ''' index, or -1 when nothing matches. It assumes ExcelFluids is not Nothing, which its caller
    ''' CPFluidAlias checks first. When two fluids share a name, the earlier one always wins.
    ''' </summary>
    Private Function FindFluidIndex(ByVal FluidName As String) As Integer
        For i As Integer = 0 To ExcelFluids.Length - 1
            If ExcelFluids(i).FluidName = FluidName Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Same scan as FindFluidIndex, over the same FluidName field. It does not check that the entry
    ''' found is a mixture; MixtureComponentCheck tests FluidType right after. As with the fluid
    ''' lookup, ExcelFluids must not be Nothing.
    ''' </summary>
    Private Function FindMixtureIndex(ByVal MixtureName As String) As Integer
        For i As Integer = 0 To ExcelFluids.Length - 1
            If ExcelFluids(i).FluidName = MixtureName Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns the zero-based position of ComponentName in the mixture's CPMixture list, or -1. A
    ''' MixtureIndex outside ExcelFluids, or a fluid whose CPNumFluidsInMixture is zero or negative,
    ''' gives -1 without touching CPMixture. For example, with three components and the name
    ''' matching the second, the loop returns 1.
    ''' </summary>
    Private Function FindMixtureComponentIndex(ByVal ComponentName As String, ByVal MixtureIndex As Integer) As Integer
        If (MixtureIndex >= 0 AndAlso MixtureIndex < ExcelFluids.Length) Then
            With ExcelFluids(MixtureIndex)
                If .CPNumFluidsInMixture > 0 Then
                    For i As Integer = 0 To .CPNumFluidsInMixture - 1
                        If .CPMixture(i).FluidName = ComponentName Then Return i
                    Next
                End If
            End With
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Turns a worksheet property argument into a property enum value in place, through ByRef, and
    ''' reports whether the input was usable. ExcelDna passes worksheet numbers to an Object
    ''' parameter as Double, so the Double branch is the usual numeric path: 4.0 becomes the enum
    ''' member with value 4. Any other type, such as a Boolean, returns False. On True, PropertyType
    ''' holds an enum value that callers use directly as an index into PropOutputParams.
    ''' </summary>
    Private Function ParsePropertyType(ByRef PropertyType As Object) As Boolean
        ' Property type can be string or number
        If TypeOf (PropertyType) Is System.String Then
            ' Text goes through AddInRoutines.ConvertStringToProperty. Only a name it maps to
            ' propertyUndefined is rejected here.
            PropertyType = AddInRoutines.ConvertStringToProperty(PropertyType.ToString)
            If PropertyType = propertyEnum.propertyUndefined Then Return False
            Return True
        ElseIf TypeOf (PropertyType) Is propertyEnum Then
            ' Enum values come from the wrappers, which pass propertyEnum members boxed as Object.
            ' A value above propertyCriticalTemperature becomes propertyUndefined, yet the
            ' function still returns True.
            If PropertyType > propertyEnum.propertyCriticalTemperature Then
                PropertyType = propertyEnum.propertyUndefined
            End If
            Return True
        ElseIf TypeOf (PropertyType) Is System.Double Then
            ' Same cap as the enum branch. A number above propertyCriticalTemperature becomes
            ' propertyUndefined and the function still returns True, so the caller proceeds with
            ' propertyUndefined as the type.
            PropertyType = CType(PropertyType, propertyEnum)
            If PropertyType > propertyEnum.propertyCriticalTemperature Then
                PropertyType = propertyEnum.propertyUndefined
            End If
            Return True
        Else
            Return False
        End If
    End Function


#End Region

#Region "Define Excel Functions"

    ''' <summary>
    ''' The Name in ExcelFunction is what users type in a formula, and HelpTopic points Excel's help
    ''' button at the given help file entry. Like the other named property functions, this is a
    ''' one-line wrapper: it forwards both known properties and the optional fluid to CPProp with
    ''' the target fixed. All validation, setup, phase handling and unit conversion happen in
    ''' CPProp, and its result or error text comes back unchanged.
    ''' </summary>
    <ExcelFunction( _
        Category:=CPCategory, _
        Name:="CPBeta", _
        Description:="Calculate the volumetric expansivity using two known properties", _
        HelpTopic:="CPViewAdd.chm!9")> _
    Public Function CPBeta( _
                        <ExcelArgument(Name:=CPProperty1ValueName, _
                        Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                        <ExcelArgument(Name:=CPProperty2ValueName, _
                        Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                        <ExcelArgument(Name:=CPProperty1TypeName, _
                        Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                        <ExcelArgument(Name:=CPProperty2TypeName, _
                        Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                        <ExcelArgument(Name:=CPFluidNameName, _
                        Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyBeta, FluidName)
    End Function

    ''' <summary>
    ''' Fixes the target to propertyBulkModulus. FluidName defaults to an empty string, so one added
    ''' fluid needs no name.
    ''' </summary>
    <ExcelFunction(Category:=CPCategory, _
               Name:="CPBulkModulus", _
               Description:="Calculate the bulk modulus of elasticity using two known properties", _
               HelpTopic:="CPViewAdd.chm!10")> _
    Public Function CPBulkModulus(<ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                                  <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                                  <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                                  <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                                  <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyBulkModulus, FluidName)
    End Function

    ''' <summary>
    ''' Compressibility factor as target, with the same checks and error texts as every CPProp call.
    ''' </summary>
    <ExcelFunction(Category:=CPCategory, _
             Name:="CPCompressibility", _
             Description:="Calculate the compressibility factor using two known properties", _
             HelpTopic:="CPViewAdd.chm!11")> _
    Public Function CPCompressibility(<ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                                <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                                <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                                <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                                <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyCompressibilityFactor, FluidName)
    End Function

    ''' <summary>
    ''' Thermal conductivity as target. Units follow the user's preferred unit for that property, as
    ''' converted in CPProp.
    ''' </summary>
    <ExcelFunction(Category:=CPCategory, _
          Name:="CPConductivity", _
          Description:="Calculate the thermal conductivity using two known properties", _
          HelpTopic:="CPViewAdd.chm!12")> _
    Public Function CPConductivity( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyThermalConductivity, FluidName)
    End Function

    ''' <summary>
    ''' Density as target. The two known property types may be given as names or numbers, since
    ''' CPProp parses both.
    ''' </summary>
    <ExcelFunction(Category:=CPCategory, _
        Name:="CPDensity", _
        Description:="Calculate the density using two known properties", _
        HelpTopic:="CPViewAdd.chm!13")> _
    Public Function CPDensity(<ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                              <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                              <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                              <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                              <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyDensity, FluidName)
    End Function

    ''' <summary>
    ''' Enthalpy as target. An enthalpy the add-in marks as special gets the extra
    ''' AFTCalcSpecialProps step inside CPProp before the value is read.
    ''' </summary>
    <ExcelFunction(Category:=CPCategory, _
             Name:="CPEnthalpy", _
             Description:="Calculate the enthalpy using two known properties", _
             HelpTopic:="CPViewAdd.chm!17")> _
    Public Function CPEnthalpy(<ExcelArgument(Name:=CPProperty1ValueName, _
                                  Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                                  <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                                  <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                                  <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                                  <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyEnthalpy, FluidName)
    End Function

    ''' <summary>
    ''' Entropy as target. The result passes through the same unit conversion and negative-flag text
    ''' substitution as the other numeric results in CPProp.
    ''' </summary>
    <ExcelFunction(Category:=CPCategory, _
              Name:="CPEntropy", _
              Description:="Calculate the entropy using two known properties", _
              HelpTopic:="CPViewAdd.chm!19")> _
    Public Function CPEntropy( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyEntropy, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
               Name:="CPFluid", _
               Description:="Display the name of the specified fluid", _
               HelpTopic:="CPViewAdd.chm")> _
    Public Function CPFluid(<ExcelArgument(Name:=CPFluidIndexName,
                              Description:=CPFluidIndexDesc)> ByVal FluidIndex As Integer) As String
        ' CopyGlobals must run before InitializedAddIn and ExcelFluids are read, since it is what
        ' fills them in this module.
        CopyGlobals()
        If Not InitializedAddIn Then Return CPErr_Uninitialized
        ' The one-based index is shifted before the bounds test, so FluidIndex 1 reads
        ' ExcelFluids(0). With three fluids, 0 becomes -1 and 4 becomes 3, and both return
        ' CPErr_OutOfBounds.
        FluidIndex -= 1
        If ExcelFluids Is Nothing Then Return CPErr_NoFluidsAdded
        If FluidIndex < 0 OrElse FluidIndex >= ExcelFluids.Length Then Return CPErr_OutOfBounds
        Return ExcelFluids(FluidIndex).FluidName
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPFluidAlias", _
                Description:="Display the alias of the specified fluid", _
                HelpTopic:="CPViewAdd.chm!25")> _
    Public Function CPFluidAlias(<ExcelArgument(Name:=CPFluidNameName,
                               Description:=CPFluidNameDesc)> ByVal FluidName As String) As String
        ' Works out which fluid is meant and returns its FluidNameAlias. With exactly one fluid,
        ' FluidName is ignored and that fluid is used unless it is a mixture. With several, a
        ' non-blank name is required and looked up with FindFluidIndex.
        CopyGlobals()
        If Not InitializedAddIn Then Return CPErr_Uninitialized
        Dim Index As Integer = -1
        If ExcelFluids Is Nothing Then Return CPErr_NoFluidsAdded
        If ExcelFluids.Length > 1 Then
            ' If more than 1 fluid specified, you must enter a fluid name
            If String.IsNullOrWhiteSpace(FluidName) Then Return CPErr_NoFluidSpecified
        Else
            ' A lone mixture returns CPErr_NotPureFluid. With several fluids no such type check is
            ' made, so a named mixture's alias is returned.
            If ExcelFluids(0).FluidType = fluidType.ftMixture Then Return CPErr_NotPureFluid
            Index = 0
        End If
        If Index = -1 Then Index = FindFluidIndex(FluidName)
        If Index = -1 Then Return "*** Error - Invalid fluid name"
        Return ExcelFluids(Index).FluidNameAlias
    End Function


    ''' <summary>
    ''' Gamma as target. The same two known properties and optional fluid name are passed through
    ''' unchanged.
    ''' </summary>
    <ExcelFunction(Category:=CPCategory, _
        Name:="CPGamma", _
        Description:="Calculate the gamma using two known properties", _
        HelpTopic:="CPViewAdd.chm!26")> _
    Public Function CPGamma( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyGamma, FluidName)
    End Function

    ''' <summary>
    ''' Internal energy as target, returned in the user's preferred units.
    ''' </summary>
    <ExcelFunction(Category:=CPCategory, _
            Name:="CPInternalEnergy", _
            Description:="Calculate the internal energy using two known properties", _
            HelpTopic:="CPViewAdd.chm!34")> _
    Public Function CPInternalEnergy( _
                               <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                               <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                               <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                               <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                               <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyInternalEnergy, FluidName)
    End Function

    ''' <summary>
    ''' Kinematic viscosity as target, with errors from CPProp returned as text.
    ''' </summary>
    <ExcelFunction(Category:=CPCategory, _
            Name:="CPKinematicViscosity", _
            Description:="Calculate the kinematic viscosity using two known properties", _
            HelpTopic:="CPViewAdd.chm!35")> _
    Public Function CPKinematicViscosity( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyKinematicViscosity, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
            Name:="CPMixtureBasis", _
            Description:="Display the fractional basis of mixtures", _
            HelpTopic:="CPViewAdd.chm!36")> _
    Public Function CPMixtureBasis() As String
        ' Reads MixtureBasis as last refreshed by CopyGlobals in another function. Any value other
        ' than the two known bases gives the text Unknown.
        Select Case MixtureBasis
            Case mixtureBasisType.basisMassFraction
                Return "Mass Fraction"
            Case mixtureBasisType.basisMoleFraction
                Return "Mole Fraction"
            Case Else
                Return "Unknown"
        End Select
    End Function

    <ExcelFunction(Category:=CPCategory, _
            Name:="CPMixtureComponent", _
            Description:="Display the name of the specified mixture component", _
            HelpTopic:="CPViewAdd.chm!37")> _
    Public Function CPMixtureComponent(<ExcelArgument(Name:=CPComponentNameName,
                                       Description:=CPComponentNameDesc)> ByVal ComponentName As String,
                                       <ExcelArgument(Name:=CPMixtureNameName,
                                       Description:=CPMixtureNameDesc)> Optional ByVal MixtureName As String = "") As Object
        ' j receives the component's zero-based position and MixtureIndex the mixture's. Both are
        ' meaningful only when MixtureComponentCheck returns True, which is why ExcelFluids is
        ' indexed only in that branch.
        Dim j As Integer = 0
        Dim ErrMsg As String = ""
        Dim MixtureIndex As Integer = 0
        If MixtureComponentCheck(ComponentName, j, MixtureName, MixtureIndex, ErrMsg) Then
            Return ExcelFluids(MixtureIndex).CPMixture(j).FluidName
        Else
            Return ErrMsg
        End If
    End Function

    <ExcelFunction(Category:=CPCategory, _
               Name:="CPMixtureComponentAlias", _
               Description:="Display the alias of the specified mixture component", _
               HelpTopic:="CPViewAdd.chm!68")>
    Public Function CPMixtureComponentAlias(<ExcelArgument(Name:=CPComponentNameName,
                                            Description:=CPComponentNameDesc)> ByVal ComponentName As String,
                                            <ExcelArgument(Name:=CPMixtureNameName,
                                            Description:=CPMixtureNameDesc)> Optional ByVal MixtureName As String = "") As Object
        ' Same resolution as CPMixtureComponent; only the field read differs, here the component's
        ' alias.
        Dim j As Integer = 0
        Dim ErrMsg As String = ""
        Dim MixtureIndex As Integer = 0
        If MixtureComponentCheck(ComponentName, j, MixtureName, MixtureIndex, ErrMsg) Then
            Return ExcelFluids(MixtureIndex).CPMixture(j).FluidNameAlias
        Else
            Return ErrMsg
        End If
    End Function

    <ExcelFunction(Category:=CPCategory, _
           Name:="CPMixtureComponentFraction", _
           Description:="Display the fraction of the specified mixture component", _
           HelpTopic:="CPViewAdd.chm!69")>
    Public Function CPMixtureComponentFraction(<ExcelArgument(Name:=CPComponentNameName,
                                               Description:=CPComponentNameDesc)> ByVal ComponentName As String,
                                               <ExcelArgument(Name:=CPMixtureNameName,
                                               Description:=CPMixtureNameDesc)> Optional ByVal MixtureName As String = "") As Object
        ' Returns the component's stored MixtureFraction directly. Unlike CPProp results, it does
        ' not pass through GetResultsInUserUnits.
        Dim j As Integer = 0
        Dim ErrMsg As String = ""
        Dim MixtureIndex As Integer = 0
        If MixtureComponentCheck(ComponentName, j, MixtureName, MixtureIndex, ErrMsg) Then
            Return ExcelFluids(MixtureIndex).CPMixture(j).MixtureFraction
        Else
            Return ErrMsg
        End If
    End Function

    ''' <summary>
    ''' Shared precondition check for the mixture component functions. On True, MixtureIndex and
    ''' ComponentIndex have been looked up and both were found. On False, ErrorMessage holds the
    ''' text to return.
    ''' </summary>
    Private Function MixtureComponentCheck(ByVal ComponentName As String, ByRef ComponentIndex As Integer, _
                                           ByVal MixtureName As String, ByRef MixtureIndex As Integer, _
                                           ByRef ErrorMessage As String) As Boolean
        ' Runs CopyGlobals itself, so the three mixture component functions need not call it.
        CopyGlobals()
        If Not InitializedAddIn Then : ErrorMessage = CPErr_Uninitialized : Return False : End If
        ComponentIndex = -1
        MixtureIndex = -1
        If ExcelFluids Is Nothing Then : ErrorMessage = CPErr_NoFluidsAdded : Return (False) : End If
        If (ExcelFluids.Length > 1) Then
            ' If the are more than one fluids added then the user must specify the mixture
            If String.IsNullOrWhiteSpace(MixtureName) Then : ErrorMessage = CPErr_NoMixtureSpecified : Return False : End If
        Else
            ' A lone pure fluid fails at once with CPErr_NotMixture. MixtureName is ignored when
            ' only one fluid exists: with one mixture added and any MixtureName given, the mixture
            ' at index 0 is used anyway.
            If ExcelFluids(0).FluidType = fluidType.ftPureFluid Then : ErrorMessage = CPErr_NotMixture : Return False : End If
            MixtureIndex = 0
        End If
        ' With more than one fluid, the mixture is looked up by name, and must be a mixture.
        If MixtureIndex = -1 Then MixtureIndex = FindMixtureIndex(MixtureName)
        If MixtureIndex = -1 Then : ErrorMessage = "*** Error - Invalid mixture name" : Return False : End If
        ' Reached on both paths, but only the named lookup can land on a pure fluid here, because
        ' the single-fluid path already rejected that case.
        If ExcelFluids(MixtureIndex).FluidType = fluidType.ftPureFluid Then : ErrorMessage = CPErr_NotMixture : Return False : End If
        ' The component name is searched only within the mixture just found, so the same name in
        ' another mixture is not considered.
        ComponentIndex = FindMixtureComponentIndex(ComponentName, MixtureIndex)
        If ComponentIndex = -1 Then : ErrorMessage = "*** Error - Invalid component name" : Return False : End If
        Return True
    End Function

    <ExcelFunction(Category:=CPCategory, _
            Name:="CPMolWeight", _
            Description:="Display the molecular weight", _
            HelpTopic:="CPViewAdd.chm!31")> _
    Public Function CPMolWeight(<ExcelArgument(Name:=CPFluidNameName, _
                                Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Fluid constants need no known state, so this goes through CPPropBasic, which skips the
        ' two-property calculation.
        Return CPPropBasic(propertyEnum.propertyMolecularWeight, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
       Name:="CPParameterDescription", _
       Description:="Display a description of the specified property", _
       HelpTopic:="CPViewAdd.chm!71")> _
    Public Function CPParameterDescription(<ExcelArgument(Name:=CPPropertyName, _
                                           Description:=CPPropertyDesc)> ByVal PropertyType As Object) As String
        ' Checks run in a fixed order: initialization first, then type parsing. PropertyType is
        ' parsed in place so the indexing below uses the enum value.
        CopyGlobals()
        If Not InitializedAddIn Then Return CPErr_Uninitialized
        If Not ParsePropertyType(PropertyType) Then Return "*** Error - Invalid Input Property Type"
        Try
            ' PropOutputParams is indexed by the enum's numeric value. A type above
            ' propertyCriticalTemperature has already become propertyUndefined. An index the
            ' collection does not hold throws, and the Catch reports it and returns an error text.
            Return PropOutputParams(PropertyType).OutputCtrlName
        Catch e As Exception
            Common.ShowErrorMessage(e, "CPExcelFunctions", "CPParameterDescription")
            Return "*** Error obtaining description"
        End Try
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPParameterUnits", _
                Description:="Display the specified property's units", _
                HelpTopic:="CPViewAdd.chm!67")> _
    Public Function CPParameterUnits(<ExcelArgument(Name:=CPPropertyName, _
                                     Description:=CPPropertyDesc)> ByVal PropertyType As Object) As String
        CopyGlobals()
        If Not InitializedAddIn Then Return CPErr_Uninitialized
        If Not ParsePropertyType(PropertyType) Then Return "*** Error - Invalid Input Property Type"
        Try
            ' Properties flagged as not using units return the literal text No Units rather than
            ' an empty string.
            If PropOutputParams(PropertyType).UsesUnits Then
                ' URateField entries are reported with the user's preferred volumetric flow unit
                ' instead of their own category. Every other category is looked up directly in
                ' ParameterData.PreferredUnits.
                If PropOutputParams(PropertyType).UnitType = unitCategory.URateField Then
                    Return ParameterData.PreferredUnits(unitCategory.UVolumetricFlow)
                Else
                    Return ParameterData.PreferredUnits(PropOutputParams(PropertyType).UnitType)
                End If
            Else
                Return "No Units"
            End If
        Catch e As Exception
            Common.ShowErrorMessage(e, "CPExcelFunctions", "CPParameterUnits")
            Return "*** Error obtaining units"
        End Try
    End Function

    <ExcelFunction(Category:=CPCategory, _
               Name:="CPPCritical", _
               Description:="Display the critical pressure", _
               HelpTopic:="CPViewAdd.chm!73")> _
    Public Function CPPCritical(<ExcelArgument(Name:=CPFluidNameName, _
                                Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Critical pressure is a fluid constant, so only the optional fluid name is taken and
        ' CPPropBasic reads it with phase 0.
        Return CPPropBasic(propertyEnum.propertyCriticalPressure, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
            Name:="CPPhase", _
            Description:="Calculate the phase using two known properties", _
            HelpTopic:="CPViewAdd.chm!74")> _
    Public Function CPPhase( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' The phase is requested as a target property like any other. The phase CPProp works out
        ' in its second pass is passed along with the request to AFTGetPropertyResults.
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyPhase, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
           Name:="CPPrandtl", _
           Description:="Calculate the prandtl number using two known properties", _
           HelpTopic:="CPViewAdd.chm!75")> _
    Public Function CPPrandtl( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Prandtl number as target. It goes through the same unit lookup as the other targets,
        ' which returns No Units when the property is flagged as unitless.
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyPrandtlNumber, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
           Name:="CPPressure", _
           Description:="Calculate the pressure using two known properties", _
           HelpTopic:="CPViewAdd.chm!76")> _
    Public Function CPPressure( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Pressure as target. CPSatPressure reaches the same target with a fixed saturated-liquid
        ' type in slot 2.
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyPressure, FluidName)
    End Function

    ''' <summary>
    ''' Can also be called directly from a worksheet, with all three types given as text or numbers.
    ''' The named wrappers call it as a plain VB function and pass propertyEnum values, which
    ''' ParsePropertyType accepts through its enum branch.
    ''' </summary>
    <ExcelFunction(Category:=CPCategory, _
             Name:="CPProp", _
             Description:="Calculate a given property using two known properties", _
             HelpTopic:="CPViewAdd.chm!60")> _
    Public Function CPProp(<ExcelArgument(Name:=CPProperty1ValueName,
                           Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double,
                           <ExcelArgument(Name:=CPProperty2ValueName,
                           Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double,
                           <ExcelArgument(Name:=CPProperty1TypeName,
                           Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object,
                           <ExcelArgument(Name:=CPProperty2TypeName,
                           Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object,
                           <ExcelArgument(Name:=CPTargetPropertyName,
                           Description:=CPTargetPropertyDesc)> ByVal TargetPropertyType As Object,
                           <ExcelArgument(Name:=CPFluidNameName,
                           Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' All work sits in one Try. Any exception from the native calls or conversions is reported
        ' and the cell gets the calculation error text, while the early Return statements inside
        ' the Try deliver their own messages.
        Try
            ' CopyGlobals runs first so InitializedAddIn, ExcelFluids, units and output settings
            ' are current before CPPropCheck and the parsing read them.
            CopyGlobals()
            Dim Fluid As CFluid = Nothing
            Dim ErrMsg As String = ""
            If Not CPPropCheck(FluidName, Fluid, ErrMsg) Then Return ErrMsg
            ' WorkingFluidObj is shared module state. It is set before any native call so
            ' AddInRoutines.IsLDBFluid below sees this call's fluid, and every CPProp or
            ' CPPropBasic call overwrites it.
            WorkingFluidObj = Fluid
            ' Each type argument is parsed in place. On failure the cell gets the invalid
            ' property type text. All three types are parsed before any native call is made.
            If Not ParsePropertyType(Property1Type) Then Return "*** Error - Invalid Input Property Type"
            If Not ParsePropertyType(Property2Type) Then Return "*** Error - Invalid Input Property Type"
            If Not ParsePropertyType(TargetPropertyType) Then Return "*** Error - Invalid Input Property Type"

            ' March 2013 - Add .Lib support for special property calculations
            Dim NeedsLDBSpecialCalc As Boolean = AddInRoutines.IsLDBFluid(WorkingFluidObj)
            ' For such fluids only property 1 is used. If slot 1 holds a type LDBPropertyOK
            ' rejects and slot 2 holds one it accepts, slot 2's type and value move into slot 1.
            ' For example, slot 1 has a rejected type and slot 2 an accepted type with value 300,
            ' so slot 1 becomes that type with 300. If neither slot is accepted, nothing moves.
            If NeedsLDBSpecialCalc Then
                If Not AddInRoutines.LDBPropertyOK(Property1Type) Then
                    If AddInRoutines.LDBPropertyOK(Property2Type) Then
                        Property1Type = Property2Type
                        Property1Value = Property2Value
                    End If
                End If
            End If

            ' June 2013 -- change cp setup to ask less often -- only ask after new Chempak has been registered
            If LoadedChempakData Then
            Else
                ' The native setup and the copy of its results into the mirror fields run only
                ' while LoadedChempakData is False. The flag is set after both have finished, so
                ' an exception in either leaves it False and the next call tries again.
                CPWCOMP.CP_Setup()
                LoadChempakDataIntoExcelDna()
                LoadedChempakData = True
            End If

            ' A fluid with no mixture components is initialized as a pure fluid from its CPFluidIR
            ' and the LDB flag. Any positive component count takes the mixture path, which takes
            ' no arguments here.
            If WorkingFluidObj.CPNumFluidsInMixture = 0 Then
                CPWCOMP.AFTInitialize(WorkingFluidObj.CPFluidIR, NeedsLDBSpecialCalc)
            Else
                CPWCOMP.AFTInitializeMixture()
            End If


            ' First, calculate the known or derived properties
            Dim CriticalError As Boolean = False
            Dim phase As phaseEnum
            Dim SaturatedProp As Boolean
            ' Units for each known property come from CPParameterUnits, which is called here as an
            ' ordinary function. It reruns CopyGlobals and parses the already-parsed type again.
            ' The LDB path passes only property 1 with its units, and the other path passes both.
            If NeedsLDBSpecialCalc Then
                Dim Property1Units As String = CPParameterUnits(Property1Type)
                ErrMsg = AddInRoutines.CalculatePureFluidLDB(Property1Type, Property1Value, _
                                                             Property1Units, CriticalError)
            Else
                Dim Property1Units As String = CPParameterUnits(Property1Type)
                Dim Property2Units As String = CPParameterUnits(Property2Type)
                ErrMsg = AddInRoutines.CalculateFluidNonLDB(Property1Type, Property1Value, Property1Units, _
                                                            Property2Type, Property2Value, Property2Units, _
                                                            CriticalError)
            End If

            ' CriticalError marks a failure the calculation cannot continue from, so the message
            ' is returned. When it is False, ErrMsg is not returned here even if it holds text.
            If CriticalError Then Return ErrMsg

            ' Get the phase if the properties have been calculated.
            If (Property1Type = propertyEnum.propertySaturatedLiquid OrElse Property2Type = propertyEnum.propertySaturatedLiquid) Then
                ' First phase pass. A saturated-liquid, saturated-vapor or quality type in either
                ' slot, tested in that order, marks a saturated state; otherwise the phase comes
                ' from the calculated results. Slot 1 quality with slot 2 saturated liquid
                ' therefore yields saturated liquid. The limit check below uses only SaturatedProp
                ' from this pass.
                SaturatedProp = True : phase = phaseEnum.phaseSaturatedLiquid
            ElseIf (Property1Type = propertyEnum.propertySaturatedVapor OrElse Property2Type = propertyEnum.propertySaturatedVapor) Then
                SaturatedProp = True : phase = phaseEnum.phaseSaturatedVapor
            ElseIf (Property1Type = propertyEnum.propertyQuality OrElse Property2Type = propertyEnum.propertyQuality) Then
                SaturatedProp = True : phase = phaseEnum.phaseSaturated
            Else
                SaturatedProp = False
                ' The phase result is converted with CInt before it is stored as the phase enum.
                phase = CInt(CPWCOMP.AFTGetPropertyResults(propertyEnum.propertyPhase, 0, False))
            End If

            ' Make sure the results are within range - done inside CalculateFluid
            If Not CPWCOMP.AFTLimitsOk(NeedsLDBSpecialCalc, SaturatedProp, ErrMsg) Then Return ErrMsg

            ' Then set second property to undefined since we are doing the calc with just one property
            If NeedsLDBSpecialCalc Then
                ' After the limit check, an LDB calculation drops property 2, so the second pass
                ' below sees only property 1. For example, an LDB fluid with temperature in slot 1
                ' and saturated liquid in slot 2 is marked saturated for the limit check, but the
                ' second pass takes the calculated phase.
                Property2Type = propertyEnum.propertyUndefined
            End If

            ' Get the phase if the properties have been calculated.
            If (Property1Type = propertyEnum.propertySaturatedLiquid OrElse Property2Type = propertyEnum.propertySaturatedLiquid) Then
                ' Second phase pass, repeated because Property2Type may have just changed. The
                ' phase chosen here is the one used for special properties and for reading the
                ' result.
                SaturatedProp = True : phase = phaseEnum.phaseSaturatedLiquid
            ElseIf (Property1Type = propertyEnum.propertySaturatedVapor OrElse Property2Type = propertyEnum.propertySaturatedVapor) Then
                ' This second pass gives saturated vapor the raw phase value 10, while the
                ' first pass uses phaseSaturatedVapor for the same case. Only this pass's
                ' phase reaches AFTCalcSpecialProps and AFTGetPropertyResults.
                SaturatedProp = True : phase = CType(10, phaseEnum)
            ElseIf (Property1Type = propertyEnum.propertyQuality OrElse Property2Type = propertyEnum.propertyQuality) Then
                SaturatedProp = True : phase = phaseEnum.phaseSaturated
                ' 10/19/2011 - Set the phase if quality is 0 or 100, like other SatProps
                If Property1Type = propertyEnum.propertyQuality Then
                    ' Quality is compared exactly, so only 0 and 100 are promoted to saturated
                    ' liquid and saturated vapor; 50 stays phaseSaturated, and so does 99.99.
                    ' Property 1 is tested first, and once it holds quality, property 2 is not
                    ' examined.
                    If Property1Value = 0.0 Then
                        phase = phaseEnum.phaseSaturatedLiquid
                    ElseIf Property1Value = 100.0 Then
                        phase = phaseEnum.phaseSaturatedVapor
                    End If
                ElseIf Property2Type = propertyEnum.propertyQuality Then
                    If Property2Value = 0.0 Then
                        phase = phaseEnum.phaseSaturatedLiquid
                    ElseIf Property2Value = 100.0 Then
                        phase = phaseEnum.phaseSaturatedVapor
                    End If
                End If
            Else
                SaturatedProp = False
                ' Non-saturated inputs read the phase back from the calculated results, converted
                ' with CInt as in the first pass.
                phase = CInt(CPWCOMP.AFTGetPropertyResults(propertyEnum.propertyPhase, 0, False))
            End If

            ' Calculate any special property - enthalpy prime
            If AddInRoutines.IsSpecialProperty(TargetPropertyType) Then
                ' Special targets need this extra native step with the final phase and the LDB
                ' flag before their value can be read. Other targets skip it.
                CPWCOMP.AFTCalcSpecialProps(phase, NeedsLDBSpecialCalc)
            End If

            ' Finally, after checking everything, get the property value.
            ' Do not write the results to the spreadsheet, return them instead.
            Dim output As Object
            ' Text-only targets are formatted as text, and everything else is converted to the
            ' user's units. Both read the value from AFTGetPropertyResults with the final phase
            ' and the LDB flag.
            If PropOutputParams(TargetPropertyType).TextOnlyOutput Then
                output = AddInRoutines.GetTextOnlyOutput(CPWCOMP.AFTGetPropertyResults(TargetPropertyType, phase, _
                    NeedsLDBSpecialCalc), CType(TargetPropertyType, propertyEnum))
            Else
                output = AddInRoutines.GetResultsInUserUnits(CPWCOMP.AFTGetPropertyResults(TargetPropertyType, phase, _
                    NeedsLDBSpecialCalc), CType(TargetPropertyType, propertyEnum))
            End If
            ' A numeric result at or below the value Common.GetSpecialOutputFlags returns for
            ' allNegativeNumbers is treated as a flag, not a value, and replaced by the text from
            ' GetSpecialOutputText. The TypeOf test comes first, so text results never reach the
            ' comparison.
            If TypeOf (output) Is Double AndAlso output <= Common.GetSpecialOutputFlags(OutputFlagCodeType.allNegativeNumbers, True) Then
                output = AddInRoutines.GetSpecialOutputText(CType(output, Double))
            End If
            Return output
        Catch e As Exception
            ' The exception is passed to Common.ShowErrorMessage with the module and method name,
            ' and then the cell gets the fixed calculation error text.
            Common.ShowErrorMessage(e, "CPExcelFunctions", "CPProp")
            Return "*** Error - Calculation error"
        End Try

    End Function

    ''' <summary>
    ''' Single-property lookup for fluid constants such as molecular weight and the critical values.
    ''' It shares CPProp's fluid check and sets WorkingFluidObj, but calls neither CP_Setup nor
    ''' AFTInitialize, and reads the result with phase 0 and the LDB flag False.
    ''' </summary>
    Private Function CPPropBasic(ByVal PropertyType As Object, _
                                 Optional ByVal FluidName As String = "") As Object
        Try
            CopyGlobals()
            Dim Fluid As CFluid = Nothing
            Dim ErrMsg As String = ""
            If Not CPPropCheck(FluidName, Fluid, ErrMsg) Then Return ErrMsg
            WorkingFluidObj = Fluid
            If Not ParsePropertyType(PropertyType) Then Return PropertyType

            ' Chooses between text and unit-converted output by the same PropOutputParams flag
            ' CPProp uses. The negative-flag text substitution that CPProp applies is not done
            ' here.
            If PropOutputParams(PropertyType).TextOnlyOutput Then
                Return AddInRoutines.GetTextOnlyOutput(CPWCOMP.AFTGetPropertyResults(PropertyType, 0, False), CType(PropertyType, propertyEnum))
            Else
                Return AddInRoutines.GetResultsInUserUnits(CPWCOMP.AFTGetPropertyResults(PropertyType, 0, False), CType(PropertyType, propertyEnum))
            End If
        Catch e As Exception
            Common.ShowErrorMessage(e, "CPExcelFunctions", "CPProp")
            Return "*** Error - Calculation error"
        End Try

    End Function

    ''' <summary>
    ''' Chooses the fluid a property call works on. It assumes CopyGlobals has already run and does
    ''' not call it. A blank name is accepted only with exactly one fluid. A given name is always
    ''' matched exactly, even when only one fluid exists, so a misspelled name fails in that case
    ''' too.
    ''' </summary>
    Private Function CPPropCheck(ByVal FluidName As String, ByRef Fluid As CFluid, _
                                 ByRef ErrorMessage As String) As Boolean
        If Not InitializedAddIn Then : ErrorMessage = CPErr_Uninitialized : Return False : End If
        If String.IsNullOrWhiteSpace(FluidName) Then
            If ExcelFluids Is Nothing Then : ErrorMessage = CPErr_NoFluidsAdded : Return False : End If
            If ExcelFluids.Length > 1 Then : ErrorMessage = CPErr_NoFluidSpecified : Return False : End If
            Fluid = ExcelFluids(0)
        Else
            Fluid = FindFluidByName(FluidName)
            If Fluid Is Nothing Then
                ErrorMessage = "*** Error - Invalid fluid name"
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Exact FluidName match over ExcelFluids that returns the fluid itself instead of an index. It
    ''' returns Nothing when ExcelFluids is Nothing or no entry matches, and the first of duplicate
    ''' names wins.
    ''' </summary>
    Private Function FindFluidByName(ByVal FluidName As String) As CFluid
        If ExcelFluids IsNot Nothing Then
            For i As Integer = 0 To ExcelFluids.Length - 1
                If FluidName = ExcelFluids(i).FluidName Then Return ExcelFluids(i)
            Next
        End If
        Return Nothing
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPQuality", _
                Description:="Calculate the quality using two known properties", _
                HelpTopic:="CPViewAdd.chm!77")> _
    Public Function CPQuality( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Quality as target. CPProp's phase passes still treat a quality input in either known
        ' slot as saturated.
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyQuality, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPSatPressure", _
                Description:="Calculate the saturation pressure with a temperature", _
                HelpTopic:="CPViewAdd.chm!24")> _
    Public Function CPSatPressure( _
            <ExcelArgument(Name:="Temperature", Description:="Temperature")> ByVal Temperature As Double, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Pairs the temperature with the saturated-liquid type in slot 2, whose value 0.0 only
        ' fills the argument. Both phase passes therefore mark saturated liquid and the limit
        ' check runs with SaturatedProp True. For LDB fluids, property 2 is dropped after the
        ' limit check, so the second pass takes the calculated phase.
        Return CPProp(Temperature, 0.0, _
                      propertyEnum.propertyTemperature, propertyEnum.propertySaturatedLiquid, _
                      propertyEnum.propertyPressure, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPSatTemperature", _
                Description:="Calculate the saturation temperature with a pressure", _
                HelpTopic:="CPViewAdd.chm!25")> _
    Public Function CPSatTemperature( _
                             <ExcelArgument(Name:="Pressure", Description:="Pressure")> ByVal Pressure As Double, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Mirror of CPSatPressure: the pressure goes in slot 1, the saturated-liquid type in slot
        ' 2 with a filler value of 0.0, and temperature is the target.
        Return CPProp(Pressure, 0.0, _
                      propertyEnum.propertyPressure, propertyEnum.propertySaturatedLiquid, _
                      propertyEnum.propertyTemperature, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPSonicVelocity", _
                Description:="Calculate the sonic velocity using two known properties", _
                HelpTopic:="CPViewAdd.chm!80")> _
    Public Function CPSonicVelocity(<ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> _
                             ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> _
                             ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> _
                             ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> _
                             ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> _
                             Optional ByVal FluidName As String = "") As Object
        ' Sonic velocity as target, read with the phase from CPProp's second pass.
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertySonicVelocity, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPSpecHeatP", _
                Description:="Calculate the specific heat (constant pressure) using two known properties", _
                HelpTopic:="CPViewAdd.chm!81")> _
    Public Function CPSpecHeatP( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Specific heat at constant pressure as target.
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyCp, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPSpecHeatV", _
                Description:="Calculate the specific heat (constant volume) using two known properties", _
                HelpTopic:="CPViewAdd.chm!82")> _
    Public Function CPSpecHeatV( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Specific heat at constant volume as target.
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyCv, FluidName)
    End Function


    <ExcelFunction(Category:=CPCategory, _
                Name:="CPSpecificVolume", _
                Description:="Calculate the specific volume using two known properties", _
                HelpTopic:="CPViewAdd.chm!83")> _
    Public Function CPSpecificVolume( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Specific volume as target, in the user's preferred units.
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertySpecificVolume, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPSurfaceTension", _
                Description:="Calculate the surface tension using two known properties", _
                HelpTopic:="CPViewAdd.chm!84")> _
    Public Function CPSurfaceTension( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Surface tension as target. Whether a value exists for the phase found is left to the
        ' calculation and limit check in CPProp.
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertySurfaceTension, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPTCritical", _
                Description:="Display the critical temperature", _
                HelpTopic:="CPViewAdd.chm!85")> _
    Public Function CPTCritical(<ExcelArgument(Name:=CPFluidNameName, _
                                Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Critical temperature, like critical pressure, is read through CPPropBasic with no known
        ' properties.
        Return CPPropBasic(propertyEnum.propertyCriticalTemperature, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPTemperature", _
                Description:="Calculate the temperature using two known properties", _
                HelpTopic:="CPViewAdd.chm!86")> _
    Public Function CPTemperature( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Temperature from two known properties. CPSatTemperature reaches the same target from a
        ' pressure alone.
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyTemperature, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPTSuperheat", _
                Description:="Calculate the superheat temperature using two known properties", _
                HelpTopic:="CPViewAdd.chm!87")> _
    Public Function CPTSuperheat( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Target propertyTSuperSub, with the usual two known properties and optional fluid.
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyTSuperSub, FluidName)
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPVersion", _
                Description:="Display the version of the Chempak AddIn being used", _
                HelpTopic:="CPViewAdd.chm!6")> _
    Public Function CPVersion() As String
        ' Builds the displayed version from AppVersion. The character at index 3 and the
        ' character at index 4 become the first two parts, and everything from index 5 on
        ' becomes the third. With exactly six characters, such as "xxx123", this gives
        ' "1.2.3". With exactly five, the third part is empty. It calls CopyGlobals first, so
        ' AppVersion is there even when no other function has run yet.
        CopyGlobals()
        Return CStr(AppVersion(3)) & "." & CStr(AppVersion(4)) & "." & AppVersion.Substring(5)
    End Function

    <ExcelFunction(Category:=CPCategory, _
                Name:="CPViscosity", _
                Description:="Calculate the viscosity using two known properties", _
                HelpTopic:="CPViewAdd.chm!88")> _
    Public Function CPViscosity( _
                             <ExcelArgument(Name:=CPProperty1ValueName, Description:=CPProperty1ValueDesc)> ByVal Property1Value As Double, _
                             <ExcelArgument(Name:=CPProperty2ValueName, Description:=CPProperty2ValueDesc)> ByVal Property2Value As Double, _
                             <ExcelArgument(Name:=CPProperty1TypeName, Description:=CPProperty1TypeDesc)> ByVal Property1Type As Object, _
                             <ExcelArgument(Name:=CPProperty2TypeName, Description:=CPProperty2TypeDesc)> ByVal Property2Type As Object, _
                             <ExcelArgument(Name:=CPFluidNameName, Description:=CPFluidNameDesc)> Optional ByVal FluidName As String = "") As Object
        ' Viscosity as target. For kinematic viscosity use CPKinematicViscosity, which asks for a
        ' different enum member.
        Return CPProp(Property1Value, Property2Value, _
                      Property1Type, Property2Type, _
                      propertyEnum.propertyViscosity, FluidName)
    End Function

    ''' <summary>
    ''' Set True only in CPProp, after CP_Setup and LoadChempakDataIntoExcelDna have both run.
    ''' Because it is Public, code outside this module can set it back to False, and the next CPProp
    ''' call then runs the setup and the copy again.
    ''' </summary>
    Public LoadedChempakData As Boolean = False
    ' 12/21/2011 - Now run the setup code, and load the results back into the globals. Otherwise Chempak
    ' does these calculations every time -- the data is LOADED from a saved disk file on the first
    ' calc and then saved back to disk every calc by Chempak
    Private Sub LoadChempakDataIntoExcelDna()
        A = CPWCOMP.A
        A0 = CPWCOMP.A0
        A1 = CPWCOMP.A1
        A2 = CPWCOMP.A2
        A3 = CPWCOMP.A3
        AC = CPWCOMP.AC
        AHP = CPWCOMP.AHP
        AJ1 = CPWCOMP.AJ1
        AJ2 = CPWCOMP.AJ2
        AJ3 = CPWCOMP.AJ3
        AJ4 = CPWCOMP.AJ4
        AJ5 = CPWCOMP.AJ5
        AllowCPDiskWrite = CPWCOMP.AllowCPDiskWrite
        AT = CPWCOMP.AT
        AT2 = CPWCOMP.AT2
        ' Type B Global Variables
        B = CPWCOMP.B
        BE = CPWCOMP.BE
        BHP = CPWCOMP.BHP
        BulkModulus = CPWCOMP.BulkModulus
        ' Type C Global Variables
        C1 = CPWCOMP.C1
        C2 = CPWCOMP.C2
        C3 = CPWCOMP.C3
        CHP = CPWCOMP.CHP
        CP = CPWCOMP.CP
        CP0 = CPWCOMP.CP0
        CV = CPWCOMP.CV
        CV0 = CPWCOMP.CV0
        ' Type D Global Variables
        D1 = CPWCOMP.D1
        D12 = CPWCOMP.D12
        D13 = CPWCOMP.D13
        D14 = CPWCOMP.D14
        D2 = CPWCOMP.D2
        D23 = CPWCOMP.D23
        D24 = CPWCOMP.D24
        D3 = CPWCOMP.D3
        D34 = CPWCOMP.D34
        D4 = CPWCOMP.D4
        D5 = CPWCOMP.D5
        DCP = CPWCOMP.DCP
        DCV = CPWCOMP.DCV
        DD = CPWCOMP.DD
        DEL = CPWCOMP.DEL
        DEL2 = CPWCOMP.DEL2
        DEL3 = CPWCOMP.DEL3
        DELG = CPWCOMP.DELG
        DELH = CPWCOMP.DELH
        DG1 = CPWCOMP.DG1
        DG2 = CPWCOMP.DG2
        DG3 = CPWCOMP.DG3
        DG4 = CPWCOMP.DG4
        DGG1 = CPWCOMP.DGG1
        DGG2 = CPWCOMP.DGG2
        DGG3 = CPWCOMP.DGG3
        DGG4 = CPWCOMP.DGG4
        ' DH and DU are the Double fields in this block, and the rest of the D group is Single, so
        ' the values copied into those fields hold Single precision.
        DH = CPWCOMP.DH
        DHP = CPWCOMP.DHP
        DHZERO = CPWCOMP.DHZERO
        DM = CPWCOMP.DM
        DN = CPWCOMP.DN
        DPM = CPWCOMP.DPM
        DS = CPWCOMP.DS
        DSZERO = CPWCOMP.DSZERO
        DT = CPWCOMP.DT
        DTAB = CPWCOMP.DTAB
        DTACT = CPWCOMP.DTACT
        DTRED = CPWCOMP.DTRED
        DTREF = CPWCOMP.DTREF
        DU = CPWCOMP.DU
        DUM = CPWCOMP.DUM
        Dum1 = CPWCOMP.Dum1
        Dum2 = CPWCOMP.Dum2
        DUM3 = CPWCOMP.DUM3
        DUM4 = CPWCOMP.DUM4
        DUM5 = CPWCOMP.DUM5
        DUMA = CPWCOMP.DUMA
        DUMB = CPWCOMP.DUMB
        DUMC = CPWCOMP.DUMC
        DUZERO = CPWCOMP.DUZERO
        ' Ranges for E
        E0 = CPWCOMP.E0
        EC = CPWCOMP.EC
        EE = CPWCOMP.EE
        EHP = CPWCOMP.EHP
        ERW = CPWCOMP.ERW
        ES1 = CPWCOMP.ES1
        ES2 = CPWCOMP.ES2
        ES3 = CPWCOMP.ES3
        ESLBE = CPWCOMP.ESLBE
        ESLBESAT = CPWCOMP.ESLBESAT
        ESLCP = CPWCOMP.ESLCP
        ESLCPSAT = CPWCOMP.ESLCPSAT
        ESLCV = CPWCOMP.ESLCV
        ESLCVSAT = CPWCOMP.ESLCVSAT
        ESLH = CPWCOMP.ESLH
        ESLHSAT = CPWCOMP.ESLHSAT
        ESLS = CPWCOMP.ESLS
        ESLSSAT = CPWCOMP.ESLSSAT
        ESLU = CPWCOMP.ESLU
        ESLUSAT = CPWCOMP.ESLUSAT
        ESLV = CPWCOMP.ESLV
        ESLVSAT = CPWCOMP.ESLVSAT
        ESLZ = CPWCOMP.ESLZ
        ESLZSAT = CPWCOMP.ESLZSAT
        ESVBE = CPWCOMP.ESVBE
        ESVCP = CPWCOMP.ESVCP
        ESVCV = CPWCOMP.ESVCV
        ESVH = CPWCOMP.ESVH
        ESVS = CPWCOMP.ESVS
        ESVU = CPWCOMP.ESVU
        ESVV = CPWCOMP.ESVV
        ESVZ = CPWCOMP.ESVZ
        EW = CPWCOMP.EW
        ' Type F Global Variables
        F = CPWCOMP.F
        FDX = CPWCOMP.FDX
        FHP = CPWCOMP.FHP
        ' File numbers are copied as plain integers; the assignment itself opens and closes
        ' nothing.
        FileNum = CPWCOMP.FileNum
        FileNumCP0 = CPWCOMP.FileNumCP0
        FileNumCP18 = CPWCOMP.FileNumCP18
        FM = CPWCOMP.FM
        FP = CPWCOMP.FP
        FP0 = CPWCOMP.FP0
        FQ = CPWCOMP.FQ
        FQ0 = CPWCOMP.FQ0
        FRAC = CPWCOMP.FRAC
        FX = CPWCOMP.FX
        FY = CPWCOMP.FY
        ' Type G Global Variables
        G = CPWCOMP.G
        G1 = CPWCOMP.G1
        G2 = CPWCOMP.G2
        G3 = CPWCOMP.G3
        G4 = CPWCOMP.G4
        GA = CPWCOMP.GA
        GammaCoefficient = CPWCOMP.GammaCoefficient
        GG1 = CPWCOMP.GG1
        GG2 = CPWCOMP.GG2
        GG3 = CPWCOMP.GG3
        GG4 = CPWCOMP.GG4
        ' Type H Global Variables
        H = CPWCOMP.H
        H0 = CPWCOMP.H0
        H0ZERO = CPWCOMP.H0ZERO
        HC = CPWCOMP.HC
        ' Type I Variables
        I1 = CPWCOMP.I1
        I2 = CPWCOMP.I2
        I3 = CPWCOMP.I3
        I4 = CPWCOMP.I4
        IC = CPWCOMP.IC
        ' IC15 is copied as an Object, so it takes whatever CPWCOMP.IC15 holds, including Nothing.
        IC15 = CPWCOMP.IC15
        IC16 = CPWCOMP.IC16
        ICALCVAR2 = CPWCOMP.ICALCVAR2
        ICAT = CPWCOMP.ICAT
        ICATSLC = CPWCOMP.ICATSLC
        ICRIT = CPWCOMP.ICRIT
        IG1 = CPWCOMP.IG1
        IG2 = CPWCOMP.IG2
        IG3 = CPWCOMP.IG3
        IG4 = CPWCOMP.IG4
        IGG1 = CPWCOMP.IGG1
        IGG2 = CPWCOMP.IGG2
        IGG3 = CPWCOMP.IGG3
        IGG4 = CPWCOMP.IGG4
        II = CPWCOMP.II
        ILCRIT = CPWCOMP.ILCRIT
        ILIQ = CPWCOMP.ILIQ
        IMAX = CPWCOMP.IMAX
        IMXLIQ = CPWCOMP.IMXLIQ
        INDIC = CPWCOMP.INDIC
        IP3 = CPWCOMP.IP3
        IPROP = CPWCOMP.IPROP
        IR = CPWCOMP.IR
        IR3 = CPWCOMP.IR3
        IRSLC = CPWCOMP.IRSLC
        ITab = CPWCOMP.ITab
        ITR = CPWCOMP.ITR
        ITRAP = CPWCOMP.ITRAP
        IVCRIT = CPWCOMP.IVCRIT
        IWT = CPWCOMP.IWT
        IZERO = CPWCOMP.IZERO
        ' J variables
        J2 = CPWCOMP.J2
        JCLICK = CPWCOMP.JCLICK
        JCT = CPWCOMP.JCT
        JFM = CPWCOMP.JFM
        JLST = CPWCOMP.JLST
        JMAX = CPWCOMP.JMAX
        JMIXINDIC = CPWCOMP.JMIXINDIC
        JNP = CPWCOMP.JNP
        JNT = CPWCOMP.JNT
        JNUM = CPWCOMP.JNUM
        JPH = CPWCOMP.JPH
        JPL = CPWCOMP.JPL
        JPL2 = CPWCOMP.JPL2
        JPRINT = CPWCOMP.JPRINT
        JSAT = CPWCOMP.JSAT
        JSAT2 = CPWCOMP.JSAT2
        JSCALE = CPWCOMP.JSCALE
        JST = CPWCOMP.JST
        JTAB = CPWCOMP.JTAB
        JZERO = CPWCOMP.JZERO
        ' Type K Global Variables
        K0 = CPWCOMP.K0
        KK1 = CPWCOMP.KK1
        KKSTR = CPWCOMP.KKSTR
        ' Type L Global Variables
        L = CPWCOMP.L
        L1 = CPWCOMP.L1
        L2 = CPWCOMP.L2
        L3 = CPWCOMP.L3
        L4 = CPWCOMP.L4
        LAM = CPWCOMP.LAM
        LBE = CPWCOMP.LBE
        LCP = CPWCOMP.LCP
        LCV = CPWCOMP.LCV
        LGA = CPWCOMP.LGA
        LH = CPWCOMP.LH
        LK = CPWCOMP.LK
        LKA0 = CPWCOMP.LKA0
        LKA1 = CPWCOMP.LKA1
        LKA2 = CPWCOMP.LKA2
        LKA3 = CPWCOMP.LKA3
        LKB0 = CPWCOMP.LKB0
        LKB1 = CPWCOMP.LKB1
        LKB2 = CPWCOMP.LKB2
        LKB3 = CPWCOMP.LKB3
        LKC0 = CPWCOMP.LKC0
        LKC1 = CPWCOMP.LKC1
        LKC2 = CPWCOMP.LKC2
        LKC3 = CPWCOMP.LKC3
        LMA = CPWCOMP.LMA
        LMB = CPWCOMP.LMB
        LMC = CPWCOMP.LMC
        LMU = CPWCOMP.LMU
        lp = CPWCOMP.lp
        LP1SR = CPWCOMP.LP1SR
        LP2SR = CPWCOMP.LP2SR
        LP3SR = CPWCOMP.LP3SR
        LPR = CPWCOMP.LPR
        LPRL = CPWCOMP.LPRL
        LPS = CPWCOMP.LPS
        LPSR = CPWCOMP.LPSR
        LR = CPWCOMP.LR
        LRH = CPWCOMP.LRH
        LS = CPWCOMP.LS
        LT = CPWCOMP.LT
        LU = CPWCOMP.LU
        LV = CPWCOMP.LV
        LZ = CPWCOMP.LZ
        ' Type M Global Variables
        m = CPWCOMP.m
        MHP = CPWCOMP.MHP
        MU = CPWCOMP.MU
        MW = CPWCOMP.MW
        MXFORM = CPWCOMP.MXFORM
        MXNAME = CPWCOMP.MXNAME
        ' Type N Global Variables
        N01 = CPWCOMP.N01
        N02 = CPWCOMP.N02
        N03 = CPWCOMP.N03
        N04 = CPWCOMP.N04
        N1 = CPWCOMP.N1
        n2 = CPWCOMP.n2
        n3 = CPWCOMP.n3
        N4 = CPWCOMP.N4
        NHP = CPWCOMP.NHP
        NLP = CPWCOMP.NLP
        NRA = CPWCOMP.NRA
        NUM = CPWCOMP.NUM
        ' Copied during the one-time load like the other fields. CPProp itself chooses between
        ' pure and mixture initialization from WorkingFluidObj.CPNumFluidsInMixture, not from this
        ' field.
        NumComponentsInMixture = CPWCOMP.NumComponentsInMixture
        ' Type O Variables
        OM = CPWCOMP.OM
        OMR = CPWCOMP.OMR
        OMRAT = CPWCOMP.OMRAT
        OMW = CPWCOMP.OMW
        ' TYPE P Variables
        P = CPWCOMP.P
        P1 = CPWCOMP.P1
        P1SAT = CPWCOMP.P1SAT
        P1SR = CPWCOMP.P1SR
        P2 = CPWCOMP.P2
        P2SAT = CPWCOMP.P2SAT
        P2SR = CPWCOMP.P2SR
        P3 = CPWCOMP.P3
        P3SAT = CPWCOMP.P3SAT
        P3SR = CPWCOMP.P3SR
        P4 = CPWCOMP.P4
        PB = CPWCOMP.PB
        PC = CPWCOMP.PC
        PCVK = CPWCOMP.PCVK
        PCVMU = CPWCOMP.PCVMU
        PCW = CPWCOMP.PCW
        PDEL = CPWCOMP.PDEL
        PHP = CPWCOMP.PHP
        PI = CPWCOMP.PI
        PMAX = CPWCOMP.PMAX
        PMIN = CPWCOMP.PMIN
        PR = CPWCOMP.PR
        PR2 = CPWCOMP.PR2
        PR3 = CPWCOMP.PR3
        PR4 = CPWCOMP.PR4
        PRMU = CPWCOMP.PRMU
        PRSAT = CPWCOMP.PRSAT
        PRTR = CPWCOMP.PRTR
        PSat = CPWCOMP.PSat
        PSR = CPWCOMP.PSR
        PW = CPWCOMP.PW
        PZERO = CPWCOMP.PZERO
        ' Type Q Global Variables
        Q = CPWCOMP.Q
        Q1 = CPWCOMP.Q1
        Q2 = CPWCOMP.Q2
        Q3 = CPWCOMP.Q3
        Q4 = CPWCOMP.Q4
        Q5 = CPWCOMP.Q5
        QHP = CPWCOMP.QHP
        QP = CPWCOMP.QP
        Quality = CPWCOMP.Quality
        ' Type R Global Variables
        R = CPWCOMP.R
        R0 = CPWCOMP.R0
        RCW = CPWCOMP.RCW
        RDW = CPWCOMP.RDW
        RRW = CPWCOMP.RRW
        RW = CPWCOMP.RW
        RW2 = CPWCOMP.RW2
        RW3 = CPWCOMP.RW3
        ' Type S Global Variables
        s = CPWCOMP.s
        S0 = CPWCOMP.S0
        S0ZERO = CPWCOMP.S0ZERO
        S1 = CPWCOMP.S1
        S2 = CPWCOMP.S2
        SC = CPWCOMP.SC
        SG = CPWCOMP.SG
        SonicVelocity = CPWCOMP.SonicVelocity
        SS = CPWCOMP.SS
        Sum = CPWCOMP.Sum
        SUM1 = CPWCOMP.SUM1
        Sum2 = CPWCOMP.Sum2
        SUM3 = CPWCOMP.SUM3
        ' Type T Global Variables
        T = CPWCOMP.T
        T0 = CPWCOMP.T0
        T1 = CPWCOMP.T1
        T2 = CPWCOMP.T2
        T3SAT = CPWCOMP.T3SAT
        TA = CPWCOMP.TA
        TAU = CPWCOMP.TAU
        TAU2 = CPWCOMP.TAU2
        TB = CPWCOMP.TB
        TB0 = CPWCOMP.TB0
        TB2 = CPWCOMP.TB2
        TC = CPWCOMP.TC
        TCVK = CPWCOMP.TCVK
        TCVMU = CPWCOMP.TCVMU
        TCW = CPWCOMP.TCW
        TDEL = CPWCOMP.TDEL
        TDW = CPWCOMP.TDW
        TF = CPWCOMP.TF
        THI = CPWCOMP.THI
        TLACT = CPWCOMP.TLACT
        TLMAX = CPWCOMP.TLMAX
        TLO = CPWCOMP.TLO
        TLOR = CPWCOMP.TLOR
        TLRED = CPWCOMP.TLRED
        TMAX = CPWCOMP.TMAX
        TMIN = CPWCOMP.TMIN
        TMXMAX = CPWCOMP.TMXMAX
        TMXMIN = CPWCOMP.TMXMIN
        TQW = CPWCOMP.TQW
        TR = CPWCOMP.TR
        TR1 = CPWCOMP.TR1
        TR2 = CPWCOMP.TR2
        TR3 = CPWCOMP.TR3
        TR4 = CPWCOMP.TR4
        TRMU = CPWCOMP.TRMU
        TSat = CPWCOMP.TSat
        TVMAX = CPWCOMP.TVMAX
        ' TW, TAU and TAU2 are the Double fields of the T group, and the rest are Single.
        TW = CPWCOMP.TW
        TZERO = CPWCOMP.TZERO
        ' Type U Global Variables
        U = CPWCOMP.U
        U0 = CPWCOMP.U0
        U0ZERO = CPWCOMP.U0ZERO
        U2 = CPWCOMP.U2
        U3 = CPWCOMP.U3
        U4 = CPWCOMP.U4
        UUU = CPWCOMP.UUU
        ' Type V Global Variables
        V = CPWCOMP.V
        V1L = CPWCOMP.V1L
        V1LSAT = CPWCOMP.V1LSAT
        V1V = CPWCOMP.V1V
        V2L = CPWCOMP.V2L
        V2LSAT = CPWCOMP.V2LSAT
        V2V = CPWCOMP.V2V
        V3L = CPWCOMP.V3L
        V3LSAT = CPWCOMP.V3LSAT
        V3V = CPWCOMP.V3V
        VBE = CPWCOMP.VBE
        VC = CPWCOMP.VC
        VCP = CPWCOMP.VCP
        VCV = CPWCOMP.VCV
        VCVK = CPWCOMP.VCVK
        VCVMU = CPWCOMP.VCVMU
        VGA = CPWCOMP.VGA
        VH = CPWCOMP.VH
        VK = CPWCOMP.VK
        VL = CPWCOMP.VL
        VMU = CPWCOMP.VMU
        VPRL = CPWCOMP.VPRL
        VR = CPWCOMP.VR
        VS = CPWCOMP.VS
        VU = CPWCOMP.VU
        VV = CPWCOMP.VV
        VZ = CPWCOMP.VZ
        ' Type X Variables
        x = CPWCOMP.x
        XF = CPWCOMP.XF
        XFACT = CPWCOMP.XFACT
        XXX = CPWCOMP.XXX
        XZ = CPWCOMP.XZ
        ' Type Y Variables
        YFACT = CPWCOMP.YFACT
        YHP = CPWCOMP.YHP
        ' Type Z Global Variables
        Z = CPWCOMP.Z
        Z1 = CPWCOMP.Z1
        Z1L = CPWCOMP.Z1L
        Z1LSAT = CPWCOMP.Z1LSAT
        Z1V = CPWCOMP.Z1V
        Z1VSAT = CPWCOMP.Z1VSAT
        Z2 = CPWCOMP.Z2
        Z2L = CPWCOMP.Z2L
        Z2LSAT = CPWCOMP.Z2LSAT
        Z2V = CPWCOMP.Z2V
        Z2VSAT = CPWCOMP.Z2VSAT
        Z3L = CPWCOMP.Z3L
        Z3LSAT = CPWCOMP.Z3LSAT
        Z3V = CPWCOMP.Z3V
        Z3VSAT = CPWCOMP.Z3VSAT
        ZC = CPWCOMP.ZC
        ZCVK = CPWCOMP.ZCVK
        ZCVMU = CPWCOMP.ZCVMU
        ZL = CPWCOMP.ZL
        ZRA = CPWCOMP.ZRA
        ZV = CPWCOMP.ZV
        ' Arrays follow the scalars. Array.Copy writes into the arrays declared above in place
        ' instead of replacing them, so their sizes stay fixed by the declarations. Each copy
        ' moves this module's array length, so AHPS takes 3 elements and TTAB 51.
        Array.Copy(CPWCOMP.AHPS, AHPS, AHPS.Length)
        Array.Copy(CPWCOMP.ALP, ALP, ALP.Length)
        Array.Copy(CPWCOMP.B1, B1, B1.Length)
        Array.Copy(CPWCOMP.B2, B2, B2.Length)
        Array.Copy(CPWCOMP.B3, B3, B3.Length)
        Array.Copy(CPWCOMP.B4, B4, B4.Length)
        Array.Copy(CPWCOMP.BBS, BBS, BBS.Length)
        Array.Copy(CPWCOMP.BETA, BETA, BETA.Length)
        Array.Copy(CPWCOMP.BHPS, BHPS, BHPS.Length)
        Array.Copy(CPWCOMP.C1S, C1S, C1S.Length)
        Array.Copy(CPWCOMP.C2S, C2S, C2S.Length)
        Array.Copy(CPWCOMP.C3S, C3S, C3S.Length)
        Array.Copy(CPWCOMP.C4S, C4S, C4S.Length)
        Array.Copy(CPWCOMP.CATS, CATS, CATS.Length)
        Array.Copy(CPWCOMP.CCS, CCS, CCS.Length)
        Array.Copy(CPWCOMP.CHPS, CHPS, CHPS.Length)
        Array.Copy(CPWCOMP.CP0S, CP0S, CP0S.Length)
        Array.Copy(CPWCOMP.CW, CW, CW.Length)
        Array.Copy(CPWCOMP.D1S, D1S, D1S.Length)
        Array.Copy(CPWCOMP.D2S, D2S, D2S.Length)
        Array.Copy(CPWCOMP.DBB, DBB, DBB.Length)
        Array.Copy(CPWCOMP.DCC, DCC, DCC.Length)
        Array.Copy(CPWCOMP.DCPS, DCPS, DCPS.Length)
        Array.Copy(CPWCOMP.DCVS, DCVS, DCVS.Length)
        Array.Copy(CPWCOMP.DDD, DDD, DDD.Length)
        Array.Copy(CPWCOMP.DDS, DDS, DDS.Length)
        Array.Copy(CPWCOMP.DFDT, DFDT, DFDT.Length)
        Array.Copy(CPWCOMP.DFDV, DFDV, DFDV.Length)
        Array.Copy(CPWCOMP.DHPS, DHPS, DHPS.Length)
        Array.Copy(CPWCOMP.DHS, DHS, DHS.Length)
        Array.Copy(CPWCOMP.DPDT, DPDT, DPDT.Length)
        Array.Copy(CPWCOMP.DPDV, DPDV, DPDV.Length)
        Array.Copy(CPWCOMP.DSS, DSS, DSS.Length)
        Array.Copy(CPWCOMP.DUS, DUS, DUS.Length)
        Array.Copy(CPWCOMP.DVDT, DVDT, DVDT.Length)
        Array.Copy(CPWCOMP.ECS, ECS, ECS.Length)
        Array.Copy(CPWCOMP.EES, EES, EES.Length)
        Array.Copy(CPWCOMP.EHA, EHA, EHA.Length)
        Array.Copy(CPWCOMP.EHB, EHB, EHB.Length)
        Array.Copy(CPWCOMP.EHC, EHC, EHC.Length)
        Array.Copy(CPWCOMP.EHPHS, EHPHS, EHPHS.Length)
        Array.Copy(CPWCOMP.EHTHS, EHTHS, EHTHS.Length)
        Array.Copy(CPWCOMP.ETERM, ETERM, ETERM.Length)
        Array.Copy(CPWCOMP.FFW, FFW, FFW.Length)
        Array.Copy(CPWCOMP.FHPS, FHPS, FHPS.Length)
        Array.Copy(CPWCOMP.FI, FI, FI.Length)
        Array.Copy(CPWCOMP.FMS, FMS, FMS.Length)
        Array.Copy(CPWCOMP.FPS, FPS, FPS.Length)
        Array.Copy(CPWCOMP.FRMS, FRMS, FRMS.Length)
        Array.Copy(CPWCOMP.FT, FT, FT.Length)
        Array.Copy(CPWCOMP.Gamma, Gamma, Gamma.Length)
        Array.Copy(CPWCOMP.GTERM, GTERM, GTERM.Length)
        Array.Copy(CPWCOMP.H0S, H0S, H0S.Length)
        Array.Copy(CPWCOMP.ICLOC, ICLOC, ICLOC.Length)
        Array.Copy(CPWCOMP.ICMAX, ICMAX, ICMAX.Length)
        Array.Copy(CPWCOMP.ICS, ICS, ICS.Length)
        Array.Copy(CPWCOMP.ILoc, ILoc, ILoc.Length)
        Array.Copy(CPWCOMP.IRS, IRS, IRS.Length)
        Array.Copy(CPWCOMP.IU, IU, IU.Length)
        Array.Copy(CPWCOMP.IUMAX, IUMAX, IUMAX.Length)
        Array.Copy(CPWCOMP.IXV2, IXV2, IXV2.Length)
        Array.Copy(CPWCOMP.JCTMIX, JCTMIX, JCTMIX.Length)
        Array.Copy(CPWCOMP.JFV2, JFV2, JFV2.Length)
        Array.Copy(CPWCOMP.JPL2MIX, JPL2MIX, JPL2MIX.Length)
        Array.Copy(CPWCOMP.JPLMIX, JPLMIX, JPLMIX.Length)
        Array.Copy(CPWCOMP.LCPS, LCPS, LCPS.Length)
        Array.Copy(CPWCOMP.LHS, LHS, LHS.Length)
        Array.Copy(CPWCOMP.LKS, LKS, LKS.Length)
        Array.Copy(CPWCOMP.LMAS, LMAS, LMAS.Length)
        Array.Copy(CPWCOMP.LMBS, LMBS, LMBS.Length)
        Array.Copy(CPWCOMP.LMCS, LMCS, LMCS.Length)
        Array.Copy(CPWCOMP.LMUS, LMUS, LMUS.Length)
        Array.Copy(CPWCOMP.LRB5S, LRB5S, LRB5S.Length)
        Array.Copy(CPWCOMP.LRBS, LRBS, LRBS.Length)
        Array.Copy(CPWCOMP.LRCS, LRCS, LRCS.Length)
        Array.Copy(CPWCOMP.LRHS, LRHS, LRHS.Length)
        Array.Copy(CPWCOMP.LSS, LSS, LSS.Length)
        Array.Copy(CPWCOMP.MFORMS, MFORMS, MFORMS.Length)
        Array.Copy(CPWCOMP.MNAMES, MNAMES, MNAMES.Length)
        Array.Copy(CPWCOMP.MWMIX, MWMIX, MWMIX.Length)
        Array.Copy(CPWCOMP.MXCP0F, MXCP0F, MXCP0F.Length)
        Array.Copy(CPWCOMP.MXH0F, MXH0F, MXH0F.Length)
        Array.Copy(CPWCOMP.MXLCPF, MXLCPF, MXLCPF.Length)
        Array.Copy(CPWCOMP.MXLKF, MXLKF, MXLKF.Length)
        Array.Copy(CPWCOMP.MXLMUF, MXLMUF, MXLMUF.Length)
        Array.Copy(CPWCOMP.MXLRHF, MXLRHF, MXLRHF.Length)
        Array.Copy(CPWCOMP.MXPVPF, MXPVPF, MXPVPF.Length)
        Array.Copy(CPWCOMP.MXS0F, MXS0F, MXS0F.Length)
        Array.Copy(CPWCOMP.MXSGF, MXSGF, MXSGF.Length)
        Array.Copy(CPWCOMP.MXVKF, MXVKF, MXVKF.Length)
        Array.Copy(CPWCOMP.MXVMUF, MXVMUF, MXVMUF.Length)
        Array.Copy(CPWCOMP.NAMES, NAMES, NAMES.Length)
        Array.Copy(CPWCOMP.OMMIX, OMMIX, OMMIX.Length)
        Array.Copy(CPWCOMP.PCMIX, PCMIX, PCMIX.Length)
        Array.Copy(CPWCOMP.PCON, PCON, PCON.Length)
        Array.Copy(CPWCOMP.PERTOT, PERTOT, PERTOT.Length)
        Array.Copy(CPWCOMP.PH, PH, PH.Length)
        Array.Copy(CPWCOMP.PTAB, PTAB, PTAB.Length)
        Array.Copy(CPWCOMP.PVPS, PVPS, PVPS.Length)
        Array.Copy(CPWCOMP.RLABEL1, RLABEL1, RLABEL1.Length)
        Array.Copy(CPWCOMP.RLABEL2, RLABEL2, RLABEL2.Length)
        Array.Copy(CPWCOMP.RLABEL3, RLABEL3, RLABEL3.Length)
        Array.Copy(CPWCOMP.RLABEL4, RLABEL4, RLABEL4.Length)
        Array.Copy(CPWCOMP.RLABEL5, RLABEL5, RLABEL5.Length)
        Array.Copy(CPWCOMP.RPROP, RPROP, RPROP.Length)
        Array.Copy(CPWCOMP.RQW, RQW, RQW.Length)
        Array.Copy(CPWCOMP.S0S, S0S, S0S.Length)
        Array.Copy(CPWCOMP.SAT, SAT, SAT.Length)
        Array.Copy(CPWCOMP.SGS, SGS, SGS.Length)
        Array.Copy(CPWCOMP.SRC1, SRC1, SRC1.Length)
        Array.Copy(CPWCOMP.SRC2, SRC2, SRC2.Length)
        Array.Copy(CPWCOMP.SYNS, SYNS, SYNS.Length)
        Array.Copy(CPWCOMP.TBMIX, TBMIX, TBMIX.Length)
        Array.Copy(CPWCOMP.TCMIX, TCMIX, TCMIX.Length)
        Array.Copy(CPWCOMP.TCON, TCON, TCON.Length)
        Array.Copy(CPWCOMP.THIMIX, THIMIX, THIMIX.Length)
        Array.Copy(CPWCOMP.THMIX, THMIX, THMIX.Length)
        Array.Copy(CPWCOMP.TLOMIX, TLOMIX, TLOMIX.Length)
        Array.Copy(CPWCOMP.TPW, TPW, TPW.Length)
        Array.Copy(CPWCOMP.TRSAT, TRSAT, TRSAT.Length)
        Array.Copy(CPWCOMP.TTAB, TTAB, TTAB.Length)
        Array.Copy(CPWCOMP.U0S, U0S, U0S.Length)
        Array.Copy(CPWCOMP.VCLK, VCLK, VCLK.Length)
        Array.Copy(CPWCOMP.VCMIX, VCMIX, VCMIX.Length)
        Array.Copy(CPWCOMP.VKS, VKS, VKS.Length)
        Array.Copy(CPWCOMP.VMUS, VMUS, VMUS.Length)
        Array.Copy(CPWCOMP.VR1, VR1, VR1.Length)
        Array.Copy(CPWCOMP.VR2, VR2, VR2.Length)
        Array.Copy(CPWCOMP.VR3, VR3, VR3.Length)
        Array.Copy(CPWCOMP.VR4, VR4, VR4.Length)
        Array.Copy(CPWCOMP.VR5, VR5, VR5.Length)
        Array.Copy(CPWCOMP.VR6, VR6, VR6.Length)
        Array.Copy(CPWCOMP.VR7, VR7, VR7.Length)
        Array.Copy(CPWCOMP.XFACTMIX, XFACTMIX, XFACTMIX.Length)
        Array.Copy(CPWCOMP.XSV2, XSV2, XSV2.Length)
        Array.Copy(CPWCOMP.YFACTMIX, YFACTMIX, YFACTMIX.Length)
        Array.Copy(CPWCOMP.YW, YW, YW.Length)
        Array.Copy(CPWCOMP.YW1, YW1, YW1.Length)
        Array.Copy(CPWCOMP.YW2, YW2, YW2.Length)
        Array.Copy(CPWCOMP.ZCLK, ZCLK, ZCLK.Length)
        Array.Copy(CPWCOMP.ZCMIX, ZCMIX, ZCMIX.Length)
        Array.Copy(CPWCOMP.ZRAMIX, ZRAMIX, ZRAMIX.Length)
        Array.Copy(CPWCOMP.ZW, ZW, ZW.Length)
        Array.Copy(CPWCOMP.ZW1, ZW1, ZW1.Length)
        Array.Copy(CPWCOMP.ZW2, ZW2, ZW2.Length)
        Array.Copy(CPWCOMP.ZZ, ZZ, ZZ.Length)
        ' From here the copies are two-dimensional. Array.Copy walks both arrays in row-major
        ' order as one run of Length elements, so ARR's 25 elements go across as (0,0), (0,1) up
        ' to (4,4). A CPWCOMP array of the same rank but different bounds is still accepted, and
        ' its elements land in shifted positions.
        Array.Copy(CPWCOMP.ARR, ARR, ARR.Length)
        Array.Copy(CPWCOMP.AW, AW, AW.Length)
        Array.Copy(CPWCOMP.D7W, D7W, D7W.Length)
        Array.Copy(CPWCOMP.D8W, D8W, D8W.Length)
        Array.Copy(CPWCOMP.IXV1, IXV1, IXV1.Length)
        Array.Copy(CPWCOMP.JCTS, JCTS, JCTS.Length)
        Array.Copy(CPWCOMP.JFV1, JFV1, JFV1.Length)
        Array.Copy(CPWCOMP.KU, KU, KU.Length)
        Array.Copy(CPWCOMP.MCP0, MCP0, MCP0.Length)
        Array.Copy(CPWCOMP.MH0, MH0, MH0.Length)
        Array.Copy(CPWCOMP.MLCP, MLCP, MLCP.Length)
        Array.Copy(CPWCOMP.MLK, MLK, MLK.Length)
        Array.Copy(CPWCOMP.MLMU, MLMU, MLMU.Length)
        Array.Copy(CPWCOMP.MLRH, MLRH, MLRH.Length)
        Array.Copy(CPWCOMP.MPVP, MPVP, MPVP.Length)
        Array.Copy(CPWCOMP.MS0, MS0, MS0.Length)
        Array.Copy(CPWCOMP.MVK, MVK, MVK.Length)
        Array.Copy(CPWCOMP.MVMU, MVMU, MVMU.Length)
        Array.Copy(CPWCOMP.MXLCPACT, MXLCPACT, MXLCPACT.Length)
        Array.Copy(CPWCOMP.MXLCPRED, MXLCPRED, MXLCPRED.Length)
        Array.Copy(CPWCOMP.MXLKACT, MXLKACT, MXLKACT.Length)
        Array.Copy(CPWCOMP.MXLKRED, MXLKRED, MXLKRED.Length)
        Array.Copy(CPWCOMP.MXLMUACT, MXLMUACT, MXLMUACT.Length)
        Array.Copy(CPWCOMP.MXLMURED, MXLMURED, MXLMURED.Length)
        Array.Copy(CPWCOMP.MXLRHACT, MXLRHACT, MXLRHACT.Length)
        Array.Copy(CPWCOMP.MXLRHRED, MXLRHRED, MXLRHRED.Length)
        Array.Copy(CPWCOMP.PER, PER, PER.Length)
        Array.Copy(CPWCOMP.Phi, Phi, Phi.Length)
        Array.Copy(CPWCOMP.RPW, RPW, RPW.Length)
        Array.Copy(CPWCOMP.UU, UU, UU.Length)
        Array.Copy(CPWCOMP.VLSATS, VLSATS, VLSATS.Length)
        Array.Copy(CPWCOMP.XSV1, XSV1, XSV1.Length)
        ' Last of the two-dimensional copies. ZVSATS(3, 22) is 4 by 23, or 92 elements.
        Array.Copy(CPWCOMP.ZVSATS, ZVSATS, ZVSATS.Length)
    End Sub

    ''' <summary>
    ''' Reverse of LoadChempakDataIntoExcelDna: it writes each mirrored field back into CPWCOMP,
    ''' scalars first, then the arrays. Its values come only from that earlier load, so running it
    ''' before the load would write the declaration defaults (zero, False or Nothing) over CPWCOMP's
    ''' values.
    ''' </summary>
    Private Sub LoadChempakDataIntoCPWCOMP()
        CPWCOMP.A = A
        CPWCOMP.A0 = A0
        CPWCOMP.A1 = A1
        CPWCOMP.A2 = A2
        CPWCOMP.A3 = A3
        CPWCOMP.AC = AC
        CPWCOMP.AHP = AHP
        CPWCOMP.AJ1 = AJ1
        CPWCOMP.AJ2 = AJ2
        CPWCOMP.AJ3 = AJ3
        CPWCOMP.AJ4 = AJ4
        CPWCOMP.AJ5 = AJ5
        ' The Boolean is written back like the numeric fields, so CPWCOMP ends up with whatever
        ' value the earlier load copied out of it.
        CPWCOMP.AllowCPDiskWrite = AllowCPDiskWrite
        CPWCOMP.AT = AT
        CPWCOMP.AT2 = AT2
        CPWCOMP.B = B
        CPWCOMP.BE = BE
        CPWCOMP.BHP = BHP
        CPWCOMP.BulkModulus = BulkModulus
        CPWCOMP.C1 = C1
        CPWCOMP.C2 = C2
        CPWCOMP.C3 = C3
        CPWCOMP.CHP = CHP
        CPWCOMP.CP = CP
        CPWCOMP.CP0 = CP0
        CPWCOMP.CV = CV
        CPWCOMP.CV0 = CV0
        CPWCOMP.D1 = D1
        CPWCOMP.D12 = D12
        CPWCOMP.D13 = D13
        CPWCOMP.D14 = D14
        CPWCOMP.D2 = D2
        CPWCOMP.D23 = D23
        CPWCOMP.D24 = D24
        CPWCOMP.D3 = D3
        CPWCOMP.D34 = D34
        CPWCOMP.D4 = D4
        CPWCOMP.D5 = D5
        CPWCOMP.DCP = DCP
        CPWCOMP.DCV = DCV
        CPWCOMP.DD = DD
        CPWCOMP.DEL = DEL
        CPWCOMP.DEL2 = DEL2
        CPWCOMP.DEL3 = DEL3
        CPWCOMP.DELG = DELG
        CPWCOMP.DELH = DELH
        CPWCOMP.DG1 = DG1
        CPWCOMP.DG2 = DG2
        CPWCOMP.DG3 = DG3
        CPWCOMP.DG4 = DG4
        CPWCOMP.DGG1 = DGG1
        CPWCOMP.DGG2 = DGG2
        CPWCOMP.DGG3 = DGG3
        CPWCOMP.DGG4 = DGG4
        ' DH and DU go back as Double. The Single fields around them go back at the Single
        ' precision they were stored with here.
        CPWCOMP.DH = DH
        CPWCOMP.DHP = DHP
        CPWCOMP.DHZERO = DHZERO
        CPWCOMP.DM = DM
        CPWCOMP.DN = DN
        CPWCOMP.DPM = DPM
        CPWCOMP.DS = DS
        CPWCOMP.DSZERO = DSZERO
        CPWCOMP.DT = DT
        CPWCOMP.DTAB = DTAB
        CPWCOMP.DTACT = DTACT
        CPWCOMP.DTRED = DTRED
        CPWCOMP.DTREF = DTREF
        CPWCOMP.DU = DU
        CPWCOMP.DUM = DUM
        CPWCOMP.Dum1 = Dum1
        CPWCOMP.Dum2 = Dum2
        CPWCOMP.DUM3 = DUM3
        CPWCOMP.DUM4 = DUM4
        CPWCOMP.DUM5 = DUM5
        CPWCOMP.DUMA = DUMA
        CPWCOMP.DUMB = DUMB
        CPWCOMP.DUMC = DUMC
        CPWCOMP.DUZERO = DUZERO
        ' Ranges for E
        CPWCOMP.E0 = E0
        CPWCOMP.EC = EC
        CPWCOMP.EE = EE
        CPWCOMP.EHP = EHP
        CPWCOMP.ERW = ERW
        CPWCOMP.ES1 = ES1
        CPWCOMP.ES2 = ES2
        CPWCOMP.ES3 = ES3
        CPWCOMP.ESLBE = ESLBE
        CPWCOMP.ESLBESAT = ESLBESAT
        CPWCOMP.ESLCP = ESLCP
        CPWCOMP.ESLCPSAT = ESLCPSAT
        CPWCOMP.ESLCV = ESLCV
        CPWCOMP.ESLCVSAT = ESLCVSAT
        CPWCOMP.ESLH = ESLH
        CPWCOMP.ESLHSAT = ESLHSAT
        CPWCOMP.ESLS = ESLS
        CPWCOMP.ESLSSAT = ESLSSAT
        CPWCOMP.ESLU = ESLU
        CPWCOMP.ESLUSAT = ESLUSAT
        CPWCOMP.ESLV = ESLV
        CPWCOMP.ESLVSAT = ESLVSAT
        CPWCOMP.ESLZ = ESLZ
        CPWCOMP.ESLZSAT = ESLZSAT
        CPWCOMP.ESVBE = ESVBE
        CPWCOMP.ESVCP = ESVCP
        CPWCOMP.ESVCV = ESVCV
        CPWCOMP.ESVH = ESVH
        CPWCOMP.ESVS = ESVS
        CPWCOMP.ESVU = ESVU
        CPWCOMP.ESVV = ESVV
        CPWCOMP.ESVZ = ESVZ
        CPWCOMP.EW = EW
        ' Type F Global Variables
        CPWCOMP.F = F
        CPWCOMP.FDX = FDX
        CPWCOMP.FHP = FHP
        CPWCOMP.FileNum = FileNum
        CPWCOMP.FileNumCP0 = FileNumCP0
        CPWCOMP.FileNumCP18 = FileNumCP18
        CPWCOMP.FM = FM
        CPWCOMP.FP = FP
        CPWCOMP.FP0 = FP0
        CPWCOMP.FQ = FQ
        CPWCOMP.FQ0 = FQ0
        CPWCOMP.FRAC = FRAC
        CPWCOMP.FX = FX
        CPWCOMP.FY = FY
        ' Type G Global Variables
        CPWCOMP.G = G
        CPWCOMP.G1 = G1
        CPWCOMP.G2 = G2
        CPWCOMP.G3 = G3
        CPWCOMP.G4 = G4
        CPWCOMP.GA = GA
        CPWCOMP.GammaCoefficient = GammaCoefficient
        CPWCOMP.GG1 = GG1
        CPWCOMP.GG2 = GG2
        CPWCOMP.GG3 = GG3
        CPWCOMP.GG4 = GG4
        ' Type H Global Variables
        CPWCOMP.H = H
        CPWCOMP.H0 = H0
        CPWCOMP.H0ZERO = H0ZERO
        CPWCOMP.HC = HC
        ' Type I Variables
        CPWCOMP.I1 = I1
        CPWCOMP.I2 = I2
        CPWCOMP.I3 = I3
        CPWCOMP.I4 = I4
        CPWCOMP.IC = IC
        ' IC15 goes back as the Object it was loaded as, with no conversion in this module.
        CPWCOMP.IC15 = IC15
        CPWCOMP.IC16 = IC16
        CPWCOMP.ICALCVAR2 = ICALCVAR2
        CPWCOMP.ICAT = ICAT
        CPWCOMP.ICATSLC = ICATSLC
        CPWCOMP.ICRIT = ICRIT
        CPWCOMP.IG1 = IG1
        CPWCOMP.IG2 = IG2
        CPWCOMP.IG3 = IG3
        CPWCOMP.IG4 = IG4
        CPWCOMP.IGG1 = IGG1
        CPWCOMP.IGG2 = IGG2
        CPWCOMP.IGG3 = IGG3
        CPWCOMP.IGG4 = IGG4
        CPWCOMP.II = II
        CPWCOMP.ILCRIT = ILCRIT
        CPWCOMP.ILIQ = ILIQ
        CPWCOMP.IMAX = IMAX
        CPWCOMP.IMXLIQ = IMXLIQ
        CPWCOMP.INDIC = INDIC
        CPWCOMP.IP3 = IP3
        CPWCOMP.IPROP = IPROP
        CPWCOMP.IR = IR
        CPWCOMP.IR3 = IR3
        CPWCOMP.IRSLC = IRSLC
        CPWCOMP.ITab = ITab
        CPWCOMP.ITR = ITR
        CPWCOMP.ITRAP = ITRAP
        CPWCOMP.IVCRIT = IVCRIT
        CPWCOMP.IWT = IWT
        CPWCOMP.IZERO = IZERO
        ' J variables
        CPWCOMP.J2 = J2
        CPWCOMP.JCLICK = JCLICK
        CPWCOMP.JCT = JCT
        CPWCOMP.JFM = JFM
        CPWCOMP.JLST = JLST
        CPWCOMP.JMAX = JMAX
        CPWCOMP.JMIXINDIC = JMIXINDIC
        CPWCOMP.JNP = JNP
        CPWCOMP.JNT = JNT
        CPWCOMP.JNUM = JNUM
        CPWCOMP.JPH = JPH
        CPWCOMP.JPL = JPL
        CPWCOMP.JPL2 = JPL2
        CPWCOMP.JPRINT = JPRINT
        CPWCOMP.JSAT = JSAT
        CPWCOMP.JSAT2 = JSAT2
        CPWCOMP.JSCALE = JSCALE
        CPWCOMP.JST = JST
        CPWCOMP.JTAB = JTAB
        CPWCOMP.JZERO = JZERO
        ' Type K Global Variables
        CPWCOMP.K0 = K0
        CPWCOMP.KK1 = KK1
        CPWCOMP.KKSTR = KKSTR
        ' Type L Global Variables
        CPWCOMP.L = L
        CPWCOMP.L1 = L1
        CPWCOMP.L2 = L2
        CPWCOMP.L3 = L3
        CPWCOMP.L4 = L4
        CPWCOMP.LAM = LAM
        CPWCOMP.LBE = LBE
        CPWCOMP.LCP = LCP
        CPWCOMP.LCV = LCV
        CPWCOMP.LGA = LGA
        CPWCOMP.LH = LH
        CPWCOMP.LK = LK
        CPWCOMP.LKA0 = LKA0
        CPWCOMP.LKA1 = LKA1
        CPWCOMP.LKA2 = LKA2
        CPWCOMP.LKA3 = LKA3
        CPWCOMP.LKB0 = LKB0
        CPWCOMP.LKB1 = LKB1
        CPWCOMP.LKB2 = LKB2
        CPWCOMP.LKB3 = LKB3
        CPWCOMP.LKC0 = LKC0
        CPWCOMP.LKC1 = LKC1
        CPWCOMP.LKC2 = LKC2
        CPWCOMP.LKC3 = LKC3
        CPWCOMP.LMA = LMA
        CPWCOMP.LMB = LMB
        CPWCOMP.LMC = LMC
        CPWCOMP.LMU = LMU
        CPWCOMP.lp = lp
        CPWCOMP.LP1SR = LP1SR
        CPWCOMP.LP2SR = LP2SR
        CPWCOMP.LP3SR = LP3SR
        CPWCOMP.LPR = LPR
        CPWCOMP.LPRL = LPRL
        CPWCOMP.LPS = LPS
        CPWCOMP.LPSR = LPSR
        CPWCOMP.LR = LR
        CPWCOMP.LRH = LRH
        CPWCOMP.LS = LS
        CPWCOMP.LT = LT
        CPWCOMP.LU = LU
        CPWCOMP.LV = LV
        CPWCOMP.LZ = LZ
        ' Type M Global Variables
        CPWCOMP.m = m
        CPWCOMP.MHP = MHP
        CPWCOMP.MU = MU
        CPWCOMP.MW = MW
        CPWCOMP.MXFORM = MXFORM
        CPWCOMP.MXNAME = MXNAME
        ' Type N Global Variables
        CPWCOMP.N01 = N01
        CPWCOMP.N02 = N02
        CPWCOMP.N03 = N03
        CPWCOMP.N04 = N04
        CPWCOMP.N1 = N1
        CPWCOMP.n2 = n2
        CPWCOMP.n3 = n3
        CPWCOMP.N4 = N4
        CPWCOMP.NHP = NHP
        CPWCOMP.NLP = NLP
        CPWCOMP.NRA = NRA
        CPWCOMP.NUM = NUM
        ' The component count goes back with the rest. This module does not change it between the
        ' two copies.
        CPWCOMP.NumComponentsInMixture = NumComponentsInMixture
        ' Type O Variables
        CPWCOMP.OM = OM
        CPWCOMP.OMR = OMR
        CPWCOMP.OMRAT = OMRAT
        CPWCOMP.OMW = OMW
        ' TYPE P Variables
        CPWCOMP.P = P
        CPWCOMP.P1 = P1
        CPWCOMP.P1SAT = P1SAT
        CPWCOMP.P1SR = P1SR
        CPWCOMP.P2 = P2
        CPWCOMP.P2SAT = P2SAT
        CPWCOMP.P2SR = P2SR
        CPWCOMP.P3 = P3
        CPWCOMP.P3SAT = P3SAT
        CPWCOMP.P3SR = P3SR
        CPWCOMP.P4 = P4
        CPWCOMP.PB = PB
        CPWCOMP.PC = PC
        CPWCOMP.PCVK = PCVK
        CPWCOMP.PCVMU = PCVMU
        CPWCOMP.PCW = PCW
        CPWCOMP.PDEL = PDEL
        CPWCOMP.PHP = PHP
        CPWCOMP.PI = PI
        CPWCOMP.PMAX = PMAX
        CPWCOMP.PMIN = PMIN
        CPWCOMP.PR = PR
        CPWCOMP.PR2 = PR2
        CPWCOMP.PR3 = PR3
        CPWCOMP.PR4 = PR4
        CPWCOMP.PRMU = PRMU
        CPWCOMP.PRSAT = PRSAT
        CPWCOMP.PRTR = PRTR
        CPWCOMP.PSat = PSat
        CPWCOMP.PSR = PSR
        CPWCOMP.PW = PW
        CPWCOMP.PZERO = PZERO
        ' Type Q Global Variables
        CPWCOMP.Q = Q
        CPWCOMP.Q1 = Q1
        CPWCOMP.Q2 = Q2
        CPWCOMP.Q3 = Q3
        CPWCOMP.Q4 = Q4
        CPWCOMP.Q5 = Q5
        CPWCOMP.QHP = QHP
        CPWCOMP.QP = QP
        CPWCOMP.Quality = Quality
        ' Type R Global Variables
        CPWCOMP.R = R
        CPWCOMP.R0 = R0
        CPWCOMP.RCW = RCW
        CPWCOMP.RDW = RDW
        CPWCOMP.RRW = RRW
        CPWCOMP.RW = RW
        CPWCOMP.RW2 = RW2
        CPWCOMP.RW3 = RW3
        ' Type S Global Variables
        CPWCOMP.s = s
        CPWCOMP.S0 = S0
        CPWCOMP.S0ZERO = S0ZERO
        CPWCOMP.S1 = S1
        CPWCOMP.S2 = S2
        CPWCOMP.SC = SC
        CPWCOMP.SG = SG
        CPWCOMP.SonicVelocity = SonicVelocity
        CPWCOMP.SS = SS
        CPWCOMP.Sum = Sum
        CPWCOMP.SUM1 = SUM1
        CPWCOMP.Sum2 = Sum2
        CPWCOMP.SUM3 = SUM3
        ' Type T Global Variables
        CPWCOMP.T = T
        CPWCOMP.T0 = T0
        CPWCOMP.T1 = T1
        CPWCOMP.T2 = T2
        CPWCOMP.T3SAT = T3SAT
        CPWCOMP.TA = TA
        CPWCOMP.TAU = TAU
        CPWCOMP.TAU2 = TAU2
        CPWCOMP.TB = TB
        CPWCOMP.TB0 = TB0
        CPWCOMP.TB2 = TB2
        CPWCOMP.TC = TC
        CPWCOMP.TCVK = TCVK
        CPWCOMP.TCVMU = TCVMU
        CPWCOMP.TCW = TCW
        CPWCOMP.TDEL = TDEL
        CPWCOMP.TDW = TDW
        CPWCOMP.TF = TF
        CPWCOMP.THI = THI
        CPWCOMP.TLACT = TLACT
        CPWCOMP.TLMAX = TLMAX
        CPWCOMP.TLO = TLO
        CPWCOMP.TLOR = TLOR
        CPWCOMP.TLRED = TLRED
        CPWCOMP.TMAX = TMAX
        CPWCOMP.TMIN = TMIN
        CPWCOMP.TMXMAX = TMXMAX
        CPWCOMP.TMXMIN = TMXMIN
        CPWCOMP.TQW = TQW
        CPWCOMP.TR = TR
        CPWCOMP.TR1 = TR1
        CPWCOMP.TR2 = TR2
        CPWCOMP.TR3 = TR3
        CPWCOMP.TR4 = TR4
        CPWCOMP.TRMU = TRMU
        CPWCOMP.TSat = TSat
        CPWCOMP.TVMAX = TVMAX
        ' TW goes back as Double, and TAU and TAU2 just above it likewise.
        CPWCOMP.TW = TW
        CPWCOMP.TZERO = TZERO
        ' Type U Global Variables
        CPWCOMP.U = U
        CPWCOMP.U0 = U0
        CPWCOMP.U0ZERO = U0ZERO
        CPWCOMP.U2 = U2
        CPWCOMP.U3 = U3
        CPWCOMP.U4 = U4
        CPWCOMP.UUU = UUU
        ' Type V Global Variables
        CPWCOMP.V = V
        CPWCOMP.V1L = V1L
        CPWCOMP.V1LSAT = V1LSAT
        CPWCOMP.V1V = V1V
        CPWCOMP.V2L = V2L
        CPWCOMP.V2LSAT = V2LSAT
        CPWCOMP.V2V = V2V
        CPWCOMP.V3L = V3L
        CPWCOMP.V3LSAT = V3LSAT
        CPWCOMP.V3V = V3V
        CPWCOMP.VBE = VBE
        CPWCOMP.VC = VC
        CPWCOMP.VCP = VCP
        CPWCOMP.VCV = VCV
        CPWCOMP.VCVK = VCVK
        CPWCOMP.VCVMU = VCVMU
        CPWCOMP.VGA = VGA
        CPWCOMP.VH = VH
        CPWCOMP.VK = VK
        CPWCOMP.VL = VL
        CPWCOMP.VMU = VMU
        CPWCOMP.VPRL = VPRL
        CPWCOMP.VR = VR
        CPWCOMP.VS = VS
        CPWCOMP.VU = VU
        CPWCOMP.VV = VV
        CPWCOMP.VZ = VZ
        ' Type X Variables
        CPWCOMP.x = x
        CPWCOMP.XF = XF
        CPWCOMP.XFACT = XFACT
        CPWCOMP.XXX = XXX
        CPWCOMP.XZ = XZ
        ' Type Y Variables
        CPWCOMP.YFACT = YFACT
        CPWCOMP.YHP = YHP
        ' Type Z Global Variables
        CPWCOMP.Z = Z
        CPWCOMP.Z1 = Z1
        CPWCOMP.Z1L = Z1L
        CPWCOMP.Z1LSAT = Z1LSAT
        CPWCOMP.Z1V = Z1V
        CPWCOMP.Z1VSAT = Z1VSAT
        CPWCOMP.Z2 = Z2
        CPWCOMP.Z2L = Z2L
        CPWCOMP.Z2LSAT = Z2LSAT
        CPWCOMP.Z2V = Z2V
        CPWCOMP.Z2VSAT = Z2VSAT
        CPWCOMP.Z3L = Z3L
        CPWCOMP.Z3LSAT = Z3LSAT
        CPWCOMP.Z3V = Z3V
        CPWCOMP.Z3VSAT = Z3VSAT
        CPWCOMP.ZC = ZC
        CPWCOMP.ZCVK = ZCVK
        CPWCOMP.ZCVMU = ZCVMU
        CPWCOMP.ZL = ZL
        CPWCOMP.ZRA = ZRA
        CPWCOMP.ZV = ZV

        ' Arrays are written back in the same order as the load. Each Array.Copy uses this
        ' module's length as the count, so a shorter CPWCOMP array throws ArgumentException and
        ' leaves the arrays after it uncopied.
        Array.Copy(AHPS, CPWCOMP.AHPS, AHPS.Length)
        Array.Copy(ALP, CPWCOMP.ALP, ALP.Length)
        Array.Copy(B1, CPWCOMP.B1, B1.Length)
        Array.Copy(B2, CPWCOMP.B2, B2.Length)
        Array.Copy(B3, CPWCOMP.B3, B3.Length)
        Array.Copy(B4, CPWCOMP.B4, B4.Length)
        Array.Copy(BBS, CPWCOMP.BBS, BBS.Length)
        Array.Copy(BETA, CPWCOMP.BETA, BETA.Length)
        Array.Copy(BHPS, CPWCOMP.BHPS, BHPS.Length)
        Array.Copy(C1S, CPWCOMP.C1S, C1S.Length)
        Array.Copy(C2S, CPWCOMP.C2S, C2S.Length)
        Array.Copy(C3S, CPWCOMP.C3S, C3S.Length)
        Array.Copy(C4S, CPWCOMP.C4S, C4S.Length)
        Array.Copy(CATS, CPWCOMP.CATS, CATS.Length)
        Array.Copy(CCS, CPWCOMP.CCS, CCS.Length)
        Array.Copy(CHPS, CPWCOMP.CHPS, CHPS.Length)
        Array.Copy(CP0S, CPWCOMP.CP0S, CP0S.Length)
        Array.Copy(CW, CPWCOMP.CW, CW.Length)
        Array.Copy(D1S, CPWCOMP.D1S, D1S.Length)
        Array.Copy(D2S, CPWCOMP.D2S, D2S.Length)
        Array.Copy(DBB, CPWCOMP.DBB, DBB.Length)
        Array.Copy(DCC, CPWCOMP.DCC, DCC.Length)
        Array.Copy(DCPS, CPWCOMP.DCPS, DCPS.Length)
        Array.Copy(DCVS, CPWCOMP.DCVS, DCVS.Length)
        Array.Copy(DDD, CPWCOMP.DDD, DDD.Length)
        Array.Copy(DDS, CPWCOMP.DDS, DDS.Length)
        Array.Copy(DFDT, CPWCOMP.DFDT, DFDT.Length)
        Array.Copy(DFDV, CPWCOMP.DFDV, DFDV.Length)
        Array.Copy(DHPS, CPWCOMP.DHPS, DHPS.Length)
        Array.Copy(DHS, CPWCOMP.DHS, DHS.Length)
        Array.Copy(DPDT, CPWCOMP.DPDT, DPDT.Length)
        Array.Copy(DPDV, CPWCOMP.DPDV, DPDV.Length)
        Array.Copy(DSS, CPWCOMP.DSS, DSS.Length)
        Array.Copy(DUS, CPWCOMP.DUS, DUS.Length)
        Array.Copy(DVDT, CPWCOMP.DVDT, DVDT.Length)
        Array.Copy(ECS, CPWCOMP.ECS, ECS.Length)
        Array.Copy(EES, CPWCOMP.EES, EES.Length)
        Array.Copy(EHA, CPWCOMP.EHA, EHA.Length)
        Array.Copy(EHB, CPWCOMP.EHB, EHB.Length)
        Array.Copy(EHC, CPWCOMP.EHC, EHC.Length)
        Array.Copy(EHPHS, CPWCOMP.EHPHS, EHPHS.Length)
        Array.Copy(EHTHS, CPWCOMP.EHTHS, EHTHS.Length)
        Array.Copy(ETERM, CPWCOMP.ETERM, ETERM.Length)
        Array.Copy(FFW, CPWCOMP.FFW, FFW.Length)
        Array.Copy(FHPS, CPWCOMP.FHPS, FHPS.Length)
        Array.Copy(FI, CPWCOMP.FI, FI.Length)
        Array.Copy(FMS, CPWCOMP.FMS, FMS.Length)
        Array.Copy(FPS, CPWCOMP.FPS, FPS.Length)
        Array.Copy(FRMS, CPWCOMP.FRMS, FRMS.Length)
        Array.Copy(FT, CPWCOMP.FT, FT.Length)
        Array.Copy(Gamma, CPWCOMP.Gamma, Gamma.Length)
        Array.Copy(GTERM, CPWCOMP.GTERM, GTERM.Length)
        Array.Copy(H0S, CPWCOMP.H0S, H0S.Length)
        Array.Copy(ICLOC, CPWCOMP.ICLOC, ICLOC.Length)
        Array.Copy(ICMAX, CPWCOMP.ICMAX, ICMAX.Length)
        Array.Copy(ICS, CPWCOMP.ICS, ICS.Length)
        Array.Copy(ILoc, CPWCOMP.ILoc, ILoc.Length)
        Array.Copy(IRS, CPWCOMP.IRS, IRS.Length)
        Array.Copy(IU, CPWCOMP.IU, IU.Length)
        Array.Copy(IUMAX, CPWCOMP.IUMAX, IUMAX.Length)
        Array.Copy(IXV2, CPWCOMP.IXV2, IXV2.Length)
        Array.Copy(JCTMIX, CPWCOMP.JCTMIX, JCTMIX.Length)
        Array.Copy(JFV2, CPWCOMP.JFV2, JFV2.Length)
        Array.Copy(JPL2MIX, CPWCOMP.JPL2MIX, JPL2MIX.Length)
        Array.Copy(JPLMIX, CPWCOMP.JPLMIX, JPLMIX.Length)
        Array.Copy(LCPS, CPWCOMP.LCPS, LCPS.Length)
        Array.Copy(LHS, CPWCOMP.LHS, LHS.Length)
        Array.Copy(LKS, CPWCOMP.LKS, LKS.Length)
        Array.Copy(LMAS, CPWCOMP.LMAS, LMAS.Length)
        Array.Copy(LMBS, CPWCOMP.LMBS, LMBS.Length)
        Array.Copy(LMCS, CPWCOMP.LMCS, LMCS.Length)
        Array.Copy(LMUS, CPWCOMP.LMUS, LMUS.Length)
        Array.Copy(LRB5S, CPWCOMP.LRB5S, LRB5S.Length)
        Array.Copy(LRBS, CPWCOMP.LRBS, LRBS.Length)
        Array.Copy(LRCS, CPWCOMP.LRCS, LRCS.Length)
        Array.Copy(LRHS, CPWCOMP.LRHS, LRHS.Length)
        Array.Copy(LSS, CPWCOMP.LSS, LSS.Length)
        Array.Copy(MFORMS, CPWCOMP.MFORMS, MFORMS.Length)
        Array.Copy(MNAMES, CPWCOMP.MNAMES, MNAMES.Length)
        Array.Copy(MWMIX, CPWCOMP.MWMIX, MWMIX.Length)
        Array.Copy(MXCP0F, CPWCOMP.MXCP0F, MXCP0F.Length)
        Array.Copy(MXH0F, CPWCOMP.MXH0F, MXH0F.Length)
        Array.Copy(MXLCPF, CPWCOMP.MXLCPF, MXLCPF.Length)
        Array.Copy(MXLKF, CPWCOMP.MXLKF, MXLKF.Length)
        Array.Copy(MXLMUF, CPWCOMP.MXLMUF, MXLMUF.Length)
        Array.Copy(MXLRHF, CPWCOMP.MXLRHF, MXLRHF.Length)
        Array.Copy(MXPVPF, CPWCOMP.MXPVPF, MXPVPF.Length)
        Array.Copy(MXS0F, CPWCOMP.MXS0F, MXS0F.Length)
        Array.Copy(MXSGF, CPWCOMP.MXSGF, MXSGF.Length)
        Array.Copy(MXVKF, CPWCOMP.MXVKF, MXVKF.Length)
        Array.Copy(MXVMUF, CPWCOMP.MXVMUF, MXVMUF.Length)
        Array.Copy(NAMES, CPWCOMP.NAMES, NAMES.Length)
        Array.Copy(OMMIX, CPWCOMP.OMMIX, OMMIX.Length)
        Array.Copy(PCMIX, CPWCOMP.PCMIX, PCMIX.Length)
        Array.Copy(PCON, CPWCOMP.PCON, PCON.Length)
        Array.Copy(PERTOT, CPWCOMP.PERTOT, PERTOT.Length)
        Array.Copy(PH, CPWCOMP.PH, PH.Length)
        Array.Copy(PTAB, CPWCOMP.PTAB, PTAB.Length)
        Array.Copy(PVPS, CPWCOMP.PVPS, PVPS.Length)
        Array.Copy(RLABEL1, CPWCOMP.RLABEL1, RLABEL1.Length)
        Array.Copy(RLABEL2, CPWCOMP.RLABEL2, RLABEL2.Length)
        Array.Copy(RLABEL3, CPWCOMP.RLABEL3, RLABEL3.Length)
        Array.Copy(RLABEL4, CPWCOMP.RLABEL4, RLABEL4.Length)
        Array.Copy(RLABEL5, CPWCOMP.RLABEL5, RLABEL5.Length)
        Array.Copy(RPROP, CPWCOMP.RPROP, RPROP.Length)
        Array.Copy(RQW, CPWCOMP.RQW, RQW.Length)
        Array.Copy(S0S, CPWCOMP.S0S, S0S.Length)
        Array.Copy(SAT, CPWCOMP.SAT, SAT.Length)
        Array.Copy(SGS, CPWCOMP.SGS, SGS.Length)
        Array.Copy(SRC1, CPWCOMP.SRC1, SRC1.Length)
        Array.Copy(SRC2, CPWCOMP.SRC2, SRC2.Length)
        Array.Copy(SYNS, CPWCOMP.SYNS, SYNS.Length)
        Array.Copy(TBMIX, CPWCOMP.TBMIX, TBMIX.Length)
        Array.Copy(TCMIX, CPWCOMP.TCMIX, TCMIX.Length)
        Array.Copy(TCON, CPWCOMP.TCON, TCON.Length)
        Array.Copy(THIMIX, CPWCOMP.THIMIX, THIMIX.Length)
        Array.Copy(THMIX, CPWCOMP.THMIX, THMIX.Length)
        Array.Copy(TLOMIX, CPWCOMP.TLOMIX, TLOMIX.Length)
        Array.Copy(TPW, CPWCOMP.TPW, TPW.Length)
        Array.Copy(TRSAT, CPWCOMP.TRSAT, TRSAT.Length)
        Array.Copy(TTAB, CPWCOMP.TTAB, TTAB.Length)
        Array.Copy(U0S, CPWCOMP.U0S, U0S.Length)
        Array.Copy(VCLK, CPWCOMP.VCLK, VCLK.Length)
        Array.Copy(VCMIX, CPWCOMP.VCMIX, VCMIX.Length)
        Array.Copy(VKS, CPWCOMP.VKS, VKS.Length)
        Array.Copy(VMUS, CPWCOMP.VMUS, VMUS.Length)
        Array.Copy(VR1, CPWCOMP.VR1, VR1.Length)
        Array.Copy(VR2, CPWCOMP.VR2, VR2.Length)
        Array.Copy(VR3, CPWCOMP.VR3, VR3.Length)
        Array.Copy(VR4, CPWCOMP.VR4, VR4.Length)
        Array.Copy(VR5, CPWCOMP.VR5, VR5.Length)
        Array.Copy(VR6, CPWCOMP.VR6, VR6.Length)
        Array.Copy(VR7, CPWCOMP.VR7, VR7.Length)
        Array.Copy(XFACTMIX, CPWCOMP.XFACTMIX, XFACTMIX.Length)
        Array.Copy(XSV2, CPWCOMP.XSV2, XSV2.Length)
        Array.Copy(YFACTMIX, CPWCOMP.YFACTMIX, YFACTMIX.Length)
        Array.Copy(YW, CPWCOMP.YW, YW.Length)
        Array.Copy(YW1, CPWCOMP.YW1, YW1.Length)
        Array.Copy(YW2, CPWCOMP.YW2, YW2.Length)
        Array.Copy(ZCLK, CPWCOMP.ZCLK, ZCLK.Length)
        Array.Copy(ZCMIX, CPWCOMP.ZCMIX, ZCMIX.Length)
        Array.Copy(ZRAMIX, CPWCOMP.ZRAMIX, ZRAMIX.Length)
        Array.Copy(ZW, CPWCOMP.ZW, ZW.Length)
        Array.Copy(ZW1, CPWCOMP.ZW1, ZW1.Length)
        Array.Copy(ZW2, CPWCOMP.ZW2, ZW2.Length)
        Array.Copy(ZZ, CPWCOMP.ZZ, ZZ.Length)
        ' Two-dimensional arrays go back in row-major order, the same order the load used, so
        ' elements return to the positions they came from as long as CPWCOMP's shapes match the
        ' declarations here.
        Array.Copy(ARR, CPWCOMP.ARR, ARR.Length)
        Array.Copy(AW, CPWCOMP.AW, AW.Length)
        Array.Copy(D7W, CPWCOMP.D7W, D7W.Length)
        Array.Copy(D8W, CPWCOMP.D8W, D8W.Length)
        Array.Copy(IXV1, CPWCOMP.IXV1, IXV1.Length)
        Array.Copy(JCTS, CPWCOMP.JCTS, JCTS.Length)
        Array.Copy(JFV1, CPWCOMP.JFV1, JFV1.Length)
        Array.Copy(KU, CPWCOMP.KU, KU.Length)
        Array.Copy(MCP0, CPWCOMP.MCP0, MCP0.Length)
        Array.Copy(MH0, CPWCOMP.MH0, MH0.Length)
        Array.Copy(MLCP, CPWCOMP.MLCP, MLCP.Length)
        Array.Copy(MLK, CPWCOMP.MLK, MLK.Length)
        Array.Copy(MLMU, CPWCOMP.MLMU, MLMU.Length)
        Array.Copy(MLRH, CPWCOMP.MLRH, MLRH.Length)
        Array.Copy(MPVP, CPWCOMP.MPVP, MPVP.Length)
        Array.Copy(MS0, CPWCOMP.MS0, MS0.Length)
        Array.Copy(MVK, CPWCOMP.MVK, MVK.Length)
        Array.Copy(MVMU, CPWCOMP.MVMU, MVMU.Length)
        Array.Copy(MXLCPACT, CPWCOMP.MXLCPACT, MXLCPACT.Length)
        Array.Copy(MXLCPRED, CPWCOMP.MXLCPRED, MXLCPRED.Length)
        Array.Copy(MXLKACT, CPWCOMP.MXLKACT, MXLKACT.Length)
        Array.Copy(MXLKRED, CPWCOMP.MXLKRED, MXLKRED.Length)
        Array.Copy(MXLMUACT, CPWCOMP.MXLMUACT, MXLMUACT.Length)
        Array.Copy(MXLMURED, CPWCOMP.MXLMURED, MXLMURED.Length)
        Array.Copy(MXLRHACT, CPWCOMP.MXLRHACT, MXLRHACT.Length)
        Array.Copy(MXLRHRED, CPWCOMP.MXLRHRED, MXLRHRED.Length)
        Array.Copy(PER, CPWCOMP.PER, PER.Length)
        Array.Copy(Phi, CPWCOMP.Phi, Phi.Length)
        Array.Copy(RPW, CPWCOMP.RPW, RPW.Length)
        Array.Copy(UU, CPWCOMP.UU, UU.Length)
        Array.Copy(VLSATS, CPWCOMP.VLSATS, VLSATS.Length)
        Array.Copy(XSV1, CPWCOMP.XSV1, XSV1.Length)
        ' Last array written back. Once this copy ends, every mirrored scalar and array has been
        ' written back to CPWCOMP.
        Array.Copy(ZVSATS, CPWCOMP.ZVSATS, ZVSATS.Length)

    End Sub
#End Region

End Module

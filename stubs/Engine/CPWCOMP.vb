' Stand-in for CPWCOMP, the third-party property engine (about 700 fluids), which cannot be had here.
' It keeps the engine's public globals that CPExcelFunctions copies by name, and computes states with a
' plain model for a few fluids (public critical constants) plus one saturated-liquid database (LDB)
' fluid:
' - vapour pressure log10(Psat/Pc) = 7/3 (1 + w)(1 - Tc/T); latent heat by Clausius-Clapeyron;
' - liquid: Rackett volume, constant cp; vapour: ideal gas, constant cp from the saturation line;
' - mixtures: Kay's rule on mole fractions (mass fractions converted with MW) as one pseudo fluid.
' Units are the engine's: psia, deg R, ft3/lbm, Btu/lbm, Btu/lbm-R, lbm/sec-ft, Btu/hr-ft-R, dynes/cm.
Public Module CPWCOMP

#Region "Engine globals"
    Public A As Single
    Public A0 As Single
    Public A1 As Single
    Public A2 As Single
    Public A3 As Single
    Public AC As Single
    Public AHP As Single
    Public AJ1 As Double
    Public AJ2 As Double
    Public AJ3 As Double
    Public AJ4 As Double
    Public AJ5 As Double
    Public AllowCPDiskWrite As Boolean
    Public AT As Double
    Public AT2 As Double
    Public B As Single
    Public BE As Single
    Public BHP As Single
    Public BulkModulus As Single
    Public C1 As Single
    Public C2 As Single
    Public C3 As Single
    Public CHP As Single
    Public CP As Single
    Public CP0 As Single
    Public CV As Single
    Public CV0 As Single
    Public D1 As Single
    Public D12 As Single
    Public D13 As Single
    Public D14 As Single
    Public D2 As Single
    Public D23 As Single
    Public D24 As Single
    Public D3 As Single
    Public D34 As Single
    Public D4 As Single
    Public D5 As Single
    Public DCP As Single
    Public DCV As Single
    Public DD As Single
    Public DEL As Single
    Public DEL2 As Single
    Public DEL3 As Single
    Public DELG As Single
    Public DELH As Single
    Public DG1 As Single
    Public DG2 As Single
    Public DG3 As Single
    Public DG4 As Single
    Public DGG1 As Single
    Public DGG2 As Single
    Public DGG3 As Single
    Public DGG4 As Single
    Public DH As Double
    Public DHP As Single
    Public DHZERO As Single
    Public DM As Single
    Public DN As Single
    Public DPM As Single
    Public DS As Single
    Public DSZERO As Single
    Public DT As Single
    Public DTAB As Single
    Public DTACT As Single
    Public DTRED As Single
    Public DTREF As Single
    Public DU As Double
    Public DUM As Single
    Public Dum1 As Single
    Public Dum2 As Single
    Public DUM3 As Single
    Public DUM4 As Single
    Public DUM5 As Single
    Public DUMA As Single
    Public DUMB As Single
    Public DUMC As Single
    Public DUZERO As Single
    Public E0 As Single
    Public EC As Single
    Public EE As Single
    Public EHP As Single
    Public ERW As Double
    Public ES1 As Single
    Public ES2 As Single
    Public ES3 As Single
    Public ESLBE As Single
    Public ESLBESAT As Single
    Public ESLCP As Single
    Public ESLCPSAT As Single
    Public ESLCV As Single
    Public ESLCVSAT As Single
    Public ESLH As Single
    Public ESLHSAT As Single
    Public ESLS As Single
    Public ESLSSAT As Single
    Public ESLU As Single
    Public ESLUSAT As Single
    Public ESLV As Single
    Public ESLVSAT As Single
    Public ESLZ As Single
    Public ESLZSAT As Single
    Public ESVBE As Single
    Public ESVCP As Single
    Public ESVCV As Single
    Public ESVH As Single
    Public ESVS As Single
    Public ESVU As Single
    Public ESVV As Single
    Public ESVZ As Single
    Public EW As Single
    Public F As Single
    Public FDX As Single
    Public FHP As Single
    Public FileNum As Integer
    Public FileNumCP0 As Integer
    Public FileNumCP18 As Integer
    Public FM As String
    Public FP As Single
    Public FP0 As Single
    Public FQ As Single
    Public FQ0 As Single
    Public FRAC As Single
    Public FX As Single
    Public FY As Single
    Public G As Single
    Public G1 As Single
    Public G2 As Single
    Public G3 As Single
    Public G4 As Single
    Public GA As Single
    Public GammaCoefficient As Single
    Public GG1 As Single
    Public GG2 As Single
    Public GG3 As Single
    Public GG4 As Single
    Public H As Single
    Public H0 As Single
    Public H0ZERO As Single
    Public HC As Single
    Public I1 As Short
    Public I2 As Short
    Public I3 As Short
    Public I4 As Short
    Public IC As Short
    Public IC15 As Object
    Public IC16 As Short
    Public ICALCVAR2 As Short
    Public ICAT As Short
    Public ICATSLC As Short
    Public ICRIT As Short
    Public IG1 As Short
    Public IG2 As Short
    Public IG3 As Short
    Public IG4 As Short
    Public IGG1 As Short
    Public IGG2 As Short
    Public IGG3 As Short
    Public IGG4 As Short
    Public II As Short
    Public ILCRIT As Short
    Public ILIQ As Short
    Public IMAX As Short
    Public IMXLIQ As Short
    Public INDIC As Short
    Public IP3 As Short
    Public IPROP As Short
    Public IR As Short
    Public IR3 As Short
    Public IRSLC As Short
    Public ITab As Short
    Public ITR As Short
    Public ITRAP As Short
    Public IVCRIT As Short
    Public IWT As Short
    Public IZERO As Single
    Public J2 As Short
    Public JCLICK As Short
    Public JCT As Short
    Public JFM As Short
    Public JLST As Short
    Public JMAX As Short
    Public JMIXINDIC As Short
    Public JNP As Single
    Public JNT As Single
    Public JNUM As Short
    Public JPH As Short
    Public JPL As Short
    Public JPL2 As Short
    Public JPRINT As Short
    Public JSAT As Short
    Public JSAT2 As Short
    Public JSCALE As Short
    Public JST As Short
    Public JTAB As Short
    Public JZERO As Single
    Public K0 As Single
    Public KK1 As String
    Public KKSTR As String
    Public L As Single
    Public L1 As Single
    Public L2 As Single
    Public L3 As Single
    Public L4 As Single
    Public LAM As Single
    Public LBE As Single
    Public LCP As Single
    Public LCV As Single
    Public LGA As Single
    Public LH As Single
    Public LK As Single
    Public LKA0 As Single
    Public LKA1 As Single
    Public LKA2 As Single
    Public LKA3 As Single
    Public LKB0 As Single
    Public LKB1 As Single
    Public LKB2 As Single
    Public LKB3 As Single
    Public LKC0 As Single
    Public LKC1 As Single
    Public LKC2 As Single
    Public LKC3 As Single
    Public LMA As Single
    Public LMB As Single
    Public LMC As Single
    Public LMU As Single
    Public lp As Single
    Public LP1SR As Single
    Public LP2SR As Single
    Public LP3SR As Single
    Public LPR As Single
    Public LPRL As Single
    Public LPS As Single
    Public LPSR As Single
    Public LR As Double
    Public LRH As Single
    Public LS As Single
    Public LT As Double
    Public LU As Single
    Public LV As Single
    Public LZ As Single
    Public m As Single
    Public MHP As Single
    Public MU As Single
    Public MW As Single
    Public MXFORM As String
    Public MXNAME As String
    Public N01 As Single
    Public N02 As Single
    Public N03 As Single
    Public N04 As Single
    Public N1 As Single
    Public n2 As Single
    Public n3 As Single
    Public N4 As Single
    Public NHP As Single
    Public NLP As Single
    Public NRA As Single
    Public NUM As Single
    Public NumComponentsInMixture As Integer
    Public OM As Single
    Public OMR As Single
    Public OMRAT As Single
    Public OMW As Single
    Public P As Single
    Public P1 As Single
    Public P1SAT As Single
    Public P1SR As Single
    Public P2 As Single
    Public P2SAT As Single
    Public P2SR As Single
    Public P3 As Single
    Public P3SAT As Single
    Public P3SR As Single
    Public P4 As Single
    Public PB As Single
    Public PC As Single
    Public PCVK As Single
    Public PCVMU As Single
    Public PCW As Single
    Public PDEL As Single
    Public PHP As Single
    Public PI As Single
    Public PMAX As Single
    Public PMIN As Single
    Public PR As Single
    Public PR2 As Single
    Public PR3 As Single
    Public PR4 As Single
    Public PRMU As Single
    Public PRSAT As Single
    Public PRTR As Single
    Public PSat As Single
    Public PSR As Single
    Public PW As Single
    Public PZERO As Single
    Public Q As Double
    Public Q1 As Double
    Public Q2 As Double
    Public Q3 As Double
    Public Q4 As Double
    Public Q5 As Double
    Public QHP As Single
    Public QP As Single
    Public Quality As Single
    Public R As Single
    Public R0 As Single
    Public RCW As Single
    Public RDW As Single
    Public RRW As Double
    Public RW As Double
    Public RW2 As Double
    Public RW3 As Double
    Public s As Single
    Public S0 As Single
    Public S0ZERO As Single
    Public S1 As Single
    Public S2 As Single
    Public SC As Single
    Public SG As Single
    Public SonicVelocity As Single
    Public SS As Single
    Public Sum As Single
    Public SUM1 As Single
    Public Sum2 As Single
    Public SUM3 As Single
    Public T As Single
    Public T0 As Single
    Public T1 As Single
    Public T2 As Single
    Public T3SAT As Single
    Public TA As Single
    Public TAU As Double
    Public TAU2 As Double
    Public TB As Single
    Public TB0 As Single
    Public TB2 As Single
    Public TC As Single
    Public TCVK As Single
    Public TCVMU As Single
    Public TCW As Single
    Public TDEL As Single
    Public TDW As Single
    Public TF As Single
    Public THI As Single
    Public TLACT As Single
    Public TLMAX As Single
    Public TLO As Single
    Public TLOR As Single
    Public TLRED As Single
    Public TMAX As Single
    Public TMIN As Single
    Public TMXMAX As Single
    Public TMXMIN As Single
    Public TQW As Single
    Public TR As Single
    Public TR1 As Single
    Public TR2 As Single
    Public TR3 As Single
    Public TR4 As Single
    Public TRMU As Single
    Public TSat As Single
    Public TVMAX As Single
    Public TW As Double
    Public TZERO As Single
    Public U As Single
    Public U0 As Single
    Public U0ZERO As Single
    Public U2 As Double
    Public U3 As Double
    Public U4 As Double
    Public UUU As Double
    Public V As Single
    Public V1L As Single
    Public V1LSAT As Single
    Public V1V As Single
    Public V2L As Single
    Public V2LSAT As Single
    Public V2V As Single
    Public V3L As Single
    Public V3LSAT As Single
    Public V3V As Single
    Public VBE As Single
    Public VC As Single
    Public VCP As Single
    Public VCV As Single
    Public VCVK As Single
    Public VCVMU As Single
    Public VGA As Single
    Public VH As Single
    Public VK As Single
    Public VL As Single
    Public VMU As Single
    Public VPRL As Single
    Public VR As Single
    Public VS As Single
    Public VU As Single
    Public VV As Single
    Public VZ As Single
    Public x As Single
    Public XF As Single
    Public XFACT As Single
    Public XXX As Short
    Public XZ As String
    Public YFACT As Single
    Public YHP As Single
    Public Z As Single
    Public Z1 As Single
    Public Z1L As Single
    Public Z1LSAT As Single
    Public Z1V As Single
    Public Z1VSAT As Single
    Public Z2 As Single
    Public Z2L As Single
    Public Z2LSAT As Single
    Public Z2V As Single
    Public Z2VSAT As Single
    Public Z3L As Single
    Public Z3LSAT As Single
    Public Z3V As Single
    Public Z3VSAT As Single
    Public ZC As Single
    Public ZCVK As Single
    Public ZCVMU As Single
    Public ZL As Single
    Public ZRA As Single
    Public ZV As Single
    Public AHPS(2) As Single
    Public ALP(7) As Single
    Public B1(2) As Single
    Public B2(2) As Single
    Public B3(2) As Single
    Public B4(2) As Single
    Public BBS(2) As Single
    Public BETA(2) As Single
    Public BHPS(2) As Single
    Public C1S(2) As Single
    Public C2S(2) As Single
    Public C3S(2) As Single
    Public C4S(2) As Single
    Public CATS(17) As String
    Public CCS(2) As Single
    Public CHPS(2) As Single
    Public CP0S(11) As Single
    Public CW(10) As Single
    Public D1S(2) As Single
    Public D2S(2) As Single
    Public DBB(2) As Single
    Public DCC(2) As Single
    Public DCPS(3) As Single
    Public DCVS(3) As Single
    Public DDD(2) As Single
    Public DDS(2) As Single
    Public DFDT(2) As Single
    Public DFDV(2) As Single
    Public DHPS(2) As Single
    Public DHS(3) As Double
    Public DPDT(2) As Single
    Public DPDV(2) As Single
    Public DSS(3) As Single
    Public DUS(3) As Double
    Public DVDT(2) As Single
    Public ECS(3) As Object
    Public EES(2) As Single
    Public EHA(7) As Single
    Public EHB(4) As Single
    Public EHC(9) As Single
    Public EHPHS(4) As Single
    Public EHTHS(4) As Single
    Public ETERM(2) As Single
    Public FFW(8) As Single
    Public FHPS(2) As Single
    Public FI(20) As Single
    Public FMS(15) As String
    Public FPS(4) As Single
    Public FRMS(10) As String
    Public FT(4) As Single
    Public Gamma(2) As Single
    Public GTERM(2) As Single
    Public H0S(11) As Single
    Public ICLOC(17) As Short
    Public ICMAX(17) As Short
    Public ICS(17) As Short
    Public ILoc(4) As Short
    Public IRS(10) As Short
    Public IU(13) As Short
    Public IUMAX(13) As Short
    Public IXV2(21) As Single
    Public JCTMIX(10) As Short
    Public JFV2(21) As Short
    Public JPL2MIX(10) As Short
    Public JPLMIX(10) As Short
    Public LCPS(11) As Single
    Public LHS(11) As Single
    Public LKS(11) As Single
    Public LMAS(5) As Single
    Public LMBS(5) As Single
    Public LMCS(8) As Single
    Public LMUS(11) As Single
    Public LRB5S(3) As Single
    Public LRBS(5) As Single
    Public LRCS(2) As Single
    Public LRHS(11) As Single
    Public LSS(11) As Single
    Public MFORMS(10) As String
    Public MNAMES(10) As String
    Public MWMIX(10) As Single
    Public MXCP0F(11) As Single
    Public MXH0F(11) As Single
    Public MXLCPF(11) As Single
    Public MXLKF(11) As Single
    Public MXLMUF(11) As Single
    Public MXLRHF(11) As Single
    Public MXPVPF(11) As Single
    Public MXS0F(11) As Single
    Public MXSGF(11) As Single
    Public MXVKF(11) As Single
    Public MXVMUF(11) As Single
    Public NAMES(10) As String
    Public OMMIX(10) As Single
    Public PCMIX(10) As Single
    Public PCON(6) As Single
    Public PERTOT(2) As Single
    Public PH(2) As String
    Public PTAB(35) As Single
    Public PVPS(11) As Single
    Public RLABEL1(2) As String
    Public RLABEL2(2) As String
    Public RLABEL3(2) As String
    Public RLABEL4(2) As String
    Public RLABEL5(6) As String
    Public RPROP(6) As String
    Public RQW(8) As Double
    Public S0S(11) As Single
    Public SAT(2) As String
    Public SGS(11) As Single
    Public SRC1(5) As String
    Public SRC2(20) As String
    Public SYNS(5) As String
    Public TBMIX(10) As Single
    Public TCMIX(10) As Single
    Public TCON(4) As Single
    Public THIMIX(10) As Single
    Public THMIX(10) As Single
    Public TLOMIX(10) As Single
    Public TPW(10) As Double
    Public TRSAT(22) As Single
    Public TTAB(50) As Single
    Public U0S(11) As Single
    Public VCLK(10) As Single
    Public VCMIX(10) As Single
    Public VKS(11) As Single
    Public VMUS(11) As Single
    Public VR1(3) As Single
    Public VR2(2) As Single
    Public VR3(2) As Single
    Public VR4(2) As Single
    Public VR5(2) As Single
    Public VR6(2) As Single
    Public VR7(2) As Single
    Public XFACTMIX(10) As Single
    Public XSV2(21) As Single
    Public YFACTMIX(10) As Single
    Public YW(7) As Double
    Public YW1(7) As Double
    Public YW2(7) As Double
    Public ZCLK(10) As Single
    Public ZCMIX(10) As Single
    Public ZRAMIX(10) As Single
    Public ZW(8) As Double
    Public ZW1(8) As Double
    Public ZW2(8) As Double
    Public ZZ(2) As Single
    Public ARR(4, 4) As Single
    Public AW(10, 7) As Single
    Public D7W(8, 7) As Single
    Public D8W(8, 7) As Single
    Public IXV1(2, 21) As Short
    Public JCTS(17, 120) As Short
    Public JFV1(2, 21) As Short
    Public KU(13, 6) As Single
    Public MCP0(10, 11) As Single
    Public MH0(10, 11) As Single
    Public MLCP(10, 11) As Single
    Public MLK(10, 11) As Single
    Public MLMU(10, 11) As Single
    Public MLRH(10, 11) As Single
    Public MPVP(10, 11) As Single
    Public MS0(10, 11) As Single
    Public MVK(10, 11) As Single
    Public MVMU(10, 11) As Single
    Public MXLCPACT(10, 11) As Single
    Public MXLCPRED(10, 11) As Single
    Public MXLKACT(10, 11) As Single
    Public MXLKRED(10, 11) As Single
    Public MXLMUACT(10, 11) As Single
    Public MXLMURED(10, 11) As Single
    Public MXLRHACT(10, 11) As Single
    Public MXLRHRED(10, 11) As Single
    Public PER(2, 10) As Single
    Public Phi(11, 11) As Single
    Public RPW(8, 2) As Double
    Public UU(13, 6) As String
    Public VLSATS(3, 22) As Single
    Public XSV1(2, 21) As Single
    Public ZVSATS(3, 22) As Single
#End Region

    Private Const RUniversal As Double = 10.7316   ' psia ft3 / lbmol R
    Private Const RBtu As Double = 1.98588         ' Btu / lbmol R
    Private Const FtLbfPerBtu As Double = 778.169
    Private Const TRef As Double = 491.67          ' liquid h and s are zero at 32 deg. F

    Private Class FluidData
        Public Name As String
        Public IR As Integer
        Public MW, Tc, Pc, Omega, Zra, CpL, CpG, MuL, MuG, KL, KG, Sigma0, TMin, TMax As Double

        Public Sub New(ByVal Name As String, ByVal IR As Integer, ByVal ParamArray Data() As Double)
            Me.Name = Name
            Me.IR = IR
            MW = Data(0) : Tc = Data(1) : Pc = Data(2) : Omega = Data(3) : Zra = Data(4)
            CpL = Data(5) : CpG = Data(6) : MuL = Data(7) : MuG = Data(8) : KL = Data(9) : KG = Data(10)
            Sigma0 = Data(11) : TMin = Data(12) : TMax = Data(13)
        End Sub

        Public Sub New()
        End Sub
    End Class

    ' MW, Tc (R), Pc (psia), acentric factor, Rackett Z, liquid and gas cp (Btu/lbm-R), liquid viscosity
    ' at Tr 0.7 and gas viscosity at Tc (cP), liquid and gas (at Tc) conductivity (Btu/hr-ft-R),
    ' surface tension factor (dynes/cm), lowest and highest temperature (R).
    Private ReadOnly Fluids() As FluidData = {
        New FluidData("Water", 1, 18.015, 1164.78, 3200.1, 0.344, 0.243, 1.0, 0.45, 0.17, 0.03, 0.39, 0.03, 156.6, 491.69, 2000),
        New FluidData("Nitrogen", 2, 28.013, 227.16, 492.5, 0.0372, 0.29, 0.49, 0.248, 0.13, 0.0088, 0.078, 0.0069, 29.2, 113.7, 2000),
        New FluidData("Methane", 3, 16.043, 343.01, 667.0, 0.011, 0.2892, 0.83, 0.53, 0.07, 0.0075, 0.11, 0.0116, 41.6, 163.0, 2000),
        New FluidData("Propane", 4, 44.097, 665.69, 616.1, 0.152, 0.2766, 0.6, 0.4, 0.17, 0.0095, 0.075, 0.0125, 55.3, 154.6, 1500),
        New FluidData("Ethylene Glycol", 650, 62.07, 1296.0, 1190.0, 0.5, 0.2514, 0.58, 0.4, 3.3, 0.02, 0.147, 0.01, 100.0, 468.0, 860)}

    Private Cur As FluidData
    ' The state as calculated: one state after a P-T calculation, or both saturated sides.
    Private SatMode As Boolean
    Private Calculated, SatLiquid, SatVapor, LDBState As Double()

    Private ReadOnly Property NotApplicable As Double
        Get
            Return Common.GetSpecialOutputFlags(OutputFlagCodeType.notApplicable, False)
        End Get
    End Property

    ''' <summary>
    ''' The fluids the engine holds, for picking fluids.
    ''' </summary>
    Public Sub AFTGetFluidList(ByRef Names() As String, ByRef IRs() As Integer)
        Names = Array.ConvertAll(Fluids, Function(F) F.Name)
        IRs = Array.ConvertAll(Fluids, Function(F) F.IR)
    End Sub

    Private Function FindFluid(ByVal FluidIR As Integer) As FluidData
        Dim Found As FluidData = Array.Find(Fluids, Function(F) F.IR = FluidIR)
        If Found Is Nothing Then Throw New ArgumentException("The engine has no fluid " & FluidIR)
        Return Found
    End Function

    ''' <summary>
    ''' The constants of a fluid object: its own for a pure fluid, Kay's rule for a mixture.
    ''' </summary>
    Private Function Constants(ByVal Fluid As CFluid) As FluidData
        If Fluid.CPNumFluidsInMixture = 0 Then Return FindFluid(Fluid.CPFluidIR)
        Dim Mix As New FluidData With {.Name = Fluid.FluidName, .TMax = Double.MaxValue}
        Dim Parts(Fluid.CPNumFluidsInMixture - 1) As FluidData
        Dim Mole(Parts.Length - 1), Total As Double
        For i As Integer = 0 To Parts.Length - 1
            Parts(i) = FindFluid(Fluid.CPMixture(i).FluidIR)
            Mole(i) = Fluid.CPMixture(i).MixtureFraction
            If Fluid.MixtureFractionType = mixtureBasisType.basisMassFraction Then Mole(i) /= Parts(i).MW
            Total += Mole(i)
        Next
        For i As Integer = 0 To Parts.Length - 1
            Dim Y As Double = Mole(i) / Total
            With Parts(i)
                Mix.MW += Y * .MW : Mix.Tc += Y * .Tc : Mix.Pc += Y * .Pc : Mix.Omega += Y * .Omega
                Mix.Zra += Y * .Zra : Mix.MuL += Y * .MuL : Mix.MuG += Y * .MuG : Mix.KL += Y * .KL
                Mix.KG += Y * .KG : Mix.Sigma0 += Y * .Sigma0
                Mix.TMin = Math.Max(Mix.TMin, .TMin) : Mix.TMax = Math.Min(Mix.TMax, .TMax)
            End With
        Next
        ' cp is per mass, so it mixes on mass fractions
        For i As Integer = 0 To Parts.Length - 1
            Dim W As Double = Mole(i) / Total * Parts(i).MW / Mix.MW
            Mix.CpL += W * Parts(i).CpL : Mix.CpG += W * Parts(i).CpG
        Next
        Return Mix
    End Function

    Public Sub CP_Setup()
        Cur = Nothing
        ClearState()
    End Sub

    Private Sub ClearState()
        SatMode = False
        Calculated = Nothing : SatLiquid = Nothing : SatVapor = Nothing : LDBState = Nothing
        Quality = -1
        ClearSpecialProps()
    End Sub

    Private Sub ClearSpecialProps()
        SonicVelocity = NotApplicable : GammaCoefficient = NotApplicable : BulkModulus = NotApplicable
    End Sub

    Public Sub AFTInitialize(ByVal FluidIR As Integer, ByVal LDB As Boolean)
        Cur = FindFluid(FluidIR)
        ClearState()
    End Sub

    ''' <summary>
    ''' Sets up the mixture held in WorkingFluidObj: its components, fractions and basis.
    ''' </summary>
    Public Sub AFTInitializeMixture()
        Cur = Constants(WorkingFluidObj)
        ClearState()
    End Sub

    Private Function PSaturation(ByVal Temp As Double) As Double
        Return Cur.Pc * 10 ^ (7.0 / 3.0 * (1 + Cur.Omega) * (1 - Cur.Tc / Temp))
    End Function

    Private Function TSaturation(ByVal Pres As Double) As Double
        Return Cur.Tc / (1 - Math.Log10(Pres / Cur.Pc) / (7.0 / 3.0 * (1 + Cur.Omega)))
    End Function

    ''' <summary>
    ''' Latent heat (Btu/lbm) from Clausius-Clapeyron on the vapour pressure line with ideal-gas vapour.
    ''' </summary>
    Private Function LatentHeat() As Double
        Return RBtu / Cur.MW * Math.Log(10) * 7.0 / 3.0 * (1 + Cur.Omega) * Cur.Tc
    End Function

    Private Function RackettVolume(ByVal Temp As Double) As Double
        Dim Tr As Double = Math.Min(Temp / Cur.Tc, 1)
        Return RUniversal / Cur.MW * Cur.Tc / Cur.Pc * Cur.Zra ^ (1 + (1 - Tr) ^ (2.0 / 7.0))
    End Function

    ''' <summary>
    ''' A state as an array indexed by propertyEnum value; what it lacks holds the N/A flag.
    ''' </summary>
    Private Function NewState(ByVal Pres As Double, ByVal Temp As Double, ByVal Phase As Integer, ByVal X As Double) As Double()
        Dim State(31) As Double
        For i As Integer = 0 To 31
            State(i) = NotApplicable
        Next
        State(propertyEnum.propertyPressure) = Pres
        State(propertyEnum.propertyTemperature) = Temp
        State(propertyEnum.propertyPhase) = Phase
        State(propertyEnum.propertyQuality) = X
        Return State
    End Function

    Private Function Liquid(ByVal Pres As Double, ByVal Temp As Double, ByVal Phase As Integer) As Double()
        Dim State As Double() = NewState(Pres, Temp, Phase, 0)
        State(propertyEnum.propertySpecificVolume) = RackettVolume(Temp)
        State(propertyEnum.propertyEnthalpy) = Cur.CpL * (Temp - TRef)
        State(propertyEnum.propertyEntropy) = Cur.CpL * Math.Log(Temp / TRef)
        State(propertyEnum.propertyCp) = Cur.CpL
        State(propertyEnum.propertyCv) = Cur.CpL
        State(propertyEnum.propertyViscosity) = Cur.MuL * (0.7 * Cur.Tc / Temp) ^ 3 * 0.000671969
        State(propertyEnum.propertyThermalConductivity) = Cur.KL
        If Temp < Cur.Tc Then State(propertyEnum.propertySurfaceTension) = Cur.Sigma0 * (1 - Temp / Cur.Tc) ^ 1.26
        State(propertyEnum.propertyBeta) = (RackettVolume(Temp + 0.01) - RackettVolume(Temp - 0.01)) / 0.02 / RackettVolume(Temp)
        Return Finish(State)
    End Function

    ''' <summary>
    ''' Vapour reached along the isobar from the saturation (or critical) temperature TBound.
    ''' </summary>
    Private Function Gas(ByVal Pres As Double, ByVal Temp As Double, ByVal TBound As Double, ByVal Phase As Integer) As Double()
        Dim State As Double() = NewState(Pres, Temp, Phase, 1)
        State(propertyEnum.propertySpecificVolume) = RUniversal / Cur.MW * Temp / Pres
        State(propertyEnum.propertyEnthalpy) = Cur.CpL * (TBound - TRef) + LatentHeat() + Cur.CpG * (Temp - TBound)
        State(propertyEnum.propertyEntropy) = Cur.CpL * Math.Log(TBound / TRef) + LatentHeat() / TBound + Cur.CpG * Math.Log(Temp / TBound)
        State(propertyEnum.propertyCp) = Cur.CpG
        State(propertyEnum.propertyCv) = Cur.CpG - RBtu / Cur.MW
        State(propertyEnum.propertyViscosity) = Cur.MuG * (Temp / Cur.Tc) ^ 0.7 * 0.000671969
        State(propertyEnum.propertyThermalConductivity) = Cur.KG * (Temp / Cur.Tc) ^ 0.8
        State(propertyEnum.propertyBeta) = 1 / Temp
        Return Finish(State)
    End Function

    ''' <summary>
    ''' The two-phase mixture of the saturated sides at quality X.
    ''' </summary>
    Private Function TwoPhase(ByVal X As Double) As Double()
        Dim Phase As Integer = If(X <= 0, 0, If(X >= 1, 1, 2))
        Dim State As Double() = NewState(SatLiquid(1), SatLiquid(2), Phase, X)
        For Each Code As Integer In {propertyEnum.propertySpecificVolume, propertyEnum.propertyEnthalpy, propertyEnum.propertyEntropy}
            State(Code) = SatLiquid(Code) + X * (SatVapor(Code) - SatLiquid(Code))
        Next
        State(propertyEnum.propertySurfaceTension) = SatLiquid(propertyEnum.propertySurfaceTension)
        Return Finish(State)
    End Function

    ''' <summary>
    ''' The properties that follow from the others.
    ''' </summary>
    Private Function Finish(ByVal State As Double()) As Double()
        Dim Pres As Double = State(propertyEnum.propertyPressure)
        Dim Temp As Double = State(propertyEnum.propertyTemperature)
        Dim Vol As Double = State(propertyEnum.propertySpecificVolume)
        State(propertyEnum.propertyDensity) = 1 / Vol
        State(propertyEnum.propertyInternalEnergy) = State(propertyEnum.propertyEnthalpy) - Pres * Vol * 144 / FtLbfPerBtu
        State(propertyEnum.propertyCompressibilityFactor) = Pres * Vol * Cur.MW / (RUniversal * Temp)
        Dim Cp As Double = State(propertyEnum.propertyCp)
        Dim Mu As Double = State(propertyEnum.propertyViscosity)
        If Cp > 0 AndAlso Mu > 0 Then
            State(propertyEnum.propertyPrandtlNumber) = Cp * Mu * 3600 / State(propertyEnum.propertyThermalConductivity)
            State(propertyEnum.propertyKinematicViscosity) = Mu * Vol * 92903.04
        End If
        If Temp <= Cur.Tc Then State(propertyEnum.propertyVaporPressure) = PSaturation(Temp)
        If Pres <= Cur.Pc Then
            State(propertyEnum.propertyTempSat) = TSaturation(Pres)
            State(propertyEnum.propertyTSuperSub) = Temp - TSaturation(Pres)
            If State(propertyEnum.propertyPhase) <= 2 Then State(propertyEnum.propertyTSuperSub) = 0
        End If
        Return State
    End Function

    ''' <summary>
    ''' Flag 0: the state at Pres and Temp. Flag -1: saturation at Pres (Temp 0) or at Temp (Pres 0);
    ''' the quality set by AFTSetQuality is kept.
    ''' </summary>
    Public Sub Var1Calc(ByVal Pres As Single, ByVal Temp As Single, ByVal Flag As Integer)
        ClearSpecialProps()
        SatMode = (Flag <> 0)
        If Not SatMode Then
            If Pres >= Cur.Pc Then
                Calculated = If(Temp < Cur.Tc, Liquid(Pres, Temp, 5), Gas(Pres, Temp, Cur.Tc, -3))
            Else
                Dim TSat As Double = TSaturation(Pres)
                Calculated = If(Temp < TSat, Liquid(Pres, Temp, 3), Gas(Pres, Temp, TSat, 4))
            End If
        Else
            Dim SatP As Double = Pres, SatT As Double = Temp
            If Pres > 0 Then SatT = TSaturation(Pres) Else SatP = PSaturation(Temp)
            SatLiquid = Liquid(SatP, SatT, 0)
            SatVapor = Gas(SatP, SatT, SatT, 1)
            SatLiquid(propertyEnum.propertyTSuperSub) = 0
        End If
    End Sub

    ''' <summary>
    ''' The LDB fluid's saturated liquid at Temp; it is also the state as calculated.
    ''' </summary>
    Public Sub Var2Calc(ByVal Temp As Single)
        ClearSpecialProps()
        SatMode = False
        LDBState = Liquid(PSaturation(Temp), Temp, 3)
        Calculated = LDBState
    End Sub

    Public Sub AFTSetQuality(ByVal X As Single)
        Quality = X
    End Sub

    ''' <summary>
    ''' Index 0 and 1: the saturated liquid and vapour sides (the state itself after a P-T
    ''' calculation); 2: the mixture at the quality set; 3 with LDB: the LDB state; any other: the
    ''' state as calculated.
    ''' </summary>
    Private Function SelectState(ByVal Index As Integer, ByVal LDB As Boolean) As Double()
        If LDB AndAlso Index = 3 Then Return LDBState
        If Not SatMode Then Return Calculated
        Select Case Index
            Case 0
                Return SatLiquid
            Case 1
                Return SatVapor
            Case Else
                Return TwoPhase(Math.Max(Quality, 0))
        End Select
    End Function

    Public Function AFTGetPropertyResults(ByVal Code As Integer, ByVal Index As Integer, ByVal LDB As Boolean) As Double
        Select Case Code
            Case propertyEnum.propertyMolecularWeight
                Return Constants(WorkingFluidObj).MW
            Case propertyEnum.propertyCriticalPressure
                Return Constants(WorkingFluidObj).Pc
            Case propertyEnum.propertyCriticalTemperature
                Return If(LDB, Constants(WorkingFluidObj).TMax, Constants(WorkingFluidObj).Tc)
            Case propertyEnum.propertySonicVelocity
                Return SonicVelocity
            Case propertyEnum.propertyGamma
                Return GammaCoefficient
            Case propertyEnum.propertyBulkModulus
                Return BulkModulus
        End Select
        ' The phase and quality of a saturation calculation are those of the mixture when a quality is set.
        If SatMode AndAlso Quality >= 0 AndAlso (Code = propertyEnum.propertyPhase OrElse (Code = propertyEnum.propertyQuality AndAlso Index > 1)) Then
            Return TwoPhase(Quality)(Code)
        End If
        Dim State As Double() = SelectState(Index, LDB)
        ' The phase is always a code (callers round it to an Integer): -1 before any state.
        If State Is Nothing Then Return If(Code = propertyEnum.propertyPhase, -1, NotApplicable)
        If Code < 0 OrElse Code > 31 Then Return NotApplicable
        Return State(Code)
    End Function

    ''' <summary>
    ''' Sonic velocity (ft/sec), gamma and bulk modulus (psia) of the state read at Phase; a liquid or
    ''' two-phase state has gamma only where cv is defined.
    ''' </summary>
    Public Sub AFTCalcSpecialProps(ByVal Phase As Integer, ByVal LDB As Boolean)
        Dim State As Double() = SelectState(Phase, LDB)
        ClearSpecialProps()
        If State Is Nothing OrElse State(propertyEnum.propertyCv) <= 0 Then Exit Sub
        GammaCoefficient = State(propertyEnum.propertyCp) / State(propertyEnum.propertyCv)
        If State(propertyEnum.propertyQuality) = 1 Then
            SonicVelocity = Math.Sqrt(GammaCoefficient * RUniversal / Cur.MW * 144 * 32.174 * State(propertyEnum.propertyTemperature))
            BulkModulus = GammaCoefficient * State(propertyEnum.propertyPressure)
        End If
    End Sub

    ''' <summary>
    ''' Refuses a state outside the fluid's range, or a saturation state beyond the critical point.
    ''' </summary>
    Public Function AFTLimitsOk(ByVal LDB As Boolean, ByVal SaturatedProp As Boolean, ByRef ErrMsg As String) As Boolean
        Dim State As Double() = If(LDB, LDBState, If(SatMode, SatLiquid, Calculated))
        If State Is Nothing Then
            ErrMsg = "*** Error - The known properties do not fix a state of this fluid"
            Return False
        End If
        Dim Temp As Double = State(propertyEnum.propertyTemperature)
        Dim Pres As Double = State(propertyEnum.propertyPressure)
        If Double.IsNaN(Temp) OrElse Temp < Cur.TMin OrElse Temp > Cur.TMax Then
            ErrMsg = "*** Error - Temperature outside the fluid's range (" & Cur.TMin & " to " & Cur.TMax & " deg. R)"
            Return False
        End If
        If Not LDB AndAlso (Double.IsNaN(Pres) OrElse Pres <= 0 OrElse Pres > 10 * Cur.Pc) Then
            ErrMsg = "*** Error - Pressure outside the fluid's range (up to " & 10 * Cur.Pc & " psia)"
            Return False
        End If
        If SaturatedProp AndAlso Not LDB AndAlso (Temp > Cur.Tc OrElse Pres > Cur.Pc) Then
            ErrMsg = "*** Error - No saturation above the critical point"
            Return False
        End If
        Return True
    End Function

End Module

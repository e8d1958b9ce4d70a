''' <summary>
''' Estimates temperatures inside a composite slab on a profiled steel deck for fire periods of 30,
''' 60, 90 or 120, turns them into strength reduction factors, and from these works out fire sagging
''' and hogging moment resistances. Temperatures come from quadratic fits in a depth x, chosen by
''' deck detail and by Slab.type, and the strength functions interpolate tables set in steps of 100.
''' EuroFire225 and EuroFire210 take a short path: bar temperature, then bar strength factor, then
''' moment. EuroFireShallow takes the full path: deck, mesh and bar temperatures, then strength
''' factors, then a force balance chosen from Fire.FireEuroMeth and Slab.continuity. The routines
''' read the shared globals Slab, Deck, Bar, Fire, CS and FibreDetails, and EuroFireShallow writes
''' Deck.xcrit, so these must be set before any call.
''' </summary>
Public Module ECFire

#Region "Euro Fire Calculations"

    ''' <summary>
    ''' Selects the set of fits used by EuroFireBarTemp and EuroFireTemp: detA uses the C/D rib and
    ''' cover fits with the EE/FF bar fits, and detB uses the A fits with the CC/DD bar fits.
    ''' </summary>
    Public Enum en_deck_detail
        detA
        detB
    End Enum

    ''' <summary>
    ''' Uses the AA fit for Slab.type 0 and the BB fit otherwise, with the global Fire.prd as the
    ''' period. The NaN start is always overwritten; for a period outside 30/60/90/120 the callee
    ''' never assigns its result, so 0 comes back.
    ''' </summary>
    Public Function Euro225BarTemp(ByVal Sigma As Single, ByVal x As Single) As Single
        Euro225BarTemp = Single.NaN

        If Slab.type = 0 Then
            Euro225BarTemp = theta_bar_225_AA(Sigma, x, Fire.prd)
        Else
            Euro225BarTemp = theta_bar_225_BB(Sigma, x, Fire.prd)
        End If
    End Function
    ''' <summary>
    ''' Same dispatch as Euro225BarTemp, but over the 210 family of fits.
    ''' </summary>
    Public Function Euro210BarTemp(ByVal Sigma As Single, ByVal x As Single) As Single
        Euro210BarTemp = Single.NaN

        If Slab.type = 0 Then
            Euro210BarTemp = theta_bar_210_AA(Sigma, x, Fire.prd)
        Else
            Euro210BarTemp = theta_bar_210_BB(Sigma, x, Fire.prd)
        End If
    End Function
    ''' <summary>
    ''' Each case is an upward parabola a·x² − b·σ^p·x + c. xmax = b·σ^p/(2a) is its vertex, and
    ''' clamping x there keeps the curve from rising again for deeper bars, so the result never
    ''' increases with x. Example for period 30 and σ = 1: xmax = 14.3/0.138 ≈ 103.6, and any x ≥
    ''' 103.6 gives 830 − 14.3²/(4·0.069) ≈ 89.1. An unmatched fr returns 0.
    ''' </summary>
    Public Function theta_bar_225_AA(ByVal sigma As Single, ByVal x As Single, ByVal fr As Integer) As Single


        Dim xmax As Single = Single.NaN

        Select Case fr
            Case 30
                xmax = 14.3 * sigma ^ (-0.05) / (2 * (0.069))

                If xmax <= x Then x = xmax

                theta_bar_225_AA = 0.069 * x ^ 2 - 14.3 * sigma ^ (-0.05) * x + 830

            Case 60
                xmax = 14 * sigma ^ (-0.05) / (2 * (0.052))

                If xmax <= x Then x = xmax

                theta_bar_225_AA = 0.052 * x ^ 2 - 14 * sigma ^ (-0.05) * x + 1095
            Case 90
                xmax = 11.4 * sigma ^ (-0.03) / (2 * (0.031))

                If xmax <= x Then x = xmax

                theta_bar_225_AA = 0.031 * x ^ 2 - 11.4 * sigma ^ (-0.03) * x + 1220


            Case 120

                xmax = 8.1 * sigma ^ (-0.01) / (2 * (0.015))

                If xmax <= x Then x = xmax

                theta_bar_225_AA = 0.015 * x ^ 2 - 8.1 * sigma ^ (-0.01) * x + 1200

        End Select
    End Function
    ''' <summary>
    ''' Same clamped parabola, but the linear term has no σ factor, so each vertex is a fixed
    ''' literal: for period 30, 15.67/(2·0.085) ≈ 92.176. Changing a or b in a case means updating
    ''' its xmax literal to match.
    ''' </summary>
    Public Function theta_bar_210_AA(ByVal Sigma As Single, ByVal x As Single, ByVal fr As Integer) As Single


        Dim xmax As Single = Single.NaN

        Select Case (fr)
            Case (30)
                xmax = 92.17647
                If (xmax <= x) Then x = xmax
                theta_bar_210_AA = 0.085 * x ^ 2 - 15.67 * x + 860
                Exit Function
            Case (60)
                xmax = 123.333336
                If (xmax <= x) Then x = xmax
                theta_bar_210_AA = 0.042 * x ^ 2 - 10.36 * x + 970
                Exit Function
            Case (90)
                xmax = 162.17392
                If (xmax <= x) Then x = xmax
                theta_bar_210_AA = 0.023 * x ^ 2 - 7.46 * x + 1034
                Exit Function
            Case (120)
                xmax = 221.92308
                If (xmax <= x) Then x = xmax
                theta_bar_210_AA = 0.013 * x ^ 2 - 5.77 * x + 1071
                Exit Function
        End Select
    End Function

    ''' <summary>
    ''' Same clamped-vertex pattern as theta_bar_225_AA with the BB coefficients; the 120 case is
    ''' identical to AA's.
    ''' </summary>
    Public Function theta_bar_225_BB(ByVal sigma As Single, ByVal x As Single, ByVal fr As Integer) As Single
        Dim xmax As Single = Single.NaN
        Select Case fr

            Case 30
                xmax = 14.9 * sigma ^ (-0.05) / (2 * (0.069))
                If xmax <= x Then x = xmax
                theta_bar_225_BB = 0.069 * x ^ 2 - 14.9 * sigma ^ (-0.05) * x + 890
            Case 60
                xmax = 13.6 * sigma ^ (-0.05) / (2 * (0.048))
                If xmax <= x Then x = xmax
                theta_bar_225_BB = 0.048 * x ^ 2 - 13.6 * sigma ^ (-0.05) * x + 1105
            Case 90
                xmax = 10.6 * sigma ^ (-0.03) / (2 * (0.026))
                If xmax <= x Then x = xmax
                theta_bar_225_BB = 0.026 * x ^ 2 - 10.6 * sigma ^ (-0.03) * x + 1225
            Case 120
                xmax = 8.1 * sigma ^ (-0.01) / (2 * (0.015))
                If xmax <= x Then x = xmax
                theta_bar_225_BB = 0.015 * x ^ 2 - 8.1 * sigma ^ (-0.01) * x + 1200
        End Select
    End Function

    ''' <summary>
    ''' Fixed vertices as in theta_bar_210_AA, e.g. 4.07/(2·0.005) = 407 for period 120; update them
    ''' together with the coefficients.
    ''' </summary>
    Public Function theta_bar_210_BB(ByVal Sigma As Single, ByVal x As Single, ByVal fr As Integer) As Single
        Dim xmax As Single = Single.NaN
        Select Case (fr)
            Case (30)
                xmax = 107.25
                If (xmax <= x) Then x = xmax
                theta_bar_210_BB = 0.06 * x ^ 2 - 12.87 * x + 881
                Exit Function
            Case (60)
                xmax = 142.75862
                If (xmax <= x) Then x = xmax
                theta_bar_210_BB = 0.029 * x ^ 2 - 8.28 * x + 971
                Exit Function
            Case (90)
                xmax = 232.08333
                If (xmax <= x) Then x = xmax
                theta_bar_210_BB = 0.012 * x ^ 2 - 5.57 * x + 1035
                Exit Function
            Case (120)
                xmax = 407
                If (xmax <= x) Then x = xmax
                theta_bar_210_BB = 0.005 * x ^ 2 - 4.07 * x + 1068
                Exit Function
        End Select
    End Function
    ''' <summary>
    ''' The σ factor is (250/Slab.h)^0.5, e.g. Slab.h = 100 gives ≈ 1.581. The bar temperature at
    ''' depth Bar.yr becomes a strength factor cms, which scales the bar force fi. That force times
    ''' the lever arm xi gives the moment in mfisag; the other return paths are not used.
    ''' </summary>
    Public Sub EuroFire225(ByVal fc As Single, ByVal barpy As Single, ByVal slabdepth As Single, ByVal conc_type As Single, ByVal dia_sag As Single, ByRef mfisag As Single)
        Dim pi As Single = (250 / Slab.h) ^ 0.5
        Dim yr As Single = Bar.yr
        Dim theta_bar As Single = Euro225BarTemp(pi, yr)
        Dim cms As Single = EuroBarStrength(theta_bar)
        ' Bar area π·d²/4 times barpy times the reduction cms gives the bar force at temperature.
        Dim fi As Single = dia_sag ^ 2 * Math.PI * barpy * cms / 4

        ' The force is divided back by barpy and by fc; half of this depth is taken off the lever
        ' arm on the next step.
        Dim nosp = fi / barpy / fc

        Dim xi As Single = slabdepth - yr - 0.5 * nosp

        ' fi·xi is scaled by 10⁻⁶ and multiplied by 1000/Deck.st, e.g. Deck.st = 300 gives a
        ' factor ≈ 3.333.
        mfisag = fi * xi * 0.000001 / (Deck.st / 1000)
    End Sub

    ''' <summary>
    ''' Identical to EuroFire225 except that σ is 400/Slab.h, linear rather than a square root
    ''' (Slab.h = 100 gives 4), and the 210 fits are used.
    ''' </summary>
    Public Sub EuroFire210(ByVal Fc As Single, ByVal barpy As Single, ByVal slabdepth As Single, ByVal conc_type As Single, ByVal dia_sag As Single, ByRef mfisag As Single)
        Dim pi As Single = 400 / Slab.h
        Dim yr As Single = Bar.yr
        Dim theta_bar As Single = Euro210BarTemp(pi, yr)
        Dim cms As Single = EuroBarStrength(theta_bar)
        Dim fi As Single = dia_sag ^ 2 * Math.PI * barpy * cms / 4

        Dim nosp = fi / barpy / Fc
        Dim xi As Single = slabdepth - yr - 0.5 * nosp
        mfisag = fi * xi * 0.000001 / (Deck.st / 1000)
    End Sub

#Region "EN1994-1-2 Clanse 4 - New Calulations"
    ''' <summary>
    ''' Maps detA to EE (Slab.type 0) or FF and detB to CC or DD. Unlike Euro225BarTemp, the period
    ''' is passed in, the maths is Double and the result comes back through theta_bar; argument
    ''' order in the callees is (fr, x, sigma).
    ''' </summary>
    Public Sub EuroFireBarTemp(ByVal det As en_deck_detail, ByVal sigma As Double, ByVal x As Double, ByVal fr As Integer, ByRef theta_bar As Double)
        If det = en_deck_detail.detA Then
            If Slab.type = 0 Then
                theta_bar = theta_bar_EE(fr, x, sigma)
            Else
                theta_bar = theta_bar_FF(fr, x, sigma)
            End If
        Else
            If Slab.type = 0 Then
                theta_bar = theta_bar_CC(fr, x, sigma)
            Else
                theta_bar = theta_bar_DD(fr, x, sigma)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same clamped-vertex parabola as the 225 fits, in Double. A period other than the four cases
    ''' fires Debug.Assert in debug builds and otherwise leaves the result at 0.
    ''' </summary>
    Private Function theta_bar_CC(ByVal fr As Integer, ByVal x As Double, ByVal sigma As Double) As Double

        Dim xmax As Double = Double.NaN

        Select Case fr
            ' For σ = 1 the vertex is 8.9/(2·0.055) ≈ 80.9, so bars deeper than that all get the
            ' minimum temperature.
            Case 30 : xmax = 8.9 * (sigma) ^ (-0.045) / (2 * (0.055)) : If xmax <= x Then x = xmax
                theta_bar_CC = 0.055 * (x ^ 2) - 8.9 * (sigma) ^ (-0.045) * (x) + 450
            Case 60 : xmax = 11.2 * (sigma) ^ (-0.05) / (2 * (0.048)) : If xmax <= x Then x = xmax
                theta_bar_CC = 0.048 * (x ^ 2) - 11.2 * (sigma) ^ (-0.05) * (x) + 760
            Case 90 : xmax = 10.6 * (sigma) ^ (-0.03) / (2 * (0.036)) : If xmax <= x Then x = xmax
                theta_bar_CC = 0.036 * (x ^ 2) - 10.6 * (sigma) ^ (-0.03) * x + 890
            Case 120 : xmax = 10.3 * (sigma) ^ (-0.15) / (2 * (0.03)) : If xmax <= x Then x = xmax
                theta_bar_CC = 0.03 * (x ^ 2) - 10.3 * (sigma) ^ (-0.15) * x + 985
            Case Else : Debug.Assert(False)
        End Select
    End Function

    ''' <summary>
    ''' Clamped-vertex fit for detB when Slab.type is not 0; same fallback of 0 for other periods.
    ''' </summary>
    Private Function theta_bar_DD(ByVal fr As Integer, ByVal x As Double, ByVal sigma As Double) As Double

        Dim xmax As Double = Double.NaN

        Select Case fr
            Case 30 : xmax = 13.24 * ((sigma) ^ (-0.05)) / (2 * (0.07)) : If xmax <= x Then x = xmax
                theta_bar_DD = 0.07 * x ^ 2 - 13.24 * sigma ^ (-0.05) * x + 680
            Case 60 : xmax = 10.9 * sigma ^ (-0.05) / (2 * (0.045)) : If xmax <= x Then x = xmax
                theta_bar_DD = 0.045 * x ^ 2 - 10.9 * sigma ^ (-0.05) * x + 750
            Case 90 : xmax = 10.2 * sigma ^ (-0.03) / (2 * (0.033)) : If xmax <= x Then x = xmax
                theta_bar_DD = 0.033 * x ^ 2 - 10.2 * sigma ^ (-0.03) * x + 870
            Case 120 : xmax = 10 * sigma ^ (-0.15) / (2 * (0.028)) : If xmax <= x Then x = xmax
                theta_bar_DD = 0.028 * x ^ 2 - 10 * sigma ^ (-0.15) * x + 970
            Case Else : Debug.Assert(False)
        End Select

    End Function

    ''' <summary>
    ''' Clamped-vertex fit for detA with Slab.type 0; the 120 case uses σ^−0.01, unlike CC and DD,
    ''' which use σ^−0.15.
    ''' </summary>
    Private Function theta_bar_EE(ByVal fr As Integer, ByVal x As Double, ByVal sigma As Double) As Double

        Dim xmax As Double = Double.NaN

        Select Case fr
            Case 30 : xmax = 7.5 * sigma ^ (-0.05) / (2 * (0.042)) : If xmax <= x Then x = xmax
                theta_bar_EE = 0.042 * x ^ 2 - 7.5 * sigma ^ (-0.05) * x + 400
            Case 60 : xmax = 11 * sigma ^ (-0.05) / (2 * (0.049)) : If xmax <= x Then x = xmax
                theta_bar_EE = 0.049 * x ^ 2 - 11 * sigma ^ (-0.05) * x + 695
            Case 90 : xmax = 11.1 * sigma ^ (-0.03) / (2 * (0.04)) : If xmax <= x Then x = xmax
                theta_bar_EE = 0.04 * x ^ 2 - 11.1 * sigma ^ (-0.03) * x + 855
            Case 120 : xmax = 11.5 * sigma ^ (-0.01) / (2 * (0.039)) : If xmax <= x Then x = xmax
                theta_bar_EE = 0.039 * x ^ 2 - 11.5 * sigma ^ (-0.01) * x + 970
            Case Else : Debug.Assert(False)
        End Select

    End Function

    ''' <summary>
    ''' Clamped-vertex fit for detA when Slab.type is not 0.
    ''' </summary>
    Private Function theta_bar_FF(ByVal fr As Integer, ByVal x As Double, ByVal sigma As Double) As Double

        Dim xmax As Double = Double.NaN

        Select Case fr
            Case 30 : xmax = 9.3 * sigma ^ (-0.05) / (2 * (0.052)) : If xmax <= x Then x = xmax
                theta_bar_FF = 0.052 * x ^ 2 - 9.3 * sigma ^ (-0.05) * x + 470
            Case 60 : xmax = 11.5 * sigma ^ (-0.05) / (2 * (0.049)) : If xmax <= x Then x = xmax
                theta_bar_FF = 0.049 * x ^ 2 - 11.5 * sigma ^ (-0.05) * x + 745
            Case 90 : xmax = 11.2 * sigma ^ (-0.03) / (2 * (0.038)) : If xmax <= x Then x = xmax
                theta_bar_FF = 0.038 * x ^ 2 - 11.2 * sigma ^ (-0.03) * x + 895
            Case 120 : xmax = 11.3 * sigma ^ (-0.01) / (2 * (0.036)) : If xmax <= x Then x = xmax
                theta_bar_FF = 0.036 * x ^ 2 - 11.3 * sigma ^ (-0.01) * x + 995
            Case Else : Debug.Assert(False)
        End Select

    End Function

    ''' <summary>
    ''' Always writes both outputs: theta_rib is the temperature at x in the rib zone, and
    ''' theta_cover is the temperature above the deck (0 below deckht). detA picks the C or D fits
    ''' by Slab.type; detB uses the A fits, where the rib fit breaks at a fixed x = 80 instead of
    ''' deckht. EuroFireShallow feeds beta and tau from deck geometry and sigma from slab height.
    ''' </summary>
    Public Sub EuroFireTemp(ByVal det As en_deck_detail, ByVal beta As Double, ByVal tau As Double, ByVal sigma As Double, ByVal deckht As Double, ByVal x As Double, ByVal fr As Integer, ByRef theta_rib As Double, ByRef theta_cover As Double)

        If det = en_deck_detail.detA Then
            If Slab.type = 0 Then
                theta_rib = theta_rib_C(fr, x, deckht, beta, tau, sigma)
                theta_cover = theta_cover_C(fr, x, deckht, beta, tau, sigma)
            Else
                theta_rib = theta_rib_D(fr, x, deckht, beta, tau, sigma)
                theta_cover = theta_cover_D(fr, x, deckht, beta, tau, sigma)
            End If
        Else
            theta_rib = theta_rib_A(fr, x, beta, tau, sigma)
            theta_cover = theta_cover_A(fr, x, deckht, beta, tau, sigma)
        End If


    End Sub
    ''' <summary>
    ''' Zero for x below deckht. Above it, the parabola is in (x − deckht) with σ-scaled terms, so
    ''' at x = deckht it returns just the constant, e.g. 270 for period 30.
    ''' </summary>
    Private Function theta_cover_C(ByVal fr As Integer, ByVal x As Double, ByVal deckht As Double, ByVal beta As Double, ByVal tau As Double, ByVal sigma As Double) As Double
        theta_cover_C = 0
        If x >= deckht Then
            Select Case fr
                Case 30 : theta_cover_C = 0.07 * (sigma ^ (2.5) * (x - deckht) ^ 2) - 2.6 * (sigma ^ (1.4)) * (x - deckht) + 270
                Case 60 : theta_cover_C = 0.014 * (sigma ^ (2.8) * (x - deckht) ^ 2) - 5.2 * (sigma ^ (1.28)) * (x - deckht) + 500
                Case 90 : theta_cover_C = 0.016 * (sigma ^ (2.8) * (x - deckht) ^ 2) - 6.5 * (sigma ^ (1.28)) * (x - deckht) + 700
                Case 120 : theta_cover_C = 0.016 * (sigma ^ (2.8) * (x - deckht) ^ 2) - 7 * (sigma ^ (1.28)) * (x - deckht) + 800
                Case Else : Debug.Assert(False)
            End Select
        Else
            theta_cover_C = 0
        End If
    End Function

    ''' <summary>
    ''' The upper branch ends with the lower-branch formula evaluated at deckht, so the curve is
    ''' continuous there. Example for period 30 with deckht = 60: 0.047·3600 − 12.3·60 + 760 = 191.2
    ''' from both branches at x = 60.
    ''' </summary>
    Private Function theta_rib_C(ByVal fr As Integer, ByVal x As Double, ByVal deckht As Double, ByVal beta As Double, ByVal tau As Double, ByVal sigma As Double) As Double
        theta_rib_C = 0
        If x <= deckht Then
            Select Case fr
                Case 30 : theta_rib_C = 0.047 * x ^ 2 - 12.3 * x + 760
                Case 60 : theta_rib_C = 0.04 * x ^ 2 - 10 * x + 910
                Case 90 : theta_rib_C = 0.04 * x ^ 2 - 9.5 * x + 1030
                Case 120 : theta_rib_C = 0.04 * x ^ 2 - 9 * x + 1070
                Case Else : Debug.Assert(False)
            End Select
        Else
            Select Case fr
                ' Unlike the other periods, the 30 case does not scale its quadratic term by σ.
                Case 30 : theta_rib_C = 0.01 * (x - deckht) ^ 2 - 3 * (sigma ^ (0.4)) * (x - deckht) + (0.047 * deckht ^ 2 - 12.3 * deckht + 760)
                Case 60 : theta_rib_C = 0.016 * (sigma ^ (2.4) * (x - deckht) ^ 2) - 5.5 * (sigma ^ (1.1)) * (x - deckht) + (0.04 * deckht ^ 2 - 10 * deckht + 910)
                Case 90 : theta_rib_C = 0.016 * (sigma ^ (2.4) * (x - deckht) ^ 2) - 6.3 * (sigma ^ (1.1)) * (x - deckht) + (0.04 * deckht ^ 2 - 9.5 * deckht + 1030)
                Case 120 : theta_rib_C = 0.016 * (sigma ^ (2.4) * (x - deckht) ^ 2) - 6.6 * (sigma ^ (1.1)) * (x - deckht) + (0.04 * deckht ^ 2 - 9 * deckht + 1070)
                Case Else : Debug.Assert(False)
            End Select
        End If
    End Function
    ''' <summary>
    ''' Same layout as theta_cover_C with the D coefficients; 0 below deckht and the bare constant
    ''' (380 for period 30) at deckht.
    ''' </summary>
    Private Function theta_cover_D(ByVal fr As Integer, ByVal x As Double, ByVal deckht As Double, ByVal beta As Double, ByVal tau As Double, ByVal sigma As Double) As Double
        theta_cover_D = 0
        If x >= deckht Then
            Select Case fr
                Case 30 : theta_cover_D = 0.012 * (sigma ^ (3) * (x - deckht) ^ 2) - 4.2 * (sigma ^ (1.5)) * (x - deckht) + 380
                Case 60 : theta_cover_D = 0.02 * (sigma ^ (3) * (x - deckht) ^ 2) - 7.2 * (sigma ^ (1.5)) * (x - deckht) + 670
                Case 90 : theta_cover_D = 0.02 * (sigma ^ (3) * (x - deckht) ^ 2) - 7.7 * (sigma ^ (1.5)) * (x - deckht) + 820
                Case 120 : theta_cover_D = 0.02 * (sigma ^ (2.7) * (x - deckht) ^ 2) - 8.4 * (sigma ^ (1.3)) * (x - deckht) + 900
                Case Else : Debug.Assert(False)
            End Select
        Else
            theta_cover_D = 0
        End If
    End Function

    ''' <summary>
    ''' Same continuous two-branch form as theta_rib_C: each upper case adds the lower-branch value
    ''' at deckht.
    ''' </summary>
    Private Function theta_rib_D(ByVal fr As Integer, ByVal x As Double, ByVal deckht As Double, ByVal beta As Double, ByVal tau As Double, ByVal sigma As Double) As Double
        theta_rib_D = 0
        If x <= deckht Then
            Select Case fr
                Case 30 : theta_rib_D = 0.047 * x ^ 2 - 12.9 * x + 810
                Case 60 : theta_rib_D = 0.04 * x ^ 2 - 10 * x + 950
                Case 90 : theta_rib_D = 0.04 * x ^ 2 - 9.3 * x + 1050
                Case 120 : theta_rib_D = 0.04 * x ^ 2 - 7.8 * x + 1090
                Case Else : Debug.Assert(False)
            End Select
        Else
            Select Case fr
                Case 30 : theta_rib_D = 0.012 * (sigma ^ (3) * (x - deckht) ^ 2) - 3.2 * (sigma ^ (1.3)) * (x - deckht) + (0.047 * (deckht ^ 2) - 12.9 * deckht + 810)
                Case 60 : theta_rib_D = 0.02 * (sigma ^ (2.5) * (x - deckht) ^ 2) - 6.5 * (sigma ^ (1.2)) * (x - deckht) + (0.04 * (deckht ^ 2) - 10 * deckht + 950)
                Case 90 : theta_rib_D = 0.02 * (sigma ^ (2.5) * (x - deckht) ^ 2) - 7.2 * (sigma ^ (1.2)) * (x - deckht) + (0.04 * (deckht ^ 2) - 9.3 * deckht + 1050)
                Case 120 : theta_rib_D = 0.02 * (sigma ^ (2.5) * (x - deckht) ^ 2) - 7.8 * (sigma ^ (1.2)) * (x - deckht) + (0.04 * (deckht ^ 2) - 7.8 * deckht + 1090)
                Case Else : Debug.Assert(False)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Reads Slab.type itself rather than through the caller. For period 30 the constant term is
    ''' divided by beta^0.6, so beta = 1 gives 500 (Slab.type 0) or 700 at x = deckht.
    ''' </summary>
    Private Function theta_cover_A(ByVal fr As Integer, ByVal x As Double, ByVal deckht As Double, ByVal beta As Double, ByVal tau As Double, ByVal sigma As Double) As Double

        theta_cover_A = 0
        If x >= deckht Then

            If Slab.type = 0 Then

                Select Case fr
                    Case 30 : theta_cover_A = 0.015 * (x - deckht) ^ 2 - 5.3 * ((sigma) ^ (0.3) / beta ^ 0.05) * (x - deckht) + (500) / beta ^ 0.6
                    Case 60 : theta_cover_A = 0.021 * (x - deckht) ^ 2 - 7.6 * ((sigma) ^ (0.7) / beta ^ 0.05) * (x - deckht) + 735
                    Case 90 : theta_cover_A = 0.021 * (x - deckht) ^ 2 - 8 * ((sigma) ^ (0.7) / beta ^ 0.05) * (x - deckht) + 845
                    Case 120 : theta_cover_A = 0.021 * (x - deckht) ^ 2 - 8.7 * ((sigma) ^ (0.7) / beta ^ 0.05) * (x - deckht) + 955
                    Case Else : Debug.Assert(False)
                End Select
            Else
                Select Case fr
                    Case 30 : theta_cover_A = 0.019 * (x - deckht) ^ 2 - 7.1 * ((sigma) ^ (0.3) / beta ^ 0.05) * (x - deckht) + (700) / beta ^ 0.6
                    Case 60 : theta_cover_A = 0.021 * (x - deckht) ^ 2 - 7.9 * ((sigma) ^ (0.9) / beta ^ 0.05) * (x - deckht) + 780
                    Case 90 : theta_cover_A = 0.021 * (x - deckht) ^ 2 - 8.3 * ((sigma) ^ (0.9) / beta ^ 0.05) * (x - deckht) + 895
                    Case 120 : theta_cover_A = 0.021 * (x - deckht) ^ 2 - 8.8 * ((sigma) ^ (0.9) / beta ^ 0.05) * (x - deckht) + 985
                    Case Else : Debug.Assert(False)
                End Select
            End If
        Else
            theta_cover_A = 0
        End If

    End Function

    ''' <summary>
    ''' The break point is the literal 80, not deckht. The constants 300.8 = 0.047·80² and 256 =
    ''' 0.04·80² make each upper case equal to the lower case at x = 80, so the fit is continuous.
    ''' Tau and beta scale only the linear term.
    ''' </summary>
    Function theta_rib_A(ByVal fr As Integer, ByVal x As Double, ByVal beta As Double, ByVal tau As Double, ByVal sigma As Double) As Double
        theta_rib_A = 0
        If x >= 80 Then
            Select Case fr
                Case 30 : theta_rib_A = 0.005 * (x - 80) ^ 2 - 1.3 * (sigma / beta ^ 3) * (x - 80) + (300.8 - 11.6 * tau * beta ^ 1.24 * 80 + 760)
                Case 60 : theta_rib_A = 0.005 * (x - 80) ^ 2 - 2 * (sigma / beta ^ 3) * (x - 80) + (256 - 11.4 * tau * beta ^ 1.73 * 80 + 910)
                Case 90 : theta_rib_A = 0.005 * (x - 80) ^ 2 - 2.5 * (sigma / beta ^ 3) * (x - 80) + (256 - 11.3 * tau * beta ^ 1.73 * 80 + 1030)
                Case 120 : theta_rib_A = 0.005 * (x - 80) ^ 2 - 2.6 * (sigma / beta ^ 3) * (x - 80) + (256 - 11.2 * tau * beta ^ 1.73 * 80 + 1070)
                Case Else : Debug.Assert(False)
            End Select
        Else
            Select Case fr
                Case 30 : theta_rib_A = 0.047 * x ^ 2 - 11.6 * tau * 1 * beta ^ 1.24 * x + 760
                Case 60 : theta_rib_A = 0.04 * x ^ 2 - 11.4 * tau * 1 * beta ^ 1.73 * x + 910
                Case 90 : theta_rib_A = 0.04 * x ^ 2 - 11.3 * tau * 1 * beta ^ 1.73 * x + 1030
                Case 120 : theta_rib_A = 0.04 * x ^ 2 - 11.2 * tau * 1 * beta ^ 1.73 * x + 1070
                Case Else : Debug.Assert(False)
            End Select
        End If
    End Function
#End Region

#Region "3.3 Loss  of strength due to elevated temperature"

    ''' <summary>
    ''' Strength(i) holds the factor at temperature i·100; element 0 and element 13 stay 0. Example:
    ''' 450 gives index 4 and 0.87 + (0.59 − 0.87)·50/100 = 0.73.
    ''' </summary>
    Private Function EuroProfileStrength(ByVal temperature As Double) As Double

        Dim Strength(13) As Double
        Dim alpha As Double = temperature

        Dim index As Integer = Integer.MinValue

        Strength(1) = 1 : Strength(2) = 1 : Strength(3) = 1 : Strength(4) = 0.87
        Strength(5) = 0.59 : Strength(6) = 0.39 : Strength(7) = 0.12 : Strength(8) = 0.09
        Strength(9) = 0.06 : Strength(10) = 0.04 : Strength(11) = 0.02 : Strength(12) = 0


        ' Pinning low values to 100.01 keeps index at least 1, so unset element 0 is never read;
        ' anything at or below 100 returns about Strength(1) = 1.
        If alpha < 100.01 Then alpha = 100.01

        ' Values above 1200 become 1199 (index 11), interpolating toward the 0 held at 1200.
        If alpha > 1200 Then alpha = 1199

        index = Int(alpha / 100)

        ' Linear interpolation between the table points at index·100 and (index+1)·100.
        Return Strength(index) + (Strength(index + 1) - Strength(index)) * (alpha - (index * 100)) / 100

    End Function

    ''' <summary>
    ''' Same clamp-and-interpolate scheme with the bar table; EuroFireShallow also applies it to
    ''' mesh temperature. Example: 550 gives (0.67 + 0.4)/2 = 0.535.
    ''' </summary>
    Private Function EuroBarStrength(ByVal temperature As Double) As Double

        Dim Strength(12) As Double
        Dim alpha As Double = temperature

        Dim index As Integer = Integer.MinValue

        Strength(1) = 1 : Strength(2) = 1 : Strength(3) = 1 : Strength(4) = 0.94
        Strength(5) = 0.67 : Strength(6) = 0.4 : Strength(7) = 0.12 : Strength(8) = 0.11
        Strength(9) = 0.08 : Strength(10) = 0.05 : Strength(11) = 0.03 : Strength(12) = 0


        If alpha < 100.01 Then alpha = 100.01

        If alpha > 1200 Then alpha = 1199

        index = Int(alpha / 100)

        Return Strength(index) + (Strength(index + 1) - Strength(index)) * (alpha - (index * 100)) / 100

    End Function

    ''' <summary>
    ''' st picks one of two tables; callers pass Slab.type. Any st other than 0 or 1 leaves the
    ''' table all zero, so the factor is 0. Example for st = 1 at 350: 0.88 + (0.76 − 0.88)·0.5 =
    ''' 0.82.
    ''' </summary>
    Private Function EuroConcStrength(ByVal temperature As Double, ByVal st As Integer) As Double

        Dim Strength(13) As Double
        Dim alpha As Double = temperature

        Dim index As Integer = Integer.MinValue

        Select Case st
            Case 0
                Strength(1) = 1 : Strength(2) = 0.95 : Strength(3) = 0.85 : Strength(4) = 0.75
                Strength(5) = 0.6 : Strength(6) = 0.45 : Strength(7) = 0.3 : Strength(8) = 0.15
                Strength(9) = 0.08 : Strength(10) = 0.04 : Strength(11) = 0.01 : Strength(12) = 0
            Case 1
                Strength(1) = 1 : Strength(2) = 1 : Strength(3) = 1 : Strength(4) = 0.88
                Strength(5) = 0.76 : Strength(6) = 0.64 : Strength(7) = 0.52 : Strength(8) = 0.4
                Strength(9) = 0.28 : Strength(10) = 0.16 : Strength(11) = 0.04 : Strength(12) = 0
        End Select


        If alpha < 100.01 Then alpha = 100.01

        If alpha > 1200 Then alpha = 1199

        index = Int(alpha / 100)

        Return Strength(index) + (Strength(index + 1) - Strength(index)) * (alpha - (index * 100)) / 100

    End Function
#End Region

    ''' <summary>
    ''' Same clamp-and-interpolate scheme for concrete tension. Example: 450 gives 0.67 + (0.435 −
    ''' 0.67)·0.5 = 0.5525.
    ''' </summary>
    Public Function EuroConcTensionStrength(ByVal temperature As Double) As Double

        Dim Strength(13) As Double
        Dim alpha As Double
        Dim index As Integer = Integer.MinValue
        ' calculate the strength
        alpha = temperature

        Strength(1) = 1 : Strength(2) = 0.9 : Strength(3) = 0.8 : Strength(4) = 0.67
        Strength(5) = 0.435 : Strength(6) = 0.2 : Strength(7) = 0.06 : Strength(8) = 0.055
        Strength(9) = 0.04 : Strength(10) = 0.025 : Strength(11) = 0.015 : Strength(12) = 0

        If alpha < 100.01 Then alpha = 100.01

        If alpha > 1200 Then alpha = 1199

        index = Int(alpha / 100)

        Return Strength(index) + (Strength(index + 1) - Strength(index)) * (alpha - (index * 100)) / 100

    End Function

    ''' <summary>
    ''' Builds the deck geometry, mesh level and temperatures, then strength factors, then mfisag
    ''' and mfihog by the method in prot. Of the ByRef arguments it writes top, mfisag and mfihog;
    ''' it also writes Deck.xcrit when a bar exists. hc is reused throughout as the scratch depth
    ''' passed to the temperature routines.
    ''' </summary>
    Public Sub EuroFireShallow(ByRef dd As String, ByRef Deckht As Single, ByRef trug As Single, _
                              ByRef bot As Single, ByRef ttx As Single, ByRef top As Single, ByRef det As PRISAVIA.ECFire.en_deck_detail, ByRef tdeck As Single, ByRef fr As Single, _
                              ByRef conc_type As Single, ByRef slabdepth As Single, ByRef mesh_area As Single, ByRef cover As Single, _
                              ByRef bardia As Single, ByRef barpos As Single, ByRef barpy As Single, _
                              ByRef meshpy As Single, ByRef fc As Single, _
                              ByRef deckpy As Single, ByRef prp As String, ByRef mfisag As Single, _
                              ByRef mfihog As Single, ByRef xoverd_hog As Single, ByRef xoverd_sag As Single)

        Dim Bi, Ti, xi, yi, Ti_long, Tcp, xu, hb, hc, Hi, yc, NAx As Single
        Dim pos, hd As Single
        Dim μ, a2, mti, insp, diff, inp As Single
        Dim Fbar0sum, Fmesh0, dci As Single
        Dim kpcump, kpcums, ni, mtrug, mtsag, limiting_stress As Double
        Dim Ai As Integer
        ' Later tests override earlier ones, so the fibre method gives 4 whatever the continuity.
        ' Other combinations, such as the UK NCCI method on a single span, keep −1: they get
        ' bar-only sagging and no hogging branch.
        Dim prot As Integer = -1
        If Fire.FireEuroMeth = en_FireEuroMeth.Eurocode_Standard_Method And Slab.continuity = en_SlabContinuity.scSingle Then prot = 1
        If Fire.FireEuroMeth = en_FireEuroMeth.Eurocode_Standard_Method And (Slab.continuity = en_SlabContinuity.scEnd Or Slab.continuity = en_SlabContinuity.scInternal) Then prot = 2
        If Fire.FireEuroMeth = en_FireEuroMeth.UK_NCCI_Method And (Slab.continuity = en_SlabContinuity.scEnd Or Slab.continuity = en_SlabContinuity.scInternal) Then prot = 3
        If Fire.FireEuroMeth = en_FireEuroMeth.Eurocode_Fibre_Method Then prot = 4

        Dim NoMesh As Double = FibreDetails.novoMesh
        Dim As_Mesh, fy_mesh, fu_mesh, strain_limi_Mesh, mpl_mesh_strain As Double


        ' mpl_mesh_strain, from linear fits in FibreDetails.novoMesh, is the tension multiplier in
        ' both fibre loops; for other methods it stays 0.
        If prot = 4 Then

            'Mesh Yeild and Ultimate Tensile Strength (MPa)
            As_Mesh = NoMesh * 0.0716 + 0.5995
            fy_mesh = 0.45 * As_Mesh

            fu_mesh = NoMesh * 0.0594 + 0.3899
            ' Euro Standard 1994-1.2 cl5.4.3
            strain_limi_Mesh = 0.37 * fu_mesh

            ' A 2/3 yield plus 1/3 strain-limit weighting.
            mpl_mesh_strain = 2 / 3 * fy_mesh + 1 / 3 * strain_limi_Mesh
        End If


        ' Branches that do not set a moment leave these zeros as the result.
        mfisag = 0

        mfihog = 0
        ' Because top + ttx = trug, the width-weighted temperatures below can divide by trug.
        top = trug - ttx 'top flange width (mm)
        ' Half the difference of flange widths is the horizontal run of each web, used for the web
        ' length by Pythagoras.
        hc = (top - bot) / 2

        'web rib length

        hb = Math.Sqrt(Deckht * Deckht + hc * hc)

        'centroid of deck (mm from soffit)
        yc = ((ttx * (Deckht - tdeck / 2)) + (hb * Deckht / 2) + (bot * tdeck / 2)) / (ttx + hb + bot)

        Ti = (trug - top) / 2

        Bi = bot / 2 ' Width of half bottom flange above centroid of bottom flange (m)


        Dim meshBar As Single = 0
        ' EN Calcs
        '------------------------------------------------------------------------

        If mesh_area = 98 Then
            ' Standard mesh areas map to a bar diameter, and pos = cover + diameter/2, e.g. area
            ' 142 with cover 20 gives 23. The F suffix makes the literals Single so exact equality
            ' with the Single mesh_area can succeed; a Double 83.8 would differ from the widened
            ' Single.
            meshBar = 5
        ElseIf mesh_area = 142 Then
            meshBar = 6
        ElseIf mesh_area = 193 Then
            meshBar = 7
        ElseIf mesh_area = 252 Then
            meshBar = 8
        ElseIf mesh_area = 393 Then
            meshBar = 10
        ElseIf mesh_area = 83.8F Then
            meshBar = 4
        ElseIf mesh_area = 147.2F Then
            meshBar = 5.3
        ElseIf mesh_area = 185.6F Then
            meshBar = 6
        ElseIf mesh_area = 207.9F Then
            meshBar = 6.3
        ElseIf mesh_area = 264.1F Then
            meshBar = 7.1
        ElseIf mesh_area = 294.7F Then
            meshBar = 7.5

        End If

        ' Areas not in the first table get their offset directly from the second; an area in
        ' neither leaves pos at 0.
        If meshBar <> 0 Then
            pos = cover + meshBar / 2
        Else
            If mesh_area = 284 Then
                pos = cover + 9
            ElseIf mesh_area = 386 Then
                pos = cover + 10.5
            ElseIf mesh_area = 504 Then
                pos = cover + 12
            ElseIf mesh_area = 786 Then
                pos = cover + 15
            ElseIf mesh_area = 167.6F Then
                pos = cover + 6
            ElseIf mesh_area = 294.4F Then
                pos = cover + 7.95
            ElseIf mesh_area = 371.2F Then
                pos = cover + 9
            ElseIf mesh_area = 415.8F Then
                pos = cover + 9.45
            ElseIf mesh_area = 528.2F Then
                pos = cover + 10.65
            ElseIf mesh_area = 589.4F Then
                pos = cover + 11.25

            End If
        End If

        ' Area of one bar, used by the sagging branches.
        Dim asp As Single = (bardia ^ 2) * 3.1415926 / 4

        Dim def As Single
        ' def is set only when prp is "n": the larger of the two deflections, capped at 30.
        ' Otherwise it stays 0, and every sagging lever below adds it.
        If prp = "n" Then
            def = Math.Min(Math.Max(CS.def, CS.defSuperPonding), 30)

        End If

        xu = slabdepth - Deckht - pos

        ' These become beta, tau and sigma for EuroFireTemp; Deck.h = 60, Deck.wtr = 130 and
        ' Slab.h = 250 make all three 1.
        kpcump = (60 / Deck.h) ^ (0.4)
        kpcums = (130 / Deck.wtr) ^ (0.3)

        ni = (250 / Slab.h) ^ (0.5)

        ' Bar Rebar Temperature
        Dim TCBar As Double = Double.NegativeInfinity
        ' Left at −∞ unless replaced; TCBar and σBar0 are only given real values, and only read,
        ' when Bar.dia is non-zero.
        Dim TCRoofS_Cen As Double = Double.NegativeInfinity
        Dim TCRoofL_Cen As Double = Double.NegativeInfinity
        Dim TCRoofS_Tip As Double = Double.NegativeInfinity
        ' Mesh level as the x passed to the temperature fits.
        hc = slabdepth - pos
        Call EuroFireTemp(det, kpcump, kpcums, ni, Deckht, hc, Fire.prd, TCRoofS_Cen, TCRoofL_Cen)
        ' Width-weighted mean of rib and cover temperature; e.g. top 100, ttx 50, rib 600, cover
        ' 300 gives (60000 + 15000)/150 = 500.
        Dim TCRoofS As Double = (TCRoofS_Cen * top + TCRoofL_Cen * ttx) / trug

        If Not Bar.dia = 0 Then
            TCBar = 0
            hc = Bar.yr
            'Reduced thickness factor (mm)
            Dim Rd_Num As Single = Deck.wtr / 2
            ' Rd_Denom becomes the web's angle from vertical, Atan of half |st − wtr − wcr| over
            ' Deck.h. Example: st 300, wtr 130, wcr 120, h 60 gives Atan(25/60), whose sine is
            ' 25/65.
            Dim Rd_Denom As Double = Double.NaN
            Rd_Denom = Math.Abs(Deck.st - Deck.wtr - Deck.wcr) / 2
            Rd_Denom = Math.Atan(Rd_Denom / Deck.h)
            ' IIf evaluates both branches, so Rd_Num/Tan(0) is still computed when the angle is 0;
            ' in Double that gives a non-finite value, not an exception, and the −9999 sentinel is
            ' chosen.
            Dim UnlimReduced As Double = IIf(Not Rd_Denom = 0, Rd_Num / Math.Tan(Rd_Denom), -9999)
            Dim Xrr As Double

            ' Continuing the example: UnlimReduced = 65/(25/60) = 156, and with Bar.yr = 30, Xrr =
            ' 186·25/65 ≈ 71.5.
            Xrr = IIf(UnlimReduced = -9999, Deck.wtr / 2, (hc + UnlimReduced) * Math.Sin(Rd_Denom))
            Dim OridDenom As Double = Deck.st - Deck.wcr
            ' The bar depth is capped by Xrr only when st − wcr ≥ wtr; the example gives min(30,
            ' 71.5) = 30.
            If (OridDenom >= Deck.wtr) Then

                hc = Math.Min(hc, Xrr) 'Revised reduced thickness factor (mm)

            End If
            ' Publishes the depth actually used to the shared Deck object before the bar
            ' temperature is found.
            Deck.xcrit = hc
            Call EuroFireBarTemp(det, ni, hc, Fire.prd, TCBar)
        End If


        'top flange to 50% h
        hc = 0
        ' The rib output at x = 0 becomes TCRoofS_Tip.
        Call EuroFireTemp(det, kpcump, kpcums, ni, Deckht, hc, Fire.prd, TCRoofS_Cen, TCRoofL_Cen)
        TCRoofS_Tip = TCRoofS_Cen

        'bottom flange - note fire shallow use h

        hc = Deck.h
        ' Only the cover output at x = Deck.h is kept; the rib output from this call is
        ' overwritten and not read.
        Call EuroFireTemp(det, kpcump, kpcums, ni, Deckht, hc, Fire.prd, TCRoofS_Cen, TCRoofL_Cen)
        TCRoofL_Cen = TCRoofL_Cen

        ' Int truncates, so Deck.st = 300 gives 3 ribs.
        Ai = Int(1000 / Deck.st) ' Number of ribs per metre width of Roof(ribs/m)
        mtrug = Ai * Deck.wcr * Deck.t ' area of bottom flange
        mtsag = Ai * Deck.wtr * Deck.t ' Area of 50% h
        ' Flange areas weight their own temperatures, and their combined area carries the mean of
        ' the two. Example with equal areas, 800 and 400: (800 + 400 + 2·600)/4 = 600.
        Dim TCRoofL As Double = (mtrug * TCRoofL_Cen + mtsag * TCRoofS_Tip + (mtrug + mtsag) * (TCRoofL_Cen + TCRoofS_Tip) / 2) / (2 * (mtrug + mtsag)) 'average temp - Roof, Steel

        ' Reinforcement Bars
        Dim σConcBar As Double = EuroBarStrength(TCRoofS)
        ' The mesh factor comes from the bar table at the width-averaged mesh temperature TCRoofS.
        Dim σdeck0 As Double = Double.NegativeInfinity
        Dim σBar0 As Double = Double.NegativeInfinity

        If Not Bar.dia = 0 Then σBar0 = EuroBarStrength(TCBar)
        ' Deck & Mesh Strength
        σdeck0 = EuroProfileStrength(TCRoofL)

        ' Fibre sagging: strips of thickness dci are added either to compression (NAiCp from the
        ' top) or to tension (hd from the soffit), whichever side carries less force. With all
        ' sums starting at zero, compression grows first. The loop stops when the zones meet, or
        ' when compression depth passes xoverd_sag times the effective depth.
        If prot = 4 Then
            Ti_long = (ttx + (2 * hb) + bot) * 1000 / trug * tdeck 'deck area (mm2/m)
            Tcp = Ti_long * deckpy * σdeck0 'deck tension (N/m)
            ' Bar force per rib spread to per-metre by 1000/trug.
            If Not Bar.dia = 0 Then Fbar0sum = barpy * σBar0 * asp * 1000 / trug Else Fbar0sum = 0

            Dim NAiCp, NAiNp, kci, kcis, hluu, mcis, mNAix, mNAiy, Fci, Fcp, Fct0sum, FMesh0sum, Sco, SMesh, mNAx, AFCp, Spp, ki As Double
            ' Fct0sum, FMesh0sum, Sco and SMesh are not set here; they start at VB's default 0,
            ' which the first balance test relies on.
            NAiCp = 0 : hd = 0 : NAx = 0 : ki = 0
            dci = 0.01

            While (True)
                If (hd <= Deckht) Then
                    ' Strip width at mid-height, linear from bot at the soffit to top at Deckht;
                    ' e.g. bot 40, top 100, Deckht 60, hd 30 gives about 70, and trug above the
                    ' deck.
                    Hi = bot + ((top - bot) / Deckht * (hd - dci / 2))
                Else
                    Hi = trug
                End If

                If (NAiCp > def + slabdepth - Deckht) Then

                    ' Compression strip width narrows the same way once NAiCp reaches the rib zone
                    ' below def + slabdepth − Deckht.
                    hluu = bot + ((top - bot) / Deckht * (def + slabdepth - NAiCp - dci / 2))

                Else
                    hluu = trug
                End If

                hc = hd
                Call EuroFireTemp(det, kpcump, kpcums, ni, Deckht, hc, Fire.prd, TCRoofS_Cen, TCRoofL_Cen)
                kci = TCRoofS_Cen
                kcis = TCRoofL_Cen


                ' The compression strip's temperature is taken at its height above the soffit.
                hc = slabdepth - NAiCp
                Call EuroFireTemp(det, kpcump, kpcums, ni, Deckht, hc, Fire.prd, TCRoofS_Cen, TCRoofL_Cen)
                mcis = TCRoofS_Cen 'fibre temp mesh point i
                mNAix = TCRoofL_Cen 'fibre temp top of concrete


                If hd < Deckht Then
                    ' Tension uses the tension table: within the rib the rib temperature alone,
                    ' above it the width-weighted mean.
                    limiting_stress = EuroConcTensionStrength(kci)

                Else
                    ' calculate NA temperature
                    TCRoofS_Tip = (kci * top + kcis * ttx) / trug
                    limiting_stress = EuroConcTensionStrength(TCRoofS_Tip)
                End If


                If NAiCp > slabdepth + def - Deckht Then
                    'if all the concrete is in panel
                    mNAiy = EuroConcStrength(mcis, Slab.type)
                Else
                    'calculate NA temperature
                    TCRoofL_Cen = (mcis * top + mNAix * ttx) / trug
                    mNAiy = EuroConcStrength(TCRoofL_Cen, Slab.type)
                End If

                ' Tension strip force uses mpl_mesh_strain times the tension factor; compression
                ' strip force uses fc times the compression factor.
                Fci = Hi * dci * mpl_mesh_strain * limiting_stress
                Fcp = hluu * dci * fc * mNAiy
                ' Adds to the tension side while compression exceeds total tension (concrete, deck
                ' and bar), else to compression, keeping the running first moments for both
                ' centroids.
                If FMesh0sum > Fct0sum + Tcp + Fbar0sum Then
                    hd = hd + dci
                    NAiCp = NAiCp
                    Fct0sum = Fct0sum + Fci * 1000 / trug
                    Sco = Sco + Fci * (hd - dci / 2) * 1000 / trug
                    If Fct0sum = 0 Then NAx = 0 Else NAx = Sco / Fct0sum 'centroid of concrete area
                Else
                    NAiCp = NAiCp + dci
                    hd = hd
                    FMesh0sum = FMesh0sum + Fcp * 1000 / trug
                    SMesh = SMesh + Fcp * (NAiCp - dci / 2) * 1000 / trug
                    If FMesh0sum = 0 Then mNAx = 0 Else mNAx = SMesh / FMesh0sum 'centroid of composite area
                End If
                If dci > slabdepth Then Exit While

                ' Combined depth of both zones; exceeding slabdepth + def means they have met.
                NAiNp = hd + NAiCp
                If NAiNp > slabdepth + def Then Exit While
                'distance from top of panel to centroid of concrete area
                AFCp = ((Fbar0sum * barpos) + (Tcp * yc) + (Fct0sum * NAx)) / (Fbar0sum + Tcp + Fct0sum)
                ' AFCp is the force-weighted tension centroid from the soffit: bar at barpos, deck
                ' at yc, concrete at NAx. Spp is its depth below the top including def.
                Spp = def + slabdepth - AFCp
                ' Compression depth is limited to xoverd_sag times that depth.
                If NAiCp > xoverd_sag * Spp Then Exit While
                ki = ki + 1
            End While


            ' Capacity uses the smaller side's force times the lever between centroids, scaled by
            ' 10⁻⁶.
            If FMesh0sum > Fct0sum + Tcp + Fbar0sum Then
                mfisag = (def + slabdepth - AFCp - mNAx) * (Fct0sum + Tcp + Fbar0sum) / 1000000
            Else
                mfisag = (def + slabdepth - AFCp - mNAx) * FMesh0sum / 1000000
            End If

        ElseIf prot = 3 Then
            ' NCCI sagging: mesh and deck tension against a rectangular block of depth μ, where
            ' force/fc/1000 gives depth, e.g. 300000/30/1000 = 10.
            Ti_long = (ttx + (2 * hb) + bot) * 1000 / trug * tdeck 'deck area (mm^2/m)
            Tcp = Ti_long * deckpy * σdeck0 'deck tension (N/m)

            ' Fmesh0 set here is also read by the prot 3 hogging branch below.
            Fmesh0 = meshpy * σConcBar * mesh_area 'mesh force (N/m)

            μ = (Fmesh0 + Tcp) / fc / 1000
            ' a2 scales only the mesh force; the loop makes at most two passes.
            a2 = 1

            For i As Integer = 1 To 2
                'lever for deck (taken as from top of panel)
                xi = slabdepth - μ / 2 - yc + def
                'lever for mesh
                yi = pos + def - μ / 2
                ' Mesh force after any reduction from the previous pass.
                mti = Fmesh0 * a2

                'ins = lever relative to neutral axis
                insp = ((Fmesh0 * (yi + μ / 2)) + (Tcp * (xi + μ / 2))) / (Fmesh0 + Tcp)
                ' insp is the force-weighted tension centroid depth. Example: μ 10, xoverd_sag
                ' 0.25, insp 30 gives limit 7.5, so a2 = 0.75 and μ becomes 7.5.
                If μ <= (xoverd_sag * insp) Then Exit For
                a2 = (xoverd_sag * insp) / μ
                μ = μ * a2
            Next
            'sagging moment
            mfisag = (mti * yi + Tcp * xi) / 1000000
        Else

            'Bar Tension
            If Not Bar.dia = 0 Then Fbar0sum = barpy * σBar0 * asp Else Fbar0sum = 0
            'mesh force (N/m)
            Fmesh0 = meshpy * σConcBar * mesh_area
            'from Bar NA position - to top of panel
            μ = Fbar0sum / fc / 1000
            ' For prot 1, 2 and −1 only the bar counts in sagging; Fmesh0 set above is read by the
            ' prot 2 hogging branch. xi is the bar's lever from the top plus def to the middle of
            ' a block of depth μ.
            xi = slabdepth - μ / 2 - barpos + def
            diff = Fbar0sum
            inp = xi + μ / 2 'lever relative to top of panel

            ' The block is limited to a quarter of inp; e.g. slabdepth 130, barpos 30, def 0 gives
            ' inp 100, so μ = 40 becomes 25, the force is scaled by 0.625 and xi becomes 87.5.
            If μ > (inp / 4) Then
                a2 = inp / 4 / μ
                μ = μ * a2
                diff = Fbar0sum * a2
                xi = slabdepth - μ / 2 - barpos + def
            End If
            'sagging moment
            mfisag = xi * diff * 1000 / trug / 1000000
        End If


        '------------------------------------------
        ' Hogging
        '------------------------------------------


        mfihog = 0
        ' Fibre hogging mirrors the sagging loop: compression grows from the soffit (hd,
        ' compression table, fc) and tension from the top (CtCp, mpl_mesh_strain times the tension
        ' table). vi and vc both start at 0, so the first strip goes to tension. Unlike sagging,
        ' the width test here has no def.
        If prot = 4 Then
            Dim CtCp, hluu, kdiCpiTci, kcidiCpiTci, kpciCpNp, kcCp, cidiCpiTci, Fci_diff, Fcp_diff, vi, vc, vp, cid, cie, kti As Double
            CtCp = 0 : hd = 0 : kdiCpiTci = 0 : kcidiCpiTci = 0 : kpciCpNp = 0 : kcCp = 0
            Fci_diff = 0 : vi = 0 : NAx = 0
            dci = 0.01
            While (True)
                If (hd <= Deckht) Then
                    Hi = bot + ((top - bot) / Deckht * (hd - dci / 2))
                Else
                    Hi = trug
                End If


                If (CtCp > slabdepth - Deckht) Then
                    hluu = bot + ((top - bot) / Deckht * (slabdepth - CtCp - dci / 2))
                Else
                    hluu = trug
                End If

                hc = hd
                Call EuroFireTemp(det, kpcump, kpcums, ni, Deckht, hc, Fire.prd, TCRoofS_Cen, TCRoofL_Cen)
                kdiCpiTci = TCRoofS_Cen 'fibre temp at point i
                kcidiCpiTci = TCRoofL_Cen
                hc = slabdepth - CtCp

                Call EuroFireTemp(det, kpcump, kpcums, ni, Deckht, hc, Fire.prd, TCRoofS_Cen, TCRoofL_Cen)
                kpciCpNp = TCRoofS_Cen 'fibre temp top of panel at point i
                kcCp = TCRoofL_Cen


                If (hd < Deckht) Then
                    limiting_stress = EuroConcStrength(kdiCpiTci, Slab.type)
                Else
                    ' calculate NA temperature
                    TCRoofS_Tip = (kdiCpiTci * top + kcidiCpiTci * ttx) / trug
                    limiting_stress = EuroConcStrength(TCRoofS_Tip, Slab.type)
                End If


                If (CtCp > slabdepth - Deckht) Then
                    'if all the concrete is in panel
                    cidiCpiTci = EuroConcTensionStrength(kpciCpNp)
                Else
                    'calculate NA temperature
                    TCRoofL_Cen = (kpciCpNp * top + kcCp * ttx) / trug
                    cidiCpiTci = EuroConcTensionStrength(TCRoofL_Cen)
                End If

                Fci_diff = Hi * dci * fc * limiting_stress
                Fcp_diff = hluu * dci * mpl_mesh_strain * cidiCpiTci


                ' Adds to compression while it is below tension, else to tension, tracking the
                ' centroids NAx from the soffit and cie from the top.
                If (vi < vc) Then
                    hd = hd + dci
                    CtCp = CtCp
                    vi = vi + Fci_diff * 1000 / trug
                    vp = vp + Fci_diff * (hd - dci / 2) * 1000 / trug
                    If vi = 0 Then NAx = 0 Else NAx = vp / vi
                Else
                    CtCp = CtCp + dci
                    hd = hd
                    vc = vc + Fcp_diff * 1000 / trug
                    cid = cid + Fcp_diff * (CtCp - dci / 2) * 1000 / trug
                    If vc = 0 Then cie = 0 Else cie = cid / vc

                End If
                If dci > slabdepth Then Exit While 'break
                Dim ciNpi, AFp As Double
                ciNpi = hd + CtCp
                'quit if all panel in compression
                If (ciNpi > slabdepth) Then Exit While
                'with centre of panel
                AFp = slabdepth - cie
                ' AFp is the tension centroid measured from the soffit; compression depth stops at
                ' 0.9·xoverd_hog of it.
                If (hd > (0.9 * xoverd_hog * AFp)) Then Exit While 'break
                kti = kti + 1
            End While


            ' Uses the smaller force, or vc when no compression strip was added, times the lever
            ' slabdepth − NAx − cie.
            If vi > vc Or vi = 0 Then
                mfihog = (slabdepth - NAx - cie) * vc / 1000000
            Else
                mfihog = (slabdepth - NAx - cie) * vi / 1000000
            End If

        ElseIf prot = 3 Or prot = 2 Then
            ' Compression strips of 0.1 grow from the soffit against Fmesh0 from the sagging
            ' branch. hd starts at 0 because neither the prot 2 nor the prot 3 sagging branch
            ' changes it. xi is the mesh height above the soffit.
            Dim a, c, d As Single
            xi = slabdepth - pos
            c = 0
            a = 0
            d = 0.1
            Dim Fci As Single

            Dim kci As Double = Double.NegativeInfinity

            While (True)
                hd = hd + d


                ' Depth limit, e.g. xi 100 and xoverd_hog 0.5 stop the strips at 45.
                If (hd > 0.9 * xoverd_hog * xi) Then Exit While 'break
                If (hd <= Deckht) Then
                    Hi = bot + ((top - bot) / Deckht * (hd - d / 2))
                Else
                    Hi = trug
                End If


                hc = hd
                Call EuroFireTemp(det, kpcump, kpcums, ni, Deckht, hc, Fire.prd, TCRoofS_Cen, TCRoofL_Cen)

                If hd < Deckht Then
                    kci = EuroConcStrength(TCRoofS_Cen, Slab.type)
                Else
                    TCRoofS_Tip = (TCRoofS_Cen * top + TCRoofL_Cen * ttx) / trug
                    kci = EuroConcStrength(TCRoofS_Tip, Slab.type)
                End If


                ' Strip force per metre accumulates in a; c holds its first moment about the mesh
                ' level.
                Fci = Hi * d * kci * fc
                a = a + Fci * 1000 / trug
                c = c + Fci * (slabdepth - pos - hd) * 1000 / trug
                ' Stops once concrete compression exceeds the mesh force.
                If (a > Fmesh0) Then Exit While
            End While


            '----------------------
            ' final moment Arm
            dci = c / a


            ' dci, now c/a, is the compression lever arm; the moment uses the smaller of a and
            ' Fmesh0.
            If (a > Fmesh0) Then
                mfihog = dci * Fmesh0 / 1000000
            Else
                mfihog = dci * a / 1000000
            End If
        End If


    End Sub
#End Region
End Module

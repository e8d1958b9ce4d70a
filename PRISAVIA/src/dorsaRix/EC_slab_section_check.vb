' Runs Eurocode-style resistance checks on a composite slab on profiled metal decking and turns
' each into a utilisation factor (action divided by resistance). The checks cover deck web shear,
' concrete shear with and without bars, longitudinal shear, punching, web crippling, and moment
' interaction with shear or with web crushing. Every method takes all its inputs as arguments and
' writes results through ByRef arguments, so no state is shared between calls. Most methods also
' append a labelled name/value trace to the caller's strix string, and some fill fields of a
' rslt_int record. The shear-moment interaction method calls the deck shear method first and
' reuses its resistance.
Namespace dorsaRix
''' <summary>
''' Declares no fields, so results reach the caller only through ByRef arguments and the strix
''' trace, and methods can be called in any order.
''' </summary>
Public Class EC_slab_section_check

    Public Sub EC_CS_slab_Moment_resist_Cross_section(ByVal gamma_M0 As Double _
          , ByVal Mk_sagging As Double _
          , ByVal Mk_hogging As Double _
          , ByVal MR_sagging As Double _
          , ByVal MR_hogging As Double _
          , ByRef UF As Double)

    End Sub

    ''' <summary>
    ''' Gets the shear buckling resistance of the deck webs per unit width. It works out a
    ''' slenderness lamda_w, then a buckling strength fbv, then V_bRd and the utilisation UF = VEd /
    ''' V_bRd. It appends a trace to strix and does not write to rslt_itm.
    ''' </summary>
    Public Sub EC_CS_slab_Shear_resist_Cross_section(ByVal hw As Double _
        , ByVal sw As Double _
        , ByVal trough_spacing As Double _
        , ByVal t As Double _
        , ByVal phi_deg As Double _
        , ByVal gamma_M0 As Double _
        , ByVal VEd As Double _
        , ByVal fyb As Double _
        , ByVal E As Double _
        , ByVal web_stiffening_type As PRISAVIA.lorvaraEurocodeTypes.slab.types.en_EC_metal_sheet_stiffening_at_support _
        , ByRef fbv As Double _
        , ByRef V_bRd As Double _
        , ByRef UF As Double _
        , ByRef strix As String _
        , ByRef rslt_itm As Types_base.rslt_int)

        ' Starts as NaN and is set only in the unstiffened branch.
        Dim lamda_w As Double = Double.NaN

        ' Cleared first, so a caller's old value never survives into the result.
        V_bRd = Double.NaN

        ' Shear buckling parameter lamda_w

        '   fbv calculation
        '   --------------
        Select Case web_stiffening_type
            Case lorvaraEurocodeTypes.slab.types.en_EC_metal_sheet_stiffening_at_support.web_without_stiffening
                ' Slenderness grows with the web-height-to-thickness ratio and with sqrt(fyb/E).
                ' Example: sw=100, t=1, fyb=350e6, E=210e9 gives sqrt(0.0016667)=0.0408, and
                ' 0.346*100*0.0408 = 1.41.
                lamda_w = 0.346 * sw / t * (Math.Sqrt(fyb / E))
                ' Three ranges of lamda_w. Up to 0.83 fbv is fixed at 0.58*fyb. Between 0.83 and
                ' 1.4 it falls as 1/lamda_w. From 1.4 up it falls as 1/lamda_w². The pieces nearly
                ' meet: 0.48/0.83 = 0.578 and 0.48/1.4 = 0.343 against 0.67/1.96 = 0.342. The
                ' example lamda_w of 1.41 gives fbv = 0.67/1.99*fyb = 0.336*fyb.
                If lamda_w <= 0.83 _
                    Then
                    fbv = 0.58 * fyb
                ElseIf lamda_w > 0.83 And lamda_w < 1.4 _
                    Then
                    fbv = 0.48 * fyb / lamda_w
                Else
                    fbv = 0.67 * fyb / (lamda_w ^ 2)
                End If

            ' No statement runs for the stiffened-web case, so fbv keeps whatever value the caller
            ' passed in, and V_bRd below is built from it.
            Case lorvaraEurocodeTypes.slab.types.en_EC_metal_sheet_stiffening_at_support.web_with_stiffening_at_support

        End Select


        '   VbRd
        '   ----
        Dim phi_rad As Double = phi_deg * Math.PI / 180

        ' Evaluated left to right: web shear force hw*t*fbv, divided by sin(phi) for the sloping
        ' web, divided by gamma_M0, times 2 for the two webs of a trough, then divided by
        ' trough_spacing to give a per-width value. With phi_deg = 90, sin is 1 and there is no
        ' slope correction.
        V_bRd = hw * t * fbv / Math.Sin(phi_rad) / gamma_M0 * 2 / trough_spacing

        ' If V_bRd is zero or NaN, UF becomes Infinity or NaN and is not trapped here.
        UF = VEd / V_bRd

        ' Adds to the caller's trace and never resets it, so the trace collects every check run on
        ' the same string. The phi line records the angle in radians, not the degrees that were
        ' passed in.
        strix = strix & "***  CS, deck shear resistance" & vbLf
        strix = strix & "trough_spacing            =" & trough_spacing & vbLf
        strix = strix & "hw                        =" & hw & vbLf
        strix = strix & "sw                        =" & sw & vbLf
        strix = strix & "t                         =" & t & vbLf
        strix = strix & "phi                       =" & phi_rad & vbLf
        strix = strix & "gamma_M0                  =" & gamma_M0 & vbLf
        strix = strix & "VEd                       =" & VEd & vbLf
        strix = strix & "fyb                       =" & fyb & vbLf
        strix = strix & "E                         =" & E & vbLf
        strix = strix & "web_stiffening_type       =" & web_stiffening_type & vbLf
        strix = strix & "fbv                       =" & fbv & vbLf
        strix = strix & "V_bRd                     =" & V_bRd & vbLf
        strix = strix & "UF                        =" & UF & vbLf

    End Sub


    ''' <summary>
    ''' Gets the concrete shear resistance per metre width without shear reinforcement, over the rib
    ''' width under the decking. The result is the larger of a minimum-concrete value and a value
    ''' driven by the tension steel ratio, plus deckPw. Intermediate values go to rslt_itm and the
    ''' trace goes to strix.
    ''' </summary>
    Public Sub EC_NS_slab_Shear_resist_Cross_section(ByVal deck_trough_width As Double _
                                                         , ByVal deck_trough_spacing As Double _
                                                         , ByVal dist_centroind_extreme_fibre As Double _
                                                         , ByVal Area_tensile_reinforcement As Double _
                                                         , ByVal gamma_c As Double _
                                                         , ByVal fck As Double _
                                                         , ByVal VEd As Double _
                                                         , ByRef V_Rdc As Double _
                                                         , ByRef UF As Double _
                                                         , ByRef strix As String _
                                                         , ByRef rslt_itm As Types_base.rslt_int _
                                                         , deckPw As Double)

        ' fck arrives in N/m² and is converted to MPa, so the empirical expressions below can use
        ' their usual MPa coefficients.
        Dim fck_MPa As Double = fck / 1000000
        ' Effective rib width in mm per metre of slab. Example: trough width 150 at spacing 300
        ' gives bw = 1000*150/300 = 500 mm.
        Dim bw As Double = 1000 * deck_trough_width / deck_trough_spacing
        Dim C_Rdc As Double
        Dim dp_mm As Double

        ' slab effctve depth in mm
        '  dp maybe different from dp for beams

        Select Case deckPw
            ' Select Case on a Double matches only an exact 0. With no deck contribution the
            ' coefficient is 0.18/gamma_c, otherwise 0.15/gamma_c; gamma_c = 1.5 gives 0.12 or
            ' 0.10.
            Case 0
                C_Rdc = 0.18 / gamma_c
            Case Else
                ' As per Eur judgement 12/03/2014
                C_Rdc = 0.15 / gamma_c
        End Select


        ' The distance arrives in metres; k and the stress formulas need mm.
        dp_mm = dist_centroind_extreme_fibre * 1000
        ' Size factor, capped at 2. At d = 100 mm it is 1 + 1.414 = 2.414, so it is capped to 2.
        ' At d = 250 mm it is 1 + 0.894 = 1.894.
        Dim k As Double = Math.Min(1 + (200 / dp_mm) ^ 0.5, 2)
        ' Minimum shear stress in MPa. Example: k = 2 and fck = 30 MPa give 0.035*2.828*5.477 =
        ' 0.542 MPa.
        Dim nu_min As Double = 0.035 * k ^ 1.5 * fck_MPa ^ 0.5
        ' MPa times mm times mm, so V_Rdc here is in N per metre width.
        V_Rdc = nu_min * bw * dp_mm  ' where only minimum of concrete is considered.


        '    NOTE This part should  be stressed tension dependent
        ' rho_l should be determined at ULS
        Dim rho_l As Double = Area_tensile_reinforcement * 1000000 / (bw * dp_mm)
        ' The steel area is converted from m² to mm² before division. The ratio is capped at 0.02,
        ' so extra steel beyond 2% adds no resistance.
        rho_l = Math.Min(rho_l, 0.02)

        ' With rho_l = 0.01 and fck = 30, (100*0.01*30)^(1/3) = 3.107; with C_Rdc = 0.12 and k = 2
        ' that is 0.746 MPa, above the 0.542 MPa minimum. The Max on the next line therefore keeps
        ' this value.
        Dim V_Rdc1 As Double = C_Rdc * k * (100 * rho_l * fck_MPa) ^ (1 / 3) * bw * dp_mm
        V_Rdc = Math.Max(V_Rdc, V_Rdc1)

        ' deckPw is added straight onto the concrete value, so it must be in the same units. A
        ' non-zero deckPw also changed C_Rdc above.
        V_Rdc += deckPw

        UF = VEd / V_Rdc

        ' Only the inputs to the resistance are stored here. V_Rdc and UF reach the caller through
        ' the ByRef arguments.
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.bw = bw
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.C_Rdc = C_Rdc
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.dp_mm = dp_mm
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.k = k
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.nu_min = nu_min
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.rho_l = rho_l

        strix = strix & "***  NS, slab shear resistance of cross-section" & vbLf
        strix = strix & "deck_trough_width     =" & deck_trough_width & vbLf
        strix = strix & "deck_trough_spacing   =" & deck_trough_spacing & vbLf
        strix = strix & "bw                    =" & bw & vbLf
        strix = strix & "C_Rdc                 =" & C_Rdc & vbLf
        strix = strix & "dist_cntr_extr.fibre  =" & dist_centroind_extreme_fibre & vbLf
        strix = strix & "k                     =" & k & vbLf
        strix = strix & "nu_min                =" & nu_min & vbLf
        strix = strix & "V_Rdc                 =" & V_Rdc & vbLf
        strix = strix & "Asl                   =" & Area_tensile_reinforcement * 1000000 & vbLf
        strix = strix & "rho_l                 =" & rho_l & vbLf
        strix = strix & "VEd                   =" & VEd & vbLf
        strix = strix & "UF                    =" & UF & vbLf



    End Sub

    ''' <summary>
    ''' Adds three separate shear contributions into one slab resistance per metre: concrete around
    ''' the rib bars, concrete with the top mesh over the crests, and the vertical share of the deck
    ''' webs' shear yield. Unlike the method above it writes no trace to strix; it only fills
    ''' rslt_itm.
    ''' </summary>
    Public Sub EC_NS_slab_Shear_resist_Cross_section_WithBars(ByVal deck_trough_width As Double _
                                                          , ByVal deck_trough_spacing As Double _
                                                          , ByVal deck_crest_width As Double _
                                                          , ByVal deck_h As Double _
                                                          , ByVal deck_thk As Double _
                                                          , ByVal deck_py As Double _
                                                          , ByVal slabDepth As Double _
                                                          , ByVal meshCover As Double _
                                                          , ByVal meshDia As Double _
                                                          , ByVal meshA As Double _
                                                          , ByVal bar_yp As Double _
                                                          , ByVal Ape_bar As Double _
                                                          , ByVal gamma_c As Double _
                                                          , ByVal fck As Double _
                                                          , ByVal VEd As Double _
                                                          , ByRef V_Rdc As Double _
                                                          , ByRef UF As Double _
                                                          , ByRef strix As String _
                                                          , ByRef rslt_itm As Types_base.rslt_int)


        Dim fck_MPa As Double = fck / 1000000
        Dim C_Rdc As Double
        Dim dp_mm As Double


        '   =====  BARS ================================================
        ' slab effctve depth in mm
        '  dp maybe different from dp for beams

        C_Rdc = 0.18 / gamma_c


        '    here dist_centroind_extreme_fibre = slabDepth - bar_yp
        dp_mm = slabDepth - bar_yp
        ' dp_mm, just above, uses slabDepth and bar_yp directly, so both must already be in mm.
        ' The trough opening (spacing minus crest) is scaled by bar_yp/deck_h, the fraction of
        ' deck height at the bar level. Example: spacing 300, crest 150, bar_yp 30, deck_h 60
        ' gives 1000/300*150*0.5 = 250 mm.
        Dim bw_bar As Double = 1000 / deck_trough_spacing * _
                            (deck_trough_spacing - deck_crest_width) * _
                            (bar_yp / deck_h)

        Dim k As Double = Math.Min(1 + (200 / dp_mm) ^ 0.5, 2)
        ' Ape_bar is divided without any unit conversion, so it must be in mm² per the same strip
        ' as bw_bar. The ratio is capped at 0.02 as in the plain method.
        Dim rho_l_ As Double = Math.Min(Ape_bar / (bw_bar * dp_mm), 0.02)
        Dim V_Rdc1 As Double = C_Rdc * k * (100 * rho_l_ * fck_MPa) ^ (1 / 3) * bw_bar * dp_mm

        Dim nu_min As Double = 0.035 * k ^ 1.5 * fck_MPa ^ 0.5
        ' As in the plain method, the minimum-stress value is used if it is larger.
        V_Rdc1 = Math.Max(V_Rdc1, nu_min * bw_bar * dp_mm)

        '   =====  PROFILE ================================================

        Dim Vlu As Double = Math.Sqrt((deck_h - deck_thk) ^ 2 _
                    + (0.5 * (deck_trough_spacing - deck_crest_width - deck_trough_width)) ^ 2) _
                        * deck_thk * deck_py / Math.Sqrt(3)

        ' Vlu, just above, is the sloping web length times thickness times deck_py/sqrt(3), i.e.
        ' its shear yield force. The length comes from the web's rise (deck_h - deck_thk) and half
        ' the horizontal run left after crest and trough. a is the web's angle from vertical in
        ' degrees. If the run is zero, the division gives +Infinity for a positive rise, Atan
        ' returns 90 and a becomes 0.
        Dim a As Double = 90 - 180 / Math.PI * Math.Atan(2 * (deck_h - deck_thk) / _
                                                         (deck_trough_spacing - deck_crest_width - deck_trough_width))
        ' 1000/spacing troughs per metre, two webs each, times the vertical component Vlu*cos(a).
        Dim VRd_p As Double = 1000 / deck_trough_spacing * 2 * Vlu * Math.Cos(a * Math.PI / 180)
        '   =====  MESH ================================================

        Dim dp_mm_mesh As Double = meshCover + meshDia / 2
        ' Despite its name, this holds a mesh steel quantity. meshA is scaled by the crest
        ' fraction of the width and divided by 1000, and it is used as the steel area in
        ' rho_l_mesh below.
        Dim bw_mesh As Double = 1000 / deck_trough_spacing * deck_crest_width * meshA / 1000  'mm
        Dim bw_mesh_c As Double = 1000 / deck_trough_spacing * deck_crest_width * (bar_yp / deck_h)  'mm

        Dim k_mesh As Double = Math.Min(1 + (200 / dp_mm_mesh) ^ 0.5, 2)
        ' The mesh steel ratio is capped at 0.02 like the bar ratio.
        Dim rho_l_mesh As Double = Math.Min(bw_mesh / (bw_mesh_c * dp_mm_mesh), 0.02)
        Dim V_Rdc_mesh As Double = C_Rdc * k_mesh * (100 * rho_l_mesh * fck_MPa) ^ (1 / 3) * bw_mesh_c * dp_mm_mesh

        Dim nu_min_mesh As Double = 0.035 * k_mesh ^ 1.5 * fck_MPa ^ 0.5
        V_Rdc_mesh = Math.Max(V_Rdc_mesh, nu_min_mesh * bw_mesh_c * dp_mm_mesh)

        '    =====  SLAB ================================================

        V_Rdc = V_Rdc1 + V_Rdc_mesh + VRd_p
        ' V_Rdc, just above, is the plain sum of bar, mesh and profile parts, with no cap and no
        ' minimum beyond each part's own.
        UF = VEd / V_Rdc

        ' The bar results go into the same fields the plain method fills, so either method's
        ' output reads the same way. The mesh and profile values go into their own fields.
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.bw = bw_bar
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.C_Rdc = C_Rdc
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.dp_mm = dp_mm
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.k = k
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.nu_min = nu_min
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.rho_l = rho_l_

        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.V_Rdc = V_Rdc1

        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.bw_mesh = bw_mesh_c
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.C_Rdc_mesh = C_Rdc
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.dp_mm_mesh = dp_mm_mesh
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.k_mesh = k_mesh
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.nu_min_mesh = nu_min_mesh
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.rho_l_mesh = rho_l_mesh
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.V_Rdc_mesh = V_Rdc_mesh

        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.Vlu = Vlu
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.a = a
        rslt_itm.EC_NS_slab_Shear_resist_Cross_section.VRd_p = VRd_p

    End Sub


    ''' <summary>
    ''' Computes two longitudinal shear resistances from an m-k style expression, one for each shear
    ''' span. Separately it computes a stud/sheet bearing value p_pbRd. That value is only stored in
    ''' rslt_itm and does not enter V_lRd1 or V_lRd2.
    ''' </summary>
    Public Sub EC_NS_slab_Longitudinal_shear(ByVal numShearCon As Integer _
                            , ByVal stud_use As Boolean _
                            , ByVal deck_hgh As Double _
                            , ByVal stud_dia As Double _
                            , ByVal width_trough_midhgh As Double _
                            , ByVal thk_sheet As Double _
                            , ByVal fypd As Double _
                            , ByVal fck As Double _
                            , ByVal fu_stud As Double _
                            , ByVal gamma_vs As Double _
                            , ByVal Ecm As Double _
                            , ByVal dp As Double _
                            , ByVal Mr As Double _
                            , ByVal Kr As Double _
                            , ByVal Ap As Double _
                            , ByVal shear_span_case1 As Double _
                            , ByVal shear_span_case2 As Double _
                            , ByRef V_lRd1 As Double _
                            , ByRef V_lRd2 As Double, ByRef rslt_itm As Types_base.rslt_int)

        ' dp is distance from neutral axis of concrete slab to centroid of reinforcement
        ' NOTE that ypp shoudl be provided from neutral axis location::not from gross centriud
        ' Kr is an empirical factor whose determination should be derived from push out testing or through calculation in accordance
        '   with EN 1994-1-2 Cl 5.4.5

        Dim nr As Integer = numShearCon

        ' Determin Shera force from studs
        Dim deck_depth As Double = deck_hgh
        Dim d_stud As Double = stud_dia
        ' Stud height is taken as deck depth plus two diameters, so hs_stud/deck_depth - 1 =
        ' 2*d_stud/deck_depth.
        Dim hs_stud As Double = deck_depth + 2 * d_stud
        Dim Lt As Double = width_trough_midhgh
        Dim minHt As Double = 1.1 * d_stud
        Dim maxHt As Double = 1.5 * minHt
        ' maxHt is always 1.5*minHt, so for any non-zero stud_dia the ratio is 1.5 and kt_pp =
        ' min(6, 2.5) = 2.5.
        Dim kt_pp As Double = Math.Min(6, 1 + maxHt / minHt)
        Dim t_sheet As Double = thk_sheet

        Dim p_pbRd As Double = 0
        ' Sheet bearing value: 2.5*1.1*d*t*fypd.
        Dim VlRk_metal As Double = kt_pp * minHt * t_sheet * fypd

        ' With no connectors or studs switched off, p_pbRd stays 0.
        If nr <> 0 And stud_use = True Then

            ' Reduction factor for studs in a trough. Example: Lt = 150, nr = 1, deck_depth = 60,
            ' d = 19 gives hs = 98, 0.7*150/60 = 1.75, times (98/60 - 1) = 0.633, so r1 = 1.11. No
            ' upper cap is applied.
            Dim r1 As Double = 0.7 * Lt / (Math.Sqrt(nr) * deck_depth) * (hs_stud / deck_depth - 1)

            ' Stud shank shear: 0.8*fu over the circular area pi*d²/4, divided by the partial
            ' factor.
            Dim p1_pbRd As Double = 0.8 * fu_stud * Math.PI * (d_stud ^ 2 / 4) / gamma_vs
            Dim alpha As Double
            If hs_stud / d_stud > 4 Then
                alpha = 1
            ElseIf hs_stud / d_stud >= 3 And hs_stud / d_stud <= 4 Then
                alpha = 0.2 * (hs_stud / d_stud + 1)
            End If

            ' Takes the lower of stud steel failure and concrete failure around the stud.
            p1_pbRd = Math.Min(p1_pbRd, 0.29 * alpha * (d_stud ^ 2) * Math.Sqrt(fck * Ecm) / gamma_vs)
            Dim Vlk_conc As Double = r1 * p1_pbRd

            ' The trough-reduced stud value and the sheet bearing value are compared, and the
            ' smaller one governs.
            p_pbRd = Math.Min(VlRk_metal, Vlk_conc)


        End If


        '   ===========================================

        '        LONGITUDINAL SHEAR   ==============================================

        Dim NRd As Double


        ' With NRd fixed at 1, it cancels in both expressions below, which reduce to
        ' dp/gamma_vs*(Mr*Ap/shear_span + Kr).
        NRd = 1  ' must add corretly an axial load



        ' (kN/m2 to N/m2) * mm2 = N/mm = kN/m


        V_lRd1 = NRd * dp / gamma_vs * (Mr * Ap / (NRd * shear_span_case1) + Kr)
        ' The two cases differ only in shear span: a longer span lowers the Mr term. Example: dp =
        ' 0.1, gamma_vs = 1.25, Mr*Ap = 0.1 and span 1 give 0.08*(0.1 + Kr).
        V_lRd2 = NRd * dp / gamma_vs * (Mr * Ap / (NRd * shear_span_case2) + Kr)

        ' Only the bearing value is recorded; the two resistances go back through the ByRef
        ' arguments.
        rslt_itm.EC_NS_slab_Longitudinal_shear.P_pbRd = p_pbRd

    End Sub

    ''' <summary>
    ''' Checks punching under a patch load in two ways and takes the smaller resistance. One limit
    ''' is a crushing stress on the loaded perimeter. The other is a concrete shear stress on a
    ''' wider control perimeter. Both use the concrete depth above the deck as the resisting depth,
    ''' and the trace is appended to strix.
    ''' </summary>
    Public Sub EC_NS_slab_Punching_shear(ByVal V_Ed As Double _
                     , ByVal deck_depth As Double _
                     , ByVal overall_slab_depth As Double _
                     , ByVal dist_centroind_extreme_fibre As Double _
                     , ByVal load_width1 As Double _
                     , ByVal load_width2 As Double _
                     , ByVal A_sly As Double _
                     , ByVal A_slz As Double _
                     , ByVal fck As Double _
                     , ByVal gamma_c As Double _
                     , ByRef V_Rd As Double _
                     , ByRef UF As Double _
                     , ByRef strix As String _
                     , ByRef rslt_itm As Types_base.rslt_int)


        ' the function checks punching shear for flexible patch load


        ' per metre strip of slab


        Dim nu As Double = 0.6 * (1 - fck / 250000000)

        ' fck is in N/m² here. Example: fck = 30e6 gives nu = 0.6*(1 - 0.12) = 0.528, and with
        ' gamma_c = 1.5, fcd = 20e6.
        Dim fcd As Double = fck / gamma_c

        ' Example continued: nu_Rdmax = 0.5*0.528*20e6 = 5.28e6 N/m².
        Dim nu_Rdmax As Double = 0.5 * nu * fcd

        Dim kkk As Double = 1
        Dim ShearA_conc As Double
        Dim ShearA_control As Double
        Dim d As Double
        Dim hf As Double

        ' Only the concrete above the deck profile is counted, and it is used as the resisting
        ' depth in both checks.
        hf = overall_slab_depth - deck_depth

        ' Perimeter of the loaded rectangle, so V_Rd1 = stress × perimeter × depth.
        ShearA_conc = 2 * (load_width1 + load_width2)
        Dim V_Rd1 As Double = nu_Rdmax * ShearA_conc * hf

        ' V_Ed2 calc
        ' ----------
        '  leave z load factor as 1
        d = hf * 1000

        ' d is hf in mm, with the same size-factor cap of 2 as the shear methods.
        kkk = Math.Min(1 + (200 / d) ^ 0.5, 2)


        Dim nu_min As Double

        '  overall_rho_l =  min( (rho_ly * rho_lz)^0.5, rhoLmax)

        Dim rho_ly As Double = A_sly / hf
        Dim rho_lz As Double = A_slz / hf
        ' Each steel area per metre is divided by the depth hf in metres to give a ratio. Their
        ' geometric mean is capped at 0.02.
        Dim overall_rho_l As Double = Math.Min((rho_ly * rho_lz) ^ 0.5, 0.02)

        ' C_Rdc =0.18 / gamma_c for beams
        Dim C_Rdc As Double = 0.18 / gamma_c


        ' nu_min stays in MPa and is traced that way, while nu_Rdc is converted to N/m² two lines
        ' down.
        nu_min = kkk ^ 1.5 * (fck / 1000000) ^ 0.5 * 0.035
        Dim nu_Rdc As Double = Math.Max(nu_min, C_Rdc * kkk *
                                               (100 * overall_rho_l * fck / 1000000) ^ (1 / 3))
        ' Scaled so it matches the N/m² units of nu_Rdmax and the metre lengths used below.
        nu_Rdc *= 1000000

        ' hc is depth of concrete above decking profile
        Dim hc As Double = hf
        Dim dp As Double = dist_centroind_extreme_fibre

        ' The control perimeter adds a quarter-circle spread of radius hc at each corner (2*pi*hc)
        ' and 4*(dp - hc) to the loaded perimeter. Example: widths 0.1 and 0.1, hc 0.06, dp 0.09
        ' give 0.4 + 0.377 + 0.12 = 0.897 m.
        ShearA_control = 2 * (load_width1 + load_width2) + 2 * Math.PI * hc + 4 * (dp - hc)

        Dim V_Rd2 As Double = nu_Rdc * ShearA_control * hf


        ' The lower of the crushing limit and the control-perimeter shear governs.
        V_Rd = Math.Min(V_Rd1 _
                        , V_Rd2)

        UF = V_Ed / V_Rd


        ' Stored areas are perimeter times hf, not bare perimeters.
        rslt_itm.EC_NS_slab_Punch_shear.nu_Rdmax = nu_Rdmax
        rslt_itm.EC_NS_slab_Punch_shear.ShearA_conc = ShearA_conc * hf
        rslt_itm.EC_NS_slab_Punch_shear.nu_Rdc = nu_Rdc
        rslt_itm.EC_NS_slab_Punch_shear.ShearA_control = ShearA_control * hf

        strix = strix & "***  NS, slab punching shear" & vbLf
        strix = strix & "fck                   =" & fck & vbLf
        strix = strix & "nu                    =" & nu & vbLf
        strix = strix & "gamma_c               =" & gamma_c & vbLf
        strix = strix & "fcd                   =" & fcd & vbLf
        strix = strix & "nu_Rdmax              =" & nu_Rdmax & vbLf

        ' The first lp line is the loaded perimeter and the later one is the control perimeter. d
        ' is printed as hf in metres.
        strix = strix & "lp                    =" & 2 * (load_width1 + load_width2) & vbLf

        strix = strix & "d                     =" & hf & vbLf
        strix = strix & "k                     =" & kkk & vbLf
        strix = strix & "nu_min                =" & nu_min & vbLf
        strix = strix & "A_sly                 =" & A_sly & vbLf
        strix = strix & "A_slz                 =" & A_slz & vbLf
        strix = strix & "rho_ly                =" & rho_ly & vbLf
        strix = strix & "rho_lz                =" & rho_lz & vbLf
        strix = strix & "rho_l                 =" & overall_rho_l & vbLf
        strix = strix & "C_Rdc                 =" & C_Rdc & vbLf
        strix = strix & "nu_Rdc                =" & nu_Rdc & vbLf
        strix = strix & "hc                    =" & hc & vbLf
        strix = strix & "dp                    =" & dp & vbLf
        strix = strix & "lp                    =" & ShearA_control & vbLf
        strix = strix & "V_Rd1                 =" & V_Rd1 & vbLf
        strix = strix & "V_Rd2                 =" & V_Rd2 & vbLf
        strix = strix & "UF                    =" & UF & vbLf


    End Sub

    '  added 03/03/2014
    Public Sub EC_CS_slab_crushing_crippling_buckling_resist_Cross_section(ByVal F_Ed As Double _
                                                                       , ByVal V_Ed1 As Double _
                                                                       , ByVal V_Ed2 As Double _
                                                                       , ByVal r As Double _
                                                                       , ByVal t As Double _
                                                                       , ByVal st As Double _
                                                                       , ByVal c As Double _
                                                                       , ByVal gamma_M1 As Double _
                                                                       , ByVal nospans As Integer _
                                                                       , ByVal coeff As Double _
                                                                       , ByRef Pw As Double _
                                                                       , ByVal hw As Double _
                                                                       , ByVal phi As Double _
                                                                       , ByVal ss As Double _
                                                                       , ByVal fyb As Double _
                                                                       , ByVal E As Double _
                                                                       , ByRef R_wRd_calc As Double _
                                                                       , ByRef Rw_Rd_test As Double _
                                                                       , ByRef fail As Boolean _
                                                                       , ByRef fail_reason As String _
                                                                       , ByRef UF_calc As Double _
                                                                       , ByRef UF_test As Double _
                                                                       , ByRef strix As String)

        ' Set to the passing message first and overwritten only if the geometry limits fail.
        fail_reason = "Limits have been met, OK."

        Dim c_lim As Object = 0.04
        Dim phi_rad As Double = phi * Math.PI / 180 '  for some small justifaction

        Dim mySC As New PRISAVIA.lorvaraEurocodeSupportCalcs.lorvara_cls_utils

        Dim l_a As Double = Double.NaN
        Dim S2_3 As Double = Double.NaN
        Dim beta_v As Double = Double.NaN
        Dim kF As Double = Double.NaN

        ' beta_v = ||V1| - |V2||/(|V1| + |V2|), which lies between 0 and 1. Example: 10 and 6 give
        ' 4/16 = 0.25. If both shears are zero it is NaN. Every comparison with NaN is false, so
        ' that case goes to the interpolation branch.
        beta_v = Math.Max(Math.Abs(V_Ed1), Math.Abs(V_Ed2)) - _
                            Math.Min(Math.Abs(V_Ed1), Math.Abs(V_Ed2))

        beta_v /= (Math.Abs(V_Ed1) + Math.Abs(V_Ed2))

        ' A single span uses the lower coefficient and a fixed bearing length. Otherwise l_a
        ' follows beta_v: ss up to 0.2, 0.01 from 0.3, and for values between, the helper is given
        ' the points (0.2, ss) and (0.3, 0.01) and writes into l_a.
        If nospans = 1 Then
            S2_3 = 0.075
            kF = 0.5
            l_a = 0.01  ' per test programme
        Else
            S2_3 = 0.15
            kF = 1

            If beta_v <= 0.2 Then
                l_a = ss
            ElseIf beta_v >= 0.3 Then
                l_a = 0.01
            Else
                mySC.SimpleInterpolation(beta_v, {0.2, 0.3}, {ss, 0.01}, l_a)
            End If
        End If


        'EXPERIMENTAL
        'RATIOS SHEARR - MOMENT
        '==============================
        Dim ratio_moment_shear As Double = 2 / st

        ' Sentinel meaning no test value. Pw and coeff are each treated as absent when NaN, -999
        ' or 0, with a direct Pw taking priority over coeff.
        Rw_Rd_test = -99999

        ' from test programme
        If Not (Double.IsNaN(Pw) Or Pw = -999 Or Pw = 0) Then
            Rw_Rd_test = Pw
        ElseIf Not (Double.IsNaN(coeff) Or coeff = -999 Or coeff = 0) Then
            Rw_Rd_test = coeff * (0.5 + Math.Sqrt(0.02 * l_a / t)) / gamma_M1
        End If


        ' Reset to 0 so a failed limit check leaves a zero calculated resistance. fail is only
        ' ever set True here, so when the limits pass it keeps the caller's value.
        R_wRd_calc = 0
        If r / t > 10 Or c < c_lim Or hw / t > 200 * Math.Sin(phi_rad) Or phi < 45 Or phi > 90 Then
            fail = True
            fail_reason = "Limits required by 6.1.7.3 of EC 1993-1-3 have not been met."
        Else
            ' Example factors: phi = 90 gives 2.4 + 1 = 3.4. r/t = 4 gives 1 - 0.2 = 0.8. The
            ' single-span coefficient is half the multi-span one.
            R_wRd_calc = S2_3 * t ^ 2 * Math.Sqrt(fyb * E) * (1 - 0.1 * Math.Sqrt(r / t)) _
                            * (0.5 + Math.Sqrt(0.02 * l_a / t)) * (2.4 + (phi / 90) ^ 2) / gamma_M1


            '  the line below assumes overall slab depth, d
            '  Again, a situation where there is unknown rotational restaint
            R_wRd_calc = R_wRd_calc * ratio_moment_shear

        End If
        ' Without a test value, the calculated resistance is written back to the caller through
        ' Pw.
        If Rw_Rd_test = -99999 Or Double.IsNaN(Rw_Rd_test) Then Pw = R_wRd_calc

        ' When the limits failed, R_wRd_calc is 0, so UF_calc is Infinity for positive F_Ed.
        ' UF_test is only assigned when a test value exists; otherwise it keeps the caller's
        ' value.
        UF_calc = F_Ed / R_wRd_calc
        If Not (Rw_Rd_test = -99999) Then UF_test = F_Ed / Rw_Rd_test


        strix = strix & "***  CS, slab crushing, crippling and buckling resistance of cross section " & vbLf
        strix = strix & "fail_r                =" & fail_reason & vbLf
        strix = strix & "l_a                   =" & l_a & vbLf
        strix = strix & "beta_V                =" & beta_v & vbLf
        strix = strix & "R_wRd_test            =" & Rw_Rd_test & vbLf
        strix = strix & "R_wRd_calc            =" & R_wRd_calc & vbLf
        strix = strix & "t                     =" & t & vbLf
        strix = strix & "fyb                   =" & fyb & vbLf
        strix = strix & "E                     =" & E & vbLf
        strix = strix & "r                     =" & r & vbLf
        strix = strix & "phi                   =" & phi & vbLf
        strix = strix & "gamma_M1              =" & gamma_M1 & vbLf
        strix = strix & "V_Ed1                 =" & V_Ed1 & vbLf
        strix = strix & "V_Ed2                 =" & V_Ed2 & vbLf
        strix = strix & "UF_calc               =" & UF_calc & vbLf
        strix = strix & "UF_test               =" & UF_test & vbLf


    End Sub



    '  added 03/03/2014
    Public Sub EC_CS_slab_Shear_Moment_Interaction(ByVal hw As Double _
                                        , ByVal sw As Double _
                                        , ByVal t As Double _
                                        , ByVal phi As Double _
                                        , ByVal gamma_M0 As Double _
                                        , ByVal fyb As Double _
                                        , ByVal E As Double _
                                        , ByVal web_stiffening_type As PRISAVIA.lorvaraEurocodeTypes.slab.types.en_EC_metal_sheet_stiffening_at_support _
                                        , ByVal trough_spacing As Double _
                                        , ByVal VEd As Double _
                                        , ByVal MyEd As Double _
                                        , ByVal My_Rd As Double _
                                        , ByVal M_fRd As Double _
                                        , ByVal M_plRd As Double _
                                        , ByRef V_bRd As Double _
                                        , ByRef UF As Double _
                                        , ByRef FAILREASON As String _
                                        , ByRef strix As String)


        ' Passed into the UF slot of the shear method below, so after the call it holds VEd /
        ' V_bRd, not a slenderness.
        Dim lamda_w As Double = Double.NaN
        Dim fbv As Double = Double.NaN
        Dim Vw_Rd As Double

        ' A throwaway record; its contents are discarded when this method returns.
        Dim rslt_itm As New Types_base.rslt_int

        ' Computes V_bRd and appends the full shear trace to strix before this method's own block.
        ' fbv starts as NaN here, so the stiffened-web case yields NaN. With NaN, the > 0.5 test
        ' fails and the low-shear branch runs.
        EC_CS_slab_Shear_resist_Cross_section(hw _
                         , sw _
                         , trough_spacing _
                         , t _
                         , phi _
                         , gamma_M0 _
                         , VEd _
                         , fyb _
                         , E _
                         , web_stiffening_type _
                         , fbv _
                         , V_bRd _
                         , lamda_w _
                         , strix _
                         , rslt_itm)

        Vw_Rd = V_bRd

        ' If V_Ed > 0.5 so  minimum requirement
        '  following is permitted for Vw_Ed <= Vw_Rd

        If lamda_w > 0.5 Then
            Dim a As Double
            Dim b As Double
            Dim c As Double

            a = MyEd / My_Rd
            b = 1 - M_fRd / M_plRd
            c = 2 * VEd / Vw_Rd - 1

            ' Example: MyEd/My_Rd = 0.6, M_fRd/M_plRd = 0.7 and VEd/Vw_Rd = 0.75 give c = 0.5 and
            ' UF = 0.6 + 0.3*0.25 = 0.675.
            UF = a + b * c ^ 2

        Else
            ' FAILREASON is set only on this branch; when the interaction is computed it keeps the
            ' caller's value.
            UF = 0
            FAILREASON = "Low shear. Check not required."
        End If

        strix = strix & "***  CS, slab Shear Moment Interaction" & vbLf
        strix = strix & "fbv                   =" & fbv & vbLf

        strix = strix & "Vw_Rd                 =" & Vw_Rd & vbLf

        strix = strix & "MyEd                  =" & MyEd & vbLf
        strix = strix & "My_Rd                 =" & My_Rd & vbLf
        strix = strix & "VEd                   =" & VEd & vbLf
        strix = strix & "Vw_Rd                 =" & Vw_Rd & vbLf


        strix = strix & "UF                    =" & UF & vbLf


    End Sub


    ''' <summary>
    ''' Combines hogging moment with support reaction for two load cases and reports the worse one.
    ''' The default path uses a linear sum divided by web_crushing_uf. The alternate path first
    ''' reduces the moment capacity according to how heavily the web is loaded. UF_R_Case and CS_MrN
    ''' outputs are written only on the alternate path.
    ''' </summary>
    Public Sub EC_CS_slab_Web_Crushing_and_Moment_Interaction _
         (ByVal M_Ed_case1 As Double _
        , ByVal F_Ed_case1 As Double _
        , ByVal M_Ed_case2 As Double _
        , ByVal F_Ed_case2 As Double _
        , ByVal M_cRd As Double _
        , ByVal R_wRd As Double _
        , ByRef UF As Double _
        , ByRef UF1 As Double _
        , ByRef UF2 As Double _
        , ByRef UF_R_Case1 As Double, ByRef UF_R_Case2 As Double _
        , ByRef strix As String _
        , ByRef CS_MrN_Case1 As Double _
        , ByRef CS_MrN_Case2 As Double _
        , Optional ByVal alternate_version As Boolean = False _
        , Optional ByVal MP_lowerLimit As Double = -1 _
        , Optional ByVal Interaction_limit As Double = -1 _
        , Optional ByVal RP_factor As Double = -1 _
        , Optional ByVal web_crushing_uf As Double = 1.25 _
        )


        '  If UF_R_Case <= 0.5, the reduction uf is ignored.
        '   CS_M_RdN is reduced if > 0.5 So at 1 CS9MrN = 0.25 M_cRd
        '   Otherwise CS_M_RdN =  M_cRd


        If alternate_version Then
            ' additional parameters required
            UF_R_Case1 = F_Ed_case1 / R_wRd

            ' The optional limits default to -1, so the alternate path needs real values from the
            ' caller. Example: Interaction_limit = 1.25, RP_factor = 1 and UF_R = 0.8 give (1.25 -
            ' 0.8)*M_cRd = 0.45*M_cRd. The Max stops the capacity going negative.
            If UF_R_Case1 > MP_lowerLimit Then
                CS_MrN_Case1 = Math.Max((Interaction_limit - RP_factor * UF_R_Case1) * M_cRd, 0)
            Else
                CS_MrN_Case1 = M_cRd
            End If

            UF_R_Case2 = F_Ed_case2 / R_wRd

            If UF_R_Case2 > MP_lowerLimit Then
                CS_MrN_Case2 = Math.Max((Interaction_limit - RP_factor * UF_R_Case2) * M_cRd, 0)
            Else
                CS_MrN_Case2 = M_cRd
            End If

            ' A capacity reduced to zero gives UF 0 here rather than a division by zero.
            If CS_MrN_Case1 = 0 Then
                UF1 = 0
            Else
                UF1 = M_Ed_case1 / CS_MrN_Case1
            End If

            If CS_MrN_Case2 = 0 Then
                UF2 = 0
            Else
                UF2 = M_Ed_case2 / CS_MrN_Case2
            End If


            UF = Math.Max(UF1, UF2)

        Else

            ' Example: M/M_cRd = 0.8 and F/R_wRd = 0.6 give 1.4/1.25 = 1.12.
            UF1 = (M_Ed_case1 / M_cRd + F_Ed_case1 / R_wRd) / web_crushing_uf
            UF2 = (M_Ed_case2 / M_cRd + F_Ed_case2 / R_wRd) / web_crushing_uf

            UF = Math.Max(UF1, UF2)

        End If
        '    4.7.10.4



        strix = strix & "***  CS, web crushing and moment interaction" & vbLf
        ' Only case 1's force and the shared resistances are traced. Case 2's force does not
        ' appear.
        strix = strix & "MP_lowerLimit         =" & MP_lowerLimit & vbLf
        strix = strix & "M_Ed_case1            =" & M_Ed_case1 & vbLf
        strix = strix & "M_cRd                 =" & M_cRd & vbLf
        strix = strix & "F_Ed_case1            =" & F_Ed_case1 & vbLf
        strix = strix & "R_wRd                 =" & R_wRd & vbLf
        strix = strix & "M_Ed_case2            =" & M_Ed_case2 & vbLf
        strix = strix & "R_wRd                 =" & R_wRd & vbLf
        strix = strix & "UF1                   =" & UF1 & vbLf
        strix = strix & "UF2                   =" & UF2 & vbLf
        strix = strix & "UF                    =" & UF & vbLf


    End Sub

    Public Sub EC_SLS_slab_interaction_at_internal_support(ByVal M_EdSLS_case1 As Double _
                                                            , ByVal F_EdSLS_case1 As Double _
                                                            , ByVal M_EdSLS_case2 As Double _
                                                            , ByVal F_EdSLS_case2 As Double _
                                                            , ByVal M_cRd As Double _
                                                            , ByVal R_wRd As Double _
                                                            , ByRef UF As Double _
                                                            , ByRef UF1 As Double _
                                                            , ByRef UF2 As Double _
                                                            , ByRef strix As String _
                                                            , Optional ByVal web_crushing_uf As Double = 1.25)


        '    4.7.10.4  UNITY CHECK TAKEN FROM 4.7.10.4.1(2)P


        UF1 = (M_EdSLS_case1 / M_cRd + F_EdSLS_case1 / R_wRd) / (0.9 * web_crushing_uf)
        ' Same sum as the ULS form but divided by 0.9*web_crushing_uf, which is 1.125 by default.
        ' Example: 1.4/1.125 = 1.244.
        UF2 = (M_EdSLS_case2 / M_cRd + F_EdSLS_case2 / R_wRd) / (0.9 * web_crushing_uf)

        ' The worse of the two load cases governs.
        UF = Math.Max(UF1, UF2)


        strix = strix & "***  SLS slab interaction at internal support" & vbLf
        strix = strix & "M_EdSLS_case          =" & M_EdSLS_case1 & vbLf
        strix = strix & "F_EdSLS_case1         =" & F_EdSLS_case1 & vbLf
        strix = strix & "M_EdSLS_case2         =" & M_EdSLS_case2 & vbLf
        strix = strix & "M_cRd2                =" & M_cRd & vbLf
        strix = strix & "R_wRd                 =" & R_wRd & vbLf
        strix = strix & "UF                    =" & UF & vbLf
        strix = strix & "UF1                   =" & UF1 & vbLf
        strix = strix & "UF2                   =" & UF2 & vbLf
    End Sub

End Class
End Namespace

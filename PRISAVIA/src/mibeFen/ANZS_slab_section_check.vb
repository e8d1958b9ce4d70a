' Runs the strength and serviceability checks for a composite slab on profiled steel deck. Each
' Sub takes geometry, material strengths and design actions as arguments, computes a resistance
' and a utilisation factor (action divided by resistance), and returns them through ByRef
' parameters. Most Subs also append a block of "name = value" lines to the strix report text, and
' several copy intermediate values into rslt_itm for later output. The concrete checks pick
' Australian or New Zealand formulas from curProject.iLocale; any other locale leaves their
' outputs as they were passed in. EC_CS_slab_Shear_Moment_Interaction calls the deck shear check
' and builds on its result, while the web-crushing interaction Subs take the web resistance R_wRd
' as an input rather than computing it.
Namespace mibeFen
''' <summary>
''' Declares no fields of its own. Besides their arguments, the Subs read only the shared values
''' curProject, Slab, Deck and modGLB.
''' </summary>
Public Class ANZS_slab_section_check


    Sub EC_CS_slab_Moment_resist_Cross_section(ByVal gamma_M0 As Double, ByVal Mk_sagging As Double, ByVal Mk_hogging As Double, _
                                               ByVal MR_sagging As Double, ByVal MR_hogging As Double, ByRef UF As Double)


    End Sub


    ''' <summary>
    ''' Works out the shear buckling resistance of the deck webs per unit width. It returns Vv (one
    ''' web's resistance), V_bRd (design resistance per width) and UF = VEd / V_bRd, and appends its
    ''' inputs and results to strix. rslt_itm is not written here. sw is only printed to the report.
    ''' </summary>
    Sub EC_CS_slab_Shear_resist_Cross_section(ByVal hw As Double, _
                                              ByVal sw As Double, _
                                              ByVal trough_spacing As Double, _
                                              ByVal t As Double, _
                                              ByVal phi_deg As Double, _
                                              ByVal phi_v As Double, _
                                              ByVal VEd As Double, _
                                              ByVal fyb As Double, _
                                              ByVal E As Double, _
                                              ByVal web_stiffening_type As PRISAVIA.lorvaraANZSTypes.slab.types.en_EC_metal_sheet_stiffening_at_support, _
                                              ByRef Vv As Double, _
                                              ByRef V_bRd As Double, _
                                              ByRef UF As Double, _
                                              ByRef strix As String, _
                                              ByRef rslt_itm As Types_base.rslt_int)

        ' The shear buckling coefficient stays fixed at 5.34 and is not derived from the web
        ' geometry. The slenderness limit sqrt(E*kv/fyb) below uses it.
        Dim kv As Double = 5.34      'TAU_cr = kv*E/12(1m..m2) * t^2/sw^2 Blower - From EC3 1-5 Table 5-1
        'begin - assume uniform stress (constant gradient) so ksig = 4

        '.......................................................................................
        'shear buckling resistance of a unstiffened web 
        'EC3 1-5 5.2

        V_bRd = Double.NaN

        ' Converts the web angle from degrees to radians for Math.Sin.
        Dim phi As Double = phi_deg * Math.PI / 180

        ' The sloping web length is its vertical height divided by sin(phi). For example, hw =
        ' 0.05 at 60 degrees gives d = 0.05 / 0.866 = 0.0577.
        Dim d As Double = hw / Math.Sin(phi)

        ' Vv is assigned only in the unstiffened branch. For the stiffened case, Vv keeps whatever
        ' value the caller passed in.
        Select Case web_stiffening_type
            Case PRISAVIA.lorvaraANZSTypes.slab.types.en_EC_metal_sheet_stiffening_at_support.web_without_stiffening
                ' Three regimes are chosen by web slenderness d/t against lambda = sqrt(E*kv/fyb).
                ' With E = 200e9 and fyb = 550e6, lambda = sqrt(1941.8) = 44.1 and the upper bound
                ' is 1.415 * 44.1 = 62.4. A web with d/t = 57.7 therefore takes the middle
                ' formula.
                If d / t <= Math.Sqrt(E * kv / fyb) Then
                    ' Stocky webs yield before buckling. In this regime Vv depends only on
                    ' strength and hw*t, not on slenderness.
                    Vv = 0.64 * fyb * hw * t
                ElseIf d / t > Math.Sqrt(E * kv / fyb) And d / t <= 1.415 * Math.Sqrt(E * kv / fyb) Then
                    'EC4 equation 5.12 has sqrt(E*kv*fyb)
                    Vv = 0.64 * Math.Sqrt(E * kv * fyb) * t ^ 2
                Else
                    ' Slender webs beyond 1.415*lambda use the elastic formula, in which Vv falls
                    ' as 1/d.
                    Vv = 0.905 * E * kv * t ^ 3 / d
                End If
            Case PRISAVIA.lorvaraANZSTypes.slab.types.en_EC_metal_sheet_stiffening_at_support.web_with_stiffening_at_support
        End Select

        ' Turns one web's Vv into resistance per unit width. There are 2 webs per trough, and 1 /
        ' trough_spacing troughs per unit width, all factored by phi_v. For example,
        ' trough_spacing = 0.3 gives 6.67 * phi_v * Vv.
        V_bRd = phi_v * Vv * 2 / trough_spacing 'resistance to bending moment and shear force - not sure about this factor of 2 because of having 2 webs

        ' If V_bRd is zero, for instance with phi_v = 0, this division gives infinity or NaN
        ' rather than an exception, because the values are Doubles.
        UF = VEd / V_bRd

        ' The report text is built by concatenation, so strix must already hold the caller's
        ' earlier text. A Nothing string is treated as empty by &.
        strix += "***  CS, deck shear resistance" & vbLf

        strix += "trough_spacing            =" & trough_spacing & vbLf
        strix += "hw                        =" & hw & vbLf
        strix += "sw                        =" & sw & vbLf
        strix += "t                         =" & t & vbLf
        strix += "phi                       =" & phi & vbLf
        strix += "phi_v                     =" & phi_v & vbLf
        strix += "VEd                       =" & VEd & vbLf
        strix += "fyb                       =" & fyb & vbLf
        strix += "E                         =" & E & vbLf
        strix += "web_stiffening_type       =" & web_stiffening_type & vbLf
        strix += "Vv                        =" & Vv & vbLf
        strix += "V_bRd                     =" & V_bRd & vbLf
        strix += "UF                        =" & UF & vbLf

    End Sub

    ''' <summary>
    ''' Gives the concrete vertical shear resistance of the slab per unit width, adds the deck's own
    ''' contribution deckPw, and returns UF = VEd / V_Rdc. It also records bw, dp_mm and, for New
    ''' Zealand, the reinforcement ratio in rslt_itm.
    ''' </summary>
    Sub EC_NS_slab_Shear_resist_Cross_section(ByVal deck_trough_width As Double, _
                                              ByVal deck_trough_spacing As Double, _
                                              ByVal dist_centroind_extreme_fibre As Double, _
                                              ByVal Area_tensile_reinforcement As Double, _
                                              ByVal fck As Double, _
                                              ByVal VEd As Double, _
                                              ByRef V_Rdc As Double, _
                                              ByRef UF As Double, _
                                              ByRef strix As String, _
                                              ByRef rslt_itm As Types_base.rslt_int, _
                                              ByVal deckPw As Double)

        ' Only Australia and New Zealand are handled. For other locale values, V_Rdc, UF, rslt_itm
        ' and strix stay untouched.
        Select Case curProject.iLocale        'slightly different reinforcement provisions between AS3600`9 and AS/NZS3600
            Case en_locale.L07_Australia
                ' fck arrives in Pa, and dividing by 10^6 gives MPa for the square-root strength
                ' terms. For example, 32e6 becomes 32, and sqrt gives 5.66.
                Dim fck_eff As Double = fck / 10 ^ 6        'effective f'c, Mpa
                ' bw is the share of each metre taken by trough concrete. A trough width of 0.15
                ' at 0.3 spacing gives 500.
                Dim bw As Double = 1000 * deck_trough_width / deck_trough_spacing             'width of web in trough, divided by effective width in mm/m
                Dim dp As Double = dist_centroind_extreme_fibre  ' conservatively uses HD and ignores the depth of concrete Hc
                Dim dp_mm As Double = dp * 1000
                ' dv is the larger of 0.9*dp_mm and 0.72*Slab.h. With dp_mm = 100, the first term
                ' is 90, so any Slab.h above 125 governs.
                Dim dv As Double = Math.Max(0.9 * dp_mm, 0.72 * Slab.h)
                ' The size factor is capped at 0.1. 200 / (1000 + 1.3*dv) only drops below 0.1
                ' once dv exceeds about 769, so for smaller dv the factor is 0.1 exactly.
                Dim k_size As Double = Math.Min(200 / (1000 + 1.3 * dv), 0.1)
                ' sqrt(f'c) is capped at 8, so strengths above 64 MPa add no resistance here.
                V_Rdc = k_size * bw * dv * Math.Min(Math.Sqrt(fck_eff), 8)

                ' deckPw is added as an independent resistance. UF below therefore measures the
                ' combined concrete-plus-deck capacity.
                V_Rdc = V_Rdc + deckPw 'shear resistance calculated only for deck without accounting for concrete

                UF = VEd / V_Rdc

                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.bw = bw        'width of concrete per trough (one rib?)
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.dp_mm = dp_mm


                strix += "***  NS, slab shear resistance of cross-section" & vbLf
                strix += "deck_trough_width     =" & deck_trough_width & vbLf
                strix += "deck_trough_spacing   =" & deck_trough_spacing & vbLf
                strix += "bw                    =" & bw & vbLf
                strix += "dist_cntr_extr.fibre  =" & dist_centroind_extreme_fibre & vbLf
                strix += "V_Rdc                 =" & V_Rdc & vbLf
                strix += "VEd                   =" & VEd & vbLf
                strix += "UF                    =" & UF & vbLf

            Case en_locale.L02_NewZealand
                ' New Zealand caps f'c at 50 MPa before taking its square root. Any higher fck
                ' gives the same result as 50.
                Dim fck_eff As Double = Math.Min(fck / 10 ^ 6, 50)        'effective f'c, Mpa
                Dim bw As Double = 1000 * deck_trough_width / deck_trough_spacing             'width of web in trough, divided by effective width in mm/m
                Dim k_L As Double = 0.9         'orthotropy
                Dim phi_c As Double = 0.85         'for v shear
                Dim dp As Double = dist_centroind_extreme_fibre  ' conservatively uses HD and ignores the depth of concrete Hc
                Dim dp_mm As Double = dp * 1000
                ' Hc is the concrete depth above the deck. It only chooses which of two strength
                ' expressions applies and does not enter any product. The first V_Rdc set below is
                ' the floor, 0.08*sqrt(f'c), factored by k_L and phi_c.
                Dim Hc As Double = Slab.h - Deck.h
                'minimum shear resistance
                V_Rdc = k_L * phi_c * 0.08 * Math.Sqrt(fck_eff) * bw * dp_mm 'MPa - minimum shear strength from Table 4.1 of [Barclay 1999]

                ' Area_tensile_reinforcement is scaled by 10^6 to mm2 so that rho_w is
                ' dimensionless against bw * dp_mm in mm.
                Dim Asl As Double = Area_tensile_reinforcement * 10 ^ 6  'reinforcing area, mm2/m, p3 UCAM for example
                Dim rho_w As Double = Asl / (bw * dp_mm)        'reinforcing ratio
                ' The reinforcement-dependent stress (0.07 + 10*rho_w)*sqrt(f'c) is capped at
                ' 0.2*sqrt(f'c). The cap is reached once rho_w reaches 0.013.
                Dim V_Rdc_rho As Double = Math.Min((0.07 + 10 * rho_w) * Math.Sqrt(fck_eff), 0.2 * Math.Sqrt(fck_eff))
                ' For concrete depths up to and including 200, a fixed 0.17*sqrt(f'c) term without
                ' k_L competes with the reinforcement term. For deeper slabs, the reinforcement
                ' term competes with the 0.08 floor computed above.
                If Hc < 200 Or Hc = 200 Then
                    V_Rdc = Math.Max(0.17 * phi_c * Math.Sqrt(fck_eff) * bw * dp_mm, k_L * phi_c * V_Rdc_rho * bw * dp_mm)
                Else
                    V_Rdc = Math.Max(V_Rdc, k_L * phi_c * V_Rdc_rho * bw * dp_mm) 'assuming that after a lot of testing and high strength concrete - Barclay thesis has more here
                End If

                ' As in the Australian branch, the deck's own resistance deckPw is simply summed
                ' onto the concrete value.
                V_Rdc = V_Rdc + deckPw 'shear resistance calculated only for deck without accounting for concrete

                UF = VEd / V_Rdc

                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.bw = bw        'width of concrete per trough (one rib?)
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.dp_mm = dp_mm
                ' Only the New Zealand branch records rho_l, because the Australian formula has no
                ' reinforcement ratio.
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.rho_l = rho_w

                strix += "***  NS, slab shear resistance of cross-section" & vbLf
                strix += "deck_trough_width     =" & deck_trough_width & vbLf
                strix += "deck_trough_spacing   =" & deck_trough_spacing & vbLf
                strix += "bw                    =" & bw & vbLf
                strix += "dist_cntr_extr.fibre  =" & dist_centroind_extreme_fibre & vbLf
                strix += "V_Rdc                 =" & V_Rdc & vbLf
                strix += "Asl                   =" & Asl & vbLf
                strix += "rho_w                 =" & rho_w & vbLf
                strix += "VEd                   =" & VEd & vbLf
                strix += "UF                    =" & UF & vbLf
        End Select

    End Sub

    ''' <summary>
    ''' Sums three resistances per unit width and returns UF = VEd / V_Rdc. These are concrete in
    ''' the ribs reinforced by bars, concrete over the crests reinforced by mesh, and the deck webs.
    ''' Each portion is stored in rslt_itm. Nothing is written to strix here, and other locales
    ''' leave all outputs unchanged.
    ''' </summary>
    Sub EC_NS_slab_Shear_resist_Cross_section_WithBars(ByVal deck_trough_width As Double, _
                                              ByVal deck_trough_spacing As Double, _
                                              ByVal deck_crest_width As Double, _
                                              ByVal deck_h As Double, _
                                              ByVal deck_thk As Double, _
                                              ByVal deck_py As Double, _
                                              ByVal slabDepth As Double, _
                                              ByVal meshCover As Double, _
                                              ByVal meshDia As Double, _
                                              ByVal meshA As Double, _
                                              ByVal bar_yp As Double, _
                                              ByVal Ape_bar As Double, _
                                              ByVal fck As Double, _
                                              ByVal VEd As Double, _
                                              ByRef V_Rdc As Double, _
                                              ByRef UF As Double, _
                                              ByRef strix As String, _
                                              ByRef rslt_itm As Types_base.rslt_int)

        Select Case curProject.iLocale        'slightly different reinforcement provisions between AS3600`9 and AS/NZS3600
            Case en_locale.L02_NewZealand
                Dim fck_eff As Double = Math.Min(fck / 10 ^ 6, 50)        'effective f'c, Mpa
                'portion with reinforcement
                Dim dp_mm As Double = slabDepth - bar_yp
                ' The rib width per metre is the open part of each pitch, (spacing - crest width)
                ' * 1000 / spacing, scaled by bar_yp / deck_h. A bar sitting halfway up the deck
                ' therefore counts half the width.
                Dim bw As Double = 1000 / deck_trough_spacing * (deck_trough_spacing - deck_crest_width) * (bar_yp / deck_h)      'width of concrete per trough (one rib?)
                Dim k_L As Double = 0.9         'orthotropy
                Dim phi_c As Double = 0.85         'for v shear
                Dim rho_w As Double = Ape_bar / (bw * dp_mm)        'reinforcing ratio
                ' phi_c and k_L multiply the reinforcement term but not the 0.08 floor on the next
                ' line. The larger of the two is then taken as a stress and multiplied by bw *
                ' dp_mm.
                Dim V_Rdc_rho As Double = phi_c * k_L * Math.Min((0.07 + 10 * rho_w) * Math.Sqrt(fck_eff), 0.2 * Math.Sqrt(fck_eff))
                Dim V_Rdc_minConc As Double = 0.08 * Math.Sqrt(fck_eff)
                Dim V_Rdc_bar As Double = Math.Max(V_Rdc_rho, V_Rdc_minConc) * bw * dp_mm 'MPa - minimum shear strength from Table 4.1 of [Barclay 1999]
                'portion with mesh
                Dim ps As Double = Math.Sqrt((deck_h - deck_thk) ^ 2 + (0.5 * (deck_trough_spacing - deck_crest_width - deck_trough_width)) ^ 2)
                ' Vlu and a are declared As Object, so the arithmetic that uses them below is
                ' resolved late, at run time, and converted back to Double on assignment.
                Dim Vlu As Object = ps * deck_thk * deck_py / Math.Sqrt(3)
                ' 57.29577951308232 converts radians to degrees, so a is 90 degrees minus the web
                ' slope. cos(a) below therefore equals the sine of the web's slope from
                ' horizontal.
                Dim a As Object = (90 - 57.29577951308232 * Math.Atan(2 * (deck_h - deck_thk) / (deck_trough_spacing - deck_crest_width - deck_trough_width)))
                ' Two webs per pitch times 1000 / spacing pitches per metre, each giving the
                ' vertical component of its capacity Vlu. A 45-degree web contributes 0.707*Vlu.
                Dim VRd_p As Double = (1000 / deck_trough_spacing * 2) * Vlu * Math.Cos((a * Math.PI) / 180)
                ' The mesh effective depth is measured as cover plus half the bar diameter.
                Dim dp_mm_mesh As Double = meshCover + meshDia / 2
                ' Despite its name, bw_mesh is the mesh steel per metre over the crests: crest
                ' fraction times meshA / 1000. The next lines use it as the steel area in
                ' rho_w_mesh.
                Dim bw_mesh As Double = 1000 / deck_trough_spacing * deck_crest_width * meshA / 1000
                Dim bw_mesh_pc As Double = 1000 / deck_trough_spacing * deck_crest_width * (bar_yp / deck_h)      'width of concrete per trough (one rib?)
                ' k_mesh is stored in rslt_itm for reporting only and does not enter V_Rdc_mesh.
                ' The same holds for the Australian branch.
                Dim k_mesh As Double = Math.Min(1 + Math.Sqrt(200 / dp_mm_mesh), 2)
                Dim rho_w_mesh As Double = bw_mesh / (bw_mesh_pc * dp_mm_mesh)        'reinforcing ratio
                Dim V_Rdc_rho_mesh As Double = phi_c * k_L * Math.Min((0.07 + 10 * rho_w_mesh) * Math.Sqrt(fck_eff), 0.2 * Math.Sqrt(fck_eff))
                Dim V_Rdc_minConc_mesh As Double = 0.08 * Math.Sqrt(fck_eff)
                ' The mesh portion uses the same max of reinforcement term and 0.08 floor as the
                ' bar portion, but over crest concrete at the mesh depth.
                Dim V_Rdc_mesh As Double = Math.Max(V_Rdc_rho_mesh, V_Rdc_minConc_mesh) * bw_mesh_pc * dp_mm_mesh 'MPa - minimum shear strength from Table 4.1 of [Barclay 1999]
                'summing contribution
                V_Rdc = V_Rdc_bar + V_Rdc_mesh + VRd_p

                ' V_Rdc is the sum of bar, mesh and deck-web portions, so a zero total makes UF
                ' infinite rather than raising an error.
                UF = VEd / V_Rdc

                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.bw = bw        'width of concrete per trough (one rib?) - for reinforcement
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.dp_mm = dp_mm
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.nu_min = V_Rdc_minConc
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.rho_l = rho_w
                ' The V_Rdc field in rslt_itm holds only the bar portion. The returned ByRef V_Rdc
                ' is the three-part total.
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.V_Rdc = V_Rdc_bar

                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.bw_mesh = bw_mesh_pc        'width of concrete per trough (one rib?) - for reinforcement
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.dp_mm_mesh = dp_mm_mesh
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.k_mesh = k_mesh
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.nu_min_mesh = V_Rdc_minConc_mesh
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.rho_l_mesh = rho_w_mesh
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.V_Rdc_mesh = V_Rdc_mesh

                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.Vlu = Vlu
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.a = a
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.VRd_p = VRd_p

            Case en_locale.L07_Australia
                ' The Australian branch uses the same deck-web portion as New Zealand, but takes
                ' the concrete portions from the size-factor formula without any reinforcement
                ' ratio.
                Dim fck_eff As Double = fck / 10 ^ 6        'effective f'c, Mpa
                'portion with reinforcement
                Dim dp_mm As Double = slabDepth - bar_yp
                Dim bw As Double = 1000 / deck_trough_spacing * (deck_trough_spacing - deck_crest_width) * (bar_yp / deck_h)      'width of concrete per trough (one rib?)
                ' k and rho_l are computed and recorded in rslt_itm, but V_Rdc_bar below does not
                ' use them.
                Dim k As Double = Math.Min(1 + Math.Sqrt(200 / dp_mm), 2)
                ' The reinforcement ratio is capped at 0.02 before being stored.
                Dim rho_l As Double = Math.Min(Ape_bar / (bw * dp_mm), 0.02)
                ' Slab.h is read from shared state, so dv depends on the current slab and not only
                ' on the arguments.
                Dim dv As Double = Math.Max(0.9 * dp_mm, 0.72 * Slab.h)
                Dim k_size As Double = Math.Min(200 / (1000 + 1.3 * dv), 0.1)
                Dim V_Rdc_bar As Double = k_size * bw * dv * Math.Min(Math.Sqrt(fck_eff), 8)
                'portion with mesh
                Dim ps As Double = Math.Sqrt((deck_h - deck_thk) ^ 2 + (0.5 * (deck_trough_spacing - deck_crest_width - deck_trough_width)) ^ 2)
                Dim Vlu As Object = ps * deck_thk * deck_py / Math.Sqrt(3)
                Dim a As Object = (90 - 57.29577951308232 * Math.Atan(2 * (deck_h - deck_thk) / (deck_trough_spacing - deck_crest_width - deck_trough_width)))
                Dim VRd_p As Double = (1000 / deck_trough_spacing * 2) * Vlu * Math.Cos((a * Math.PI) / 180)
                Dim dp_mm_mesh As Double = meshCover + meshDia / 2
                Dim bw_mesh As Double = 1000 / deck_trough_spacing * deck_crest_width * meshA / 1000
                Dim bw_mesh_pc As Double = 1000 / deck_trough_spacing * deck_crest_width * (bar_yp / deck_h)      'width of concrete per trough (one rib?)
                Dim k_mesh As Double = Math.Min(1 + Math.Sqrt(200 / dp_mm_mesh), 2)
                Dim rho_l_mesh As Double = Math.Min(bw_mesh / (bw_mesh_pc * dp_mm_mesh), 0.02)
                ' The mesh portion's dv uses the depth above the deck, Slab.h - deck_h, instead of
                ' the full slab depth.
                Dim dv_mesh As Double = Math.Max(0.9 * dp_mm_mesh, 0.72 * (Slab.h - deck_h))
                Dim k_size_mesh As Double = Math.Min(200 / (1000 + 1.3 * dv_mesh), 0.1)
                ' The capping rules match the bar portion: the size factor never exceeds 0.1 and
                ' sqrt(f'c) never exceeds 8.
                Dim V_Rdc_mesh As Double = k_size_mesh * bw_mesh_pc * dv_mesh * Math.Min(Math.Sqrt(fck_eff), 8)
                'summing
                V_Rdc = V_Rdc_bar + V_Rdc_mesh + VRd_p

                UF = VEd / V_Rdc

                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.bw = bw        'width of concrete per trough (one rib?)
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.dp_mm = dp_mm
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.k = k
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.rho_l = rho_l
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.V_Rdc = V_Rdc_bar

                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.bw_mesh = bw_mesh_pc        'width of concrete per trough (one rib?)
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.dp_mm_mesh = dp_mm_mesh
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.k_mesh = k_mesh
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.rho_l_mesh = rho_l_mesh
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.V_Rdc_mesh = V_Rdc_mesh

                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.Vlu = Vlu
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.a = a
                rslt_itm.EC_NS_slab_Shear_resist_Cross_section.VRd_p = VRd_p
        End Select


    End Sub


    ''' <summary>
    ''' Computes two longitudinal shear resistances from the slab's m and k type constants, one for
    ''' each shear span. It also computes a stud-and-sheet anchorage resistance, which is only
    ''' stored in rslt_itm, and it writes no report text.
    ''' </summary>
    Sub EC_NS_slab_Longitudinal_shear(ByVal numShearCon As Integer, _
                                      ByVal stud_use As Boolean, _
                                      ByVal deck_hgh As Double, _
                                      ByVal stud_dia As Double, _
                                      ByVal width_trough_midhgh As Double, _
                                      ByVal thk_sheet As Double, _
                                      ByVal fypd As Double, _
                                      ByVal fck As Double, _
                                      ByVal fu_stud As Double, _
                                      ByVal phi_sr As Double, _
                                      ByVal phi_ls As Double, _
                                      ByVal Ecm As Double, _
                                      ByVal dp As Double, _
                                      ByVal Mr As Double, _
                                      ByVal Kr As Double, _
                                      ByVal Ap As Double, _
                                      ByVal shear_span_case1 As Double, _
                                      ByVal shear_span_case2 As Double, _
                                      ByRef V_lRd1 As Double, _
                                      ByRef V_lRd2 As Double, _
                                      ByRef rslt_itm As Types_base.rslt_int)

        Dim n As Integer = numShearCon      'total number of shear studs over span of slab

        Dim hp As Double = deck_hgh          'total height of profiled steel deck
        Dim ds As Double = stud_dia          'shank diameter of studs (do not use the head diameter)
        ' The stud height is taken as deck height plus two shank diameters, so h_s/ds equals hp/ds
        ' + 2.
        Dim h_s As Double = hp + 2 * ds   'height of stud shank

        Dim e_s As Double = width_trough_midhgh       '(=bo in AISC I Design Guide 11)

        'minimum distance between centers of headed studs out side of deck troughs
        Dim S_mid As Double = 1.1 * ds
        Dim S_trans As Double = 1.5 * S_mid
        ' S_trans / S_mid is always 1.5, so ns is always 2.5 whatever stud diameter is passed in.
        Dim ns As Double = Math.Min(6, 1 + (S_trans / S_mid))
        Dim tp As Double = thk_sheet 'metal thickness used to calculate  ns,min

        Dim V_pbRd As Double = 0        'design resistance of the studs in a rib
        ' This sheet-bearing cap applies even when no studs are used. Without studs, though,
        ' V_pbRd stays 0 and P_pbRd is never read again.
        Dim P_pbRd As Double = ns * S_mid * tp * fypd  'upper limit of shear resistance based on resistance of metal sheet

        ' When there are no studs or stud_use is False, the stud block is skipped and the stored
        ' value is 0.
        If n <> 0 And stud_use = True Then

            ' ku grows with trough width and falls with sqrt(n). For example, e_s = 0.15, n = 4,
            ' hp = 0.05 and ds = 0.019 give h_s = 0.088 and ku = 0.7*0.15/(2*0.05)*(1.76-1) =
            ' 0.80. ku is not capped.
            Dim ku As Double = 0.7 * e_s / (Math.Sqrt(n) * hp) * ((h_s / hp) - 1)      'reduction factor, EC4 6.6.4.2
            Dim P_Rd As Double = phi_sr * 0.8 * fu_stud * Math.PI * (ds ^ 2 / 4)          'headed stud resistance determined in accordance with EC4 6.6.3
            Dim alpha_stud As Double

            ' Because h_s/ds = hp/ds + 2, alpha_stud is 1 whenever hp exceeds 2*ds. If ds <= hp <=
            ' 2*ds it lies between 0.8 and 1; for example, a ratio of 3.5 gives 0.9.
            If (h_s / ds) > 4 Then
                alpha_stud = 1
            ElseIf ((h_s / ds) >= 3) And ((h_s / ds) <= 4) Then
                alpha_stud = 0.2 * ((h_s / ds) + 1)
            End If

            ' The stud resistance is the smaller of a steel-shank value and a concrete value using
            ' sqrt(fck*Ecm). Both include phi_sr.
            P_Rd = Math.Min(P_Rd, (phi_sr * (0.29 * alpha_stud * ds ^ 2 * Math.Sqrt(fck * Ecm))))

            'see AISC Design Guide 11 "Composite Beams and Joist with Steel Decks" equation 6-20 and 6.6.4.2 in EC4 part 1.1 
            Dim PRdI As Double = ku * P_Rd          'reduced headed stud shear resistance

            ' The rib resistance is the reduced stud value, limited by the sheet-bearing cap.
            V_pbRd = Math.Min(P_pbRd, PRdI)

        End If

        ' The width factor bl is fixed at 1, so it cancels out of both expressions below.
        Dim bl As Double = 1     'width factor, used diferent than behind tables along EC4 part 1.1 (EC4 9.7.3)

        ' Each span case differs only in the shear span. Doubling the span halves the Mr*Ap term,
        ' while the Kr term stays unchanged.
        V_lRd1 = phi_ls * bl * dp * (Mr * Ap / (bl * shear_span_case1) + Kr)
        V_lRd2 = phi_ls * bl * dp * (Mr * Ap / (bl * shear_span_case2) + Kr)

        ' The longitudinal resistances go back through the ByRef parameters, and only the
        ' anchorage value is stored here, under the name P_pbRd.
        rslt_itm.EC_NS_slab_Longitudinal_shear.P_pbRd = V_pbRd

    End Sub

    ''' <summary>
    ''' Returns the punching shear resistance V_Rd and UF = V_Ed / V_Rd. New Zealand takes the
    ''' smaller of two checks; Australia uses a trough-based shear formula in which the load widths
    ''' play no part.
    ''' </summary>
    Sub EC_NS_slab_Punching_shear(ByVal V_Ed As Double, _
                                  ByVal deck_depth As Double, _
                                  ByVal overall_slab_depth As Double, _
                                  ByVal dist_centroind_extreme_fibre As Double, _
                                  ByVal load_width1 As Double, _
                                  ByVal load_width2 As Double, _
                                  ByVal A_sly As Double, _
                                  ByVal A_slz As Double, _
                                  ByVal fck As Double, _
                                  ByVal gamma_c As Double, _
                                  ByRef V_Rd As Double, _
                                  ByRef UF As Double, _
                                  ByRef strix As String, _
                                  ByRef rslt_itm As Types_base.rslt_int, _
                                  ByVal deck_trough_width As Double, _
                                  ByVal deck_trough_spacing As Double)

        Select Case curProject.iLocale
            Case en_locale.L02_NewZealand
                ' The stress limit is formed from fck in MPa and then scaled back by 10^6, so V_Rd
                ' stays in the same units as fck.
                Dim nu_Rdmax As Double = 0.5 * Math.Sqrt(fck / 10 ^ 6)       'MPa - strictly over region of loading ared - Ned Barclay thesis
                nu_Rdmax *= 10 ^ 6
                Dim ShearA_conc As Double = Double.NaN          'length of the shear perimeter at which punching shear resistance can be checked or does not need to be checked.
                Dim d As Double = overall_slab_depth - deck_depth
                ' The first check uses the bare loaded perimeter. Load widths of 0.1 and 0.1 give
                ' 0.4.
                Dim lp As Double = 2.0 * (load_width1 + load_width2)          'load length
                ShearA_conc = lp
                ' The depth d here is the concrete above the deck, overall depth minus deck depth.
                Dim V_Rd1 As Double = nu_Rdmax * ShearA_conc * d '*** from Ned Barclay thesis

                'local shear
                Dim k_L As Double = 0.9         'orthotropy
                Dim phi_c As Double = 0.85         'for v shear
                ' Each reinforcement ratio divides the steel area by d alone. The geometric mean
                ' of the two directions is then used.
                Dim rho_ly As Double = A_sly / d
                Dim rho_lz As Double = A_slz / d
                Dim rho_l As Double = Math.Sqrt(rho_ly * rho_lz)
                Dim nu_min As Double = Math.Min((0.07 + 10 * rho_l) * Math.Sqrt(fck / 10 ^ 6), 0.2 * Math.Sqrt(fck / 10 ^ 6))       '*** from Ned Barclay thesis
                ' The concrete stress is the larger of the reinforcement term and the
                ' 0.08*sqrt(f'c) floor. k_L and phi_c are defined but not applied to it.
                Dim nu_Rdc As Double = Math.Max(nu_min, 0.08 * Math.Sqrt(fck / 10 ^ 6))
                nu_Rdc *= 10 ^ 6
                Dim hc As Double = d
                Dim dp As Double = dist_centroind_extreme_fibre

                ' The critical perimeter enlarges the loaded one by a circle of radius hc plus
                ' 4*(dp - hc). With widths 0.1 and 0.1, hc = 0.07 and dp = 0.1, it gives 0.4 +
                ' 0.44 + 0.12 = 0.96.
                lp = 2.0 * (load_width1 + load_width2) + 2 * Math.PI * hc + 4 * (dp - hc)      'critical perimeter defined in C4 figure 6.20a)
                Dim V_Rd2 As Double = nu_Rdc * lp * d '*** from Ned Barerclay thesis
                ' The lower of the crushing check over the loaded area and the shear check over
                ' the critical perimeter governs.
                V_Rd = Math.Min(V_Rd1, V_Rd2)

                UF = V_Ed / V_Rd

                rslt_itm.EC_NS_slab_Punch_shear.nu_Rdmax = nu_Rdmax
                ' The stored values are areas, perimeter times d, while the local variables hold
                ' lengths.
                rslt_itm.EC_NS_slab_Punch_shear.ShearA_conc = ShearA_conc * d  'Area of the shear perimeter at which punching shear resistance can be checked or does not need to be checked.
                rslt_itm.EC_NS_slab_Punch_shear.nu_Rdc = nu_Rdc

                rslt_itm.EC_NS_slab_Punch_shear.ShearA_control = lp * d  'Area of the critical shear perimeter

                strix += "***  NS, slab punching shear" & vbLf
                strix += "fck                   =" & fck & vbLf
                strix += "gamma_c               =" & gamma_c & vbLf
                strix += "nu_Rdmax              =" & nu_Rdmax & vbLf
                ' The first lp line prints the loaded perimeter, recomputed here because lp was
                ' later overwritten with the critical perimeter printed further down.
                strix += "lp                    =" & 2 * (load_width1 + load_width2) & vbLf
                strix += "d                     =" & d & vbLf

                strix += "nu_min                =" & nu_min & vbLf
                strix += "A_sly                 =" & A_sly & vbLf
                strix += "A_slz                 =" & A_slz & vbLf
                strix += "rho_ly                =" & rho_ly & vbLf
                strix += "rho_lz                =" & rho_lz & vbLf
                strix += "rho_l                 =" & rho_l & vbLf
                strix += "nu_Rdc                =" & nu_Rdc & vbLf
                strix += "hc                    =" & hc & vbLf
                strix += "dp                    =" & dp & vbLf
                strix += "lp                    =" & lp & vbLf

                strix += "V_Rd1                 =" & V_Rd1 & vbLf
                strix += "V_Rd2                 =" & V_Rd2 & vbLf
                strix += "UF                    =" & UF & vbLf

            ' The Australian branch repeats the slab shear formula with trough width and spacing.
            ' It writes nothing to rslt_itm or strix.
            Case en_locale.L07_Australia
                Dim fck_eff As Double = fck / 10 ^ 6      'MPa - strictly over region of loading ared - Ned Barclay thesis
                Dim bw As Double = 1000 * deck_trough_width / deck_trough_spacing             'width of web in trough, divided by effective width in mm/m
                Dim dp As Double = dist_centroind_extreme_fibre  ' conservatively uses HD and ignores the depth of concrete Hc
                Dim dp_mm As Double = dp * 1000
                Dim dv As Double = Math.Max(0.9 * dp_mm, 0.72 * Slab.h)
                Dim k_size As Double = Math.Min(200 / (1000 + 1.3 * dv), 0.1)
                Dim V_Rd1 As Double = k_size * bw * dv * Math.Min(Math.Sqrt(fck_eff), 8)

                ' Only the one resistance is used, so V_Rd equals the trough-based value.
                V_Rd = V_Rd1

                UF = V_Ed / V_Rd

        End Select


    End Sub


    ''' <summary>
    ''' Gives the web crippling resistance of the deck at a support in two ways: from a test value
    ''' (Pw, or the coeff formula) and from geometry limits with the calculated formula. It returns
    ''' a utilisation for each and writes a report block. Single-span and multi-span decks use
    ''' different constants.
    ''' </summary>
    Sub EC_CS_slab_crushing_crippling_buckling_resist_Cross_section(ByVal F_Ed As Double, _
                                                                    ByVal V_Ed1 As Double, _
                                                                    ByVal V_Ed2 As Double, _
                                                                    ByVal r As Double, _
                                                                    ByVal t As Double, _
                                                                    ByVal st As Double, _
                                                                    ByVal c As Double, _
                                                                    ByVal nospans As Integer, _
                                                                    ByVal coeff As Double, _
                                                                    ByRef Pw As Double, _
                                                                    ByVal hw As Double, _
                                                                    ByVal phi As Double, _
                                                                    ByVal ss As Double, _
                                                                    ByVal fyb As Double, _
                                                                    ByVal E As Double, _
                                                                    ByRef R_wRd_calc As Double, _
                                                                    ByRef Rw_Rd_test As Double, _
                                                                    ByRef fail As Boolean, _
                                                                    ByRef fail_reason As String, _
                                                                    ByRef UF_calc As Double, _
                                                                    ByRef UF_test As Double, _
                                                                    ByRef strix As String)

        ' The success message is set first. fail is only ever set to True below, so it otherwise
        ' keeps the value the caller passed in.
        fail_reason = "Limits have been met, OK."

        'variables dependent upon usage of deck
        Dim val1_multispanswitch As Double
        Dim val2_multispanswitch As Double
        Dim val3_multispanswitch As Double
        Dim val4_multispanswitch As Double
        Dim val5_multispanswitch As Double
        Dim val6_multispanswitch As Double
        Dim c_coeff As Double

        'variables dependant upon load case #
        Dim l_a As Double
        Dim ss_test As Double
        Dim beta_V As Double

        'misc
        Const r_t_max As Double = 10
        Const c_min As Double = 0.04
        Const phi_max As Double = 90
        Const phi_min As Double = 45
        Const hw_t_max As Double = 200

        '1.  determine if limits are met
        Dim alpha As Object = c_min
        Dim phi_rad As Double = phi * Math.PI / 180
        Dim mycls As PRISAVIA.lorvaraANZSSupportCalcs.lorvara_cls_utils = New PRISAVIA.lorvaraANZSSupportCalcs.lorvara_cls_utils()

        '2. setup values for which limits have been met 
        l_a = Double.NaN
        ss_test = Double.NaN
        beta_V = Double.NaN
        c_coeff = Double.NaN
        ' beta_V is |difference| / sum of the two shears on either side. For example, 10 and 6
        ' give 4/16 = 0.25. If both shears are zero, beta_V is NaN.
        beta_V = Math.Max(Math.Abs(V_Ed1), Math.Abs(V_Ed2)) - Math.Min(Math.Abs(V_Ed1), Math.Abs(V_Ed2))
        beta_V /= Math.Abs(V_Ed1) + Math.Abs(V_Ed2)

        ' A single span uses a bearing length l_a of 0.01. Multiple spans take l_a from beta_V,
        ' which is only used on this branch.
        If nospans = 1 Then
            val1_multispanswitch = 4
            val2_multispanswitch = 0.04
            val3_multispanswitch = 0.25
            val4_multispanswitch = 0.025
            val5_multispanswitch = 0.9
            ss_test = 0.075
            c_coeff = 0.5
            l_a = 0.01
        Else
            val1_multispanswitch = 8
            val2_multispanswitch = 0.1
            val3_multispanswitch = 0.17
            val4_multispanswitch = 0.004
            val5_multispanswitch = 0.85  'per Sec 3.3.7 of AS/NZS 4600
            ss_test = 0.15
            c_coeff = 1
            ' A NaN beta_V fails both comparisons and so reaches the interpolation branch.
            If beta_V <= 0.2 Then
                l_a = ss
            ElseIf beta_V >= 0.3 Then
                l_a = 0.01
            Else 'simple linear interpolation between values in this range
                ' Between 0.2 and 0.3, l_a moves linearly from ss to 0.01. For beta_V = 0.25 it
                ' lands halfway between them.
                Dim xvals() As Double = New Double() {0.2, 0.3}
                Dim yvals() As Double = New Double() {ss, 0.01}
                mycls.SimpleInterpolation(beta_V, xvals, yvals, l_a)
            End If
        End If

        ' val6 scales the per-web result by 2/st. An st of 0.3 gives 6.67.
        val6_multispanswitch = 2 / st

        'compute thistime
        Rw_Rd_test = -99999
        ' A supplied Pw takes priority. NaN, -999 and 0 all mean "not supplied". In that case a
        ' usable coeff produces a value, and otherwise the -99999 sentinel remains.
        If Not (Double.IsNaN(Pw) Or Pw = -999 Or Pw = 0) Then
            Rw_Rd_test = Pw
        ElseIf Not (Double.IsNaN(coeff) Or coeff = -999 Or coeff = 0) Then
            ' With a single span, l_a = 0.01 and t = 0.001, the bracket is 0.5 + sqrt(0.2) =
            ' 0.947, so the test value is 0.852 * coeff.
            Rw_Rd_test = coeff * (0.5 + Math.Sqrt(0.02 * l_a / t)) * val5_multispanswitch
        End If

        R_wRd_calc = 0

        ' Any one of five limits fails the calculation. These are r/t over 10, c below 0.04, hw/t
        ' over 200*sin(phi) (173 at 60 degrees), and phi outside 45 to 90 degrees. On failure
        ' R_wRd_calc stays 0.
        If r / t > r_t_max Or c < alpha Or hw / t > hw_t_max * Math.Sin(phi_rad) Or phi < phi_min Or phi > phi_max Then
            fail = True
            fail_reason = "Limits required by 3.3.6.2 of AS/NZS 4600 have not been met."
        Else
            ' Each bracket reduces or increases the base value 4 or 8 times t^2*fyb*sin(phi).
            ' Wider bearing raises it, while larger r/t and web slenderness lower it.
            R_wRd_calc = val1_multispanswitch * t ^ 2 * fyb * (Math.Sin(phi_rad)) * (1 - val2_multispanswitch * Math.Sqrt(r / t)) * (1 + val3_multispanswitch * Math.Sqrt(l_a / t)) * (1 - val4_multispanswitch * Math.Sqrt(hw / (Math.Sin(phi_rad) * t))) * val5_multispanswitch
            R_wRd_calc = R_wRd_calc * val6_multispanswitch
        End If

        ' Without a test value, Pw is replaced by the calculated resistance, so the caller
        ' receives R_wRd_calc through Pw.
        If Rw_Rd_test = -99999 Or Double.IsNaN(Rw_Rd_test) Then
            Pw = R_wRd_calc
        End If

        ' When the limits fail, R_wRd_calc is 0 and UF_calc becomes infinite, or NaN if F_Ed is
        ' also 0.
        UF_calc = F_Ed / R_wRd_calc

        ' UF_test is only assigned when a test value exists. Otherwise the caller's value passes
        ' through unchanged and is printed as such.
        If Not Rw_Rd_test = -99999 Then
            UF_test = F_Ed / Rw_Rd_test
        End If

        'output to file
        strix += "***  CS, slab crushing, crippling and buckling resistance of cross section " & vbLf

        strix += "fail_r                =" & fail_reason & vbLf
        strix += "l_a                   =" & l_a & vbLf
        strix += "beta_V                =" & beta_V & vbLf

        strix += "R_wRd_test            =" & Rw_Rd_test & vbLf
        strix += "R_wRd_calc            =" & R_wRd_calc & vbLf
        strix += "t                     =" & t & vbLf
        strix += "fyb                   =" & fyb & vbLf
        strix += "E                     =" & E & vbLf
        strix += "r                     =" & r & vbLf
        strix += "phi                   =" & phi & vbLf
        strix += "phi_w                 =" & val5_multispanswitch & vbLf

        strix += "V_Ed1                 =" & V_Ed1 & vbLf
        strix += "V_Ed2                 =" & V_Ed2 & vbLf
        strix += "UF_calc               =" & UF_calc & vbLf
        strix += "UF_test               =" & UF_test & vbLf

    End Sub


    ''' <summary>
    ''' Combines bending and web shear at a support. It first calls
    ''' EC_CS_slab_Shear_resist_Cross_section for the shear resistance, then forms a quadratic
    ''' interaction UF. Both blocks of report text are appended to strix, the shear block first.
    ''' </summary>
    Sub EC_CS_slab_Shear_Moment_Interaction(ByVal hw As Double, _
                                            ByVal sw As Double, _
                                            ByVal t As Double, _
                                            ByVal phi As Double, _
                                            ByVal phi_v As Double, _
                                            ByVal fyb As Double, _
                                            ByVal E As Double, _
                                            ByVal web_stiffening_type As PRISAVIA.lorvaraANZSTypes.slab.types.en_EC_metal_sheet_stiffening_at_support, _
                                            ByVal trough_spacing As Double, _
                                            ByVal VEd As Double, _
                                            ByVal MyEd As Double, _
                                            ByVal My_Rd As Double, _
                                            ByVal M_fRd As Double, _
                                            ByVal M_plRd As Double, _
                                            ByRef V_bRd As Double, _
                                            ByRef UF As Double, _
                                            ByRef FAILREASON As String, _
                                            ByRef strix As String, _
                                            Optional ByVal web_shear_uf As Double = 1.3)

        Dim factor_k_weboutstanding = Double.NaN

        Dim vbfb = Double.NaN               'factor used in EC4 9.16 (4)

        Dim rslt_base As Types_base.rslt_int

        ' vbfb takes the Vv slot and factor_k_weboutstanding takes the UF slot, so after the call
        ' the latter holds the shear utilisation VEd / V_bRd. rslt_base is a local that is
        ' discarded afterwards.
        EC_CS_slab_Shear_resist_Cross_section(hw, sw, trough_spacing, t, phi, phi_v, VEd, fyb, E, web_stiffening_type, vbfb, V_bRd, factor_k_weboutstanding, strix, rslt_base)

        Dim Vw_Rd As Double = V_bRd

        ' The reduced interaction applies only when shear utilisation exceeds 0.7 and MyEd/My_Rd
        ' exceeds 0.5. Otherwise the plain sum of squares is used.
        If factor_k_weboutstanding > 0.7 And MyEd / My_Rd > 0.5 Then
            'standard from AISC
            Dim N_Ed_Nrd As Double = MyEd / My_Rd
            Dim Vw_Ed_Vw_Rd As Double = VEd / Vw_Rd
            ' With ratios 0.8 (moment) and 0.9 (shear) and the default 1.3, UF = (0.6*0.64 +
            ' 0.81)/1.3 = 0.918.
            UF = (0.6 * N_Ed_Nrd ^ 2 + Vw_Ed_Vw_Rd ^ 2) / web_shear_uf   'EC4 9.16 (8) - uncertain about factor of 1.3 on Vw_Rd to account for both webs in trough, but this matches up with EC4 example 9.2 - web crushing and shear buckling
        Else
            'reduction in shear only due to bending interaction
            Dim N_Ed_Nrd As Double = MyEd / My_Rd
            Dim Vw_Ed_Vw_Rd As Double = VEd / Vw_Rd
            ' Here both ratios count fully. For example, 0.4 and 0.6 give UF = 0.16 + 0.36 = 0.52.
            UF = N_Ed_Nrd ^ 2 + (Vw_Ed_Vw_Rd) ^ 2
        End If

        strix += "***  CS, slab Shear Moment Interaction" & vbLf

        strix += "fbv                   =" & vbfb & vbLf
        strix += "Vw_Rd                 =" & Vw_Rd & vbLf

        strix += "MyEd                  =" & MyEd & vbLf
        strix += "My_Rd                 =" & My_Rd & vbLf
        strix += "VEd                   =" & VEd & vbLf
        strix += "Vw_Rd                 =" & Vw_Rd & vbLf
        strix += "UF                    =" & UF & vbLf

    End Sub


    ''' <summary>
    ''' Checks combined hogging moment and support reaction for two load cases and returns the worse
    ''' UF. By default it uses a linear sum divided by web_crushing_uf. With alternate_version, it
    ''' instead reduces the moment capacity according to how heavily the web is loaded.
    ''' </summary>
    Sub EC_CS_slab_Web_Crushing_and_Moment_Interaction(ByVal M_Ed_case1 As Double, _
                                                       ByVal F_Ed_case1 As Double, _
                                                       ByVal M_Ed_case2 As Double, _
                                                       ByVal F_Ed_case2 As Double, _
                                                       ByVal M_cRd As Double, _
                                                       ByVal nospans As Integer, _
                                                       ByVal R_wRd As Double, _
                                                       ByRef UF As Double, _
                                                       ByRef UF1 As Double, _
                                                       ByRef UF2 As Double, _
                                                       ByRef UF_R_Case1 As Double, _
                                                       ByRef UF_R_Case2 As Double, _
                                                       ByRef strix As String, _
                                                       ByRef CS_MrN_Case1 As Double, _
                                                       ByRef CS_MrN_Case2 As Double, _
                                                       Optional ByVal alternate_version As Boolean = False, _
                                                       Optional ByVal MP_lowerLimit As Double = -1, _
                                                       Optional ByVal Interaction_limit As Double = -1, _
                                                       Optional ByVal RP_factor As Double = -1, _
                                                       Optional ByVal web_crushing_uf As Double = 1.25)

        'const
        Dim k_wt_fac As Double
        If (nospans = 1) Then
            k_wt_fac = 0.9
        Else
            k_wt_fac = 0.85
        End If

        ' The alternate path relies on MP_lowerLimit, Interaction_limit and RP_factor being passed
        ' in. With their -1 defaults, any reaction ratio above -1 takes the reduction branch.
        If alternate_version Then

            UF_R_Case1 = F_Ed_case1 / R_wRd
            If UF_R_Case1 > MP_lowerLimit Then
                ' With Interaction_limit = 1.5, RP_factor = 1 and a reaction ratio of 0.8, the
                ' moment capacity becomes 0.7*M_cRd. It never goes below zero.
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

            ' A zero reduced capacity gives UF1 = 0 rather than a division by zero, whatever the
            ' applied moment.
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

            ' Adds the moment ratio and reaction ratio linearly and divides by web_crushing_uf.
            ' For example, 0.6 + 0.5 = 1.1 over 1.25 gives 0.88.
            UF1 = (M_Ed_case1 / M_cRd + F_Ed_case1 / R_wRd) / web_crushing_uf
            UF2 = (M_Ed_case2 / M_cRd + F_Ed_case2 / R_wRd) / web_crushing_uf
            UF = Math.Max(UF1, UF2)

        End If

        strix += "***  CS, web crushing and moment interaction" & vbLf

        strix += "MP_lowerLimit         =" & MP_lowerLimit & vbLf
        strix += "M_Ed_case1            =" & M_Ed_case1 & vbLf
        strix += "M_cRd                 =" & M_cRd & vbLf
        strix += "F_Ed_case1            =" & F_Ed_case1 & vbLf
        strix += "R_wRd                 =" & R_wRd & vbLf
        strix += "M_Ed_case2            =" & M_Ed_case2 & vbLf
        strix += "R_wRd                 =" & R_wRd & vbLf
        strix += "UF1                   =" & UF1 & vbLf
        strix += "UF2                   =" & UF2 & vbLf
        strix += "UF                    =" & UF & vbLf


    End Sub


    ''' <summary>
    ''' Checks a construction point load at a support against the lower of the web crushing and web
    ''' shear resistances. Both load arguments are recomputed inside, so the values passed for them
    ''' are ignored.
    ''' </summary>
    Sub ANZS_point_load_check_at_support_for_construction(ByVal F_Ed_udl As Double, _
                                                          ByVal gamma_G As Double, _
                                                          ByVal F_Ed_pl As Double, _
                                                          ByVal nospans As Integer, _
                                                          ByVal gamma_Q As Double, _
                                                          ByVal Vw_Rd As Double, _
                                                          ByVal R_wRd As Double, _
                                                          ByRef UF_pl As Double, _
                                                          ByVal st As Double)

        'const
        Dim huz = 2 / st

        ' The UDL reaction is built from shared modGLB load values and the effective span
        ' Deck.Leff, overwriting the argument. Being ByVal, the caller's variable is unchanged.
        F_Ed_udl = (modGLB.lLoad.dld + modGLB.lLoad.reinft) * gamma_G * 0.5 * Deck.Leff  'determine UDL based on deck self wt + construction live load
        ' The point load is 1 times gamma_Q for a single span and 2 times gamma_Q otherwise.
        If nospans = 1 Then
            F_Ed_pl = 1 * gamma_Q
        Else
            F_Ed_pl = 2 * gamma_Q
        End If
        ' Dividing by min(R_wRd, Vw_Rd)/huz multiplies by huz = 2/st. The loads are scaled by 1000
        ' to match the resistance units. For st = 0.5, UF_pl = 4000*(F_Ed_udl +
        ' F_Ed_pl)/min(R_wRd, Vw_Rd).
        UF_pl = (F_Ed_udl + F_Ed_pl) * 1000 / (Math.Min(R_wRd, Vw_Rd) / huz)

        strix += "***  Point load check at support"
        strix += "F_Ed_udl         =" & F_Ed_udl
        strix += "F_Ed_pl          =" & F_Ed_pl
        strix += "Vw_Rd            =" & Vw_Rd
        strix += "R_wRd            =" & R_wRd
        strix += "UF_pl            =" & UF_pl

    End Sub

    ''' <summary>
    ''' Serviceability version of the moment and web-crushing interaction at an internal support. It
    ''' forms the same linear sum for two cases, but with a divisor tightened by 0.9.
    ''' </summary>
    Sub EC_SLS_slab_interaction_at_internal_support(ByVal M_EdSLS_case1 As Double, _
                                                    ByVal F_EdSLS_case1 As Double, _
                                                    ByVal M_EdSLS_case2 As Double, _
                                                    ByVal F_EdSLS_case2 As Double, _
                                                    ByVal M_cRd As Double, _
                                                    ByVal R_wRd As Double, _
                                                    ByRef UF As Double, _
                                                    ByRef UF1 As Double, _
                                                    ByRef UF2 As Double, _
                                                    ByRef strix As String, _
                                                    Optional ByVal web_crushing_uf As Double = 1.25)

        ' The default divisor is 0.9*1.25 = 1.125. For example, ratios 0.6 and 0.5 give 1.1/1.125
        ' = 0.978, against 0.88 in the ultimate check.
        UF1 = (M_EdSLS_case1 / M_cRd + F_EdSLS_case1 / R_wRd) / (0.9 * web_crushing_uf)

        UF2 = (M_EdSLS_case2 / M_cRd + F_EdSLS_case2 / R_wRd) / (0.9 * web_crushing_uf)

        UF = Math.Max(UF1, UF2)

        strix += "***  SLS slab interaction at internal support" & vbLf

        strix += "M_EdSLS_case          =" & M_EdSLS_case1 & vbLf
        strix += "F_EdSLS_case1         =" & F_EdSLS_case1 & vbLf
        strix += "M_EdSLS_case2         =" & M_EdSLS_case2 & vbLf
        strix += "M_cRd2                =" & M_cRd & vbLf
        strix += "R_wRd                 =" & R_wRd & vbLf
        strix += "UF                    =" & UF & vbLf
        strix += "UF1                   =" & UF1 & vbLf
        strix += "UF2                   =" & UF2 & vbLf

    End Sub


End Class
End Namespace

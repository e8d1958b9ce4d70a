' Performs Eurocode checks on steel and composite beams: lateral-torsional buckling (LTB)
' resistance, its interaction with torsional warping, slab effective width, slab compressive force
' and transverse shear in the slab. The LTB path has three steps. calcMcr gives the elastic
' critical moment, a section modulus is chosen from the section class, and
' CalcChi_LT_reductionFactForLTB gives the reduction factor before Mb is formed.
' CalcCombinedLTBAndTorsion reuses that result, and CalcEffectiveWidthOfSlab feeds both composite
' slab methods. The class holds no fields; results come back through ByRef arguments, and each
' step appends a labelled block to a shared report string, so call order sets report order.
Imports PRISAVIA.lorvaraEurocodeTypes.beam

Namespace dorsaRix

    ''' <summary>
    ''' Contains member checks to Eurocode3 for an unrestrained beam
    ''' </summary>
    Public Class EC_member_check
        Implements IMember

        ''' <summary>
        ''' Calculates the LTB properties for an unrestrained beam, according to EC3
        ''' </summary>
        Public Sub CalcLTBProperties(LTB_coeff As types.en_EC_LoadType, Mcr_equat_type As types.en_EC_Mcr_section_type,
                                     SectShape As types.en_EC_SectionShape,
                                     SectClass As types.en_EC_SectClassification_Class,
                                     Wply As Double, Wely As Double, Weffy As Double, fy As Double,
                                     sectDepth As Double, tf As Double, tw As Double, bt As Double, bb As Double,
                                     E As Double, Iz As Double, L As Double, Iw As Double, G As Double, It As Double,
                                     gamma_M1 As Double,
                                     shearCentrCtrlBtmFlange As Double,
                                     ByRef Mb As Double, ByRef Mcr As Double,
                                     ByRef strix As String, ByRef out_data As ArrayList, Optional ByVal tp As Double = -1, Optional ByVal bp As Double = -1)
            'note: compression flange is assumed to be BOTTOM of beam: so y1=0
            'beam starts at z=0, so z1=0

            Dim y1 As Double = shearCentrCtrlBtmFlange

            ' CALCULATE ELASTIC CRITICAL MOMENT Mcr ****************
            Mcr = calcMcr(SectShape, LTB_coeff, Mcr_equat_type, sectDepth, tf, tw, bt, bb, E, Iz, L, Iw, G, It, y1, strix, tp, bp)

            ' calculate section modulus
            Dim s As Double = 0
            ' CALCULATE PROPER SECTION (MODULUS OR BULK) *************************************
            Select Case SectClass
                ' Class 1 and 2 use the plastic modulus, class 3 the elastic and class 4 the
                ' effective one; any other class value leaves s at 0, which gives a slenderness of
                ' 0 and an Mb of 0.
                Case types.en_EC_SectClassification_Class.CLASS1, types.en_EC_SectClassification_Class.CLASS2
                    s = Wply
                Case types.en_EC_SectClassification_Class.CLASS3
                    s = Wely
                Case types.en_EC_SectClassification_Class.CLASS4
                    s = Weffy
            End Select

            'CALC NON-DIM SLENDERNESS ****************************
            Dim lambda_LT_dash As Double = Math.Sqrt(s * fy / Mcr)

            ' Example: with s*fy = 275 and Mcr = 400, the slenderness above is sqrt(0.6875) =
            ' 0.829; on curve B this gives fi_LT = 0.951 and chi_LT = 0.706, so Mb = 0.706 * 275 /
            ' gamma_M1 = 194 for gamma_M1 = 1.0.
            Dim fi_LT As Double, chi_LT As Double
            ' Starts as none and keeps that value if the helper does not recognise the section
            ' shape; it is not read again in this method.
            Dim curve_type As types.en_EC_BucklingCurve = types.en_EC_BucklingCurve.none
            ' CALC CHI_LT REDUCTION FACTOR *********************
            CalcChi_LT_reductionFactForLTB(SectShape, sectDepth, bt, lambda_LT_dash, fi_LT, chi_LT, strix, curve_type)

            ' CALCULATE MOMENT RESISTANCE - MB (that is for Compression) **************************
            Mb = chi_LT * s * fy / gamma_M1

            'start LIST - will be used for report *************
            out_data.Add(chi_LT)
            ' chi_LT is added before fi_LT, and these two are the first entries this method adds;
            ' CalcCombinedLTBAndTorsion appends its own values after them.
            out_data.Add(fi_LT)

            ' print to output string
            strix = strix & "***  LTB properties" & vbLf
            ' The calcMcr and reduction-factor blocks were appended to strix during the calls
            ' above, so this summary block follows them in the report.
            strix = strix & "SIDS_CommonCalcs/EC_member_check/CalcLTBProperties" & vbLf
            strix = strix & "LTB_coeff             = " & CInt(LTB_coeff) & vbLf
            strix = strix & "sectDepth             = " & sectDepth & vbLf
            strix = strix & "Iz                    = " & Iz & vbLf
            strix = strix & "chi_LT                = " & chi_LT & vbLf
            strix = strix & "fi_LT                 = " & fi_LT & vbLf
            strix = strix & "L                     = " & L & vbLf
            strix = strix & "Iw                    = " & Iw & vbLf
            strix = strix & "It                    = " & It & vbLf
            strix = strix & "Mcr                   = " & Mcr & vbLf
            strix = strix & "Mb(LTB resistance)    = " & Mb & vbLf
            strix = strix & "E                     = " & E & vbLf & vbLf

        End Sub

        ''' <summary>
        ''' Calculates the interaction between LTB and Torsional moment, according to EC3
        ''' </summary>
        Public Sub CalcCombinedLTBAndTorsion(load_type As types.en_EC_LoadType,
                                             Mcr_equat_type As types.en_EC_Mcr_section_type,
                                             SectShape As types.en_EC_SectionShape,
                                             sectClass As types.en_EC_SectClassification_Class, Mx As Double,
                                             Wply As Double, Wely As Double, Weffy As Double,
                                             Wplz As Double, Welz As Double, Weffz As Double,
                                             fy As Double, gamma_M0 As Double, gamma_M1 As Double,
                                             sectdepth As Double, tf As Double, tw As Double, bt As Double, bb As Double,
                                             E As Double, Iz As Double, L As Double, Iw As Double, G As Double, It As Double,
                                             shearCentrCtrlBtmFlange As Double, MomentTorque As Double,
                                             ZyT As Double, ycg As Double,
                                             ByRef UF1 As Double, ByRef UF2 As Double, ByRef stri As String, ByRef phi As Double, ByRef phi2 As Double,
                                             ByRef MyT As Double,
                                             ByRef My_cr As Double, ByRef Mb_Rd As Double, ByRef out_data As ArrayList, Optional tp As Double = -1, Optional bp As Double = -1)

            ' Wy is chosen by the same class rule CalcLTBProperties uses for s, so it equals the
            ' modulus behind Mb_Rd; Wz enters only the minor-axis resistance Mz_Rd.
            Dim Wy As Double
            Dim Wz As Double
            ' CALCULATE PROPER SECTION (MODULUS OR BULK) FOR STEEL BEAM *************************************
            Select Case sectClass
                Case types.en_EC_SectClassification_Class.CLASS1, types.en_EC_SectClassification_Class.CLASS2
                    Wy = Wply
                    Wz = Wplz
                Case types.en_EC_SectClassification_Class.CLASS3
                    Wy = Wely
                    Wz = Welz
                Case types.en_EC_SectClassification_Class.CLASS4
                    Wy = Weffy
                    Wz = Weffz
            End Select

            ' CALCULATE LTB RESISTANCE ************
            CalcLTBProperties(load_type, Mcr_equat_type, SectShape, sectClass, Wply, Wely, Weffy, fy,
                              sectdepth, tf, tw, bt, bb, E, Iz, L, Iw, G, It, gamma_M1, shearCentrCtrlBtmFlange, Mb_Rd, My_cr, stri, out_data, tp, bp)

            ' Mb_rd is the resistance
            Dim My As Double = Mx
            Dim alpha_LT As Double = 0
            ' Relies on Mb_Rd having been set by the CalcLTBProperties call just above; for
            ' example My = 100 and Mb_Rd = 194 give term1 = 0.515.
            Dim term1 As Double = My / Mb_Rd

            Dim term2 As Double = 0

            Dim term3 As Double = 0
            Dim kappa As Double = -1

            Select Case SectShape
                Case types.en_EC_SectionShape.IorH
                    kappa = sectdepth - tf
                Case types.en_EC_SectionShape.RHS, types.en_EC_SectionShape.SHS, types.en_EC_SectionShape.SFB ' RHS
                    kappa = sectdepth - tf / 2 - ycg
            End Select

            Dim ecs As Double = shearCentrCtrlBtmFlange
            Dim MTQ As Double = MomentTorque ' therefore a uniform moment is assumed
            ' Evaluating at z1 = L/2 makes z1/L - (z1/L)^2 equal 0.25, so the quadratic term in
            ' phi reduces to (L/aa)^2 / 8.
            Dim z1 As Double = L / 2

            ' assume net flange area = f.a
            Dim aa As Double = Math.Sqrt(E * Iw / G / It)
            ' aa = sqrt(E*Iw / (G*It)) is the torsional length parameter. At midspan Cosh(z1/aa) -
            ' Tanh(L/(2aa))*Sinh(z1/aa) equals 1/Cosh(L/(2aa)), so phi = MTQ*aa^2/(G*It*L) *
            ' ((L/aa)^2/8 + 1/Cosh(L/(2aa)) - 1).
            phi = MTQ * aa ^ 2 / (G * It * L) * (((L / aa) ^ 2 / 2 * (z1 / L - (z1 / L) ^ 2) + Math.Cosh(z1 / aa) - Math.Tanh(L / (2 * aa)) * Math.Sinh(z1 / aa)) - 1)
            ' With the same identity this is |MTQ/(G*It*L) * (1/Cosh(L/(2aa)) - 1)|; it is zero
            ' when MTQ is zero and grows towards |MTQ/(G*It*L)| as L/aa becomes large.
            phi2 = Math.Abs(MTQ / (G * It * L) * (-1 + Math.Cosh(z1 / aa) - Math.Tanh(L / (2 * aa)) * Math.Sinh(z1 / aa)))

            ' EC does not tell us how to calc. kappa...I include it by comparison
            Dim k1 As Double = phi2 * (kappa - ecs)

            ' Second moment of area of the top flange about its own vertical axis; here it is only
            ' written to the report.
            Dim Ifc As Double = tf * bt ^ 3 / 12
            Dim Ift As Double = -1

            ' For RHS, SHS and SFB a second rectangle tp by bp is added to the bottom flange term,
            ' so callers pass tp and bp for these shapes; the -1 defaults are otherwise used as
            ' they are.
            Select Case SectShape
                Case types.en_EC_SectionShape.IorH
                    Ift = tf * bb ^ 3 / 12
                Case types.en_EC_SectionShape.RHS, types.en_EC_SectionShape.SHS, types.en_EC_SectionShape.SFB ' RHS
                    Ift = tf * bb ^ 3 / 12 + tp * bp ^ 3 / 12
            End Select

            ' Warping moment demand is E * Ift * k1, where k1 = phi2 * (kappa - ecs) scales the
            ' twist term by the lever arm measured from the shear centre.
            Dim M_wEd As Double = E * Ift * k1
            ' tf * bt^2 / 4 is the plastic modulus of a bt-wide, tf-thick rectangle bent about its
            ' thickness axis, so M_wRk is the flange's plastic moment.
            Dim M_wRk As Double = tf * bt ^ 2 * fy / 4 ' for structural hollow BOX SECTION resistance to torsional warping
            Dim Mz_Ed As Double = 0 ' beam only tested about major axis

            ' Only feeds kzw; because Mz_Ed is fixed at 0, kzw comes out as 1 whatever Wz is.
            Dim Mz_rk As Double = Wz * fy
            Dim Mz_Rd As Double = Mz_rk / gamma_M0
            Dim M_wRd As Double = M_wRk / gamma_M0
            ' Example: M_wEd / M_wRd = 0.5 gives kw = 0.7 - 0.1 = 0.6; kw falls to 0.5 when the
            ' warping demand reaches its resistance.
            Dim kw As Double = 0.7 - 0.2 * M_wEd / M_wRd
            Dim kzw As Double = 1 - Mz_Ed / Mz_Rd
            ' Amplifies the warping term as My nears My_cr, which is the Mcr returned through
            ' CalcLTBProperties. My = 100 and My_cr = 400 give 1.333; My = My_cr divides by zero,
            ' and My > My_cr makes the factor negative.
            Dim k_alpha As Double = 1 / (1 - My / My_cr)

            ' Continuing the examples: 0.6 * 1 * 1.333 * 0.5 = 0.4.
            term3 = kw * kzw * k_alpha * M_wEd / M_wRd

            ' term2 stays 0, so UF1 is the LTB ratio plus the warping term, for example 0.515 +
            ' 0.4 = 0.915; values above 1 mean the combined check fails.
            UF1 = term1 + term2 + term3

            ' output UF based on total stress method
            Dim Wz_flange As Double = tf * bt ^ 2 / 6
            ' The second utilisation adds major-axis bending stress to warping stress in the
            ' flange, using the elastic flange modulus tf*bt^2/6, which is two thirds of the
            ' plastic value used for M_wRk.
            Dim sigma_total As Double = My / Wy + M_wEd / Wz_flange
            UF2 = sigma_total / fy

            ' add to print variables
            out_data.Add(phi2)
            out_data.Add(k1)
            out_data.Add(Ift)
            out_data.Add(M_wEd)
            out_data.Add(kw)
            out_data.Add(kzw)
            out_data.Add(k_alpha)
            out_data.Add(M_wRd)
            out_data.Add(Mb_Rd)
            out_data.Add(UF1)
            out_data.Add(UF2)
            out_data.Add(sigma_total)
            out_data.Add(fy)
            out_data.Add(Wy)
            out_data.Add(Wz_flange)
            out_data.Add(My)

            stri = stri & vbLf
            stri = stri & "***  CalcCombinedLTBAndTorsion:" & vbLf
            stri = stri & "SIDS_CommonCalcs/EC_member_check/CalcCombinedLTBAndTorsion" & vbLf
            stri = stri & "section class         = " & CInt(sectClass) & vbLf
            stri = stri & "G                     = " & G & vbLf
            stri = stri & "E                     = " & E & vbLf
            stri = stri & "shear centre          = " & shearCentrCtrlBtmFlange & vbLf
            stri = stri & "Mx                    = " & Mx & vbLf
            stri = stri & "Wply                  = " & Wply & vbLf
            stri = stri & "Wely                  = " & Wely & vbLf
            stri = stri & "Wplz                  = " & Wplz & vbLf
            stri = stri & "Welz                  = " & Welz & vbLf

            stri = stri & "gamma_M0              = " & gamma_M0 & vbLf
            stri = stri & "gamma_M1              = " & gamma_M1 & vbLf
            stri = stri & "sect depth            = " & sectdepth & vbLf
            stri = stri & "tf                    = " & tf & vbLf
            stri = stri & "tw                    = " & tw & vbLf
            stri = stri & "bt                    = " & bt & vbLf
            stri = stri & "bb                    = " & bb & vbLf
            stri = stri & "E                     = " & E & vbLf

            stri = stri & "Wy                    = " & Wy & vbLf
            stri = stri & "fy                    = " & fy & vbLf

            stri = stri & "My_Ed                 = " & My & vbLf

            stri = stri & "alpha_LT              = " & alpha_LT & vbLf
            stri = stri & "term1                 = " & term1 & vbLf
            stri = stri & "term2                 = " & term2 & vbLf

            stri = stri & "ecs                   = " & ecs & vbLf
            stri = stri & "MTQ                   = " & MTQ & vbLf
            stri = stri & "z1                    = " & z1 & vbLf
            stri = stri & "aa                    = " & aa & vbLf
            stri = stri & "phi2                  = " & phi2 & vbLf
            stri = stri & "kappa                 = " & k1 & vbLf

            stri = stri & "Ifc                   = " & Ifc & vbLf
            stri = stri & "M_wEd                 = " & M_wEd & vbLf
            stri = stri & "M_wRk                 = " & M_wRk & vbLf
            stri = stri & "Mz_Ed                 = " & Mz_Ed & vbLf
            stri = stri & "Mz_rk                 = " & Mz_rk & vbLf
            stri = stri & "kw                    = " & kw & vbLf
            stri = stri & "kzw                   = " & kzw & vbLf
            stri = stri & "k_alpha               = " & k_alpha & vbLf
            stri = stri & "term3                 = " & term3 & vbLf

            stri = stri & "Wz_flange             = " & Wz_flange & vbLf
            stri = stri & "UF1 (ltb + TQ)        = " & CStr(UF1) & vbLf
            stri = stri & "sigma_total           =  My_Ed / Wy + M_wEd / Wz_flange" & vbLf
            stri = stri & "sigma_total           = " & CStr(sigma_total) & vbLf
            stri = stri & "UF2 (local)           = " & CStr(UF2) & vbLf & vbLf
        End Sub

        ''' <summary>
        ''' Calulates effective width of slab for composite beam according to EC3
        ''' </summary>
        Public Sub CalcEffectiveWidthOfSlab(ByVal n_th As Integer, ByVal SPAN As Double,
                                            ByVal BS1 As Double, ByVal BS2 As Double, ByVal x_coord As Double,
                                            ByRef beff1 As Double, ByRef beff2 As Double, ByRef beff_full As Double, ByRef strix As String) Implements IMember.CalcEffectiveWidthOfSlab


            ' Each outstand width is the smaller of SPAN / n_th and half the gap to the next beam.
            ' For example SPAN = 8, n_th = 8 and BS1 = 3 give b0_1 = min(1, 1.5) = 1.
            Dim b0_1 As Double = Math.Min(SPAN / n_th, BS1 / 2)
            Dim b0_2 As Double = Math.Min(SPAN / n_th, BS2 / 2)
            ' The end reduction factor is capped at 1; with SPAN = 8 and b0_1 = 1 it is 0.55 + 0.2
            ' = 0.75.
            Dim B1 As Double = Math.Min(0.55 + 0.025 * SPAN / b0_1, 1)
            Dim B2 As Double = Math.Min(0.55 + 0.025 * SPAN / b0_2, 1)

            ' Within the first quarter span the width rises linearly from B*b0 at the support to
            ' b0 at the quarter point. With the numbers above, x = 1 gives 1 * (0.75 + 4*0.25*1/8)
            ' = 0.875, and x = 2 gives exactly 1.0, meeting the middle region.
            If (x_coord <= 0.25 * SPAN) Then
                beff1 = b0_1 * (B1 + (4 * (1 - B1) * x_coord / SPAN))
                beff2 = b0_2 * (B2 + (4 * (1 - B2) * x_coord / SPAN))
            ElseIf (x_coord >= 0.75 * SPAN) Then
                ' Mirror of the left-end taper, measured from the right support using SPAN -
                ' x_coord.
                beff1 = b0_1 * (B1 + (4 * (1 - B1) * (SPAN - x_coord) / SPAN))
                beff2 = b0_2 * (B2 + (4 * (1 - B2) * (SPAN - x_coord) / SPAN))
            Else
                ' Between the quarter points the full outstand widths apply unreduced.
                beff1 = b0_1
                beff2 = b0_2
            End If
            ' full effective width
            beff_full = beff1 + beff2

            strix = strix & "***  Effective width of slab" & vbLf
            strix = strix & "SIDS_CommonCalcs/EC_member_check/CalcEffectiveWidthOfSlab" & vbLf
            strix = strix & "beff1                 = " & beff1 & vbLf
            strix = strix & "beff2                 = " & beff2 & vbLf
            strix = strix & "Be                    = " & beff_full & vbLf
        End Sub


        ''' <summary>
        ''' Calcs moment capacity of steel channel section within Asymmetrical Composite Beam (assumes full shear connection)
        ''' </summary>
        Public Sub CalcPlasticMomentResistOfCompositeASB(depthConcreteSlab As Double, deckDepth As Double, BS1 As Double, BS2 As Double,
                                                         Load_coord As Double,
                                                         bt As Double, tf As Double,
                                                         d As Double, r As Double,
                                                         tw As Double, x_coord As Double, fsb As Double, fck As Double,
                                                         gamma_c As Double, span As Double,
                                                         ByRef Nc1 As Double, ByRef Nc2 As Double, ByRef out_data As ArrayList, ByRef Nc As Double, ByRef strix As String) Implements IMember.CalcPlasticMomentResistOfCompositeASB
            ' DS = sect depth
            ' x_coord = distance from ASB left support

            ' work out web depth (between fillets)
            Dim dpth_fillets As Double = d - (2 * tf) - (2 * r)

            ' shear connection
            Dim Fbond As Double = (bt + tf + (dpth_fillets + (2 * r)) - (0.5 * tw)) * x_coord * fsb
            ' Fbond above simplifies to (bt + d - tf - 0.5*tw) * x_coord * fsb, because
            ' dpth_fillets + 2r equals d - 2*tf.
            Dim fcd As Double = fck / gamma_c

            ' calc Nc1 to give N [concrete crushing]
            Dim Ds As Double = depthConcreteSlab - deckDepth
            Dim beffx, beff1, beff2 As Double
            ' n_th is fixed at 16 here, so each outstand is limited to span/16 or half its beam
            ' spacing.
            CalcEffectiveWidthOfSlab(16, span, BS1, BS2, x_coord, beff1, beff2, beffx, strix)
            ' Crushing force of the slab depth above the deck over the effective width, at 0.85 of
            ' the design strength.
            Nc1 = 0.85 * fcd * Ds * beffx

            ' calc Nc2 to give N [shear failure on plane of loading]

            Dim theta_f_rad As Double = 45 / 180 * Math.PI
            Dim n_coord As Double = Load_coord
            ' fck is divided by 1000000 before the 250 term; for example fck = 30e6 gives 0.6 * (1
            ' - 30/250) = 0.528.
            Dim ni As Double = 0.6 * (1 - (fck / 1000000) / 250)

            ' At 45 degrees, 2*sin*cos equals 1, so Nc2 reduces to Ds * Load_coord * ni * fcd.
            Nc2 = 2 * Ds * n_coord * ni * fcd * Math.Sin(theta_f_rad) * Math.Cos(theta_f_rad)

            ' either the slab crushes [Nc1] or we get a shearing type failure [Nc2]
            Nc = Math.Min(Nc1, Nc2)

            ' Four values are appended in this order. Fbond appears here and in the report but
            ' does not enter Nc, which is the smaller of Nc1 and Nc2.
            out_data.Add(Ds)
            out_data.Add(beffx)
            out_data.Add(Nc)
            out_data.Add(Fbond)

            strix = strix & vbLf
            strix = strix & "***  CalcPlasticMomentResistOfCompositeASB:" & vbLf
            strix = strix & "SIDS_CommonCalcs/EC_member_check/CalcPlasticMomentResistOfCompositeASB" & vbLf
            strix = strix & "dpth_fillets          = " & dpth_fillets & vbLf
            strix = strix & "bt                    = " & bt & vbLf
            strix = strix & "tf                    = " & tf & vbLf
            strix = strix & "r                     = " & r & vbLf
            strix = strix & "tw                    = " & tw & vbLf
            strix = strix & "fsb                   = " & fsb & vbLf
            strix = strix & "x_coord               = " & x_coord & vbLf
            strix = strix & "Fbond                 = " & Fbond & vbLf
            strix = strix & "Beffx                 = " & beffx & vbLf
            strix = strix & "Ds                    = " & Ds & vbLf
            strix = strix & "fcd                   = " & fcd & vbLf
            strix = strix & "Nc1                   = " & Nc1 & vbLf
            strix = strix & "theta_f_rad           = " & theta_f_rad & vbLf
            strix = strix & "deltax                = " & Load_coord & vbLf
            strix = strix & "fck                   = " & fck & vbLf
            strix = strix & "ni                    = " & ni & vbLf
            strix = strix & "Nc2                   = " & Nc2 & vbLf
            strix = strix & "Nc                    = " & Nc & vbLf & vbLf

        End Sub

        ''' <summary>
        ''' Calculates Mcr for an unrestrained beam, according to EC3
        ''' </summary>
        Private Function calcMcr(SectShape As types.en_EC_SectionShape, LTB_coeff As types.en_EC_LoadType, Mcr_equat_type As types.en_EC_Mcr_section_type,
                                                  sectDepth As Double, tf As Double, tw As Double, bt As Double, bb As Double,
                                                  E As Double, Iz As Double, L As Double, Iw As Double, G As Double, It As Double, shearCentrCtrlBtmFlange As Double,
                                                 ByRef strix As String, Optional ByVal tp As Double = -1, Optional ByVal bp As Double = -1) As Double

            ' LOAD CASE CONSTANTS FOR LTB
            ' See BS EN 1993-1-1:2005, page 88 (66/114)
            Dim C1 As Double
            Dim C2 As Double
            Dim c3 As Double

            ' pick C1 & C2 & c3 for each load-case type
            Select Case LTB_coeff
                ' Sets C1, C2 and c3 for each load case; any other load type leaves all three at
                ' 0, so Mcr comes out 0.
                Case types.en_EC_LoadType.PointLoadAtMidSpan, types.en_EC_LoadType.OnePointLoadSomewhere
                    C1 = 1.35 'used for PL
                    C2 = 0.59 'used for PL
                    c3 = 0.411
                Case types.en_EC_LoadType.TwoSymmetricalPointLoads
                    C1 = 1.04 '2 point loads : same formula as central PL
                    C2 = 0.42 'as above
                    c3 = 0.562
                Case types.en_EC_LoadType.UDL_only
                    C1 = 1.127
                    C2 = 0.45
                    c3 = 0.525
                Case types.en_EC_LoadType.UDL_plus_PL
                    C1 = 1
                    C2 = 0.42
                    c3 = 1
            End Select

            ' CALCULATE CRITICAL ELASTIC MOMENT ****************
            Dim Mcr As Double = C1 * Math.PI ^ 2 * E * Iz / (L ^ 2)

            ' create variables for
            Dim psi_f As Double 'ranges from -1 to +1
            ' These stay 0 when the closed-section branch is taken and are printed as 0 in the
            ' report below.
            Dim Ifc As Double
            Dim Ift As Double
            Dim zj As Double
            Dim zs As Double
            Dim za As Double
            Dim zg As Double

            ' Setting C2 and c3 to 0 affects only the report, since the closed-section formula
            ' does not use them.
            If Mcr_equat_type = types.en_EC_Mcr_section_type.closed_section Then
                C2 = 0 ' in BS EN 1993-1-1:2005, Table 6.6
                c3 = 0
                ' The product simplifies to Mcr = C1 * PI / L * sqrt(E*Iz*G*It), the
                ' uniform-torsion form without warping or load-height terms.
                Dim term33 As Double = G * It * (L ^ 2) / Math.PI ^ 2 / E / Iz
                Mcr = Mcr * Math.Sqrt(term33)
            Else
                ' open sections : Mcr also relies on the top flange too
                Ifc = tf * bt ^ 3 / 12
                ' bottom flange second moment of area
                Select Case SectShape
                    Case types.en_EC_SectionShape.IorH
                        Ift = tf * bb ^ 3 / 12
                    Case types.en_EC_SectionShape.RHS, types.en_EC_SectionShape.SHS, types.en_EC_SectionShape.SFB
                        Ift = tf * bb ^ 3 / 12 + tp * bp ^ 3 / 12
                End Select
                ' monosymmetry coefficient
                psi_f = (Ifc - Ift) / (Ifc + Ift)
                ' zs is measured down from the top flange's mid-thickness to the shear centre,
                ' which is given as a distance above the bottom flange.
                zs = sectDepth - shearCentrCtrlBtmFlange - (tf / 2)
                za = sectDepth - tf ' distance between the flange centroids 
                ' zs - za simplifies to tf/2 - shearCentrCtrlBtmFlange, so zg depends only on the
                ' flange thickness and the shear-centre position.
                zg = zs - za

                ' use zj constant to calculate how far the load is applied with respect to the shear centre of the beam
                ' doing this at mid-span only, which is not accurate enough for a non-STD load-case
                ' assumes load applied at the TOP of the beam
                Dim zd As Double = sectDepth
                Dim zt As Double = zd - tf

                ' psi_f lies between -1 and +1 and is 0 for equal flanges, which makes zj 0. Ifc =
                ' 2*Ift gives psi_f = 1/3 and zj = 0.8 * (1/3) * zt / 2; a negative psi_f takes
                ' the unscaled branch.
                If psi_f >= 0 Then
                    zj = 0.8 * psi_f * zt / 2
                Else
                    zj = psi_f * zt / 2
                End If

                ' ELASTIC CRITICAL LTB MOMENT - CORRECT EQN (BS EN 1993-1-1:2005, page 89 (67/114), eqn 3.117) ********
                Dim term1 As Double = Iw / Iz
                ' Ratio of uniform torsional stiffness to the Euler term; with term1 this forms
                ' the square-root part of the general Mcr expression.
                Dim term2 As Double = G * It * (L ^ 2) / (Math.PI ^ 2) / E / Iz
                Dim term3 As Double = C2 * zg - c3 * zj
                Dim term3_2 As Double = C2 * zg - c3 * zj

                ' Mcr = C1*PI^2*E*Iz/L^2 * (sqrt(Iw/Iz + G*It*L^2/(PI^2*E*Iz) + (C2*zg - c3*zj)^2)
                ' - (C2*zg - c3*zj)); a positive (C2*zg - c3*zj) lowers Mcr.
                Mcr = Mcr * (Math.Sqrt(term1 + term2 + term3 ^ 2) - term3_2)
            End If

            ' output to rang
            strix = strix & vbLf
            strix = strix & "***  CalcMcr:" & vbLf
            strix = strix & "SIDS_CommonCalcs/EC_member_check/CalcMcr" & vbLf
            strix = strix & "C1                    = " & C1 & vbLf
            strix = strix & "C2                    = " & C2 & vbLf
            strix = strix & "C3                    = " & c3 & vbLf
            strix = strix & "Ifc                   = " & Ifc & vbLf
            strix = strix & "Ift                   = " & Ift & vbLf
            strix = strix & "psi_f                 = " & psi_f & vbLf
            strix = strix & "sectDepth             = " & sectDepth & vbLf
            strix = strix & "zj                    = " & zj & vbLf
            strix = strix & "zs                    = " & zs & vbLf
            strix = strix & "za                    = " & za & vbLf
            strix = strix & "zj                    = " & zj & vbLf
            strix = strix & "Mcr                   = " & Mcr & vbLf & vbLf

            Return Mcr

        End Function

        ''' <summary>
        ''' Calculates chi and phi for the LTB check of an unrestrained beam, according to EC3.
        ''' </summary>
        Private Sub CalcChi_LT_reductionFactForLTB(sectType As types.en_EC_SectionShape,
                                                   sectDepth As Double, bt As Double, lambda_LT_dash As Double,
                                                   ByRef fi_LT As Double, ByRef chi_LT As Double, ByRef strix As String,
                                                   ByRef curve As types.en_EC_BucklingCurve)

            ' Stays 0 for shapes not listed below, which reduces fi_LT to 0.5*(1 + lambda^2).
            Dim alpha_LT As Double
            Dim curveChar As String = String.Empty

            ' Buckling Curve Selection Criteria
            Select Case sectType
                ' A depth to top-width ratio of 2 or less selects curve A (imperfection 0.21);
                ' deeper sections use curve B (0.34).
                Case types.en_EC_SectionShape.IorH
                    ' SLENDERNESS - 3.3.2
                    If sectDepth / bt <= 2 Then
                        curve = types.en_EC_BucklingCurve.Curve_A
                        curveChar = "Curve A"
                        alpha_LT = 0.21
                    Else
                        curve = types.en_EC_BucklingCurve.Curve_B
                        curveChar = "Curve B"
                        alpha_LT = 0.34
                    End If

                Case types.en_EC_SectionShape.RHS, types.en_EC_SectionShape.SHS, types.en_EC_SectionShape.SFB

                    ' Hollow and SFB shapes sit one curve lower: curve B up to a ratio of 2, curve
                    ' C (0.49) above.
                    If sectDepth / bt <= 2 Then
                        curve = types.en_EC_BucklingCurve.Curve_B
                        curveChar = "Curve B"
                        alpha_LT = 0.34
                    Else
                        curve = types.en_EC_BucklingCurve.Curve_C
                        curveChar = "Curve C"
                        alpha_LT = 0.49
                    End If

            End Select

            ' CALCULATE CHI_LT REDUCTION FACTOR ****************************************************
            fi_LT = 0.5 * (1 + alpha_LT * (lambda_LT_dash - 0.2) + lambda_LT_dash ^ 2)

            ' At a slenderness of 0.2, fi_LT is 0.52 and the root is 0.48, giving exactly 1.
            ' Smaller slenderness would give more than 1, so Min caps chi_LT at 1.
            chi_LT = Math.Min(1, 1 / (fi_LT + Math.Sqrt(fi_LT ^ 2 - lambda_LT_dash ^ 2)))

            ' output to rang
            strix = strix & vbLf
            strix = strix & "***  Chi_LT Reduction factor:" & vbLf
            strix = strix & "SIDS_CommonCalcs/EC_member_check/CalcChi_LT_reductionFactForLTB" & vbLf
            strix = strix & "Curve                 = " & curveChar & vbLf
            strix = strix & "alpha_LT              = " & alpha_LT & vbLf
            strix = strix & "fi_LT                 = " & fi_LT & vbLf
            strix = strix & "chi_LT                = " & CStr(chi_LT) & vbLf & vbLf

        End Sub

        ''' <summary>
        ''' Calculates the transverse reinforcement ratio of a slab for a composite section, according to EC4
        ''' </summary>
        Public Sub CalcTransverseReinforcementRatio(ByVal n_th As Integer, ByVal span As Double, ByVal fck As Double, ByVal fyrk As Double,
                                                  ByVal fy As Double, ByVal Asf As Double,
                                                  ByVal gamma_s As Double, ByVal gamma_c As Double,
                                                  ByVal hf As Double,
                                                  ByVal bs1 As Double, ByVal bs2 As Double,
                                                  ByVal x_coord As Double,
                                                  ByRef beff1 As Double, ByRef beff2 As Double,
                                                  ByRef UF As Double, ByRef reinf_ratio As Double,
                                                  ByRef strix As String, ByRef out_data As ArrayList,
                                                  Optional Ds As Double = Double.MaxValue, Optional ByVal Nq As Double = Double.MaxValue) Implements IMember.CalcTransverseReinforcementRatio

            ' Computed from fck and fyrk both divided by 1000000; for fck = 30e6 and fyrk = 500e6
            ' it is 0.08 * 5.477 / 500 = 0.000876. It goes to the output list and nowhere else.
            Dim alpha As Double = 0.08 * Math.Sqrt(fck / 1000000) / (fyrk / 1000000)
            Dim fcd As Double = fck / gamma_c
            Dim Fsd_ As Double = fyrk / gamma_s

            ' Double.MaxValue marks Ds as not supplied, in which case the flange depth hf is used.
            If Ds = Double.MaxValue Then Ds = hf

            Dim beffx As Double = 0
            CalcEffectiveWidthOfSlab(n_th, span, bs1, bs2, x_coord, beff1, beff2, beffx, strix)

            Dim Nc As Double = 0.85 * fcd * Ds * beffx
            ' With Nq left at Double.MaxValue the slab crushing force Nc governs; half of the
            ' governing force is taken as the longitudinal force to transfer.
            Dim deltaFd As Double = Math.Min(Nc, Nq) / 2
            Dim deltax As Double = span / 2

            ' Longitudinal shear stress is the force spread over depth hf and half the span.
            Dim niEd As Double = deltaFd / (hf * deltax)
            Dim theta As Double = 0.4625122517784973
            ' Dividing by 1/Tan(theta) is multiplying by Tan(theta), so the ratio is niEd * hf *
            ' Tan(theta) / Fsd_.
            reinf_ratio = niEd * hf / (1.0 / Math.Tan(theta)) / Fsd_ ' reinforcement ratio
            Dim ni As Double = 0.6 * (1 - (fck / 1000000) / 250)
            ' Ratio of the shear stress to the strut crushing limit ni*fcd*sin*cos; with fcd =
            ' 20e6 and ni = 0.528 the limit is 10.56e6 times sin(theta)*cos(theta).
            UF = niEd / (ni * fcd * Math.Sin(theta) * Math.Cos(theta))

            ' add to print variables
            out_data.Add(alpha)
            out_data.Add(fcd)
            out_data.Add(Fsd_)
            out_data.Add(fck)
            out_data.Add(Ds)
            out_data.Add(beffx)
            out_data.Add(Nc)
            out_data.Add(deltaFd)
            out_data.Add(deltax)
            out_data.Add(niEd)
            out_data.Add(theta)
            out_data.Add(hf)
            out_data.Add(reinf_ratio)
            out_data.Add(ni)
            out_data.Add(UF)

            strix = strix & vbLf
            strix = strix & "***  Transverse reinforcement ratio:" & vbLf
            strix = strix & "SIDS_CommonCalcs/EC_member_check/CalcTransverseReinforcementRatio" & vbLf
            strix = strix & "fcd                   = " & fcd & vbLf
            strix = strix & "Ds                    = " & Ds & vbLf
            strix = strix & "Beffx                 = " & beffx & vbLf
            strix = strix & "Nc                    = " & Nc & vbLf
            strix = strix & "deltaFd               = " & deltaFd & vbLf
            strix = strix & "deltax                = " & deltax & vbLf
            strix = strix & "niEd                  = " & niEd & vbLf
            strix = strix & "hf                    = " & hf & vbLf
            strix = strix & "reinf_ratio           = " & reinf_ratio & vbLf
            strix = strix & "theta                 = " & theta & vbLf
            strix = strix & "UF(concrete resistance of compression struts) = " & UF & vbLf & vbLf

        End Sub

    End Class

End Namespace

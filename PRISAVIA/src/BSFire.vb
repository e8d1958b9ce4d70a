' Computes fire-condition moment capacities for composite slabs and, in ABF, solves the support
' reaction and deflected shape of a slab strip whose segments follow a tabulated moment–rotation
' curve (Phi, Mom_Res, eav, DeckForce). Fire225, Fire210 and FireShallow turn section geometry and
' a fire rating into sagging and hogging capacities, using FireTemP temperatures and the
' Barstrength and Concstrength reduction tables. ABF builds static segment moments from self
' weight, point loads and patch loads. It then either hands off to ssdesign or iterates a central
' reaction P_cen (later, a support rotation through Support_moment) until the deflection at
' segment segS is near zero. Each trial calls find_rots to place every segment's moment on the
' curve, then integrates the segment curvatures as circular arcs. The module fields carry this
' state between ABF, ssdesign, find_rots and Support_moment, so those routines rely on ABF having
' set nseg and the load arrays first.
Imports System.Math

Module BSFire
    ' Working state of the fibre fire analysis (ABF and the routines it calls).
    Private sign As Single
    ''' <summary>
    ''' P_cen is the upward central reaction under trial. FindPhi is the support rotation tried once
    ''' the search switches to rotation control; it is stepped by FindPhi_inc and paired with
    ''' FindPhi_prev for secant updates. xl is the scratch segment-centre position shared by ABF,
    ''' ssdesign and Support_moment.
    ''' </summary>
    Private xl, P_cen, FindPhi, FindPhi_inc, FindPhi_prev, Phi_max, Phi_Max_mom, Phi_Min_mom As Single
    ''' <summary>
    ''' End reactions from point loads (PtL sums) and patch loads (ADL sums); the _Tot values add
    ''' both sets and feed the end reactions Ri(1) and Ri(3).
    ''' </summary>
    Private ReactionA, ReactionB, ReactA_Tot, ReactB_Tot, SumPtLa, SumPtLb, SumADLa, SumADLb As Single
    ''' <summary>
    ''' Def_prev pairs with the previous unknown for the secant step; Defl_max is the largest
    ''' adjusted deflection and FForce_Max the largest Fire.Force seen in the bond scan.
    ''' </summary>
    Private PtL_mom, ADL_mom, Max_App_Mom, FForce_Max, Def_prev, Defl_max, Defl_limit As Single
    Private bond_len, BLen_Max, max_strain As Single
    ''' <summary>
    ''' Load arrays are 1-based: ABF redimensions them to the load count and fills indices 1 to
    ''' count, leaving index 0 unused.
    ''' </summary>
    Private ADL(), ADLWid(), ADL_start(), ADL_end(), PtL(), PtWid(), locPtL() As Single
    Private nseg, found As Integer
    ''' <summary>
    ''' Search-control flags for ABF. High_Rot switches from stepping P_cen to stepping FindPhi,
    ''' NoSolution is set by find_rots or Support_moment when the curve cannot be matched, MaxRot by
    ''' Support_moment when FindPhi lies past the curve, Limits marks a pass that already nudged the
    ''' unknown, and LastStep marks that P_cen has been pushed to its upper bound.
    ''' </summary>
    Private High_Rot, NoSolution, MaxRot, Limits, LastStep, First_Pass, Single_Span, lastR As Boolean
    Private msg As String
    ''' <summary>
    ''' Returns the sagging capacity mfisag and hogging capacity mfihog through its ByRef arguments.
    ''' Both are zeroed first, and the sagging part is always computed even when the rating is not
    ''' one of the listed ones.
    ''' </summary>
    Sub Fire225(ByRef fc As Single, ByRef slabdepth As Single, ByRef barpy As Single, ByRef meshpy As Single, ByRef conc_type As Single, ByRef fr As Single, ByRef mesh_area As Single, ByRef dia_sag As Single, ByRef axis As Single, ByRef cover As Single, ByRef mfisag As Single, ByRef mfihog As Single)
        Dim p_a_sag As Single
        Dim p_a_hog As Single
        Dim assumed_rw As Single
        Dim bar_fac As Single
        Dim Lamda_tot As Single
        Dim fibre_height As Single
        Dim lever_arm As Single
        Dim fav As Single
        Dim mesh_position As Single
        Dim mom_hog As Single
        Dim mfi_eq As Single
        Dim z As Single
        Dim steel_py As Single

        mfisag = 0
        mfihog = 0

        ' conc_type 0 selects the 2400 branch of every curve pair below; any other value selects
        ' the 1900 branch.
        If conc_type = 0 Then
            steel_py = 2400
        Else
            steel_py = 1900
        End If

        ' Each rating has a quartic fit in axis whose result is handed to Barstrength as its
        ' temperature argument; the 1900 branches take 90 percent of the same fit. Unlisted
        ' ratings give 0, which Barstrength lifts to its 100.01 floor and reads as a factor of
        ' exactly 1.
        If fr = "60" And steel_py = 2400 Then
            assumed_rw = 0.0000035314 * axis ^ 4 - 0.0020679 * axis ^ 3 + 0.4444 * axis ^ 2 - 42.213 * axis + 1619.4
        ElseIf fr = "60" And steel_py = 1900 Then
            assumed_rw = 0.9 * (0.0000035314 * axis ^ 4 - 0.0020679 * axis ^ 3 + 0.4444 * axis ^ 2 - 42.213 * axis + 1619.4)
        ElseIf fr = "90" And steel_py = 2400 Then
            assumed_rw = 0.0000040307 * axis ^ 4 - 0.0021501 * axis ^ 3 + 0.42087 * axis ^ 2 - 38.397 * axis + 1690.6
        ElseIf fr = "90" And steel_py = 1900 Then
            assumed_rw = 0.9 * (0.0000040307 * axis ^ 4 - 0.0021501 * axis ^ 3 + 0.42087 * axis ^ 2 - 38.397 * axis + 1690.6)
        ElseIf fr = "120" And steel_py = 2400 Then
            assumed_rw = 0.0000027279 * axis ^ 4 - 0.0015102 * axis ^ 3 + 0.3056 * axis ^ 2 - 29.686 * axis + 1603.8
        ElseIf fr = "120" And steel_py = 1900 Then
            assumed_rw = 0.9 * (0.0000027279 * axis ^ 4 - 0.0015102 * axis ^ 3 + 0.3056 * axis ^ 2 - 29.686 * axis + 1603.8)
        Else
            assumed_rw = 0
        End If

        Call Barstrength(bar_fac, assumed_rw)

        ' Sagging force of one bar: circular area of dia_sag times barpy, reduced by bar_fac.
        p_a_sag = dia_sag ^ 2 * 3.1415926 / 4 * barpy * bar_fac

        ' lever_arm divides that force by barpy and by fc. Half of it is taken off slabdepth -
        ' axis to give fav, the arm used for the sagging moment.
        lever_arm = p_a_sag / barpy / fc
        fav = slabdepth - axis - 0.5 * lever_arm
        ' The moment is scaled by 10^-6 and divided by Deck.st / 1000.
        mfisag = p_a_sag * fav * 0.000001 / (Deck.st / 1000)

        ' Lamda_tot is the mesh tension that the hogging search must reach: mesh_area times
        ' Deck.st / 1000 times meshpy / 1000.
        Lamda_tot = mesh_area * Deck.st / 1000 * meshpy / 1000
        ' Mesh depth treats one fifth of mesh_area as a single bar area and subtracts half its
        ' diameter. For mesh_area 142 the bar area is 28.4 and the diameter about 6.01, so
        ' mesh_position = slabdepth - cover - 3.0.
        mesh_position = slabdepth - cover - Sqrt(mesh_area / 5 * 4 / 3.1415926) / 2
        z = 0
        fibre_height = 0.1
        ' Raises z in steps of fibre_height (0.1) until the rating's force fit p_a_hog reaches
        ' Lamda_tot or z passes a quarter of mesh_position. mom_hog is that force times
        ' mesh_position less a second fit in z. The exit test runs after both values are formed
        ' for the current z, so mom_hog belongs to the first z that meets a stop condition.
        Do
            If fr = "60" And steel_py = 2400 Then
                p_a_hog = fc * (0.000000008624 * z ^ 4 - 0.000004758 * z ^ 3 + 0.001182 * z ^ 2 - 0.02815 * z + 0.2958)
                mom_hog = p_a_hog * (mesh_position - (0.0000000629 * z ^ 4 - 0.00002668 * z ^ 3 + 0.003229 * z ^ 2 + 0.5485 * z))
            ElseIf fr = "60" And steel_py = 1900 Then
                p_a_hog = fc * (0.00000001327 * z ^ 4 - 0.000006865 * z ^ 3 + 0.001483 * z ^ 2 - 0.01184 * z + 0.3354)
                mom_hog = p_a_hog * (mesh_position - (0.00000007367 * z ^ 4 - 0.00003049 * z ^ 3 + 0.003825 * z ^ 2 + 0.4675 * z))
            ElseIf fr = "90" And steel_py = 2400 Then
                p_a_hog = fc * (0.00000000371 * z ^ 4 - 0.000001849 * z ^ 3 + 0.0006219 * z ^ 2 - 0.01335 * z + 0.1445)
                mom_hog = p_a_hog * (mesh_position - (0.0000000532 * z ^ 4 - 0.0000229 * z ^ 3 + 0.002973 * z ^ 2 + 0.5523 * z))
            ElseIf fr = "90" And steel_py = 1900 Then
                p_a_hog = fc * (0.00000000677 * z ^ 4 - 0.000003487 * z ^ 3 + 0.000916 * z ^ 2 + 0.00449 * z + 0.1034)
                mom_hog = p_a_hog * (mesh_position - (0.00000004184 * z ^ 4 - 0.00001842 * z ^ 3 + 0.00255 * z ^ 2 + 0.5031 * z))
            ElseIf fr = "120" And steel_py = 2400 Then
                p_a_hog = fc * (0.000000002836 * z ^ 4 - 0.0000008951 * z ^ 3 + 0.0003383 * z ^ 2 - 0.004006 * z + 0.03604)
                mom_hog = p_a_hog * (mesh_position - (0.00000003926 * z ^ 4 - 0.00001651 * z ^ 3 + 0.002274 * z ^ 2 + 0.5666 * z))
            ElseIf fr = "120" And steel_py = 1900 Then
                p_a_hog = fc * (0.000000006855 * z ^ 4 - 0.000003059 * z ^ 3 + 0.0007451 * z ^ 2 + 0.007507 * z + 0.0379)
                mom_hog = p_a_hog * (mesh_position - (0.00000003831 * z ^ 4 - 0.00001603 * z ^ 3 + 0.002176 * z ^ 2 + 0.5158 * z))
            Else
                ' Unmatched ratings keep p_a_hog at 0 and mom_hog at its initial 0, so the loop
                ' runs to the z limit and mfihog comes out 0.
                p_a_hog = 0
            End If

            If p_a_hog >= Lamda_tot Or z > 0.25 * mesh_position Then
                Exit Do
            End If
            z = z + fibre_height
        Loop
        ' The last mom_hog is divided by Deck.st / 1000 and then by 1000.
        mfihog = mom_hog / (Deck.st / 1000) / 1000
        mfi_eq = (16 * (mfisag + mfihog / 2) + Sqrt(256 * (mfisag + mfihog / 2) ^ 2 - 64 * mfihog ^ 2)) / 32
    End Sub

    ''' <summary>
    ''' Same sequence as Fire225 with its own fits: each axis fit carries a further -40, and several
    ''' of the force and arm fits in z are cubic rather than quartic.
    ''' </summary>
    Sub Fire210(ByRef fc As Single, ByRef slabdepth As Single, ByRef barpy As Single, ByRef meshpy As Single, ByRef conc_type As Single, ByRef fr As Single, ByRef mesh_area As Single, ByRef dia_sag As Single, ByRef axis As Single, ByRef cover As Single, ByRef mfisag As Single, ByRef mfihog As Single)
        Dim p_a_sag As Single
        Dim p_a_hog As Single
        Dim assumed_rw As Single
        Dim bar_fac As Single
        Dim Lamda_tot As Single
        Dim fibre_height As Single
        Dim lever_arm As Single
        Dim fav As Single
        Dim mesh_position As Single
        Dim mom_hog As Single
        Dim mfi_eq As Single
        Dim z As Single
        Dim steel_py As Single
        Dim M2, M1 As Single

        mfisag = 0
        mfihog = 0


        If conc_type = 0 Then
            steel_py = 2400
        Else
            steel_py = 1900
        End If

        ' The -40 sits inside the bracket, so the 1900 branches take 0.9 of the offset value as
        ' well.
        If fr = "60" And steel_py = 2400 Then
            assumed_rw = 0.0000025131 * axis ^ 4 - 0.0011003 * axis ^ 3 + 0.1875 * axis ^ 2 - 17.646 * axis + 987.89 - 40
        ElseIf fr = "60" And steel_py = 1900 Then
            assumed_rw = 0.9 * (0.0000025131 * axis ^ 4 - 0.0011003 * axis ^ 3 + 0.1875 * axis ^ 2 - 17.646 * axis + 987.89 - 40)
        ElseIf fr = "90" And steel_py = 2400 Then
            assumed_rw = 0.000000087994 * axis ^ 4 - 0.0001572 * axis ^ 3 + 0.051993 * axis ^ 2 - 9.4782 * axis + 1036.8 - 40
        ElseIf fr = "90" And steel_py = 1900 Then
            assumed_rw = 0.9 * (0.000000087994 * axis ^ 4 - 0.0001572 * axis ^ 3 + 0.051993 * axis ^ 2 - 9.4782 * axis + 1036.8 - 40)
        ElseIf fr = "120" And steel_py = 2400 Then
            assumed_rw = -0.00000080937 * axis ^ 4 + 0.00021217 * axis ^ 3 - 0.0084447 * axis ^ 2 - 4.9294 * axis + 1059.2 - 40
        ElseIf fr = "120" And steel_py = 1900 Then
            assumed_rw = 0.9 * (-0.00000080937 * axis ^ 4 + 0.00021217 * axis ^ 3 - 0.0084447 * axis ^ 2 - 4.9294 * axis + 1059.2 - 40)

        Else
            assumed_rw = 0
        End If
        Call Barstrength(bar_fac, assumed_rw)

        p_a_sag = dia_sag ^ 2 * 3.1415926 / 4 * barpy * bar_fac

        lever_arm = p_a_sag / barpy / fc
        fav = slabdepth - axis - 0.5 * lever_arm
        mfisag = p_a_sag * fav * 0.000001 / (Deck.st / 1000)

        Lamda_tot = mesh_area * Deck.st / 1000 * meshpy / 1000
        mesh_position = slabdepth - cover - Sqrt(mesh_area / 5 * 4 / 3.1415926) / 2
        z = 0
        fibre_height = 0.1
        M2 = 0
        M1 = 0
        ' Same stop rule as Fire225: the first z at which the force fit reaches Lamda_tot or z
        ' exceeds a quarter of mesh_position.
        Do
            If fr = "60" And steel_py = 2400 Then
                p_a_hog = fc * (-0.0000005823 * z ^ 3 + 0.0005497 * z ^ 2 - 0.001646 * z + 0.04766)
                mom_hog = p_a_hog * (mesh_position - (-0.000004253 * z ^ 3 + 0.001059 * z ^ 2 + 0.5932 * z))
            ElseIf fr = "60" And steel_py = 1900 Then
                p_a_hog = fc * (-0.0000004712 * z ^ 3 + 0.0005053 * z ^ 2 + 0.003784 * z + 0.04485)
                mom_hog = p_a_hog * (mesh_position - (-0.000004939 * z ^ 3 + 0.001357 * z ^ 2 + 0.5551 * z))
            ElseIf fr = "90" And steel_py = 2400 Then
                ' The 90 and 120 force fits have negative constant terms, so p_a_hog starts below
                ' zero at small z and the loop keeps stepping until the fit rises to Lamda_tot.
                p_a_hog = fc * (-0.000000006339 * z ^ 4 + 0.00000245 * z ^ 3 + 0.00007523 * z ^ 2 + 0.002827 * z - 0.001642)
                mom_hog = p_a_hog * (mesh_position - (0.00000009901 * z ^ 4 - 0.00004148 * z ^ 3 + 0.005151 * z ^ 2 + 0.4875 * z))
            ElseIf fr = "90" And steel_py = 1900 Then
                p_a_hog = fc * (-0.000000005682 * z ^ 4 + 0.000002202 * z ^ 3 + 0.00008795 * z ^ 2 + 0.006886 * z - 0.02011)
                mom_hog = p_a_hog * (mesh_position - (0.0000000515 * z ^ 4 - 0.00002426 * z ^ 3 + 0.003499 * z ^ 2 + 0.5051 * z))
            ElseIf fr = "120" And steel_py = 2400 Then
                p_a_hog = fc * (-0.000000004582 * z ^ 4 + 0.00000232 * z ^ 3 - 0.00006157 * z ^ 2 + 0.004439 * z - 0.01371)
                mom_hog = p_a_hog * (mesh_position - (-0.00001075 * z ^ 3 + 0.003078 * z ^ 2 + 0.5038 * z))
            ElseIf fr = "120" And steel_py = 1900 Then
                p_a_hog = fc * (-0.000000002906 * z ^ 4 + 0.000001569 * z ^ 3 + 0.00003204 * z ^ 2 + 0.004296 * z - 0.002302)
                mom_hog = p_a_hog * (mesh_position - (-0.000008328 * z ^ 3 + 0.002472 * z ^ 2 + 0.5113 * z))
            Else
                p_a_hog = 0
            End If

            If p_a_hog >= Lamda_tot Or z > 0.25 * mesh_position Then
                Exit Do
            End If
            z = z + fibre_height
        Loop
        mfihog = mom_hog / (Deck.st / 1000) / 1000
        mfi_eq = (16 * (mfisag + mfihog / 2) + Sqrt(256 * (mfisag + mfihog / 2) ^ 2 - 64 * mfihog ^ 2)) / 32
    End Sub

    ''' <summary>
    ''' Computes mfisag and mfihog for a slab on a trapezoidal deck described by Deckht, trug, bot
    ''' and ttx. Sagging uses the deck plates plus mesh when design_option is 3, and otherwise a
    ''' single bar at barpos. When design_option is not 1, hogging builds a rib compression block
    ''' against the mesh tension MOIy. A FireTemP error ends the routine early and leaves whatever
    ''' outputs were already assigned.
    ''' </summary>
    Sub FireShallow(ByRef dd As String, ByRef Deckht As Single, ByRef trug As Single, ByRef bot As Single, ByRef ttx As Single, ByRef top As Single, ByRef det As String, ByRef tdeck As Single, ByRef fr As Single, ByRef conc_type As Single, ByRef slabdepth As Single, ByRef mesh_area As Single, ByRef cover As Single, ByRef bardia As Single, ByRef barpos As Single, ByRef barpy As Single, ByRef meshpy As Single, _
    ByRef fc As Single, ByRef deckpy As Single, ByRef prp As String, ByRef design_option As Single, ByRef mfisag As Single, ByRef mfihog As Single, ByRef xoverd_hog As Single, ByRef xoverd_sag As Single, ByRef onceFlag As Integer)

        Dim rr As Single
        Dim ds As Single
        Dim r As Single
        Dim a1 As Single
        Dim i As Single
        Dim j As Single
        Dim n As Single
        Dim d As Single
        Dim dy As Single
        Dim mesh_bar_dia As Single
        Dim D_mesh As Single
        Dim D_meshc As Single
        Dim D_deck As Single
        ' This local xl, and the local maxrot declared further down, hide the module fields of the
        ' same names because Visual Basic names are case-insensitive; changes here never touch
        ' ABF's xl or the MaxRot flag.
        Dim xl As Single
        Dim u1 As Single
        Dim u2 As Single
        Dim u3 As Single
        Dim Mom_res As Single
        Dim conc_temp As Single
        Dim A As Single
        Dim conc_str As Single
        Dim D_bar As Single
        Dim D_temp As Single
        Dim d_slope As Single
        Dim cent As Single
        Dim C_height As Single
        Dim Steel_depth As Single
        Dim pond_depth As Single

        Dim lambda_tot As Single
        Dim Sumforce As Single
        Dim FM As Single
        Dim MOIy As Single
        Dim Sumdist As Single

        Dim Bar_str As Single
        Dim Ap As Single
        Dim Abar As Single
        Dim Adeck As Single
        Dim Fbar As Single
        Dim Afibre As Single
        Dim Asteel As Single
        Dim incr As Single
        Dim maxrot As Single
        Dim Rw As Single
        Dim cosang As Single
        Dim a_bar As Single
        Dim ta As Single
        Dim Rdist As Single

        mfisag = 0
        mfihog = 0

        ' top is ByRef, so the caller's value is replaced by trug - ttx; this also makes d below
        ' equal to ttx / 2.
        top = trug - ttx

        'In case of negative moment, beam top flange will be compression (Tension zone)

        rr = (top - bot) / 2
        ' r is the slant length of one web. ds is the length-weighted height of the plate
        ' centroids, with the top flange at Deckht - tdeck/2, the web at Deckht/2 and the bottom
        ' flange at tdeck/2.
        r = Sqrt(Deckht * Deckht + rr * rr)
        ds = (ttx * (Deckht - tdeck / 2) + r * Deckht / 2 + bot * tdeck / 2) / (ttx + r + bot)
        d = (trug - top) / 2
        dy = bot / 2

        mesh_bar_dia = 0
        ' mesh_area must match a listed value exactly; the F suffixes make the literals Single, so
        ' values such as 83.8 compare equal to Single inputs.
        If mesh_area = 98 Then
            mesh_bar_dia = 5
        ElseIf mesh_area = 142 Then
            mesh_bar_dia = 6
        ElseIf mesh_area = 193 Then
            mesh_bar_dia = 7
        ElseIf mesh_area = 252 Then
            mesh_bar_dia = 8
        ElseIf mesh_area = 393 Then
            mesh_bar_dia = 10
        ElseIf mesh_area = 83.8F Then
            mesh_bar_dia = 4
        ElseIf mesh_area = 147.2F Then
            mesh_bar_dia = 5.3
        ElseIf mesh_area = 185.6F Then
            mesh_bar_dia = 6
        ElseIf mesh_area = 207.9F Then
            mesh_bar_dia = 6.3
        ElseIf mesh_area = 264.1F Then
            mesh_bar_dia = 7.1
        ElseIf mesh_area = 294.7F Then
            mesh_bar_dia = 7.5
        End If
        If mesh_bar_dia <> 0 Then
            D_mesh = cover + mesh_bar_dia / 2
        Else
            ' Areas without a listed bar size use a fixed offset from cover instead of half a
            ' diameter.
            If mesh_area = 284 Then
                D_mesh = cover + 9
            ElseIf mesh_area = 386 Then
                D_mesh = cover + 10.5
            ElseIf mesh_area = 504 Then
                D_mesh = cover + 12
            ElseIf mesh_area = 786 Then
                D_mesh = cover + 15
            ElseIf mesh_area = 167.6F Then
                D_mesh = cover + 6
            ElseIf mesh_area = 294.4F Then
                D_mesh = cover + 7.95
            ElseIf mesh_area = 371.2F Then
                D_mesh = cover + 9
            ElseIf mesh_area = 415.8F Then
                D_mesh = cover + 9.45
            ElseIf mesh_area = 528.2F Then
                D_mesh = cover + 10.65
            ElseIf mesh_area = 589.4F Then
                D_mesh = cover + 11.25
            End If

        End If
        ' A mesh_area absent from both tables leaves D_mesh at its default of 0, which is replaced
        ' here by cover alone.
        If D_mesh = 0 Then D_mesh = cover
        'bar area
        Abar = bardia ^ 2 * 3.1415926 / 4

        ' With prp = "n", the extra depth is the larger of CS.def and CS.defSuperPonding, capped
        ' at 30. It deepens Steel_depth and the lever arms below.
        If prp = "n" Then
            pond_depth = PRISAVIAHelperCodelessFuncs.MIN(PRISAVIAHelperCodelessFuncs.MAX(CS.def, CS.defSuperPonding), 30)
        Else
            pond_depth = 0
        End If
        Steel_depth = slabdepth + pond_depth

        ' conc_str depends on det and fr. A det other than "A" or "B", or an fr other than 60, 90
        ' or 120, leaves it at 0, and any fr above 120 forces 0.
        If det = "A" Then
            If fr = 60 Then
                conc_str = 0.13
            End If
            If fr = 90 Then
                conc_str = 0.08
            End If
            If fr = 120 Then
                conc_str = 0.035
            End If
        ElseIf det = "B" Then
            If fr = 60 Then
                conc_str = 0.12
            End If
            If fr = 90 Then
                conc_str = 0.07
            End If
            If fr = 120 Then
                conc_str = 0.035
            End If
        End If

        If fr > 120 Then
            conc_str = 0
        End If

        ' D_bar is slabdepth less the deck height and the mesh depth D_mesh; it is the base depth
        ' for the mesh temperature lookups.
        D_bar = slabdepth - Deckht - D_mesh


        'higher temperature at bottom
        D_temp = D_bar
        ' Passing u1 = 0 makes FireTemP return the plain table temperature without the rib
        ' correction. FireTemP clamps its depth argument in place, so a copy of D_bar is passed.
        Call FireTemP(conc_temp, D_temp, 0, 0, 0, fr, conc_type)
        If lError_Code Then Exit Sub

        Call Barstrength(Bar_str, conc_temp)
        ' Ap is the mesh force at reduced strength; lambda_tot is Ap times d.
        Ap = meshpy * Bar_str * mesh_area


        lambda_tot = Ap * d

        ' Detail A reads the mesh temperature again at D_bar + Deckht and reduces the force by
        ' (trug/2 - d)/(trug/2). With d = ttx/2 this ratio equals top/trug; for example, trug 300
        ' and ttx 120 give 0.6 of Ap.
        If det = "A" Then
            'Ten. Zone
            D_temp = D_bar + Deckht
            Call FireTemP(conc_temp, D_temp, 0, 0, 0, fr, conc_type)
            If lError_Code Then Exit Sub

            Call Barstrength(Bar_str, conc_temp)
            Ap = meshpy * Bar_str * mesh_area
            FM = Ap * (trug / 2 - d)

            MOIy = FM / (trug / 2)
        Else
            'Compression Zone
            Sumdist = (Deckht ^ 2 + rr ^ 2) ^ 0.5
            ' Otherwise the width rr + dy is cut into 25 strips. Each strip's distance along the
            ' slope is scaled to a depth by Deckht / Sumdist and clamped to at least D_bar. For
            ' strips past cent + rr it is also capped at Deckht + D_bar. Each strip's reduced mesh
            ' force is weighted by the strip width.
            n = 25
            Sumforce = 0
            For i = 0 To n - 1
                d_slope = (i + 0.5) * (rr + dy) / n + cent
                D_temp = d_slope * Deckht / Sumdist
                If (D_temp < D_bar) Then
                    D_temp = D_bar
                End If
                If (d_slope > cent + rr) Then
                    If (D_temp > Deckht + D_bar) Then
                        D_temp = Deckht + D_bar
                    End If
                End If
                Call FireTemP(conc_temp, D_temp, 0, 0, 0, fr, conc_type)
                If lError_Code Then Exit Sub

                Call Barstrength(Bar_str, conc_temp)
                Ap = meshpy * Bar_str * mesh_area
                Sumforce = Sumforce + Ap * (rr + dy) / n
            Next i
            ' MOIy averages lambda_tot and the strip sum over the total width d + dy + rr. It is
            ' the mesh tension used by both the sagging iteration and the hogging stop test.
            MOIy = (lambda_tot + Sumforce) / (d + dy + rr)
        End If

        If design_option = 3 Then


            'FLAT PART IN TRAPEZOIDAL DECK
            Adeck = (ttx + 2 * r + bot) * 1000 / trug * tdeck
            Fbar = Adeck * deckpy * conc_str

            ' Afibre is the compression depth that balances the mesh and deck forces at fc, per
            ' 1000 width.
            Afibre = (MOIy + Fbar) / fc / 1000

            Dim iter As Integer = 1
            incr = 1
            iter = 1
            ' Runs at most two passes. Each pass computes arms from the block centre to the deck
            ' centroid and to the mesh, then forms the force-weighted depth a1. If Afibre exceeds
            ' 0.9 * xoverd_sag * a1, Afibre is scaled by the ratio, and the next pass scales A and
            ' Fbar by that same ratio. A reduction found on the final pass shrinks Afibre only.
            Do
                D_deck = slabdepth + pond_depth - Afibre / 2 - ds
                D_meshc = D_mesh + pond_depth - Afibre / 2
                A = MOIy * incr
                Fbar = Fbar * incr
                a1 = (MOIy * (D_meshc + Afibre / 2) + Fbar * (D_deck + Afibre / 2)) / (MOIy + Fbar)
                If Afibre <= 0.9 * xoverd_sag * a1 Then Exit Do
                incr = 0.9 * xoverd_sag * a1 / Afibre
                Afibre = Afibre * incr
                iter = iter + 1
            Loop Until iter > 2
            ' Sagging capacity: the mesh and deck forces times their arms, divided by 10^6.
            mfisag = (A * D_meshc + Fbar * D_deck) / 1000000

        Else
            ' Single-bar sagging: the bar at depth barpos is heated with the rib correction, using
            ' dy as the horizontal offset for u1 and u2 and barpos itself for u3.
            D_temp = barpos
            u1 = Sqrt(D_temp ^ 2 + dy ^ 2)
            u2 = u1
            u3 = D_temp

            Call FireTemP(conc_temp, D_temp, u1, u2, u3, fr, conc_type)
            If lError_Code Then Exit Sub

            Call Barstrength(Bar_str, conc_temp)
            Ap = barpy * Bar_str * Abar

            ' Compression depth for the bar force at fc, per 1000.
            Afibre = Ap / fc / 1000

            C_height = slabdepth - Afibre / 2 - barpos + pond_depth
            Asteel = Ap
            a1 = C_height + Afibre / 2

            ' The block depth is limited to a quarter of a1, which equals slabdepth - barpos +
            ' pond_depth, and the bar force is reduced in step. Example: slabdepth 130, barpos 50,
            ' no ponding and Afibre 30 give a1 80, a limit of 20 and incr 0.667. Afibre then
            ' becomes 20 and C_height 130 - 10 - 50 = 70.
            If Afibre > a1 / 4 Then
                incr = a1 / 4 / Afibre
                Afibre = Afibre * incr
                Asteel = Ap * incr
                C_height = slabdepth - Afibre / 2 - barpos + pond_depth
            End If

            ' Force times arm, spread over the trough pitch trug to a 1000 width, then divided by
            ' 10^6.
            mfisag = C_height * Asteel * 1000 / trug / 1000 ^ 2
        End If

        mfihog = 0
        ' Hogging capacity is skipped when design_option is 1 and stays 0.
        If design_option <> 1 Then


            'COMPR Zone

            a1 = slabdepth - D_mesh

            Asteel = 0
            lambda_tot = 0
            maxrot = 15
            xl = 0.1
            ' Rw is the web's horizontal run per unit height, so ta below is the rib half-width at
            ' the middle of the current layer: dy plus that run.
            Rw = (top - bot) / 2 / Deckht

            cosang = Cos(Atan(Rw))

            Mom_res = 0
            a_bar = 0
            incr = 1

            ' Builds the compression block upward from the rib base in layers of xl (0.1). It
            ' stops when the block would pass 0.9 * xoverd_hog * a1 or when its force exceeds
            ' MOIy. Each layer is split into maxrot (15) strips across the half-width. Each
            ' strip's temperature uses its distance to the sloping face (Rdist, capped at the
            ' layer height) and its distances u2 and u3, and its force is doubled to cover both
            ' halves.
            Do
                a_bar = a_bar + xl
                If (a_bar > 0.9 * xoverd_hog * a1) Then Exit Do
                ta = dy + (a_bar - xl / 2) * Rw
                rr = ta / maxrot
                For j = 1 To maxrot
                    d_slope = j * rr - rr / 2
                    Rdist = d_slope * cosang
                    D_temp = Rdist
                    If (a_bar < D_temp) Then
                        D_temp = a_bar
                    End If
                    u1 = D_temp
                    u2 = Sqrt((ta - d_slope + dy) ^ 2 + a_bar ^ 2)
                    u3 = a_bar
                    Call FireTemP(conc_temp, D_temp, u1, u2, u3, fr, conc_type)
                    If lError_Code Then Exit Sub

                    Call Concstrength(conc_str, conc_temp, conc_type)
                    FM = rr * xl * conc_str * fc * 2
                    ' Asteel sums the layer forces per 1000 width; lambda_tot sums their moments
                    ' about the mesh depth slabdepth - D_mesh.
                    Asteel = Asteel + FM * 1000 / trug
                    lambda_tot = lambda_tot + FM * (slabdepth - D_mesh - a_bar) * 1000 / trug

                Next j

                If (Asteel > MOIy) Then Exit Do
            Loop

            ' FM becomes the lever arm, the force-weighted centroid distance. The capacity is the
            ' smaller of block force and MOIy times that arm.
            FM = lambda_tot / Asteel

            If (Asteel > MOIy) Then
                mfihog = FM * MOIy / 1000000
            Else
                mfihog = FM * Asteel / 1000000
            End If
        End If
    End Sub

    ''' <summary>
    ''' Solves the fire-state span. It builds segment static moments, then either calls ssdesign or
    ''' searches for the central reaction P_cen that brings the deflection at segment segS to within
    ''' 10 of zero. It fills the Fire result arrays and the Fibre outputs. FAIL is set False and
    ''' never changed afterwards; results are reported through Pass, msg and
    ''' OutputBendingDeflectionTable.
    ''' </summary>
    Public Sub ABF(ByRef FAIL As Boolean)
        Dim xo As Long
        Dim SLW As Single
        Dim i As Long
        Dim j As Integer
        Dim n As Integer
        Dim seg As Single
        Dim Phi_val As Single
        Dim Mom_val As Single
        Dim xl_sup As Single
        Dim sumA As Single
        Dim pt As Single
        Dim Mom_last As Single
        Dim Phi_last As Single
        Dim eav_last As Single
        Dim x As Single
        Dim Pcen1 As Single
        Dim fac As Single
        Dim P_max As Single
        Dim P_max2 As Single
        Dim Mom_min As Single
        Dim P_min As Single
        Dim P_min2 As Single
        Dim P_inc As Single
        Dim Pcen2 As Single
        Dim iter As Long
        Dim maxrota As Boolean
        Dim v1 As Single
        Dim v2 As Single
        Dim vave As Single
        Dim v3 As Single
        Dim v4 As Single
        Dim P_prev As Single
        Dim SumPL As Single

        ' Nothing runs unless Fibre.Flag is set.
        If Fibre.Flag = False Then Exit Sub

        MaxRot = False

        msg = ""


        Defl_max = 0
        ReactA_Tot = 0
        ReactB_Tot = 0
        xo = 1
        ' The span is always split into 49 segments, with centres at (seg - 0.5) * span / 49.
        nseg = 49


        ' Modify_MRCurve rewrites Mom_Res in place, so the Fibre.Flag_modifyMRCurve flag prevents
        ' a later call from scaling the curve a second time.
        If Deck.py < Deck.FibreDataRefYield And Fibre.Flag_modifyMRCurve = False Then
            Modify_MRCurve()
            Call_Modify_MRCurve = False
            Fibre.Flag_modifyMRCurve = True
        End If

        ' Point loads: column 1 is multiplied by 1000 into PtL, column 2 gives the width and
        ' column 4 the position along the span.
        numPtL = NUMALR
        If numPtL > 0 Then
            ReDim PtL(numPtL)
            ReDim PtWid(numPtL)
            ReDim locPtL(numPtL)
            For i = 1 To numPtL
                PtL(i) = lLoad.ALR(i, 1) * 1000
                PtWid(i) = lLoad.ALR(i, 2)
                locPtL(i) = lLoad.ALR(i, 4)
            Next
        End If

        numAD = NUMALL

        ' Patch loads take their intensity, width, start and end from columns 1, 2, 4 and 5.
        If numAD > 0 Then
            ReDim ADL(numAD)
            ReDim ADLWid(numAD)
            ReDim ADL_start(numAD)
            ReDim ADL_end(numAD)
            For i = 1 To numAD
                ADL(i) = lLoad.all(i, 1)
                ADLWid(i) = lLoad.all(i, 2)
                ADL_start(i) = lLoad.all(i, 4)
                ADL_end(i) = lLoad.all(i, 5)
            Next
        End If

        ' Both extremes start at 0, so Min_mom records only negative curve moments and Max_mom
        ' only positive ones. Both are scaled by 10^6 to match Fire.mom, and the rotations where
        ' they occur are kept.
        SLW = Fire.SLW + FIL
        Min_mom = 0
        Max_mom = 0
        For i = 1 To DataPts
            Phi_val = Phi(i)
            Mom_val = Mom_Res(i)
            If Min_mom > Mom_val * 10 ^ 6 Then
                Min_mom = Mom_val * 10 ^ 6
                Phi_Min_mom = Phi_val
            End If
            If Max_mom < Mom_val * 10 ^ 6 Then
                Max_mom = Mom_val * 10 ^ 6
                Phi_Max_mom = Phi_val
            End If
        Next

        ' Finds the first curve point that turns positive after a negative one and stores it in
        ' rw_pos(1), the start of every find_rots search. If no such change exists, rw_pos(1)
        ' keeps its earlier value.
        For i = 1 To DataPts
            If Mom_Res(i) < 0 Then
                sign = -1
            ElseIf Mom_Res(i) > 0 And sign = -1 Then
                sign = 1
                rw_pos(1) = i

                Exit For
            End If
        Next


        max_strain = 0.15

        ' Phi_max is the rotation that gives a strain of 0.15 over half of Slab.h. FindPhi_inc is
        ' one hundredth of the range from the peak-moment rotation up to Phi_max.
        Phi_max = 2 * max_strain / Slab.h
        FindPhi_inc = (Phi_max - Phi_Max_mom) / 100

        FAIL = False

        ' Single spans, and two-span cases where either span is under 3000 with a span-to-depth
        ' ratio under 16, go to ssdesign with no central reaction.
        If SpanType = spanType_index.stSINGLE Or (Fire.Span1 < 3000 And Fire.Span1 / Slab.h < 16) Or (Fire.Span2 < 3000 And Fire.Span2 / Slab.h < 16) Then
            Call ssdesign(xo)
        Else

            ' segS is the segment holding the central support. Equal spans give Int(25.5) = 25.
            ' Otherwise it follows Span1; for example, FibreSpan 6000 and Span1 2500 give Int(2500
            ' / 122.45) + 1 = 21.
            If Fire.Span1 = Fire.Span2 Then
                segS = Int(nseg / 2 + 1)
            Else
                segS = Int(Fire.Span1 / (Fire.FibreSpan / 49)) + 1
                xl_sup = (segS - 0.5) * (Fire.FibreSpan / 49)
            End If

            ' Self-weight moment of a simply supported span FibreSpan at each segment centre.
            ' Loads produce negative values, so the corrections from P_cen are positive.
            For seg = 1 To nseg
                xl = Fire.FibreSpan * (seg - 0.5) / nseg
                Fire.mom(seg) = -SLW * xl * (Fire.FibreSpan - xl) / 2
            Next
            ' Point-load reactions come from the lever rule. Each segment's moment is then
            ' -ReactionA * xl plus each load to its left times the distance past that load.
            If numPtL > 0 Then
                SumPtLa = 0
                SumPtLb = 0
                For j = 1 To numPtL
                    SumPtLa = SumPtLa + PtL(j) * (Fire.FibreSpan - locPtL(j))
                    SumPtLb = SumPtLb + PtL(j) * locPtL(j)
                Next j
                ReactionA = SumPtLa / Fire.FibreSpan
                ReactionB = SumPtLb / Fire.FibreSpan
                For seg = 1 To nseg
                    xl = Fire.FibreSpan * (seg - 0.5) / nseg
                    PtL_mom = -ReactionA * xl

                    For j = 1 To numPtL
                        If xl > locPtL(j) Then PtL_mom = PtL_mom + PtL(j) * (xl - locPtL(j))
                    Next
                    Fire.mom(seg) = Fire.mom(seg) + PtL_mom
                Next
                ReactA_Tot = ReactA_Tot + ReactionA
                ReactB_Tot = ReactB_Tot + ReactionB
            End If


            ' Each patch is replaced by its resultant at mid-patch to find the reactions. A
            ' segment inside a patch adds w * (xl - start)^2 / 2, and one past it adds the
            ' resultant times the distance from mid-patch. The strict comparisons add nothing for
            ' a centre lying exactly at start or end.
            If numAD > 0 Then
                SumADLa = 0
                SumADLb = 0
                For j = 1 To numAD
                    SumADLa = SumADLa + ADL(j) * (ADL_end(j) - ADL_start(j)) * (Fire.FibreSpan - (ADL_start(j) + (ADL_end(j) - ADL_start(j)) / 2))
                    SumADLb = SumADLb + ADL(j) * (ADL_end(j) - ADL_start(j)) * (ADL_start(j) + (ADL_end(j) - ADL_start(j)) / 2)
                Next j
                ReactionA = SumADLa / Fire.FibreSpan
                ReactionB = SumADLb / Fire.FibreSpan
                For seg = 1 To nseg
                    xl = Fire.FibreSpan * (seg - 0.5) / nseg
                    ADL_mom = -ReactionA * xl

                    For j = 1 To numAD
                        If xl > ADL_start(j) And xl < ADL_end(j) Then
                            ADL_mom = ADL_mom + ADL(j) * (xl - ADL_start(j)) * (xl - ADL_start(j)) / 2
                        ElseIf xl > ADL_end(j) Then
                            ADL_mom = ADL_mom + ADL(j) * (ADL_end(j) - ADL_start(j)) * (xl - ADL_end(j) + (ADL_end(j) - ADL_start(j)) / 2)
                        End If
                    Next
                    Fire.mom(seg) = Fire.mom(seg) + ADL_mom
                Next
                ReactA_Tot = ReactA_Tot + ReactionA
                ReactB_Tot = ReactB_Tot + ReactionB
            End If

            sumA = Fire.mom(segS)
            For i = 1 To nseg
                xl = Fire.FibreSpan * (i - 0.5) / nseg
            Next
            ' The deflection limit here uses half the span squared over 400 times Slab.h, whereas
            ' ssdesign uses the full span.
            Defl_limit = (Fire.FibreSpan / 2) ^ 2 / (400 * Slab.h)

            pt = DataPts
            Mom_last = Mom_Res(pt)
            Phi_last = Phi(pt)
            eav_last = eav(pt)
            ' x is the right-hand lever fraction of the support point. P_cen * x is the share of
            ' P_cen carried at the left end, and P_cen * x * xl is its moment at the support.
            xl = Fire.FibreSpan * (segS - 0.5) / nseg
            x = (Fire.FibreSpan - xl) / Fire.FibreSpan
            Pcen1 = (Mom_last * 10 ^ 6 - Fire.mom(segS)) / (xl * x)
            fac = 0.99
            ' The bounds treat P_cen as a midspan point load with moment P * L / 4. P_max lifts
            ' the support moment sumA to 99 percent of the largest positive curve moment, and
            ' P_min to 98.5 percent of the most negative one, floored at 0. The search starts at
            ' P_min and steps by one twentieth of the range.
            P_max = (Max_mom * fac - sumA) * 4 / Fire.FibreSpan
            P_max2 = P_max
            fac = 0.985
            Mom_min = Min_mom
            P_min = (Mom_min * fac - sumA) * 4 / Fire.FibreSpan
            If P_min < 0 Then P_min = 0
            P_min2 = P_min
            P_inc = (P_max - P_min) / 20
            xo = xo + 1
            Pcen2 = -10 ^ 27
            iter = -1
            ' If the range is negative, the step falls back to P_max / 100.
            If P_inc < 0 Then P_inc = P_max / 100
            found = 0
            High_Rot = False
            Pass = False
            LastStep = False
            P_cen = P_min
            maxrota = False
            First_Pass = True
            lastR = False

            ' Each pass sets the unknown (P_cen, or FindPhi through Support_moment) and forms
            ' Adj_mom. It then maps Adj_mom onto the curve with find_rots, integrates deflections
            ' and updates the unknown from the deflection at segS.
            Do
                iter = iter + 1
                ' After 50 passes the search jumps once to P_max and switches to rotation control;
                ' after 10000 passes it ends with msg "Error".
                If iter > 50 Then
                    If P_cen < P_max And High_Rot = False And LastStep = False Then
                        P_cen = P_max
                        LastStep = True
                        found = 0
                        High_Rot = True
                    End If
                End If
                If iter > 10000 Then
                    msg = "Error"
                    Exit Do
                End If

                ' Until a bracket is found the unknown is stepped: P_cen by P_inc, or FindPhi by
                ' FindPhi_inc, with Support_moment turning the rotation back into P_cen.
                If found = 0 And High_Rot = False Then
                    P_cen = P_cen + P_inc
                ElseIf found = 0 And High_Rot = True Then
                    FindPhi = FindPhi + FindPhi_inc
                    Support_moment()
                End If

                ' If P_cen passes P_max after LastStep, the search switches to rotation control,
                ' starting at the peak-moment rotation. The first time it passes P_max, the search
                ' stops on a sagging failure from the previous find_rots; otherwise it retries
                ' once at P_max.
                If P_cen > P_max And High_Rot = False And LastStep And found = 0 Then
                    High_Rot = True
                    FindPhi = Phi_Max_mom
                    Support_moment()
                ElseIf P_cen > P_max And LastStep = False Then
                    If SagFail Then
                        Pass = False
                        msg = "Sag Failure"
                        Exit Do
                    End If
                    LastStep = True
                    P_cen = P_max2
                End If

                'Apply the central reaction to the elastic moments
                For i = 1 To nseg
                    xl = Fire.FibreSpan * (i - 0.5) / nseg
                    ' Left of the support, the upward P_cen adds P_cen * x * xl. To the right,
                    ' P_cen times the distance past the support point is also subtracted.
                    If i > segS Then
                        Fire.Adj_mom(i) = Fire.mom(i) + (P_cen * x * xl - P_cen * (xl - (segS - 0.5) * Fire.FibreSpan / nseg))
                    Else
                        Fire.Adj_mom(i) = Fire.mom(i) + P_cen * x * xl
                    End If
                Next

                ' find_rots fills rotation, mean strain, curvature and force for each segment, and
                ' each segment length is then stretched by its mean strain.
                Call find_rots()
                For i = 1 To nseg
                    Ln(i) = Fire.FibreSpan / nseg * (1 + Fire.eavv(i))
                Next

                v1 = 0
                v2 = 0
                vave = 0

                ' Each segment is integrated as a circular arc of length Ln and turning angle
                ' curv, with radius v4 = Ln / curv. v1 is the slope at the segment start, vave the
                ' vertical end position so far, and Defln the vertical position at mid-arc.
                If NoSolution = False Then
                    For seg = 1 To nseg
                        v3 = Fire.curv(seg)
                        v4 = Ln(seg) / v3
                        Defln(seg) = vave + v4 * (Cos(v1 + v3 / 2) - Cos(v1))

                        v2 = v2 + v4 * (Sin(v1 + v3) - Sin(v1))
                        vave = vave + v4 * (Cos(v1 + v3) - Cos(v1))
                        v1 = v1 + v3
                    Next

                    ' Removes the straight line between the ends so that both ends sit at zero,
                    ' and flips the sign.
                    For seg = 1 To nseg
                        Defln(seg) = -(Defln(seg) - vave * (seg - 0.5) / nseg)
                    Next

                    ' ADefl removes the support deflection along a linear ramp peaking at segS,
                    ' and Defl_max records the largest result.
                    For i = 1 To nseg
                        If i <= segS Then
                            Fire.ADefl(i) = Defln(i) - Defln(segS) * (i / segS)
                        Else
                            Fire.ADefl(i) = Defln(i) - Defln(segS) * ((segS - Abs(i - segS)) / segS)
                        End If
                        If Fire.ADefl(i) > Defl_max Then Defl_max = Fire.ADefl(i)
                    Next
                End If

                ' If the very first trial leaves the support more than 10 below zero, the search
                ' stops without a pass.
                If Defln(segS) < -10 And First_Pass Then
                    Pass = False
                    Exit Do
                End If
                First_Pass = False
                Limits = False

                ' After a secant guess (found = 1), a support deflection within plus or minus 10
                ' ends the search with Pass. Otherwise the unknown is nudged by P_inc or by a
                ' fifth of FindPhi_inc, and Limits blocks this pass's secant update. Under
                ' rotation control, an overshoot above 10 leaves found at 1.
                If found = 1 And NoSolution = False Then
                    If High_Rot = False Then
                        If Defln(segS) > 10 Then
                            found = 0
                            P_cen = P_cen + P_inc
                            Limits = True
                        ElseIf Defln(segS) < -10 Then
                            found = 0
                            Limits = True
                            P_cen = P_cen - P_inc
                        Else
                            Pass = True
                            Exit Do
                        End If
                    ElseIf High_Rot = True Then
                        If Defln(segS) > 10 Then
                            FindPhi = FindPhi + FindPhi_inc / 5
                            Limits = True
                            Support_moment()
                        ElseIf Defln(segS) < -10 Then
                            found = 0
                            Limits = True
                            If MaxRot Then
                                FindPhi = FindPhi - FindPhi_inc
                            Else
                                FindPhi = FindPhi - FindPhi_inc / 5
                            End If
                            Support_moment()
                        Else
                            Pass = True
                            Exit Do
                        End If
                    End If
                End If

                ' A Pass set here survives only if the MaxRot exit below is taken; every other
                ' pass clears it at the end.
                If SagFail = False And HogFail = False And Pass = False Then Pass = True
                If Pass = False And High_Rot And SagFail Then
                    msg = "Failed"
                    Exit Do
                End If

                ' Once the support deflection drops below 1, the unknown is interpolated to zero
                ' deflection using the previous pass. Example: P_prev 1000 with Def_prev 20, and
                ' P_cen 1200 with -5, give (1200 * 20 + 1000 * 5) / 25 = 1160. P_inc becomes 200 /
                ' 10 = 20, then is raised to the floor of 50.
                If Defln(segS) < 1 And NoSolution = False And Limits = False Then
                    If High_Rot = False Then
                        P_inc = Abs(P_cen - P_prev) / 10
                        If P_inc < 50 Then P_inc = 50
                        P_cen = (P_cen * Def_prev - P_prev * Defln(segS)) / (Def_prev - Defln(segS))
                        found = 1
                    Else
                        FindPhi = (FindPhi * Def_prev - FindPhi_prev * Defln(segS)) / (Def_prev - Defln(segS))
                        found = 1
                        Support_moment()
                    End If
                ElseIf NoSolution = False And Limits = False Then
                    Def_prev = Defln(segS)
                    If High_Rot = False Then
                        P_prev = P_cen
                        FindPhi_prev = Fire.Rotation(segS)
                    Else
                        FindPhi_prev = FindPhi
                    End If
                End If

                ' Rotation control has run past the last curve point without a bracket, so the
                ' loop ends.
                If High_Rot And MaxRot And found = 0 Then
                    Exit Do
                End If
                Pass = False
            Loop

            ' Fills result slots 1 to 5 from segments 1, 4, 7 and 10, plus segment 12 for the i =
            ' 13 slot. Slot 1 is written as the end support at zero.
            n = 0
            For i = 1 To 13 Step 3
                n = n + 1
                If i = 1 Then
                    Fire.xi(n) = 0
                    Fire.Mi(n) = 0
                    Fire.di(n) = 0
                ElseIf i = 13 Then
                    xl = Fire.FibreSpan * (11.5 / nseg)
                    Fire.xi(n) = xl / 1000
                    Fire.Mi(n) = Fire.Adj_mom(12) / 1000000
                    Fire.di(n) = Fire.ADefl(12)
                Else
                    xl = Fire.FibreSpan * ((i - 0.5) / nseg)
                    Fire.xi(n) = xl / 1000
                    Fire.Mi(n) = Fire.Adj_mom(i) / 1000000
                    Fire.di(n) = Fire.ADefl(i)
                End If
            Next

            ' Later slots continue every third segment from 13; for segS = 25 they hold segments
            ' 13, 16, 19, 22 and 25. At slot 10 the loop variable is set to segS, so that slot
            ' always shows the support segment when it is reached.
            For seg = 13 To segS Step 3
                n = n + 1
                If n = 10 Then seg = segS
                xl = Fire.FibreSpan * ((seg - 0.5) / nseg)
                Fire.xi(n) = xl / 1000
                Fire.Mi(n) = Fire.Adj_mom(seg) / 1000000
                Fire.di(n) = Fire.ADefl(seg)
            Next

            ' Reactions are divided by 1000. The central one is P_cen, and each end loses its
            ' lever share of it: x * P_cen on the left and (1 - x) * P_cen on the right.
            Fire.Ri(2) = P_cen / 1000   'At point load

            If numAD = 0 And numPtL = 0 Then
                SumPL = SLW * Fire.FibreSpan / 2
                Fire.Ri(1) = (SumPL - x * P_cen) / 1000
                Fire.Ri(3) = (SumPL - (1 - x) * P_cen) / 1000
            Else

                SumPL = SLW * Fire.FibreSpan / 2
                Fire.Ri(1) = (ReactA_Tot + SumPL - x * P_cen) / 1000
                Fire.Ri(3) = (ReactB_Tot + SumPL - (1 - x) * P_cen) / 1000
            End If

            ' Finds the most negative Adj_mom up to segS, the largest sagging moment. Max_Stat
            ' keeps its earlier value if no moment there is negative.
            Max_App_Mom = 0
            For j = 1 To segS
                If Fire.Adj_mom(j) < Max_App_Mom Then
                    Max_App_Mom = Fire.Adj_mom(j)
                    Max_Stat = j
                End If
            Next

            If Pass Then
                OutputBendingDeflectionTable = True
                FForce_Max = 0


                For seg = 1 To nseg
                    xl = Fire.FibreSpan * ((seg - 0.5) / nseg)

                    ' Bond length is the distance from the segment centre to the nearer of the
                    ' span end and FibreSpan / 2. FBond spreads the segment's deck force over
                    ' Deck.Ap / Deck.t times that length.
                    If Single_Span = False Then
                        If xl < Fire.FibreSpan / 2 Then
                            bond_len = PRISAVIAHelperCodelessFuncs.MIN(xl, Fire.FibreSpan / 2 - xl)
                        ElseIf xl >= Fire.FibreSpan / 2 Then
                            bond_len = PRISAVIAHelperCodelessFuncs.MIN(Fire.FibreSpan - xl, xl - Fire.FibreSpan / 2)
                        End If
                    End If

                    If bond_len <> 0 Then
                        Fire.FBond(seg) = Fire.Force(seg) * 1000 / (Deck.Ap / Deck.t * bond_len)
                    Else
                        Fire.FBond(seg) = 0
                    End If

                    ' Tracks the segment with the largest deck force for the reported bond values.
                    If Fire.Force(seg) > FForce_Max Then
                        FForce_Max = Fire.Force(seg)
                        BLen_Max = bond_len
                        Bond_Stat = seg
                    End If
                Next
                xo = xo + 2


                xo = xo + 1

                i = segS + 1
                xl = Fire.FibreSpan * ((i - 0.5) / nseg)
            Else
                OutputBendingDeflectionTable = False
            End If

            ' Moments are divided by 10^6 and positions by 1000. Bond values are copied only when
            ' the bond scan has recorded a segment.
            FibreMaxSupMom = Fire.Adj_mom(segS) / 1000000
            FibreMaxSpanLoc = Fire.FibreSpan * ((Max_Stat - 0.5) / nseg) / 1000
            FibreMaxSpanMom = Fire.Adj_mom(Max_Stat) / 1000000

            If Bond_Stat > 0 Then
                FibreForceinSteelDeck = Fire.Force(Bond_Stat)
                FibreAppliedShear = Fire.FBond(Bond_Stat)
            End If
            FibreShearBondCapacity = FBond_Lim
            FibreBondUnityFactor = Fire.UF_bond

        End If

    End Sub
    ''' <summary>
    ''' Returns in ctemp the temperature at depth cc for rating fr, interpolated from FireDataArray.
    ''' When u1, u2 and u3 are all given and large enough, the result is replaced by a value based
    ''' on their equivalent distance.
    ''' </summary>
    Sub FireTemP(ByRef ctemp As Single, ByRef cc As Single, ByRef u1 As Single, ByRef u2 As Single, ByRef u3 As Single, ByRef fr As Single, ByRef conc_type As Single)
        Dim r As Single
        Dim delt As Single
        Dim ueq As Single
        Dim time As Single


        ' fr picks a row, and conc_type 1 uses the row after it. Any other fr leaves time at 0
        ' before that offset.
        If (fr = 0) Then
            time = 1

        ElseIf (fr = 30) Then
            time = 3        'nearly 30 min

        ElseIf (fr = 60) Then
            time = 5        'nearly 1 hour

        ElseIf (fr = 90) Then
            time = 7        'nearly 1.5 hours

        ElseIf (fr = 120) Then
            time = 9        'nearly 2 hours

        ElseIf (fr = 180) Then
            time = 11       'nearly 3 hours

        ElseIf (fr = 240) Then
            time = 13       'nearly 4 hours

        End If
        If (conc_type = 1) Then
            time = time + 1
        End If
        ' cc is clamped in place to between 10.01 and 99.99, so r runs from 1 to 9 and column r +
        ' 1 is at most 10; callers pass a copy when they need the original depth.
        If (cc <= 10) Then cc = 10.01
        If (cc >= 99.99) Then cc = 99.99
        r = Int(cc / 10)


        ' Linear interpolation between columns 10 apart: cc 25 gives r 2 and the midpoint of
        ' columns 2 and 3. A failed read sets lError_Code, which every caller in this module
        ' checks straight after the call.
        Try
            ctemp = FireDataArray(time, r) + (FireDataArray(time, r + 1) - FireDataArray(time, r)) * (cc - 10 * (r)) / 10
        Catch ex As Exception
            lError_Code = -2147219504
            lError_Message = "Fire data are not supplied or insufficient. Use addFireDataMethod to supply fire data."
            lError_Source = "Sub FireTemp: Module: Fire.vb"
            Exit Sub
        End Try

        ' Rounds the table value to the nearest whole number; the replacement value below is not
        ' rounded.
        ctemp = Int(ctemp + 0.5)
        If u1 = 0 Then Exit Sub

        ' Any distance below its threshold keeps the table value.
        If (u1 < 50 Or u2 < 50 Or u3 < 35) Then
            delt = 0
            Exit Sub
        End If
        ' ueq = 1 / (1/sqrt(u1) + 1/sqrt(u2) + 1/sqrt(u3)). For u1 = u2 = 64 and u3 = 49 it is
        ' about 2.545, so at fr 60 delt = 1175 - 891 = 284.
        ueq = 1 / u1 ^ 0.5 + 1 / u2 ^ 0.5 + 1 / u3 ^ 0.5
        ueq = 1 / ueq

        ' Each rating has its own intercept and cap; any other rating leaves delt at 0 and keeps
        ' the table value.
        Select Case fr
            Case 60 : delt = 1175 - 350 * ueq
                If (delt > 810) Then delt = 810
            Case 90 : delt = 1285 - 350 * ueq
                If (delt > 880) Then delt = 880
            Case 120 : delt = 1370 - 350 * ueq
                If (delt > 930) Then delt = 930
            Case 180 : delt = 1490 - 350 * ueq
                If (delt > 1000) Then delt = 1000
            Case 240 : delt = 1575 - 350 * ueq
                If (delt > 1050) Then delt = 1050

        End Select

        ' For conc_type 1 only the rise above 20 is scaled by 0.9.
        If (conc_type = 1 AndAlso delt <> 0) Then
            delt = 20 + (delt - 20) * 0.9
        End If
        If delt = 0 Then Exit Sub

        ctemp = delt


    End Sub

    ''' <summary>
    ''' Rescales the deck's share of each curve moment from Deck.FibreDataRefYield to Deck.py. The
    ''' deck lever arm DMom / DeckForce stays fixed while the deck force is scaled, and the new deck
    ''' moment replaces the old one in Mom_Res under the sign of the original point. Example:
    ''' DeckForce 100, DMom 5, a ratio of 0.8 and Mom_Res 12 give 7 + 80 * 0.05 = 11. Points with
    ''' zero deck force are copied unchanged.
    ''' </summary>
    Sub Modify_MRCurve()
        Dim i As Single


        For i = 1 To DataPts
            If DeckForce(i) <> 0 Then
                LA(i) = DMom(i) / DeckForce(i)
                Mod_DForce(i) = DeckForce(i) / Deck.FibreDataRefYield * Deck.py
                Mod_DMom(i) = Mod_DForce(i) * LA(i)
                Mod_DMom(i) = Mod_DForce(i) * LA(i)
                ' A zero Mom_Res keeps the sign left by the previous point or an earlier call.
                If Mom_Res(i) < 0 Then
                    sign = -1
                ElseIf Mom_Res(i) > 0 Then
                    sign = 1
                End If
                Mod_Mom(i) = sign * (Abs(Mom_Res(i)) - Abs(DMom(i))) + Mod_DMom(i)

            Else
                Mod_Mom(i) = Mom_Res(i)
            End If
        Next

        ' Mod_Mom is filled completely before Mom_Res is overwritten, so every point is computed
        ' from unmodified values.
        For i = 1 To DataPts
            Mom_Res(i) = Mod_Mom(i)
        Next

    End Sub


    ''' <summary>
    ''' Sets the support segment's moment, rotation, mean strain and curvature for the rotation
    ''' FindPhi. It then recomputes P_cen as the reaction that produces that moment on top of the
    ''' static moment.
    ''' </summary>
    Sub Support_moment()
        Dim i As Single
        Dim j As Single
        Dim Phi_low As Single
        Dim Mom_low As Single
        Dim eav_low As Single
        Dim Phi_high As Single
        Dim Mom_high As Single
        Dim eav_high As Single

        NoSolution = False
        MaxRot = False
        i = DataPts
        ' Walks down from the last curve point to the first one whose Phi is below FindPhi; j is
        ' the point just above it. Reaching point 1 sets NoSolution, and a match at the last point
        ' sets MaxRot because FindPhi lies beyond the curve.
        Do
            If i = 1 Then
                NoSolution = True
                Exit Do
            ElseIf Phi(i) < FindPhi Then
                If i = DataPts And Phi(i) <= FindPhi Then MaxRot = True
                Exit Do
            End If
            j = i
            i = i - 1
        Loop

        If NoSolution = False And MaxRot = False Then

            Phi_low = Phi(j)
            Mom_low = Mom_Res(j)
            eav_low = eav(j)
            Phi_high = Phi(i)
            Mom_high = Mom_Res(i)
            eav_high = eav(i)

            ' Linear interpolation in Phi between points j and i; j is always set here, because
            ' this branch needs the walk to have stepped at least once.
            Fire.Moment(segS) = Mom_low - (Mom_high - Mom_low) * ((FindPhi - Phi_low) / (Phi_low - Phi_high))

            Fire.Rotation(segS) = FindPhi

            Fire.eavv(segS) = eav_low - (eav_high - eav_low) * ((FindPhi - Phi_low) / (Phi_low - Phi_high))
            Fire.curv(segS) = FindPhi * Fire.FibreSpan / nseg

        End If

        ' Beyond the curve, the last point's values are used directly.
        If MaxRot = True Then
            Fire.Rotation(segS) = Phi(i)
            Fire.Moment(segS) = Mom_Res(i)
            Fire.eavv(segS) = eav(i)
            Fire.curv(segS) = Fire.Rotation(segS) * Fire.FibreSpan / nseg
        End If


        xl = Fire.FibreSpan * (segS - 0.5) / nseg
        ' Inverse of the support term in ABF's Adj_mom: the moment times 10^6, less the static
        ' moment, divided by xl * (FibreSpan - xl) / FibreSpan. If neither branch above ran, this
        ' uses the moment left from an earlier call.
        P_cen = (Fire.Moment(segS) * 10 ^ 6 - Fire.mom(segS)) / (xl * (Fire.FibreSpan - xl) / Fire.FibreSpan)
    End Sub

    ''' <summary>
    ''' Single-span form of ABF's solve with no central reaction. The static moments go straight to
    ''' find_rots once and deflections are integrated the same way. Results and bond values are then
    ''' written, with bond length measured to the nearer end. It relies on ABF having set nseg and
    ''' the load arrays.
    ''' </summary>
    Sub ssdesign(ByRef rw_out As Long)
        Dim SLW As Single
        Dim t As Long
        Dim i As Single
        Dim j As Integer
        Dim sumA As Single
        Dim Pcen2 As Single
        Dim maxrota As Boolean
        Dim v1 As Single
        Dim v4 As Single
        Dim v2 As Single
        Dim v3 As Single
        Dim vave As Single
        Dim SumPL As Single

        ' FibreSpan is overwritten with Span1, and all outputs below use it.
        Fire.FibreSpan = Fire.Span1

        SLW = Fire.SLW + FIL

        ' segS is the midspan segment 25; find_rots fills it only because High_Rot is set False
        ' before the call.
        segS = Int(nseg / 2 + 1)

        For i = 1 To nseg
            xl = Fire.FibreSpan * (i - 0.5) / nseg
            Fire.mom(i) = -SLW * xl * (Fire.FibreSpan - xl) / 2
        Next
        If numPtL > 0 Then
            SumPtLa = 0
            SumPtLb = 0
            For j = 1 To numPtL
                SumPtLa = SumPtLa + PtL(j) * (Fire.FibreSpan - locPtL(j))
                SumPtLb = SumPtLb + PtL(j) * locPtL(j)
            Next j
            ReactionA = SumPtLa / Fire.FibreSpan
            ReactionB = SumPtLb / Fire.FibreSpan
            For i = 1 To nseg
                xl = Fire.FibreSpan * (i - 0.5) / nseg
                PtL_mom = -ReactionA * xl

                For j = 1 To numPtL
                    If xl > locPtL(j) Then PtL_mom = PtL_mom + PtL(j) * (xl - locPtL(j))
                Next
                Fire.mom(i) = Fire.mom(i) + PtL_mom
            Next
            ReactA_Tot = ReactA_Tot + ReactionA
            ReactB_Tot = ReactB_Tot + ReactionB

        End If

        If numAD > 0 Then
            SumADLa = 0
            SumADLb = 0
            For j = 1 To numAD
                SumADLa = SumADLa + ADL(j) * (ADL_end(j) - ADL_start(j)) * (Fire.FibreSpan - (ADL_start(j) + (ADL_end(j) - ADL_start(j)) / 2))
                SumADLb = SumADLb + ADL(j) * (ADL_end(j) - ADL_start(j)) * (ADL_start(j) + (ADL_end(j) - ADL_start(j)) / 2)
            Next j
            ReactionA = SumADLa / Fire.FibreSpan
            ReactionB = SumADLb / Fire.FibreSpan
            For i = 1 To nseg
                xl = Fire.FibreSpan * (i - 0.5) / nseg
                ADL_mom = -ReactionA * xl

                For j = 1 To numAD
                    If xl > ADL_start(j) And xl < ADL_end(j) Then
                        ADL_mom = ADL_mom + ADL(j) * (xl - ADL_start(j)) * (xl - ADL_start(j)) / 2
                    ElseIf xl > ADL_end(j) Then
                        ADL_mom = ADL_mom + ADL(j) * (ADL_end(j) - ADL_start(j)) * (xl - ADL_end(j) + (ADL_end(j) - ADL_start(j)) / 2)
                    End If
                Next
                Fire.mom(i) = Fire.mom(i) + ADL_mom
            Next
            ReactA_Tot = ReactA_Tot + ReactionA
            ReactB_Tot = ReactB_Tot + ReactionB

        End If


        sumA = Fire.mom(segS)
        t = nseg
        xl = Fire.FibreSpan * (t - 0.5) / nseg
        ' This limit uses the full span squared.
        Defl_limit = Fire.FibreSpan ^ 2 / (400 * Slab.h)
        Pcen2 = -10 ^ 27


        found = 0

        High_Rot = False

        LastStep = False

        P_cen = 0
        maxrota = False
        First_Pass = True

        lastR = False
        For i = 1 To nseg
            xl = Fire.FibreSpan * (i - 0.5) / nseg
            ' With no reaction, Adj_mom is just the static moment.
            Fire.Adj_mom(i) = Fire.mom(i)

        Next
        Call find_rots()
        For i = 1 To nseg
            Ln(i) = Fire.FibreSpan / nseg * (1 + Fire.eavv(i))

        Next


        v1 = 0
        v2 = 0
        vave = 0


        If NoSolution = False Then

            ' Same arc integration as ABF; ADefl removes the end-to-end line and flips the sign in
            ' one step.
            For i = 1 To nseg
                v3 = Fire.curv(i)
                v4 = Ln(i) / v3
                Defln(i) = vave + v4 * (Cos(v1 + v3 / 2) - Cos(v1))

                v2 = v2 + v4 * (Sin(v1 + v3) - Sin(v1))
                vave = vave + v4 * (Cos(v1 + v3) - Cos(v1))
                v1 = v1 + v3
            Next


            For i = 1 To nseg
                Fire.ADefl(i) = -Defln(i) + vave * (i - 0.5) / nseg
            Next
        End If


        ' Pass depends only on SagFail, so a HogFail from find_rots still counts as a solution.
        If SagFail Then
            Pass = False
            msg = "Sag Failure"
        End If
        If SagFail = False Then
            Pass = True

            msg = "Solution found"

        End If


        t = 0
        i = 1
        ' Slots 1 to 5 take segments 1 (written as the support at zero), 7, 13, 19 and 25.
        Do
            t = t + 1
            If i = 1 Then
                Fire.xi(t) = 0
                Fire.Mi(t) = 0
                Fire.di(t) = 0

            Else
                xl = Fire.FibreSpan * ((i - 0.5) / nseg)
                Fire.xi(t) = xl / 1000
                Fire.Mi(t) = Fire.Adj_mom(i) / 1000000
                Fire.di(t) = Fire.ADefl(i)

            End If
            i = i + 6
        Loop Until i > 25


        ' Slots every six segments from 1 to 49, so segment 25 appears twice. Segment 49 is
        ' written as the far support, at the span length with zero moment and deflection.
        For i = 25 To nseg Step 6
            t = t + 1
            If i = 49 Then
                Fire.xi(t) = Fire.FibreSpan / 1000

                Fire.Mi(t) = 0
                Fire.di(t) = 0

            Else
                xl = Fire.FibreSpan * ((i - 0.5) / nseg)
                Fire.xi(t) = xl / 1000
                Fire.Mi(t) = Fire.Adj_mom(i) / 1000000
                Fire.di(t) = Fire.ADefl(i)

            End If
        Next

        ' End reactions are half the self weight plus each end's share of the point and patch
        ' loads.
        If numAD = 0 And numPtL = 0 Then
            SumPL = SLW * Fire.FibreSpan / 2
            Fire.Ri(1) = SumPL / 1000
            Fire.Ri(3) = SumPL / 1000
        Else
            SumPL = SLW * Fire.FibreSpan / 2
            Fire.Ri(1) = (ReactA_Tot + SumPL) / 1000
            Fire.Ri(3) = (ReactB_Tot + SumPL) / 1000
        End If

        If Pass = True Then

            FForce_Max = 0


            For i = 1 To nseg
                xl = Fire.FibreSpan * ((i - 0.5) / nseg)


                ' Bond length to the nearer end.
                bond_len = PRISAVIAHelperCodelessFuncs.MIN(xl, Fire.FibreSpan - xl)

                If bond_len <> 0 Then
                    Fire.FBond(i) = Fire.Force(i) * 1000 / (Deck.Ap / Deck.t * bond_len)
                Else
                    Fire.FBond(i) = 0
                End If

                If Fire.Force(i) > FForce_Max Then
                    FForce_Max = Fire.Force(i)
                    BLen_Max = bond_len
                    Bond_Stat = i
                End If

            Next
            Max_App_Mom = 0
            For j = 1 To segS
                If Fire.Adj_mom(j) < Max_App_Mom Then
                    Max_App_Mom = Fire.Adj_mom(j)
                    Max_Stat = j
                End If
            Next

        End If


        FibreMaxSupMom = Fire.Adj_mom(segS) / 1000000
        FibreMaxSpanLoc = Fire.FibreSpan * ((Max_Stat - 0.5) / nseg) / 1000
        FibreMaxSpanMom = Fire.Adj_mom(Max_Stat) / 1000000

    End Sub

    ''' <summary>
    ''' For each segment, finds where its moment Adj_mom / 10^6 falls on Mom_Res and interpolates
    ''' rotation, mean strain, curvature and deck force between the bracketing points. It stops at
    ''' the first segment that cannot be bracketed, setting NoSolution with HogFail (above the
    ''' curve) or SagFail (below it), and later segments keep their earlier values.
    ''' </summary>
    Sub find_rots()
        Dim i As Single

        Dim rw As Single
        Dim phi_next As Single
        Dim Mom_next As Single
        Dim ea_next As Single
        Dim F_next As Single

        Dim phi_this As Single
        Dim D_mom As Single
        Dim ea_this As Single
        Dim F_This As Single
        Dim pos As Single
        Dim rw_pos_ll As Single

        Dim high As Boolean

        NoSolution = False
        HogFail = False
        SagFail = False
        high = False

        For i = 1 To nseg
            rw = Fire.Adj_mom(i) / 1000000


            ' Each search starts at rw_pos(1). If the moment there is below the target, the walk
            ' goes up until a point exceeds it; otherwise it goes down until one falls below. The
            ' start point never ends the search, so rw_pos_ll (the last point passed) always forms
            ' a bracket with pos.
            pos = rw_pos(1)
            If Mom_Res(rw_pos(1)) < rw Then
                Do

                    ' The index check comes before Mom_Res(pos) is read, so the walk never reads
                    ' past DataPts.
                    If pos > DataPts Then
                        NoSolution = True

                        HogFail = True
                        Exit Sub
                    End If
                    If high = False Then
                        If Mom_Res(pos) > rw Then
                            Exit Do
                        End If
                    End If


                    rw_pos_ll = pos
                    pos = pos + 1
                Loop Until 1 = 0
            Else
                Do

                    If Mom_Res(pos) < rw Then
                        Exit Do
                    End If

                    ' Point 1 is tested against the target before this check, so a match there
                    ' still succeeds.
                    If pos = 1 Then
                        NoSolution = True
                        SagFail = True
                        Exit Sub
                    End If
                    rw_pos_ll = pos
                    pos = pos - 1
                Loop Until 1 = 0
            End If

            If NoSolution Or SagFail Then Exit Sub

            If high = False Then
                ' segS is skipped here and filled in the High_Rot = False block below; under
                ' rotation control Support_moment supplies it instead.
                If i = segS Then
                Else

                    phi_this = Phi(rw_pos_ll)
                    D_mom = Mom_Res(rw_pos_ll)
                    ea_this = eav(rw_pos_ll)
                    F_This = DeckForce(rw_pos_ll)

                    phi_next = Phi(pos)
                    Mom_next = Mom_Res(pos)

                    ea_next = eav(pos)


                    F_next = DeckForce(pos)

                    ' Fire.Moment works out algebraically to rw itself. The other values use the
                    ' same fraction (rw - D_mom) / (Mom_next - D_mom) between the two points.
                    Fire.Moment(i) = D_mom - (Mom_next - D_mom) * ((rw - D_mom) / (D_mom - Mom_next))

                    Fire.Rotation(i) = phi_this - (phi_next - phi_this) * ((rw - D_mom) / (D_mom - Mom_next))
                    Fire.eavv(i) = ea_this - (ea_next - ea_this) * (rw - D_mom) / (D_mom - Mom_next)
                    Fire.curv(i) = Fire.Rotation(i) * Fire.FibreSpan / nseg
                    Fire.Force(i) = F_This - (F_next - F_This) * ((rw - D_mom) / (D_mom - Mom_next))
                End If
            End If


            If High_Rot = False Then
                If i = segS Then
                    phi_this = Phi(rw_pos_ll)
                    D_mom = Mom_Res(rw_pos_ll)
                    ea_this = eav(rw_pos_ll)
                    F_This = DeckForce(rw_pos_ll)

                    phi_next = Phi(pos)
                    Mom_next = Mom_Res(pos)

                    ea_next = eav(pos)


                    F_next = DeckForce(pos)

                    Fire.Moment(i) = D_mom - (Mom_next - D_mom) * ((rw - D_mom) / (D_mom - Mom_next))
                    Fire.Rotation(i) = phi_this - (phi_next - phi_this) * ((rw - D_mom) / (D_mom - Mom_next))

                    Fire.eavv(i) = ea_this - (ea_next - ea_this) * (rw - D_mom) / (D_mom - Mom_next)
                    Fire.curv(i) = Fire.Rotation(i) * Fire.FibreSpan / nseg
                    Fire.Force(i) = F_This - (F_next - F_This) * ((rw - D_mom) / (D_mom - Mom_next))
                End If
            End If
            ' high is always False, so the walk-up test is always applied.
            high = False
        Next
    End Sub
    ''' <summary>
    ''' Returns in fac the value interpolated from a 12-entry table on a grid of 100 in t. For
    ''' example, t = 450 gives r = 4 and fac = 0.94 + (0.67 - 0.94) * 0.5 = 0.805.
    ''' </summary>
    Sub Barstrength(ByRef fac As Single, ByRef t As Single)
        Dim r As Single
        Dim delt(12) As Single



        delt(1) = 1
        delt(2) = 1
        delt(3) = 1
        delt(4) = 0.94
        delt(5) = 0.67
        delt(6) = 0.4
        delt(7) = 0.12
        delt(8) = 0.11
        delt(9) = 0.08
        delt(10) = 0.05
        delt(11) = 0.03
        delt(12) = 0

        ' t is raised in place to at least 100.01, so the caller's variable changes and r is never
        ' below 1.
        If t < 100.01 Then t = 100.01
        r = Int(t / 100)
        fac = delt(r) + (delt(r + 1) - delt(r)) * (t - r * 100) / 100


    End Sub
    ''' <summary>
    ''' Same interpolation as Barstrength, with the table chosen by conc_type: 0 uses the first
    ''' table and any other value the second. For conc_type 0 and t = 550, fac = 0.6 + (0.45 - 0.6)
    ''' * 0.5 = 0.525.
    ''' </summary>
    Sub Concstrength(ByRef fac As Single, ByRef t As Single, ByRef conc_type As Single)
        Dim r As Single
        Dim delt(12) As Single

        If conc_type = 0 Then

            delt(1) = 0.95
            delt(2) = 0.9
            delt(3) = 0.85
            delt(4) = 0.75
            delt(5) = 0.6
            delt(6) = 0.45
            delt(7) = 0.3
            delt(8) = 0.15
            delt(9) = 0.08
            delt(10) = 0.04
            delt(11) = 0.01
            delt(12) = 0
        Else
            delt(1) = 1
            delt(2) = 1
            delt(3) = 1
            delt(4) = 0.88
            delt(5) = 0.76
            delt(6) = 0.64
            delt(7) = 0.52
            delt(8) = 0.4
            delt(9) = 0.28
            delt(10) = 0.16
            delt(11) = 0.04
            delt(12) = 0
        End If


        If t < 100.01 Then t = 100.01
        r = Int(t / 100)
        fac = delt(r) + (delt(r + 1) - delt(r)) * (t - r * 100) / 100


    End Sub
End Module

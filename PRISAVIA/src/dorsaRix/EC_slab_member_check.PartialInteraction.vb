' Computes the design moment resistance along the span of a simply supported one-way composite
' slab, using the partial or full interaction method, and compares it with design moments from a
' beam analysis. Callers set the geometry, material and stud values through write-only properties,
' then read the default indexed property. That property first meshes the span and builds
' per-element loads and resistances, then passes those loads to two beam analyses for moments,
' deflections and shears. The element arrays in the result structure share one index: a zero entry
' at the span start, one entry per element, and a closing entry at the span end.
Imports PRISAVIA.lorvaraEurocodeTypes.slab

Namespace dorsaRix
    Partial Public Class EC_slab_member_check
        Inherits Aslab_member_check_base
        ''' <summary>
        ''' this class is used to create a PIM composite slab deck and 
        ''' to run the PIM analysis
        ''' </summary>
        Partial Public Class EC_slab_PIM

            ''Set the load segments and properties (limits)
            Public WriteOnly Property LoadSegments As pim_point_indx()
                Set(value As pim_point_indx())
                    ' Each segment's pt array is read as points along the span: its first and last
                    ' coordinates bound the segment, and pt(0) and pt(1) give the load values that
                    ' are interpolated over the element.
                    m_load_segment = value
                End Set
            End Property

            ''' <summary>
            ''' Read only when spreading a non-perpendicular line load, where it widens the loaded
            ''' width by 2 * (hc + hf).
            ''' </summary>
            Public WriteOnly Property depth_of_finishes As Double
                Set(value As Double)
                    m_hf = value
                End Set
            End Property
            ''' <summary>
            ''' Used for the concrete compression capacity Ncf2, for the lever-arm height ht = hc +
            ''' hp, and for spreading line loads.
            ''' </summary>
            Public WriteOnly Property depth_of_concrete_above_ribs As Double
                Set(value As Double)
                    m_hc = value
                End Set
            End Property
            ''' <summary>
            ''' Read only in calcMplRd, as part of ht = hc + hp.
            ''' </summary>
            Public WriteOnly Property depth_of_deck As Double
                Set(value As Double)
                    m_hp = value
                End Set
            End Property
            ''' <summary>
            ''' Sets the support positions at 0 and at this value, the midspan node, and the
            ''' half-span used to measure distance to the nearer support.
            ''' </summary>
            Public WriteOnly Property slab_span As Double
                Set(value As Double)
                    m_slab_span = value
                End Set
            End Property


            ''' <summary>
            ''' calcMplRd reads the effective area set through Ape_effective_area_of_steel_sect, not
            ''' this value.
            ''' </summary>
            Public WriteOnly Property Ap_profile_gross_area As Double
                Set(value As Double)
                    m_Ap = value
                End Set
            End Property
            Public WriteOnly Property fypd As Double
                Set(value As Double)
                    m_fypd = value
                End Set
            End Property
            Public WriteOnly Property Abar_bar_reinf_area As Double
                Set(value As Double)
                    m_Abar = value
                End Set
            End Property
            Public WriteOnly Property fybar As Double
                Set(value As Double)
                    m_fybar = value
                End Set
            End Property
            Public WriteOnly Property tau_uRd As Double
                Set(value As Double)
                    m_tau_uRd = value
                End Set
            End Property
            Public WriteOnly Property fcd As Double
                Set(value As Double)
                    m_fcd = value
                End Set
            End Property
            ''' <summary>
            ''' ep and e together shift the lever arm by (ep - e) times the ratio of the compression
            ''' force to Ncf1.
            ''' </summary>
            Public WriteOnly Property deck_PNA_dist_from_bottom_of_deck As Double
                Set(value As Double)
                    m_ep = value
                End Set
            End Property
            Public WriteOnly Property deck_ENA_dist_from_bottom_of_deck As Double
                Set(value As Double)
                    m_e = value
                End Set
            End Property

            Public WriteOnly Property Ape_effective_area_of_steel_sect As Double
                Set(value As Double)
                    m_Ape = value
                End Set
            End Property
            ''' <summary>
            ''' Scaled by 1.25 * (1 - N / Ncf1) and capped at Mpa, this gives the deck's own
            ''' contribution to Mr when the neutral axis lies in the profile.
            ''' </summary>
            Public WriteOnly Property Mpa_design_plastic_resist_moment_eff_sect As Double
                Set(value As Double)
                    m_Mpa = value
                End Set
            End Property
            Public WriteOnly Property Slab_Width_limit_Side1 As Double
                Set(value As Double)
                    m_BS1 = value
                End Set
            End Property
            Public WriteOnly Property Slab_Width_limit_Side2 As Double
                Set(value As Double)
                    m_BS2 = value
                End Set
            End Property

            ''' <summary>
            ''' number of welded studs in the slab
            ''' </summary>
            Public WriteOnly Property num_of_studs As Integer
                Set(value As Integer)
                    m_num_stud = value
                End Set
            End Property
            ''' <summary>
            ''' Multiplies the per-stud end anchorage term in calcNc; the total stud count is not
            ''' used in that formula.
            ''' </summary>
            Public WriteOnly Property num_of_studs_per_meter As Double
                Set(value As Double)
                    m_num_stud_per_meter = value
                End Set
            End Property
            ''' <summary>
            ''' diameter of welded studs in the slab
            ''' </summary>
            Public WriteOnly Property dia_of_studs As Double
                Set(value As Double)
                    m_dia_stud = value
                End Set
            End Property
            ''' <summary>
            ''' With the stud diameter, this sets the anchorage factor Rcph = min(1 + dist / (1.1 *
            ''' dia), 6).
            ''' </summary>
            Public WriteOnly Property dist_of_studs_from_end_of_sheeting As Double
                Set(value As Double)
                    m_dist_toEnd_stud = value
                End Set
            End Property
            Public WriteOnly Property sheet_thickness As Double
                Set(value As Double)
                    m_sheet_thickness = value
                End Set
            End Property
            ''' <summary>
            ''' youngMod and Imajor are passed unchanged to both beam analyses.
            ''' </summary>
            Public WriteOnly Property youngMod As Double
                Set(value As Double)
                    m_youngMod = value
                End Set
            End Property
            Public WriteOnly Property Imajor As Double
                Set(value As Double)
                    m_Imajor = value
                End Set
            End Property
            ''' <summary>
            ''' run the simply supported slab systems' composite beam Partial Interaction Method
            ''' </summary>
            ''' <returns>Partial Interaction Method Results as a <code>pim_results_type</code> structure</returns>
            Default Public ReadOnly Property lorvara_Partial_Interaction_Method(method As types.en_longShearMeth) As pim_results_type
                Get
                    Dim outRes As New pim_results_type
                    ' The order is required: run_Partial_Interaction_Method creates and fills the
                    ' element arrays that run_Beam_Analysis reads and extends with M, V and UF.
                    run_Partial_Interaction_Method(method, outRes)
                    '
                    ' the calculations for M plrd etc are copied in the run Beam Analysis method and here to ensure
                    ' the results of Mplrd etc contain the limits of the segments
                    run_Beam_Analysis(outRes)
                    Return outRes
                End Get
            End Property

            Public Sub New()
                ' Until LoadSegments is set, the instance holds one default segment element.
                ReDim m_load_segment(0)
            End Sub

            ''' <summary>
            ''' Runs two beam analyses on the same nodes: element_load_moment gives the moment,
            ''' deflection and shear-diagram area, and element_load_shear gives the vertical shear.
            ''' It then forms a utilisation factor for each node from M_des / M_plRd and records the
            ''' largest one.
            ''' </summary>
            Private Sub run_Beam_Analysis(ByRef m_results As pim_results_type)
                Dim beam_anal As New lorvaraEurocodeSupportCalcs.lorvara_cls_Beam_Analyse_PL

                beam_anal.span = Me.m_slab_span
                beam_anal.node_coordinates = m_results.element_centroid_from_origin
                beam_anal.Imajor = Me.m_Imajor
                beam_anal.YoungMod = Me.m_youngMod
                beam_anal.node_forces = m_results.element_load_moment

                ' The first analysis uses moment-effective loads, so only its M, deflection and
                ' diagram area are kept.
                beam_anal.runBeamAnalysis()
                Dim M_des As System.Collections.ArrayList
                M_des = beam_anal.results_M
                Dim deflection As System.Collections.ArrayList
                deflection = beam_anal.results_deflection
                'store results into pim results
                m_results.M_des = M_des
                m_results.deflection = deflection

                Dim shear_diagr_M As Double
                shear_diagr_M = beam_anal.results_shear_diagram_area

                'V values 
                beam_anal = New lorvaraEurocodeSupportCalcs.lorvara_cls_Beam_Analyse_PL

                ' A fresh analyser is loaded with the same nodes but the shear-effective loads,
                ' and only its V results are kept.
                beam_anal.span = Me.m_slab_span
                beam_anal.node_coordinates = m_results.element_centroid_from_origin
                beam_anal.Imajor = Me.m_Imajor
                beam_anal.YoungMod = Me.m_youngMod
                beam_anal.node_forces = m_results.element_load_shear

                beam_anal.runBeamAnalysis()
                Dim V_shear As System.Collections.ArrayList
                V_shear = beam_anal.results_V
                'store results into pim results
                m_results.V_des = V_shear
                m_results.results_shear_diagram_area = shear_diagr_M

                'calculate the maximum UF and the location
                Dim indx As Integer
                ' M_des is expected to line up entry by entry with M_plRd, including the zero
                ' entries at both span ends.
                indx = m_results.M_des.Count - 1
                Dim indx_max As Integer
                Dim max_uf As Double
                Dim uf As Double

                ' Example: M_des 12 and M_plRd 15 give UF 0.8. The span-end entries and elements
                ' covered by no load segment have M_plRd 0, so they get UF 0 instead of a division
                ' by zero.
                For i As Integer = 0 To indx
                    'if the Mplrd = 0 then the UF must be 0 (this will happen if the deck capacity is zero)

                    If CDbl(m_results.M_plRd(i)) = 0 Then
                        uf = 0
                        m_results.UF_pim.Add(uf)
                    Else
                        m_results.UF_pim.Add(CDbl(m_results.M_des.Item(i)) / CDbl(m_results.M_plRd(i)))
                    End If
                Next

                ' max_uf starts at negative infinity, so the first entry always sets it. Later
                ' entries replace it only when strictly larger, so on ties the earliest node wins.
                indx = m_results.element_centroid_from_origin.Count - 1
                Dim temp(indx) As Object
                indx_max = -1
                max_uf = Double.NegativeInfinity
                For i As Integer = 0 To indx
                    If m_results.UF_pim(i) > max_uf Then
                        max_uf = m_results.UF_pim(i)
                        ' The element ID is stored, not the list position. The two are equal here
                        ' because IDs run 0, 1, 2 and so on in the order entries were added.
                        indx_max = CInt(m_results.ID.Item(i))
                    End If
                Next

                m_results.UF_max = max_uf
                m_results.UF_max_indx = indx_max
            End Sub
            ''' <summary>
            ''' Meshes the span into elements and, for each element, builds its load resultant,
            ''' spread over an effective width, and the lowest deck resistance among the segments
            ''' covering it. Every loop that follows relies on the node list being sorted and free
            ''' of adjacent duplicates.
            ''' </summary>
            Private Sub run_Partial_Interaction_Method(method As types.en_longShearMeth, ByRef m_results As pim_results_type)
                'Partial interation method (beam analogy) for simply supported 1 way slabs
                'carries the calculated slab moment fuction along the slab span (Mr= msheedload * msheetresponse)

                'create one array of all load coordinates for each element     
                Dim all_coords As New System.Collections.ArrayList
                Dim all_active_coords_cnt As Integer = 0
                ' Every point of every load segment becomes a mesh node, so element boundaries
                ' always fall on load changes.
                For i As Integer = 0 To m_load_segment.Length - 1
                    For j As Integer = 0 To m_load_segment(i).pt.Length - 1
                        all_coords.Add(m_load_segment(i).pt(j))
                        all_active_coords_cnt += 1
                    Next
                Next
                Dim inc_global_datum As New pim_point_indx

                ' The supports and midspan are forced to be nodes, so the mesh always covers 0 to
                ' span and has a boundary at midspan.
                ReDim inc_global_datum.pt(2)
                inc_global_datum.pt(0).coord = 0 'restraint at start of beam
                inc_global_datum.pt(1).coord = Me.m_slab_span / 2 ' center of span
                inc_global_datum.pt(2).coord = Me.m_slab_span 'restraint end of beam 

                all_coords.Add(inc_global_datum.pt(0))
                all_coords.Add(inc_global_datum.pt(1))
                all_coords.Add(inc_global_datum.pt(2))

                'sort the array
                all_coords.Sort()
                'remove the repeated coords (identical coordinates)
                Dim node_indx As Integer = 1
                ' Sort puts equal coordinates next to each other, so comparing each node with its
                ' predecessor finds the repeats.
                Do While node_indx <= all_coords.Count - 1
                    ' The cast relies on every node being a pim_seg_nodes value, which Sort's
                    ' CompareTo also requires.
                    If CType(all_coords(node_indx), pim_seg_nodes).coord = CType(all_coords(node_indx - 1), pim_seg_nodes).coord Then
                        all_coords.RemoveAt(node_indx)
                    End If
                    node_indx += 1
                Loop

                'create beam segments by dividing each load segment into equal parts
                Dim all_spacings As New System.Collections.ArrayList
                Dim default_spacing As Double = 0.05 ' 5cm default spacing
                Dim num_of_dem As Integer = 10
                ' The target element length is one tenth of the shortest non-zero load segment.
                ' Example: segments 3.0 and 0.5 wide give spacings 0.3 and 0.05, and 0.05 is
                ' chosen.
                For i As Integer = 0 To m_load_segment.Length - 1
                    all_spacings.Add((m_load_segment(i).pt(m_load_segment(i).pt.Length - 1).coord - m_load_segment(i).pt(0).coord) / num_of_dem)
                Next
                all_spacings.Sort()

                Dim indx As Integer = 0 'to avoid selection of zero value (when a load segment has zero width)
                Dim des_segment_length As Double = all_spacings(0)
                ' Zero spacings come from segments whose first and last coordinates coincide. This
                ' skip relies on at least one segment having non-zero width.
                Do While des_segment_length = 0
                    indx += 1
                    des_segment_length = all_spacings(indx)
                Loop

                ' Holds the right end of the last element built, so each interval's elements start
                ' where the previous interval ended.
                Dim prev_UP_Segment_neutral_Line As Double = 0
                Dim ordinate As Double = 0 ' xi- coordinate of the center of each element
                Dim m_xpl As Double = 0
                Dim m_z As Double = 0
                Dim m_Ncf As Double = 0
                Dim msheetBEM As Double = 0 ' area of bending effective load
                Dim msheetBEV As Double = 0 ' area of shear effective load
                Dim m_sheet As Double = 0
                Dim m_sheet_prev As Double = 0
                Dim m_mul As Double = 0

                'initialise Die
                Dim die As Double = 0
                Dim d As Double = 0
                'init results arrays
                m_results.bem_for_moment_and_longShear = New System.Collections.ArrayList
                ' New lists are created on each run, so results never accumulate across repeated
                ' reads of the default property.
                m_results.bev_for_vertical_shear = New System.Collections.ArrayList
                m_results.element_centroid_from_origin = New System.Collections.ArrayList
                m_results.element_length = New System.Collections.ArrayList
                m_results.element_load_moment = New System.Collections.ArrayList
                m_results.element_load_shear = New System.Collections.ArrayList
                m_results.M_plRd = New System.Collections.ArrayList
                m_results.M_des = New System.Collections.ArrayList
                m_results.V_des = New System.Collections.ArrayList
                m_results.UF_pim = New System.Collections.ArrayList
                m_results.xpl = New System.Collections.ArrayList
                m_results.z = New System.Collections.ArrayList
                m_results.Ncf = New System.Collections.ArrayList
                m_results.ID = New System.Collections.ArrayList

                Dim tmp As Double = 0
                Dim indx_tmp As Integer = 0
                'add a zero entry at the start of the span
                m_results.M_plRd.Add(tmp)
                m_results.element_length.Add(tmp)
                m_results.element_centroid_from_origin.Add(tmp)
                m_results.element_load_moment.Add(tmp)
                m_results.element_load_shear.Add(tmp)
                m_results.bem_for_moment_and_longShear.Add(tmp)
                m_results.bev_for_vertical_shear.Add(tmp)
                m_results.xpl.Add(tmp)
                m_results.z.Add(tmp)
                m_results.Ncf.Add(tmp)
                ' The span-start entry has ID 0, so elements are numbered from 1.
                m_results.ID.Add(indx_tmp)
                indx_tmp = 0
                Dim centroid As Double = 0

                ' Each interval between consecutive nodes is meshed separately, so no element
                ' crosses a node.
                For i As Integer = 1 To all_coords.Count - 1
                    Dim length As Double
                    length = CType(all_coords(i), pim_seg_nodes).coord - CType(all_coords(i - 1), pim_seg_nodes).coord
                    ' Int truncates, then the interval is divided into l equal elements slightly
                    ' longer than the target. Example: interval 1.23 with target 0.05 gives l = 24
                    ' and elements of 0.05125. An interval shorter than the target gives a single
                    ' element.
                    Dim l As Integer = Int(length / des_segment_length)
                    If l = 0 And length > 0 Then l = 1
                    length = length / l
                    For j As Integer = 1 To l
                        ' ordinate is the element's right end and centroid (set below) its
                        ' midpoint. Example: start 1.0 and length 0.05 give ordinate 1.05 for j =
                        ' 1.
                        ordinate = prev_UP_Segment_neutral_Line + j * length
                        '
                        'Calc BEM (Area under moment curve)
                        msheetBEM = 0.0
                        'calc BEV
                        msheetBEV = 0.0

                        m_sheet = 0
                        m_sheet_prev = 0
                        m_mul = 0

                        ' Loads from every segment whose open interval contains the element
                        ' midpoint are added together, so overlapping segments stack.
                        For k As Integer = 0 To m_load_segment.Length - 1
                            centroid = prev_UP_Segment_neutral_Line + length / 2
                            If j > 0 Then
                                ' j starts at 1, so this always replaces the centroid with the
                                ' element midpoint, ordinate - length / 2.
                                centroid = (ordinate + (ordinate - length)) / 2
                            End If
                            'checks if the currently used element of the Moment profile is within the load segment limits 
                            If centroid > m_load_segment(k).pt(0).coord And centroid < m_load_segment(k).pt(m_load_segment(k).pt.Length - 1).coord Then
                                If j > 0 Then
                                    '
                                    die = m_load_segment(k).pt(0).load_value * length
                                    ' die and d are the end intensities times the element length,
                                    ' so the interpolated values below are already element
                                    ' resultants.
                                    d = m_load_segment(k).pt(1).load_value * length

                                    ' xi and xj are the element's start and end measured from the
                                    ' segment start, and lj is the distance from pt(0) to pt(1).
                                    Dim xi As Double = ordinate - length - m_load_segment(k).pt(0).coord
                                    Dim xj As Double = ordinate - m_load_segment(k).pt(0).coord
                                    Dim lj As Double = m_load_segment(k).pt(1).coord - m_load_segment(k).pt(0).coord

                                    Dim Die2 As Double = 0
                                    Dim Di As Double = 0

                                    ' Linear interpolation between the end values. Example: values
                                    ' 3 and 5 over lj = 2 with length 0.1 give die 0.3 and d 0.5.
                                    ' The element from 1.0 to 1.1 gets Die2 = 0.4 and Di = 0.41.
                                    If d > die Then
                                        Die2 = (d - die) * xi / lj
                                        Die2 = Die2 + die
                                        Di = (d - die) * xj / lj
                                        Di = Di + die
                                    Else
                                        ' Falling load, interpolated from the pt(1) end. Equal end
                                        ' values skip interpolation.
                                        If die > d Then
                                            'General case
                                            Die2 = (die - d) * (lj - xi) / lj
                                            Die2 = Die2 + d
                                            Di = (die - d) * (lj - xj) / lj
                                            Di = Di + d
                                        Else
                                            'Uniform load case
                                            Die2 = die
                                            Di = d
                                        End If
                                    End If

                                    ' The trapezoid average of the two ends, which is the
                                    ' element's total load. In the example above it is 0.405.
                                    Dim y_bar As Double = (Die2 + Di) / 2

                                    Dim Lsx As Double = 0
                                    Dim Lsy As Double = 0
                                    Dim B_ebru_ch_Lx As Double = 0
                                    Dim B_ebru_ch_Ly As Double = 0

                                    Dim Ls As Double = Me.m_slab_span
                                    ' part starts as the element midpoint and, for line loads, is
                                    ' folded to the distance from the nearer support.
                                    Dim part As Double = centroid

                                    Select Case m_load_segment(k).load_type
                                        Case en_load_type.full_UDL

                                            ' A full UDL or a perpendicular line load is not
                                            ' spread, so it acts per unit width.
                                            B_ebru_ch_Lx = 1.0
                                            Lsx = 1.0
                                            Lsy = 1.0
                                        Case en_load_type.line_load

                                            If m_load_segment(k).perpendicular = True Then
                                                B_ebru_ch_Lx = 1.0
                                            Else
                                                'BEBru studs is not calculated
                                                B_ebru_ch_Lx = m_load_segment(k).loading_width
                                            End If
                                            ' A non-perpendicular line load is first widened by
                                            ' the depth of concrete and finishes on both sides.
                                            Lsx = B_ebru_ch_Lx + 2 * (Me.m_hc + Me.m_hf)
                                            ' Folding makes the spread symmetric about midspan,
                                            ' with the largest spread there.
                                            If part > Ls / 2 Then
                                                'point load within the second part of the beam
                                                part = Ls - part
                                            End If
                                            If m_load_segment(k).perpendicular = True Then
                                                Lsy = 1.0
                                                Lsx = 1.0
                                            Else
                                                ' Lsy must be computed before Lsx is overwritten,
                                                ' because both start from the same base. Example:
                                                ' base 0.54, span 3 and part 1.0 give Lsy 1.873 and
                                                ' Lsx 1.207, each capped by the segment's
                                                ' WidthLimitSlabEdge.
                                                Lsy = Math.Min(Lsx + 2 * part * (1 - part / Ls), m_load_segment(k).WidthLimitSlabEdge)
                                                Lsx = Math.Min(Lsx + 1 * part * (1 - part / Ls), m_load_segment(k).WidthLimitSlabEdge)
                                            End If

                                    End Select

                                    ' The moment load uses the wider spread Lsy, and the shear
                                    ' load uses the narrower Lsx.
                                    Dim msheetBEMKy As Double = y_bar / Lsy
                                    Dim msheetBEVKx As Double = y_bar / Lsx

                                    'add to the global area
                                    msheetBEM = msheetBEM + msheetBEMKy
                                    msheetBEV = msheetBEV + msheetBEVKx

                                    'calculate MplRd at the limit of each segment

                                    Dim mpl_Rd As Double

                                    ' The resistance is computed for a strip of width 1.0 at the
                                    ' element midpoint. xpl, z and Ncf come back through ByRef and
                                    ' keep the values from the last covering segment.
                                    mpl_Rd = calcMplRd(method, 1.0, centroid, m_xpl, m_z, m_Ncf)

                                    ' m_mul keeps the smallest resistance over the covering
                                    ' segments, with 0 meaning none has been seen yet. Elements
                                    ' covered by no segment keep 0.
                                    If m_mul = 0 Then
                                        m_mul = mpl_Rd
                                    Else
                                        m_mul = Math.Min(m_mul, mpl_Rd)
                                    End If
                                End If
                            End If
                        Next
                        ' Every list gets exactly one entry per element, keeping the shared index
                        ' aligned.
                        m_results.element_length.Add(length)
                        m_results.element_centroid_from_origin.Add(centroid)
                        m_results.element_load_moment.Add(msheetBEM)
                        m_results.element_load_shear.Add(msheetBEV)
                        m_results.bem_for_moment_and_longShear.Add(m_sheet)
                        m_results.bev_for_vertical_shear.Add(m_sheet_prev)
                        m_results.M_plRd.Add(m_mul)
                        m_results.xpl.Add(m_xpl)
                        m_results.z.Add(m_z)
                        m_results.Ncf.Add(m_Ncf)
                        ' IDs run 1, 2, 3 and so on in mesh order.
                        m_results.ID.Add(indx_tmp + 1)
                        m_z = 0
                        m_xpl = 0
                        m_Ncf = 0
                        indx_tmp += 1
                    Next
                    ' The next interval continues from the end of the last element, which is the
                    ' current node up to rounding.
                    prev_UP_Segment_neutral_Line = ordinate
                Next
                'first a zero in order to be able to create the line after interpolation and then at the end of the span
                m_results.M_plRd.Add(tmp)
                ' The closing entry places a node at the span end with zero load and resistance,
                ' mirroring the start entry, so the beam analysis has both supports.
                m_results.element_length.Add(tmp)
                m_results.element_centroid_from_origin.Add(Me.m_slab_span)
                m_results.element_load_moment.Add(tmp)
                m_results.element_load_shear.Add(tmp)
                m_results.bem_for_moment_and_longShear.Add(tmp)
                m_results.bev_for_vertical_shear.Add(tmp)
                m_results.xpl.Add(tmp)
                m_results.z.Add(tmp)
                m_results.Ncf.Add(tmp)
                ' The closing ID is one past the last element, so IDs stay consecutive.
                m_results.ID.Add(indx_tmp + 1)
            End Sub
            ''' <summary>
            ''' calculates the moment capacity of deck at a given position along the span
            ''' </summary>
            ''' <param name="b">width of the slab strip being checked</param>
            ''' <param name="Lx">coordinate of the slab piece in the span</param>
            ''' <returns>the function returns the designing moment capacity in kN*m
            ''' it returns the MplRd of the deck assigning sub </returns>
            Private Function calcMplRd(method As types.en_longShearMeth, b As Double, Lx As Double,
                                       ByRef xpl As Double, ByRef z As Double, ByRef Ncf As Double) As Double
                ' The effective steel area is used as Ap, so Ncf1 is the tensile capacity of the
                ' effective deck plus any bars.
                Dim Ap As Double = Me.m_Ape
                Dim Abar As Double = Me.m_Abar
                Dim fypd As Double = Me.m_fypd
                Dim fybar As Double = Me.m_fybar
                Dim fcd As Double = Me.m_fcd

                ' Ncf is the smaller of the steel tension capacity and the capacity of the
                ' concrete above the ribs over width b. It comes back to the caller through ByRef.
                Dim ncf1 As Double = calcNcf1(Ap, Abar, fypd, fybar)
                Dim ncf2 As Double = calcNcf2(fcd, Me.m_hc, b)

                'calc Ncf
                Ncf = Math.Min(ncf1, ncf2)
                'calc Nc

                Dim Tau_ud As Double = Me.m_tau_uRd
                ' Outside the partial interaction method, Nc stays infinite, so the full
                ' interaction branch is always taken.
                Dim Nc As Double = Double.PositiveInfinity
                ' In the partial interaction method, Nc is the longitudinal shear force that can
                ' build up between the nearer support and Lx.
                If method = types.en_longShearMeth.PartialInteraction Then
                    Nc = calcNc(Tau_ud, b, Lx, Me.m_num_stud, Me.m_dia_stud, Me.m_dist_toEnd_stud, Me.m_sheet_thickness, Me.m_fypd)
                End If

                'space between the centroid of the deck and the top of the slab(ht) eq. (2.18)
                Dim ht As Double = Me.m_hc + Me.m_hp
                'distance of the centroid plastic of the deck(only deck) from the bottom surface of the concrete slab (ep) eq. (2.19)
                Dim ep As Double = Me.m_ep
                'distance between the centroid of the whole section from the concrete slab bottom (e) eq. (2.20)
                Dim e As Double = Me.m_e
                'Area of the strip
                Dim As_prime As Double = Me.m_Ape * b

                ' z is reset before branching, so every path sets it afresh.
                z = 0
                Dim Mr As Double = 0
                Dim Mpa As Double = Me.m_Mpa
                Dim hc As Double = Me.m_hc
                Dim msg As String = ""


                'Full or partial interaction method
                If Nc < Ncf And method = types.en_longShearMeth.PartialInteraction Then
                    'Partial interaction method
                    Ncf = Nc
                    ' The compression-block depth uses 1.25 * Nc when bars are present and 1.0 *
                    ' Nc when Abar is 0.
                    Dim AUCFcutoffvalue As Double = 1.25

                    If Abar = 0 Then
                        AUCFcutoffvalue = 1.0
                    End If
                    ' Example: Nc 300, Abar 0 and 0.85 * fcd * b = 10000 give xpl 0.03.
                    xpl = (AUCFcutoffvalue * Nc) / (0.85 * fcd * b)
                    ' Continuing the example: ht 0.13, ep 0.03 and e 0.04 with Ncf1 500 give z =
                    ' 0.13 - 0.015 - 0.03 - 0.01 * 0.6 = 0.079.
                    z = ht - xpl / 2 - ep + (ep - e) * Nc / ncf1
                    ' The deck's reduced plastic moment is clamped between 0 and Mpa, then scaled
                    ' by b. With Mpa 10 and Nc / Ncf1 = 0.6, it gives 5.
                    Mr = Math.Max(0, Math.Min(1.25 * Mpa * (1 - Nc / ncf1), Mpa) * b)

                    ' Continuing the example: Mr = 300 * 0.079 + 5 = 28.7.
                    Mr = Nc * z + Mr
                    msg = "partial"

                Else
                    ' With full interaction, the compression block carries Ncf over width b.
                    xpl = Ncf / (0.85 * fcd * b)
                    'Full interaction method
                    If ncf1 > ncf2 Then
                        'NA through the profile
                        z = ht - hc / 2 - ep + (ep - e) * Ncf / ncf1
                        ' When the concrete governs (Ncf1 > Ncf2), the deck keeps part of its
                        ' plastic moment. The lever arm uses half of hc, not xpl.
                        Mr = Math.Max(Math.Min(1.25 * Mpa * (1 - (Ncf / ncf1)), Mpa), 0)
                        Mr = Ncf * z + Mr
                        msg = "full interaction, N.A. trough deck"

                    Else
                        'N.A. above the profile
                        z = ht - xpl / 2 - e
                        ' When the steel governs, the whole section acts with the lever arm from
                        ' the block centre to e.
                        Mr = Ncf * z
                        msg = "full interaction, N.A. above deck"

                    End If


                End If

                ' Debug.Print writes only in debug builds and has no effect on the returned value.
                Debug.Print("Ncf1  = " & ncf1)
                Debug.Print("Ncf2  = " & ncf2)
                Debug.Print("Mpa  = " & Mpa)
                Debug.Print(msg)
                Debug.Print("ht  = " & ht)
                Debug.Print("e  = " & e)


                Return Mr
            End Function

            Private Function calcNcf1(Ap As Double, Abar As Double, ByVal fypd As Double, ByVal fybar As Double) As Double
                ' Example: Ap 1500, fypd 0.3, Abar 200 and fybar 0.5 give 450 + 100 = 550.
                Return Ap * fypd + Abar * fybar
            End Function

            Private Function calcNcf2(fcd As Double, hc As Double, b As Double) As Double
                ' The 0.85 factor matches the one used for the compression-block depth xpl in
                ' calcMplRd.
                Return 0.85 * fcd * hc * b
            End Function

            Private Function calcNc(tauRd As Double, b As Double, Lx As Double, n As Integer, stud_dia As Double, stud_dist As Double,
                     t As Double, fy As Double) As Double


                Dim B_ebru_ch As Double         ' effective width of the concrete slab as defined in EN 1994
                ' Without a stud diameter this width is 0, so Rcph stays 0 and only the shear bond
                ' term remains.
                B_ebru_ch = 1.1 * stud_dia

                Dim Rcph As Double = 0  'welded stud parameter (Rc,ph)
                If B_ebru_ch > 0 Then
                    ' Example: dia 19 gives width 20.9, and dist 50 gives 1 + 50 / 20.9 = 3.39,
                    ' below the cap of 6.
                    Rcph = Math.Min(1.0 + stud_dist / B_ebru_ch, 6.0)

                End If

                Dim l As Double = Lx
                ' The length available for shear transfer is the distance to the nearer support,
                ' so Nc is symmetric about midspan.
                If Lx > Me.m_slab_span / 2 Then
                    l = Me.m_slab_span - Lx
                End If

                ' The smaller of twice the bond-plus-stud force and that force plus the bar
                ' capacity. Example: bond 100, studs 40 and bars 30 give min(280, 170) = 170. With
                ' Abar 0 and non-negative inputs, the second term always governs.
                Dim Nc As Double = Math.Min(2 * (tauRd * 1.0 * l + Me.m_num_stud_per_meter * Rcph * B_ebru_ch * t * fy), tauRd * 1.0 * l + Me.m_num_stud_per_meter * Rcph * B_ebru_ch * t * fy + Me.m_Abar * Me.m_fybar)
                Return Nc
            End Function

            Partial Public Structure pim_seg_nodes
                Implements IComparable

                Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
                    ' Ordering is by coord only, so ArrayList.Sort groups equal coordinates
                    ' together. A non-pim_seg_nodes argument makes the cast throw.
                    Return Me.coord.CompareTo(CType(obj, pim_seg_nodes).coord)
                End Function
            End Structure
        End Class
    End Class
End Namespace

Imports PRISAVIA.lorvaraANZSTypes.slab.types

Namespace mibeFen
Partial Public Class ANZS_slab_member_check
    Inherits Aslab_member_check_base

    Partial Public Class EC_slab_PIM

        Public Enum en_load_type
            full_UDL
            line_load
        End Enum

        ''' <summary>
        ''' The load segment points need to have their load value converted from force per
        ''' area to force per linear length. Meaning these values should be converted with a value of 1m 
        ''' i.e. kPA -> kN/m and kN/m2 -> kN/m
        ''' </summary>
        ''' <remarks></remarks>
        Public Structure pim_point_indx
            ''' <summary>
            ''' Each segment needs at least two points. pt(0) and pt(1) set the linear load, and the
            ''' first and last points set the extent tested for each element.
            ''' </summary>
            <System.Runtime.Serialization.DataMember()> _
            Dim pt() As pim_seg_nodes
            <System.Runtime.Serialization.DataMember()> _
            Dim load_value As Double
            <System.Runtime.Serialization.DataMember()> _
            Dim loading_width As Double              ' only used for line loads
            ''' <summary>
            ''' For a line load, True makes both effective widths 1.0, and loading_width is not
            ''' read.
            ''' </summary>
            <System.Runtime.Serialization.DataMember()> _
            Dim perpendicular As Boolean
            ' WidthLimitSlabEdge is the width limit of the load effective over the slab limited
            ' by the edges of the slab on either side. 
            ' typically this is 1/2 the span for a two edge load and 1/4 the span for a single edge slab
            <System.Runtime.Serialization.DataMember()> _
            Dim WidthLimitSlabEdge As Double      ' only used for line loads
            <System.Runtime.Serialization.DataMember()> _
            Dim mlt As Double                       ' scaler multiplier to the load value. This allows a surface load 
            ' to be factored per component load entry (i.e. wet concrete load vs dry load vs construction load)
            <System.Runtime.Serialization.DataMember()> _
            Dim load_type As en_load_type
        End Structure

        Dim m_load_segment() As pim_point_indx = Nothing
        Public WriteOnly Property LoadSegments() As pim_point_indx()
            Set(ByVal value As pim_point_indx())
                ' The array reference is stored, not a copy, so later changes to the caller's
                ' array reach the next analysis.
                m_load_segment = value
            End Set
        End Property

        Dim m_hf As Double
        Public WriteOnly Property depth_of_finishes() As Double
            Set(ByVal value As Double)
                m_hf = value
            End Set
        End Property
        Dim m_hc As Double
        Public WriteOnly Property depth_of_concrete_above_ribs() As Double
            Set(ByVal value As Double)
                m_hc = value
            End Set
        End Property
        Dim m_hp As Double
        Public WriteOnly Property depth_of_deck() As Double
            Set(ByVal value As Double)
                m_hp = value
            End Set
        End Property

        Dim m_slab_span As Double
        Public WriteOnly Property slab_span() As Double
            Set(ByVal value As Double)
                m_slab_span = value
            End Set
        End Property

        Dim m_Ap As Double
        Public WriteOnly Property Ap_profile_gross_area() As Double
            Set(ByVal value As Double)
                m_Ap = value
            End Set
        End Property

        Dim m_fypd As Double
        Public WriteOnly Property fypd() As Double
            Set(ByVal value As Double)
                m_fypd = value
            End Set
        End Property

        Dim m_Abar As Double
        Public WriteOnly Property Abar_bar_reinf_area() As Double
            Set(ByVal value As Double)
                m_Abar = value
            End Set
        End Property

        Dim m_fybar As Double
        Public WriteOnly Property fybar() As Double
            Set(ByVal value As Double)
                m_fybar = value
            End Set
        End Property

        Dim m_tau_uRd As Double
        Public WriteOnly Property tau_uRd() As Double
            Set(ByVal value As Double)
                m_tau_uRd = value
            End Set
        End Property

        Dim m_fcd As Double
        Public WriteOnly Property fcd() As Double
            Set(ByVal value As Double)
                m_fcd = value
            End Set
        End Property

        Dim m_ep As Double
        Public WriteOnly Property deck_PNA_dist_from_bottom_of_deck() As Double
            Set(ByVal value As Double)
                m_ep = value
            End Set
        End Property

        Dim m_e As Double
        Public WriteOnly Property deck_ENA_dist_from_bottom_of_deck() As Double
            Set(ByVal value As Double)
                m_e = value
            End Set
        End Property

        ''' <summary>
        ''' This effective area, not the gross area, is the sheet area used in Ncf1.
        ''' </summary>
        Dim m_Ape As Double
        Public WriteOnly Property Ape_effective_area_of_steel_sect() As Double
            Set(ByVal value As Double)
                m_Ape = value
            End Set
        End Property

        Dim m_Mpa As Double             ' design plastic resist. moment of the effective steel sect.
        Public WriteOnly Property Mpa_design_plastic_resist_moment_eff_sect() As Double
            Set(ByVal value As Double)
                m_Mpa = value
            End Set
        End Property

        Dim m_BS1 As Double       ' Slab Width for the slab on one side of the section
        Public WriteOnly Property Slab_Width_limit_Side1() As Double
            Set(ByVal value As Double)
                m_BS1 = value
            End Set
        End Property

        Dim m_BS2 As Double       ' Slab Width for the slab on other side of the section
        Public WriteOnly Property Slab_Width_limit_Side2() As Double
            Set(ByVal value As Double)
                m_BS2 = value
            End Set
        End Property

        Dim m_num_stud As Integer       ' Number of studs through the entire section
        Public WriteOnly Property num_of_studs() As Integer
            Set(ByVal value As Integer)
                m_num_stud = value
            End Set
        End Property

        ''' <summary>
        ''' This count sets the stud term of calcNc, together with the stud diameter, end distance,
        ''' sheet thickness and fypd.
        ''' </summary>
        Dim m_num_stud_per_meter As Double       ' number of studs per meter
        Public WriteOnly Property num_of_studs_per_meter() As Double
            Set(ByVal value As Double)
                m_num_stud_per_meter = value
            End Set
        End Property

        Dim m_dia_stud As Double        ' The diameter of the studs
        Public WriteOnly Property dia_of_studs() As Double
            Set(ByVal value As Double)
                m_dia_stud = value
            End Set
        End Property

        ''' <summary>
        ''' A larger distance raises the trough factor k_t in calcNc, which is capped at 6.0.
        ''' </summary>
        Dim m_dist_toEnd_stud As Double ' The distance from the end of the slab or the start of the profile sheet
        ' to the center of the stud
        Public WriteOnly Property dist_of_studs_from_end_of_sheeting() As Double
            Set(ByVal value As Double)
                m_dist_toEnd_stud = value
            End Set
        End Property

        Dim m_sheet_thickness As Double ' The thickness of the steek sheeting
        Public WriteOnly Property sheet_thickness() As Double
            Set(ByVal value As Double)
                m_sheet_thickness = value
            End Set
        End Property

        Dim m_youngMod As Double
        Public WriteOnly Property youngMod() As Double
            Set(ByVal value As Double)
                m_youngMod = value
            End Set
        End Property

        Dim m_Imajor As Double
        Public WriteOnly Property Imajor() As Double
            Set(ByVal value As Double)
                m_Imajor = value
            End Set
        End Property

        ''' <summary>
        ''' Every read reruns the whole analysis into a new result, and nothing is cached. The
        ''' partial interaction run must come first, because the beam analysis reads the element
        ''' positions and loads that it fills.
        ''' </summary>
        Default Public ReadOnly Property lorvara_Partial_Interaction_Method(ByVal method As en_longShearMeth) As pim_results_type
            Get
                Dim m_results As New pim_results_type
                run_Partial_Interaction_Method(method, m_results)

                run_Beam_Analysis(m_results)

                Return m_results
            End Get
        End Property

        ''' <summary>
        ''' This gives one default segment so the array is not Nothing. Its pt is still Nothing, so
        ''' LoadSegments must be set before the indexer is read.
        ''' </summary>
        Public Sub New()
            ReDim m_load_segment(0)
        End Sub

        ''' <summary>
        ''' Two beam analyses run on the same nodes. The moment loads give M_des and the deflection,
        ''' and the shear loads give V_des.
        ''' </summary>
        Private Sub run_Beam_Analysis(ByRef m_results As pim_results_type)
            Dim MomentAnalysis As New PRISAVIA.lorvaraANZSSupportCalcs.lorvara_cls_Beam_Analyse_PL

            MomentAnalysis.span = m_slab_span
            MomentAnalysis.node_coordinates = m_results.element_centroid_from_origin
            MomentAnalysis.Imajor = m_Imajor
            MomentAnalysis.YoungMod = m_youngMod
            MomentAnalysis.node_forces = m_results.element_load_moment
            MomentAnalysis.runBeamAnalysis()
            Dim m_des = MomentAnalysis.results_M
            Dim deflection = MomentAnalysis.results_deflection
            m_results.M_des = m_des
            m_results.deflection = deflection

            ' This area comes from the moment-load run, not from the shear-load run below.
            Dim VArea As Double = MomentAnalysis.results_shear_diagram_area

            Dim shearAnalysis As New PRISAVIA.lorvaraANZSSupportCalcs.lorvara_cls_Beam_Analyse_PL
            shearAnalysis.span = m_slab_span
            shearAnalysis.node_coordinates = m_results.element_centroid_from_origin
            shearAnalysis.Imajor = m_Imajor
            shearAnalysis.YoungMod = m_youngMod
            shearAnalysis.node_forces = m_results.element_load_shear
            shearAnalysis.runBeamAnalysis()
            Dim v_des = shearAnalysis.results_V

            m_results.V_des = v_des
            m_results.results_shear_diagram_area = VArea

            ' UF is M_des / M_plRd for each entry, e.g. 12 / 20 = 0.6. A zero resistance, as at
            ' both support entries and at elements no segment covers, gives 0.0 instead of a
            ' division by zero. M_plRd must hold at least as many entries as M_des.
            For i = 0 To m_results.M_des.Count - 1
                If CDbl(m_results.M_plRd(i)) = 0.0 Then
                    Dim t As Double = 0.0
                    m_results.UF_pim.Add(t)
                Else
                    m_results.UF_pim.Add(CDbl(m_results.M_des(i)) / CDbl(m_results.M_plRd(i)))
                End If

            Next

            ' The search includes the support entries. UF_max_indx holds the element ID, not the
            ' list position, and a tie keeps the first entry.
            Dim noEl As Integer = m_results.element_centroid_from_origin.Count - 1
            Dim eles(noEl) As Object
            Dim imx As Integer = -1
            Dim mx As Double = System.Double.NegativeInfinity
            For i = 0 To noEl
                If (m_results.UF_pim.Item(i) > mx) Then
                    mx = m_results.UF_pim.Item(i)
                    imx = m_results.ID.Item(i)
                End If
            Next

            m_results.UF_max = mx
            m_results.UF_max_indx = imx
        End Sub

        Private Sub run_Partial_Interaction_Method(ByVal method As en_longShearMeth, ByRef m_results As pim_results_type)
            Dim elements As New ArrayList()

            Dim noNodes As Integer = 0

            For i = 0 To m_load_segment.Length - 1
                For l = 0 To m_load_segment(i).pt.Length - 1
                    elements.Add(m_load_segment(i).pt(l))
                    noNodes = noNodes + 1
                Next
            Next

            'Add supports and shear change locations to the elements added.
            Dim m_n As pim_point_indx
            ReDim m_n.pt(2)
            m_n.pt(0).coord = 0.0
            ' Midspan is made an element boundary because calcNc measures from the other support
            ' past this point.
            m_n.pt(1).coord = m_slab_span / 2.0
            m_n.pt(2).coord = m_slab_span

            elements.Add(m_n.pt(0))
            elements.Add(m_n.pt(1))
            elements.Add(m_n.pt(2))

            elements.Sort()

            Dim item As Integer = 1
            Do Until item > elements.Count - 1
                ' A node whose coord equals the one before it is dropped, so the gap between them
                ' does not become a zero-length interval. Only coord is read from this list later,
                ' so it does not matter which of two equal nodes remains.
                If DirectCast(elements(item), pim_seg_nodes).coord = DirectCast(elements(item - 1), pim_seg_nodes).coord Then
                    elements.RemoveAt(item)
                End If
                item = item + 1
            Loop


            Dim simElements As New ArrayList()
            Dim eleLength As Double = 0.05      'metres
            Dim mult As Object = 10
            'need to add some end elements.....

            For i = 0 To m_load_segment.Length - 1

                ' Each segment length is divided by 10, and the smallest nonzero result becomes
                ' smAL. For example, segments of 4.0 and 1.5 give 0.4 and 0.15, so smAL = 0.15.
                simElements.Add((m_load_segment(i).pt(m_load_segment(i).pt.Length - 1).coord - m_load_segment(i).pt(0).coord) / mult)
            Next
            simElements.Sort()
            Dim indxOfsmP As Integer = 0
            Dim smAL As Double
            smAL = simElements(indxOfsmP)
            ' Zero-length segments are skipped here. If every segment has zero length, the index
            ' runs past the end of the list and throws.
            While (smAL = 0.0)
                indxOfsmP = indxOfsmP + 1
                smAL = simElements(indxOfsmP)
            End While

            ' Element positions are built up from lastLoc, starting at 0.0 (the left support),
            ' rather than read back from the nodes.
            Dim lastLoc As Double = 0.0
            Dim cLoc As Double = 0.0
            Dim xpl As Double = 0.0 'width of plastic stress block
            Dim z As Double = 0.0 'lever arm distance
            Dim Ncf As Double = 0.0     'compressive force

            m_results.bem_for_moment_and_longShear = New ArrayList()    'design moment per element based on the load passed to member check
            m_results.bev_for_vertical_shear = New ArrayList()          'design shear per element based on the load passed to member check
            m_results.element_centroid_from_origin = New ArrayList()    'longitudinal position of element centroid
            m_results.element_length = New ArrayList()                  'length of element
            m_results.element_load_moment = New ArrayList()             'load per unit length of slab
            m_results.element_load_shear = New ArrayList()              'load per unit length of slab
            m_results.M_plRd = New ArrayList()                          'resistance to moment of element.
            m_results.M_des = New ArrayList()                           'design moment of element
            m_results.V_des = New ArrayList()                           'design shear of element
            m_results.UF_pim = New ArrayList()                          'Utilisation factor of element
            m_results.xpl = New ArrayList()                             'width of plastic stress block
            m_results.z = New ArrayList()                               'lever arm distance
            m_results.Ncf = New ArrayList()                             'compressive force
            m_results.ID = New ArrayList()                              'element index


            Dim xcoord As Double = 0.0
            Dim dum As Double = 0.0
            Dim dum2 As Double = 0.0
            Dim dum3 As Double = 0.0
            Dim loadpUnit As Double = 0.0

            ' A zero entry for the left support heads every list, and one at m_slab_span closes
            ' them. This keeps all lists parallel and gives the beam analysis nodes at both
            ' supports. Any new list needs both end entries.
            m_results.M_plRd.Add(dum)
            m_results.element_length.Add(dum)
            m_results.element_centroid_from_origin.Add(dum)
            m_results.element_load_moment.Add(dum)
            m_results.element_load_shear.Add(dum)
            m_results.bem_for_moment_and_longShear.Add(dum)
            m_results.bev_for_vertical_shear.Add(dum)
            m_results.xpl.Add(dum)
            m_results.z.Add(dum)
            m_results.Ncf.Add(dum)
            m_results.ID.Add(CInt(dum2))

            Dim pc As Integer = 0
            Dim cmtd As Double = 0

            For i = 1 To elements.Count - 1
                Dim nodtl As Double = DirectCast(elements(i), pim_seg_nodes).coord
                Dim nodsl As Double = DirectCast(elements(i - 1), pim_seg_nodes).coord
                Dim eleLenth As Double = nodtl - nodsl

                ' Each gap is cut into whole elements no shorter than smAL, or into one element when
                ' a gap of some length is shorter than smAL. For example, a gap of
                ' 1.0 with smAL 0.15 gives Int(6.67) = 6 elements of 0.1667.
                Dim noEls As Integer = CInt(Int(eleLenth / smAL))
                If noEls = 0 AndAlso eleLenth > 0 Then noEls = 1
                eleLenth = eleLenth / noEls


                For item = 1 To noEls
                    cLoc = lastLoc + item * eleLenth
                    Dim V_uls As Double = 0.0
                    Dim M_uls As Double = 0.0
                    Dim M_Rd As Double = 0.0

                    Dim mom_load = 0.0
                    Dim shear_load = 0.0

                    For lt = 0 To m_load_segment.Length - 1
                        ' cmtd ends as the element midpoint. For example, lastLoc 1.0, eleLenth
                        ' 0.2 and item 3 give cLoc 1.6 and cmtd 1.5.
                        cmtd = lastLoc + eleLenth / 2.0

                        If item > 0 Then
                            cmtd = (cLoc + (cLoc - eleLenth)) / 2.0
                        End If

                        ' The bounds are strict, so an element only takes load and resistance from
                        ' segments whose interior holds its midpoint. An element outside every
                        ' segment keeps zero load and M_Rd = 0.0.
                        If cmtd > m_load_segment(lt).pt(0).coord And cmtd < m_load_segment(lt).pt(m_load_segment(lt).pt.Length - 1).coord Then
                            'loadpUnit = load at this location based on load location, load value, element width
                            If item > 0 Then

                                ' The end values times the element length are interpolated
                                ' linearly at the element edges, and their mean is the load at the
                                ' midpoint times the element length. For example, 4 at 2.0 and 8
                                ' at 4.0, with an element from 2.9 to 3.0, give 0.58, 0.60 and a
                                ' mean of 0.59.
                                Dim vl As Double = (m_load_segment(lt).pt(0).load_value * eleLenth)
                                Dim vr As Double = (m_load_segment(lt).pt(1).load_value * eleLenth)

                                Dim lxld As Double = cLoc - eleLenth - m_load_segment(lt).pt(0).coord
                                Dim lxrd As Double = cLoc - m_load_segment(lt).pt(0).coord
                                ' load at lxld (left side of centroid)
                                Dim lxl As Double = 0.0
                                ' load at lxrd (right side of centroid)
                                Dim lxr As Double = 0.0

                                Dim segL As Double = m_load_segment(lt).pt(1).coord - m_load_segment(lt).pt(0).coord
                                If (vr > vl) Then
                                    lxl = ((vr - vl) * lxld) / (segL)
                                    lxl = lxl + vl

                                    lxr = ((vr - vl) * lxrd) / (segL)
                                    lxr = lxr + vl

                                ElseIf (vl > vr) Then
                                    lxl = ((vl - vr) * (segL - lxld)) / segL
                                    lxl = lxl + vr
                                    lxr = ((vl - vr) * (segL - lxrd)) / segL
                                    lxr = lxr + vr
                                Else
                                    lxl = vl
                                    lxr = vr
                                End If

                                loadpUnit = ((lxl + lxr) / 2.0)

                                Dim mlt As Double = 0.0
                                Dim m_alpha_h = 0.0                 ' width of the rectangular loaded area of the slab 
                                Dim m_alpha_v_2 = 0.0               ' effective width for moment
                                Dim m_beta_h = 0.0                  ' effective width for shear
                                Dim span_len = m_slab_span          ' slab span
                                Dim lxCentroid = cmtd

                                ' Only these two load types set the widths. Any other type leaves
                                ' them at 0.0, and the divisions below then give Infinity or NaN
                                ' without throwing.
                                Select Case m_load_segment(lt).load_type
                                    Case en_load_type.full_UDL
                                        m_alpha_h = 1.0
                                        m_beta_h = 1.0
                                        m_alpha_v_2 = 1.0
                                    Case en_load_type.line_load
                                        If (m_load_segment(lt).perpendicular = True) Then
                                            mlt = 1.0
                                        Else
                                            mlt = m_load_segment(lt).loading_width
                                        End If
                                        ' For example, loading_width 0.1, hc 0.06 and hf 0.04 give
                                        ' 0.1 + 2 x 0.10 = 0.3.
                                        m_alpha_h = mlt + 2.0 * (m_hc + m_hf)                               ' line load width + wet concrete thickness

                                        If (lxCentroid > (span_len / 2.0)) Then
                                            lxCentroid = span_len - lxCentroid
                                        End If

                                        If (m_load_segment(lt).perpendicular = True) Then
                                            m_alpha_v_2 = 1.0                                               ' preliminary value
                                            m_beta_h = 1.0
                                        Else
                                            ' With span 3.0 and a midpoint 1.0 from a support, x(1
                                            ' - x/L) = 0.667. The moment width is then 0.3 + 1.333
                                            ' = 1.633 and the shear width 0.3 + 0.667 = 0.967,
                                            ' each capped by WidthLimitSlabEdge.
                                            m_alpha_v_2 = System.Math.Min(m_alpha_h + 2.0 * lxCentroid * (1.0 - lxCentroid / span_len), m_load_segment(lt).WidthLimitSlabEdge)

                                            m_beta_h = System.Math.Min(m_alpha_h + lxCentroid * (1.0 - lxCentroid / span_len), m_load_segment(lt).WidthLimitSlabEdge)
                                        End If
                                End Select

                                ' Where segments overlap at this element, their loads add.
                                Dim m_mbe = loadpUnit / m_alpha_v_2     ' moment load over relevant effective width
                                Dim m_vbe = loadpUnit / m_beta_h        ' shear load pre unit width of slab (m_beta_h) Unit of kN/vsLen
                                mom_load = mom_load + m_mbe
                                shear_load = shear_load + m_vbe
                                'Actions for Design
                                Dim bm_plRd As Double = calcMplRd(method, 1.0, cmtd, xpl, z, Ncf)

                                If M_Rd = 0.0 Then
                                    M_Rd = bm_plRd
                                Else
                                    M_Rd = System.Math.Min(M_Rd, bm_plRd)
                                End If
                            End If
                        End If
                    Next
                    m_results.element_length.Add(eleLenth)                                      'length of element
                    m_results.element_centroid_from_origin.Add(cmtd)
                    m_results.element_load_moment.Add(mom_load)
                    m_results.element_load_shear.Add(shear_load)
                    m_results.bem_for_moment_and_longShear.Add(M_uls)
                    m_results.bev_for_vertical_shear.Add(V_uls)

                    m_results.M_plRd.Add(M_Rd)
                    m_results.xpl.Add(xpl)                                      'width of plastic stress block
                    m_results.z.Add(z)                                         'lever arm distance
                    m_results.Ncf.Add(Ncf)                                     'compressive force
                    ' IDs start at 1. The left support entry has 0 and the right support entry has
                    ' pc + 1.
                    m_results.ID.Add(pc + 1)

                    ' These are reset after being stored, so an element that no segment covers
                    ' records zeros rather than the previous element's values.
                    z = 0.0
                    xpl = 0.0
                    Ncf = 0.0
                    pc = pc + 1
                Next
                lastLoc = cLoc
            Next
            m_results.M_plRd.Add(dum)
            m_results.element_length.Add(dum)
            m_results.element_centroid_from_origin.Add(m_slab_span)
            m_results.element_load_moment.Add(dum)
            m_results.element_load_shear.Add(dum)

            m_results.bem_for_moment_and_longShear.Add(dum)
            m_results.bev_for_vertical_shear.Add(dum)

            m_results.xpl.Add(dum)
            m_results.z.Add(dum)
            m_results.Ncf.Add(dum)
            m_results.ID.Add(CInt(pc + 1))

        End Sub

        ''' <summary>
        ''' Returns the plastic moment resistance for width b at position Lx. Nc stays infinite
        ''' unless the method is PartialInteraction, so any other method takes a full interaction
        ''' branch.
        ''' </summary>
        Private Function calcMplRd(ByVal method As en_longShearMeth, ByVal b As Double, _
                                   ByVal Lx As Double, ByRef xpl As Double, _
                                   ByRef z As Double, ByRef Ncf As Double) As Double
            Dim Ap As Double = m_Ape
            Dim Abar As Double = m_Abar
            Dim fypd As Double = m_fypd
            Dim fybar As Double = m_fybar
            Dim fcd As Double = m_fcd
            ' Ncf1 represents the shear capacity of the profile if was fully composite
            Dim ncf1 As Double = calcNcf1(Ap, Abar, fypd, fybar)
            ' Ncf2 represents the concrete compressive strength capacity. The compressive block will be located
            'up in the compressive force
            Dim ncf2 As Double = calcNcf2(fcd, m_hc, b)
            ' Ncf represents the shear capacity of the profile if was fully composite
            Ncf = System.Math.Min(ncf1, ncf2)
            Dim tauRd As Double = m_tau_uRd
            ' calculates capacity of profile at a given distance if full composite action was
            ' present. Therefor enough ss studs have been provided
            Dim Nc As Double = Double.PositiveInfinity

            ' _Nc represents the concrete shear force capacity if full composite action is to be developed
            ' between the concrete slab and the ss profile. It simply implies that sufficient ss studs have
            ' been provided

            If (method = en_longShearMeth.PartialInteraction) Then
                Nc = calcNc(tauRd, b, Lx, m_num_stud, m_dia_stud, m_dist_toEnd_stud, m_sheet_thickness, m_fypd)
            End If

            '' These symbols are according to the definitions in the handbook on shallow cellular items
            Dim h As Double
            Dim ep As Double
            Dim e As Double
            Dim Ared As Double
            h = m_hc + m_hp
            ep = m_ep
            e = m_e
            Ared = m_Ape * b

            '*****************************************************************'
            ' PIM Calculations
            Dim Mpr As Double = 0.00
            Dim Mpa As Double = m_Mpa
            Dim Vr As Double
            Dim hc As Double = m_hc

            z = 0.0

            Dim decide As String = ""
            ' Nc grows with distance from the nearer support, so this partial branch governs near
            ' the supports.
            If Nc < Ncf And method = en_longShearMeth.PartialInteraction Then
                Ncf = Nc
                Dim abar_reas As Double = 1.25
                If Abar = 0.0 Then
                    abar_reas = 1.0
                End If
                xpl = abar_reas * Nc / (0.85 * fcd * b)
                ' For example, h 150, xpl 20, ep 30, e 25 and Nc/ncf1 0.5 give z = 150 - 10 - 30 +
                ' 2.5 = 112.5.
                z = h - xpl / 2.0 - ep + (ep - e) * Nc / ncf1
                ' The sheet's reduced moment is capped at Mpa and kept at or above 0. For example,
                ' Mpa 10 with Nc/ncf1 0.5 gives min(6.25, 10) = 6.25, which is then multiplied by
                ' b.
                Vr = System.Math.Min(1.25 * Mpa * (1.0 - Nc / ncf1), Mpa)
                Vr = Vr * b
                Vr = System.Math.Max(0.0, Vr)
                Mpr = Nc * z + Vr
                decide = "partial"
            Else
                xpl = Ncf / (0.85 * fcd * b)
                ' When the concrete governs, the block fills hc and the axis lies in the deck.
                ' Otherwise the steel governs and the sheet adds no moment of its own.
                If (ncf1 > ncf2) Then
                    z = h - hc / 2.0 - ep + (ep - e) * Ncf / ncf1
                    Vr = System.Math.Min(1.25 * Mpa * (1.0 - Ncf / ncf1), Mpa)
                    Vr = System.Math.Max(Vr, 0.0)
                    Mpr = Ncf * z + Vr
                    decide = "full interaction, N.A. trough deck"
                Else
                    z = h - xpl / 2.0 - e
                    Mpr = Ncf * z
                    decide = "full interaction, N.A. above deck"
                End If
            End If

            '*****************************************************************'
            ' report for diagnostics
            'Print out actions for design
            Debug.Print("Ncf1  = " & ncf1)
            Debug.Print("Ncf2  = " & ncf2)
            Debug.Print("Mpa  = " & Mpa)
            Debug.Print(decide)
            Debug.Print("ht  = " & h)
            Debug.Print("e  = " & e)
            '*****************************************************************'

            Return Mpr
        End Function

        Private Function calcNcf1(ByVal Ap As Double, _
                                  ByVal Abar As Double, _
                                  ByVal fypd As Double, _
                                  ByVal fybar As Double) As Double

            Return Ap * fypd + Abar * fybar
        End Function

        Private Function calcNcf2(ByVal fcd As Double, _
                                  ByVal hc As Double, ByVal b As Double) As Double

            Return (0.85 * fcd * hc * b)

        End Function

        Private Function calcNc(ByVal tauRd As Double, _
                                ByVal b As Double, _
                                ByVal Lx As Double, _
                                ByVal n As Integer, _
                                ByVal stud_dia As Double, _
                                ByVal stud_dist As Double, _
                                ByVal t As Double, _
                                ByVal fy As Double) As Double
            ' Nc represents the concrete shear force capacity if full composite action is to be developed
            ' between the concrete slab and the ss profile. It simply implies that sufficient ss studs have
            ' been provided
            Dim d_sc As Double = 1.1 * stud_dia                                             ' diameter of stud head
            Dim k_t As Double = 0.0                                                         ' correction factor for trough weld
            ' With a zero stud diameter k_t stays 0 and the stud term drops out. For example,
            ' diameter 19 gives d_sc 20.9, and an end distance of 50 gives k_t = 1 + 2.39 = 3.39.
            If (d_sc > 0.0) Then
                k_t = System.Math.Min(1.0 + stud_dist / d_sc, 6.0)                          ' correction factor for end trough action
            End If
            Dim len As Double = Lx
            ' len is the distance to the nearer support, so the bond term grows from both ends
            ' towards midspan.
            If (Lx > m_slab_span / 2.0) Then
                len = m_slab_span - Lx
            End If

            Dim nc_a As Double = tauRd * 1.0 * len                                          ' shear failure of the concrete

            Dim nc_c As Double = m_num_stud_per_meter * k_t * d_sc * t * fy                 ' yielding of the sheeting (shear out)
            ' The bars can add at most as much as bond and studs together. For example, 100, 50
            ' and 200 give min(300, 350) = 300, and with no bars nc = nc_a + nc_c.
            Dim nc As Double = System.Math.Min(2 * (nc_a + nc_c), (nc_a + nc_c + m_Abar * m_fybar))

            Return nc
        End Function
        Public Structure pim_seg_nodes
            Implements IComparable
            <System.Runtime.Serialization.DataMember()> _
            Dim coord As Double
            <System.Runtime.Serialization.DataMember()> _
            Dim load_value As Double
            <System.Runtime.Serialization.DataMember()> _
            Dim type As pim_pttype
            ''' <summary>
            ''' Nodes are ordered by coord alone, and load_value plays no part. An argument that is
            ''' not a pim_seg_nodes makes DirectCast throw.
            ''' </summary>
            Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
                Return coord.CompareTo(DirectCast(obj, pim_seg_nodes).coord)
            End Function
        End Structure

    End Class

End Class 'slab_member_check

End Namespace

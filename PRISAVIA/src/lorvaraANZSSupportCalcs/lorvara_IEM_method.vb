Namespace lorvaraANZSSupportCalcs
''' <summary>
''' A continuous slab of two or three spans is modelled as 1500 elements, each with a uniform load.
''' Each element's EI switches between sagging and shear-reduced hogging, and the reactions are
''' re-solved until they settle. EIsag, EIhog_noshear and FvRd must be set nonzero before solving,
''' because EI and FvRd are divisors.
''' </summary>
Public Class lorvara_IEM_method

    ''' <summary>
    ''' This must stay divisible by 6, since solverZ splits it in two and solver in three. The
    ''' support node numbers 501, 751, 1001 and 1501 in the solvers follow from 1500 and must change
    ''' with it.
    ''' </summary>
    Const elements As Integer = 1500  ' no of sub-elements comprising each span

    Private m_EIsag As Double
    Public Property EIsag() As Double
        Get
            Return m_EIsag
        End Get
        Set(ByVal value As Double)
            m_EIsag = value
        End Set
    End Property
    Private m_EIhog_noshear As Double
    Public Property EIhog_noshear() As Double
        Get
            Return m_EIhog_noshear
        End Get
        Set(ByVal value As Double)
            m_EIhog_noshear = value
        End Set
    End Property
    Private m_EIhog_k As Double
    Public Property EIhog_k() As Double
        Get
            Return m_EIhog_k
        End Get
        Set(ByVal value As Double)
            m_EIhog_k = value
        End Set
    End Property
    Private m_EIhog_m As Double
    Public Property EIhog_m() As Double
        Get
            Return m_EIhog_m
        End Get
        Set(ByVal value As Double)
            m_EIhog_m = value
        End Set
    End Property
    Private m_FvRd As Double
    Public Property FvRd() As Double
        Get
            Return m_FvRd
        End Get
        Set(ByVal value As Double)
            m_FvRd = value
        End Set
    End Property

    Private ele_len_1, ele_len_2, ele_len_3 As Double

    ''' <summary>
    ''' indx counts from zero, so indx matches node x(indx+1) of the solver arrays. The value is
    ''' meaningful only after a solve has set the element lengths, and solverZ never sets ele_len_3.
    ''' For example, span1=3 gives ele_len_1 = 0.006, and indx 500 gives 3.0.
    ''' </summary>
    Default Public ReadOnly Property coordinate_at_indx_position(ByVal indx As Integer) As Double
        Get
            ' return coordinate of sub-element beginning at element "indx"
            If indx <= (elements / 3) Then
                coordinate_at_indx_position = (indx) * ele_len_1
            ElseIf indx > (elements / 3) And indx <= 2 * (elements / 3) Then
                coordinate_at_indx_position = (elements / 3) * ele_len_1 + (indx - elements / 3) * ele_len_2
            Else
                coordinate_at_indx_position = (elements / 3) * ele_len_1 + (elements / 3) * ele_len_2 + (indx - elements / 3 - elements / 3) * ele_len_3
            End If
        End Get

    End Property


    ''' <summary>
    ''' This always runs the three-span solver. The result arrays come back sized 0 to elements+1,
    ''' filled from index 1.
    ''' </summary>
    Public Sub main(ByVal span1 As Double, ByVal span2 As Double, ByVal span3 As Double, ByVal span1load As Double, ByVal span2load As Double, ByVal span3load As Double, ByVal patchload As Double, ByVal patchloadstart As Double, ByVal patchloadend As Double, ByRef deflection() As Double, ByRef shear() As Double, ByRef moment() As Double)
        ' solver assume one of the following
        ' apply a 1kN load at the centre of one of the spans, derived the influence line for any load along the span
        ' This is similar to a unit load method
        ' solver assumes that either
        ' a) there are two spans
        ' b) there are three spans
        ' c) apply a uniformly distributed load to each whole span, or apply uniformly distributed loads to all three whole spans
        solver(span1, span2, span3, span1load, span2load, span3load, patchload, patchloadstart, patchloadend, deflection, shear, moment)
    End Sub

    ''' <summary>
    ''' Integrates from node 1 rightwards with deflection(1)=0 and gradient(1)=startRot. reaction(i)
    ''' is a point force at node i. load(i) and EI(i) are constant over element i, so the cubic and
    ''' quartic terms integrate each element exactly. Nothing here forces zero deflection at the
    ''' other supports; the callers choose reactions and startRot so that it holds.
    ''' </summary>
    Private Sub physics(ByVal x() As Double, ByVal load() As Double, ByRef shear() As Double, ByRef moment() As Double, ByRef deflection() As Double, ByVal EI() As Double, ByVal reaction() As Double, ByVal startRot As Double)

        Dim gradient(elements + 1) As Double

        ' use Betti's theorem
        ' use the value of the start reaction condition to calculate the deflection. The gradient d you/dx will be zero at the termination
        Dim ReactionDof1, RotationDof1 As Double
        ReactionDof1 = 1
        ' displacement is zero at point of application of trial load
        shear(1) = -ReactionDof1 * reaction(1)
        moment(1) = 0
        ' unit load is applied at start or end of overhang
        ' there is one reaction - supports
        ' Reaction(1) must be the reaction at support 1 for the trial load
        ' gradien(1) will be taken as the trial rotational deflection - may be zero, if  support 1 is an end support
        gradient(1) = startRot
        deflection(1) = 0

        Dim dis_from_LHS_support As Double
        For i As Integer = 2 To elements + 1
            dis_from_LHS_support = x(i) - x(i - 1)
            ' shear(i) is the shear just right of node i, so a reaction at node i takes effect
            ' before element i is integrated.
            shear(i) = shear(i - 1) - reaction(i) + (load(i - 1) * dis_from_LHS_support)
            moment(i) = moment(i - 1) + (shear(i - 1) * dis_from_LHS_support) + (load(i - 1) * dis_from_LHS_support ^ 2) / 2
            ' Curvature is -M/EI, so a positive (hogging) moment reduces the gradient.
            gradient(i) = (-(moment(i - 1) * dis_from_LHS_support +
                              shear(i - 1) * dis_from_LHS_support ^ 2 / 2 +
                              load(i - 1) * dis_from_LHS_support ^ 3 / 6) / EI(i - 1) + gradient(i - 1))
            deflection(i) = (-(moment(i - 1) * dis_from_LHS_support ^ 2 / 2 +
                               shear(i - 1) * dis_from_LHS_support ^ 3 / 6 +
                               load(i - 1) * dis_from_LHS_support ^ 4 / 24) / EI(i - 1) +
                             gradient(i - 1) * dis_from_LHS_support + deflection(i - 1))
        Next

    End Sub

    ''' <summary>
    ''' Two-span form with supports at nodes 1, 751 and 1501. Only reaction(1) is searched for; the
    ''' other two come from statics.
    ''' </summary>
    Private Sub solverZ(ByVal span1 As Double, ByVal span2 As Double, ByVal span1load As Double, ByVal span2load As Double, ByVal patchload As Double, ByVal patchloadstart As Double, ByVal patchloadend As Double, ByRef deflection() As Double, ByRef shear() As Double, ByRef moment() As Double)

        Dim x(elements + 1), load(elements + 1), EI(elements + 1), reaction(elements + 1) As Double
        ReDim shear(elements + 1)
        ReDim moment(elements + 1)
        ReDim deflection(elements + 1)

        ' x - coordinate at sub-element nodes
        ' load - load on this element
        ' ei - flexural rigidity for element
        ' Set up coordinates & EI for sagging condition
        ' this first section is for the first span
        For i As Integer = 1 To elements / 2
            ' The element length is 2*span1/elements. For example, span1=3 gives 0.004, and node
            ' 751 lands exactly on span1.
            x(i) = (i - 1) * (2 * span1 / elements)
            load(i) = 0
            EI(i) = EIsag
            reaction(i) = 0
        Next

        ' this second section is for the second span
        For i As Integer = elements / 2 + 1 To elements + 1
            x(i) = (i - (elements / 2 + 1)) * (2 * span2 / elements) + span1
            load(i) = 0
            EI(i) = EIsag
            reaction(i) = 0
        Next
        ' Set up first load right hand load case
        Dim x_start, x_end, dx As Double
        Dim XLHS As Double
        Dim XRHS As Double
        Dim midelement As Double
        For i As Integer = 1 To elements

            ' Each element is given wholly to the span and patch containing its midpoint, so a
            ' patch edge is resolved only to one element length.
            midelement = (x(i) / 2 + x(i + 1) / 2) 'load from element i located at mid-point of element
            ' first section of elements covers first span
            ' last section of elements covers second span
            ' shear in end elements is extrapolated from shear in rest of elements
            ' Set up total loading and point of application of load on element i
            If midelement < span1 Then
                load(i) = load(i) + span1load
            Else
                load(i) = load(i) + span2load
            End If
            If midelement >= patchloadstart And midelement <= patchloadend Then
                load(i) = load(i) + patchload
            End If

        Next
        ele_len_1 = x(2) - x(1)
        ele_len_2 = x(elements / 2 + 2) - x(elements / 2 + 1) 'length of central elements

        ' Calculate total hogging shear that must be transferred along the bond bar to the outer end of the outer end of the RC slab
        ' This is a function of the left hand load only, since the right hand load does not affect the RC slab.
        ' Therefore only need to align the left hand load with the LHS fixed hogging RC slab and determine the right hand reation
        ' that is exerted at the right hand end of the LHS fixed hogging RC slab
        ' This reaction must be zero. By applying the slope of the left hand load such that this reaction is zero, we can determine
        ' the hogging reaction that must be transferred along the bond bar
        ' Calculate the Left and right hand reaction that will be applied to the sagging slab to make it align with the
        ' left hand reaction. The reaction that the RHS sagging slab places on the RHS end of the LHS hogging reaction can then
        ' be calculated.
        ' By removing  as much of the LHS load as possible, then the reaction of the LHS sagging load at the RHS support of the
        ' hogging slab will be zero.
        ' By definition, this means that the entire hogging load must be transferred by the bland bar
        Dim integral1, integral2, shear_area, LHSrot, X_Load, Y_load, XR_Load_Cumul As Double
        Dim gradientHOG, rotationLHS, rotationRHS As Double

        integral1 = 0
        integral2 = 0
        ' This starting value makes the end-of-pass convergence test fail on the first pass, so at
        ' least two passes run.
        gradientHOG = -1000000000
        For i As Integer = 1 To elements
            shear_area = x(i + 1) - x(i)

            ' integral1 is the moment of all element loads about the right-hand end, with arm L
            ' minus the element midpoint. integral2 is the total load. Once reaction(1) is chosen,
            ' reaction(751) follows from moments about that end and reaction(1501) from vertical
            ' equilibrium.
            integral1 = integral1 + load(i) * shear_area * (span1 + span2 - x(i) - shear_area / 2)
            integral2 = integral2 + load(i) * shear_area
        Next

        Dim rA1, rA2, GS_Hog_MaxPos, GS_Hog_Mid, RotationatRightHandSupport, GHogZ1, GHogZ2, GHogZ3, DisinningHog As Double
        Do
            ' calculate sag 
            ' calculate the hogging gradient that must be at the end of the hogging slab
            ' in order that the reaction of the sag load at the hogging support is exactly zero.
            ' there are two reactions and three load cases
            ' two of the load cases give the gradient at reaction 2 for a positive and negative unit load at reaction 1
            ' the third use and extrapolation of these two to give the zero gradient at reaction 2
            ' this is then used to calculate the two reactions
            ' hogging slab
            DisinningHog = 0
            rotationLHS = 0
            reaction(1) = rotationLHS
            reaction(751) = (integral1 - reaction(1) * (span1 + span2)) / span2
            reaction(1501) = integral2 - reaction(1) - reaction(751)
            physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
            ' This residual is zero when node 751 lies on the straight line from node 1 to node
            ' 1501. In that state a single rotation about node 1 brings every support to zero
            ' deflection.
            GS_Hog_MaxPos = deflection(751) / span1 - deflection(1501) / (span1 + span2)

            ' rotationLHS and rotationRHS hold two trial values of reaction(1), 0 and 1000, that
            ' bracket the search.
            rotationRHS = 1000
            reaction(1) = rotationRHS
            reaction(751) = (integral1 - reaction(1) * (span1 + span2)) / span2
            reaction(1501) = integral2 - reaction(1) - reaction(751)
            physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
            GS_Hog_Mid = deflection(751) / span1 - deflection(1501) / (span1 + span2)  ' at mid support

            ' check which is higher , swap if necessary so that GHogMaxPos is bigger value
            ' this would normally be the left hand support for a left hand load
            If GS_Hog_MaxPos < GS_Hog_Mid Then
                swap(GS_Hog_MaxPos, GS_Hog_Mid)
                swap(rotationLHS, rotationRHS)
            End If

            ' calculate the rotation at the RHS support that will give a zerofal displacement at the LHS support
            Do
                ' increase rotation at RHS support until hogging RC slab has positive displacement
                ' make calculations and check
                RotationatRightHandSupport = -GS_Hog_MaxPos / (GS_Hog_Mid - GS_Hog_MaxPos) * (rotationRHS - rotationLHS) + rotationLHS
                reaction(1) = RotationatRightHandSupport
                reaction(751) = (integral1 - reaction(1) * (span1 + span2)) / span2
                reaction(1501) = integral2 - reaction(1) - reaction(751)
                physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
                GHogZ1 = deflection(751) / span1 - deflection(1501) / (span1 + span2)  ' at mid support

                If Math.Abs(GHogZ1) < 1.0E-12 Then
                    GS_Hog_MaxPos = GHogZ1
                    GS_Hog_Mid = GHogZ1
                    rotationLHS = RotationatRightHandSupport
                    rotationRHS = RotationatRightHandSupport
                    Exit Do
                End If

                If GS_Hog_MaxPos > 0 And GS_Hog_Mid > 0 Then
                    GS_Hog_MaxPos = GS_Hog_Mid
                    rotationLHS = rotationRHS
                    GS_Hog_Mid = GHogZ1
                    rotationRHS = RotationatRightHandSupport
                ElseIf GS_Hog_MaxPos < 0 And GS_Hog_Mid < 0 Then
                    GS_Hog_Mid = GS_Hog_MaxPos
                    rotationRHS = rotationLHS
                    GS_Hog_MaxPos = GHogZ1
                    rotationLHS = RotationatRightHandSupport
                ElseIf GHogZ1 > 0 Then
                    GS_Hog_MaxPos = GHogZ1
                    rotationLHS = RotationatRightHandSupport
                Else
                    GS_Hog_Mid = GHogZ1
                    rotationRHS = RotationatRightHandSupport
                End If

            Loop Until Math.Abs(rotationRHS - rotationLHS) < 0.001

            reaction(1) = (rotationLHS + rotationRHS) / 2
            reaction(751) = (integral1 - reaction(1) * (span1 + span2)) / span2
            reaction(1501) = integral2 - reaction(1) - reaction(751)
            physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
            ' This is the start gradient that brings node 1501 to zero deflection. Because the
            ' residual is zero, node 751 is then at zero as well.
            DisinningHog = (-deflection(1501) / (span1 + span2))

            ' now perform the final load
            ' test for hogging 
            physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
            'swap to sagging condition and then calculate deflection
            For i As Integer = 1 To elements
                Dim momentave As Double
                momentave = moment(i) / 2 + moment(i + 1) / 2
                ' EI for the next pass is chosen per element from the sign of its mean moment, so
                ' the reactions are solved again with the updated stiffness.
                If momentave > 0 Then 'element must act in a hogging state
                    ' Fv is the mean absolute shear at the two ends of the element.
                    EI(i) = EI_hog_Fv(Math.Abs(shear(i)) / 2 + Math.Abs(shear(i + 1) / 2))
                Else
                    EI(i) = EIsag
                End If

            Next
            ' The loop has no pass limit and ends only when reaction(1) changes by under 0.001
            ' between passes. The returned arrays come from the physics run above, made before
            ' this EI update.
            If Not Math.Abs(reaction(1) - gradientHOG) > 0.001 Then Exit Do
            gradientHOG = reaction(1)
        Loop
    End Sub

    ''' <summary>
    ''' Three-span form with supports at nodes 1, 501, 1001 and 1501. reaction(R1) and reaction(R2)
    ''' are searched for. reaction(R3) comes from moments about the right-hand end and reaction(R4)
    ''' from vertical equilibrium.
    ''' </summary>
    Public Sub solver(ByVal span1 As Double, ByVal span2 As Double, ByVal span3 As Double, ByVal span1load As Double, ByVal span2load As Double, ByVal span3load As Double, ByVal patchload As Double, ByVal patchloadstart As Double, ByVal patchloadend As Double, ByRef deflection() As Double, ByRef shear() As Double, ByRef moment() As Double)
        ' use newton raphson method to determine reaction at support corresponding to no displacement at start of the three hogging RC slabs
        Dim x(elements + 1), load(elements + 1), EI(elements + 1), reaction(elements + 1) As Double
        ReDim shear(elements + 1)
        ReDim moment(elements + 1)
        ReDim deflection(elements + 1)

        ' x - coordinate at sub-element nodes
        ' load - load on this element
        ' ei - flexural rigidity for element
        ' Set up coordinates & EI for sagging condition
        ' this first section is for the first span
        For i As Integer = 1 To elements / 3
            x(i) = (i - 1) * (3 * span1 / elements)
            load(i) = 0
            EI(i) = EIsag
            reaction(i) = 0
        Next
        ' this second section is for the second span
        For i As Integer = elements / 3 + 1 To 2 * elements / 3
            x(i) = (i - (elements / 3 + 1)) * (3 * span2 / elements) + span1
            load(i) = 0
            EI(i) = EIsag
            reaction(i) = 0
        Next
        ' this third section is for the third span
        For i As Integer = 2 * elements / 3 + 1 To elements + 1
            x(i) = (i - (2 * elements / 3 + 1)) * (3 * span3 / elements) + span1 + span2
            load(i) = 0
            EI(i) = EIsag
            reaction(i) = 0
        Next
        ' Set up first load right hand load case
        Dim x_start, x_end, dx As Double
        Dim XLHS As Double
        Dim XRHS As Double
        Dim midelement As Double
        For i As Integer = 1 To elements

            midelement = (x(i) / 2 + x(i + 1) / 2) 'load from element i located at mid-point of element
            ' first section of elements covers first span
            ' last section of elements covers second span
            ' shear in end elements is extrapolated from shear in rest of elements
            ' Set up total loading and point of application of load on element i
            If midelement < span1 Then
                load(i) = load(i) + span1load

            ElseIf midelement < span1 + span2 Then
                load(i) = load(i) + span2load

            Else
                load(i) = load(i) + span3load
            End If
            If midelement >= patchloadstart And midelement <= patchloadend Then
                load(i) = load(i) + patchload
            End If

        Next
        ele_len_1 = x(2) - x(1)
        ele_len_2 = x(elements / 3 + 2) - x(elements / 3 + 1) 'length of central elements
        ele_len_3 = x(2 * elements / 3 + 2) - x(2 * elements / 3 + 1)

        ' Calculate total hogging shear that must be transferred along the bond bar to the outer end of the outer end of the RC slab
        ' This is a function of the left hand load only, since the right hand load does not affect the RC slab.
        ' Therefore only need to align the left hand load with the LHS fixed hogging RC slab and determine the right hand reation
        ' that is exerted at the right hand end of the LHS fixed hogging RC slab
        ' This reaction must be zero. By applying the slope of the left hand load such that this reaction is zero, we can determine
        ' the hogging reaction that must be transferred along the bond bar
        ' Calculate the Left and right hand reaction that will be applied to the sagging slab to make it align with the
        ' left hand reaction. The reaction that the RHS sagging slab places on the RHS end of the LHS hogging reaction can then
        ' be calculated.
        ' By removing  as much of the LHS load as possible, then the reaction of the LHS sagging load at the RHS support of the
        ' hogging slab will be zero.
        ' By definition, this means that the entire hogging load must be transferred by the bland bar
        Dim integral1, integral2, shear_area, LHSrot, X_Load, Y_load, XR_Load_Cumul As Double
        Dim gradientHOG, rotationLHS, rotationRHS As Double

        integral1 = 0
        integral2 = 0
        gradientHOG = -1000000000
        For i As Integer = 1 To elements
            shear_area = x(i + 1) - x(i)
            integral1 = integral1 + load(i) * shear_area * (span1 + span2 + span3 - x(i) - shear_area / 2)
            integral2 = integral2 + load(i) * shear_area
        Next
        Dim R1 As Integer = 1
        Dim R2 As Integer = 501
        Dim R3 As Integer = 1001
        Dim R4 As Integer = 1501
        Dim rA1, rA2, GS_Hog_MaxPos, GS_Hog_Mid, RotationatRightHandSupport, GHogZ1, GHogZ2, GHogZ3, DisinningHog As Double
        Dim G1(2) As Double
        Dim Gdash(2) As Double
        rotationLHS = 0
        ' Each outer pass starts its search from the previous pass's reactions.
        rotationRHS = 0
        Do
            DisinningHog = 0
            G1(1) = rotationLHS
            G1(2) = rotationRHS
            ' The first search direction moves reaction(R1) alone.
            Gdash(1) = 1
            Gdash(2) = 0
            'Iteration to find G vector for start of bottom sagging span
            Dim BeforeLHS As Boolean = True
            Do 'bisection

                Dim X1 As Double = 0
                ' A Dim with an initialiser runs again on every pass, so each line search starts
                ' from the bracket 0 to 1000 along Gdash.
                Dim X2 As Double = 1000
                ' X1  calculations
                ' calculate sag 
                ' calculate the hogging gradient that must be at the end of the hogging slab
                ' in order that the reaction of the sag load at the hogging support is exactly zero.
                ' there are two reactions and three load cases
                ' two of the load cases give the gradient at reaction 2 for a positive and negative unit load at reaction 1
                ' the third use and extrapolation of these two to give the zero gradient at reaction 2
                ' this is then used to calculate the two reactions
                ' hogging slab
                ' load at x1
                rotationLHS = G1(1) + X1 * Gdash(1)
                rotationRHS = G1(2) + X1 * Gdash(2)
                reaction(R1) = rotationLHS
                reaction(R2) = rotationRHS

                reaction(R3) = (integral1 - reaction(R1) * (span1 + span2 + span3) - reaction(R2) * (span2 + span3)) / span3
                reaction(R4) = integral2 - reaction(R1) - reaction(R2) - reaction(R3)
                physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
                ' GHogZ1 is zero when node R3 lies on the line from R1 to R4. GHogZ2 is zero when
                ' R3 lies on the line from R2 to R4. When both are zero all four supports are
                ' collinear, and the start gradient can then bring them all to zero.
                GHogZ1 = (deflection(R3) - deflection(R1)) / (span1 + span2) - (deflection(R4) - deflection(R1)) / (span1 + span2 + span3)
                GHogZ2 = (deflection(R3) - deflection(R2)) / (span2) - (deflection(R4) - deflection(R2)) / (span2 + span3)
                Dim beforeX1 As Double
                ' BeforeLHS selects which residual this search drives to zero: GHogZ1 when True,
                ' GHogZ2 when False.
                If BeforeLHS Then
                    beforeX1 = GHogZ1
                Else
                    beforeX1 = GHogZ2
                End If
                ' X2 calculation ' hogging slab
                rotationLHS = G1(1) + X2 * Gdash(1)
                rotationRHS = G1(2) + X2 * Gdash(2)
                reaction(R1) = rotationLHS
                reaction(R2) = rotationRHS

                reaction(R3) = (integral1 - reaction(R1) * (span1 + span2 + span3) - reaction(R2) * (span2 + span3)) / span3
                reaction(R4) = integral2 - reaction(R1) - reaction(R2) - reaction(R3)
                physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
                GHogZ1 = (deflection(R3) - deflection(R1)) / (span1 + span2) - (deflection(R4) - deflection(R1)) / (span1 + span2 + span3)
                GHogZ2 = (deflection(R3) - deflection(R2)) / (span2) - (deflection(R4) - deflection(R2)) / (span2 + span3)
                Dim beforeX2 As Double
                If BeforeLHS Then
                    beforeX2 = GHogZ1
                Else
                    beforeX2 = GHogZ2
                End If

                ' check which is higher , swap if necessary so that GHogMaxPos is bigger value
                ' this would normally be the left hand support for a left hand load
                If beforeX1 < beforeX2 Then
                    swap(beforeX1, beforeX2)
                    swap(X1, X2)
                End If
                Dim X0 As Double
                ' calculate the rotation at the RHS support that will give a zero displacement at the LHS support
                Do
                    ' calculate the X0 calculation rotations that gives the zero displacement
                    X0 = -beforeX1 / (beforeX2 - beforeX1) * (X2 - X1) + X1

                    ' increase rotation at RHS support until hogging RC slab has positive displacement
                    ' make calculations and check
                    rotationLHS = G1(1) + X0 * Gdash(1)
                    rotationRHS = G1(2) + X0 * Gdash(2)
                    reaction(R1) = rotationLHS
                    reaction(R2) = rotationRHS
                    reaction(R3) = (integral1 - reaction(R1) * (span1 + span2 + span3) - reaction(R2) * (span2 + span3)) / span3
                    reaction(R4) = integral2 - reaction(R1) - reaction(R2) - reaction(R3)

                    physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
                    GHogZ1 = (deflection(R3) - deflection(R1)) / (span1 + span2) - (deflection(R4) - deflection(R1)) / (span1 + span2 + span3)
                    GHogZ2 = (deflection(R3) - deflection(R2)) / (span2) - (deflection(R4) - deflection(R2)) / (span2 + span3)
                    Dim beforeX0 As Double
                    If BeforeLHS Then
                        beforeX0 = GHogZ1
                    Else
                        beforeX0 = GHogZ2
                    End If

                    If Math.Abs(beforeX0) < 1.0E-12 Then
                        beforeX1 = beforeX0
                        beforeX2 = beforeX0
                        X1 = X0
                        X2 = X0
                        Exit Do
                    End If

                    If GHogZ1 > 0 And GHogZ2 > 0 Then
                        beforeX1 = beforeX2
                        X1 = X2
                        beforeX2 = beforeX0
                        X2 = X0
                    ElseIf GHogZ1 < 0 And GHogZ2 < 0 Then
                        beforeX2 = beforeX1
                        X2 = X1
                        beforeX1 = beforeX0
                        X1 = X0
                    ElseIf beforeX0 > 0 Then
                        beforeX1 = beforeX0
                        X1 = X0
                    Else
                        beforeX2 = beforeX0
                        X2 = X0
                    End If

                Loop Until Math.Abs(X2 - X1) < 0.000001

                ' Steps G1 to the middle of the final bracket along the search direction.
                G1(1) = G1(1) + (X1 + X2) / 2 * Gdash(1)
                G1(2) = G1(2) + (X1 + X2) / 2 * Gdash(2)

                rotationLHS = G1(1)
                rotationRHS = G1(2)
                reaction(R1) = rotationLHS
                reaction(R2) = rotationRHS

                reaction(R3) = (integral1 - reaction(R1) * (span1 + span2 + span3) - reaction(R2) * (span2 + span3)) / span3
                reaction(R4) = integral2 - reaction(R1) - reaction(R2) - reaction(R3)
                physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
                GHogZ1 = (deflection(R3) - deflection(R1)) / (span1 + span2) - (deflection(R4) - deflection(R1)) / (span1 + span2 + span3)
                GHogZ2 = (deflection(R3) - deflection(R2)) / (span2) - (deflection(R4) - deflection(R2)) / (span2 + span3)

                ' The two tolerances differ: 1e-10 for GHogZ1 and 1e-12 for GHogZ2.
                If Math.Abs(GHogZ1) < 0.0000000001 And Math.Abs(GHogZ2) < 0.000000000001 Then Exit Do
                Dim X0dash As Double

                Dim DX1, DX2, DX0 As Double
                DX1 = 0
                DX2 = 1

                ' The next direction is a unit step in the other reaction. The searched component
                ' DX is chosen so that the residual just zeroed is still zero at G1+Gdash. Since
                ' the residuals are linear with EI fixed, a search along this direction zeroes the
                ' other residual without disturbing the first.
                If BeforeLHS Then
                    Gdash(2) = 1
                Else
                    Gdash(1) = 1
                End If

                If BeforeLHS Then
                    Gdash(1) = DX1
                Else
                    Gdash(2) = DX1
                End If

                rotationLHS = G1(1) + Gdash(1)
                rotationRHS = G1(2) + Gdash(2)
                reaction(R1) = rotationLHS
                reaction(R2) = rotationRHS

                reaction(R3) = (integral1 - reaction(R1) * (span1 + span2 + span3) - reaction(R2) * (span2 + span3)) / span3
                reaction(R4) = integral2 - reaction(R1) - reaction(R2) - reaction(R3)
                physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
                GHogZ1 = (deflection(R3) - deflection(R1)) / (span1 + span2) - (deflection(R4) - deflection(R1)) / (span1 + span2 + span3)
                GHogZ2 = (deflection(R3) - deflection(R2)) / (span2) - (deflection(R4) - deflection(R2)) / (span2 + span3)

                Dim beforeDX1 As Double
                If BeforeLHS Then
                    beforeDX1 = GHogZ1
                Else
                    beforeDX1 = GHogZ2
                End If

                If BeforeLHS Then
                    Gdash(1) = DX2
                Else
                    Gdash(2) = DX2
                End If
                rotationLHS = G1(1) + Gdash(1)
                rotationRHS = G1(2) + Gdash(2)
                reaction(R1) = rotationLHS
                reaction(R2) = rotationRHS

                reaction(R3) = (integral1 - reaction(R1) * (span1 + span2 + span3) - reaction(R2) * (span2 + span3)) / span3
                reaction(R4) = integral2 - reaction(R1) - reaction(R2) - reaction(R3)
                physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
                GHogZ1 = (deflection(R3) - deflection(R1)) / (span1 + span2) - (deflection(R4) - deflection(R1)) / (span1 + span2 + span3)
                GHogZ2 = (deflection(R3) - deflection(R2)) / (span2) - (deflection(R4) - deflection(R2)) / (span2 + span3)
                ' DX1 calculations
                Dim beforeDX2 As Double
                If BeforeLHS Then
                    beforeDX2 = GHogZ1
                Else
                    beforeDX2 = GHogZ2
                End If
                ' check if swap necessary
                If beforeDX1 < beforeDX2 Then
                    swap(beforeDX1, beforeDX2)
                    swap(DX1, DX2)
                End If
                Dim DX3 As Double
                Do
                    ' Same interpolation as above, this time solving for the direction component
                    ' rather than the step length.
                    DX0 = -beforeDX1 / (beforeDX2 - beforeDX1) * (DX2 - DX1) + DX1

                    If BeforeLHS Then
                        Gdash(1) = DX0
                    Else
                        Gdash(2) = DX0
                    End If

                    rotationLHS = G1(1) + Gdash(1)
                    rotationRHS = G1(2) + Gdash(2)
                    reaction(R1) = rotationLHS
                    reaction(R2) = rotationRHS

                    reaction(R3) = (integral1 - reaction(R1) * (span1 + span2 + span3) - reaction(R2) * (span2 + span3)) / span3
                    reaction(R4) = integral2 - reaction(R1) - reaction(R2) - reaction(R3)
                    physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
                    GHogZ1 = (deflection(R3) - deflection(R1)) / (span1 + span2) - (deflection(R4) - deflection(R1)) / (span1 + span2 + span3)
                    GHogZ2 = (deflection(R3) - deflection(R2)) / (span2) - (deflection(R4) - deflection(R2)) / (span2 + span3)
                    ' iterate Dx0
                    Dim beforeDX0 As Double
                    If BeforeLHS Then
                        beforeDX0 = GHogZ1
                    Else
                        beforeDX0 = GHogZ2
                    End If

                    If Math.Abs(beforeDX0) < 0.000000000001 Then
                        beforeDX1 = beforeDX0
                        beforeDX2 = beforeDX0
                        DX1 = DX0
                        DX2 = DX0
                        Exit Do
                    End If

                    If GHogZ1 > 0 And GHogZ2 > 0 Then
                        beforeDX1 = beforeDX2
                        DX1 = DX2
                        beforeDX2 = beforeDX0
                        DX2 = DX0
                    ElseIf GHogZ1 < 0 And GHogZ2 < 0 Then
                        beforeDX2 = beforeDX1
                        DX2 = DX1
                        beforeDX1 = beforeDX0
                        DX1 = DX0
                    ElseIf beforeDX0 > 0 Then
                        beforeDX1 = beforeDX0
                        DX1 = DX0
                    Else
                        beforeDX2 = beforeDX0
                        DX2 = DX0
                    End If

                Loop Until Math.Abs(DX2 - DX1) < 0.000001

                If BeforeLHS Then
                    Gdash(1) = (DX1 + DX2) / 2
                Else
                    Gdash(2) = (DX1 + DX2) / 2
                End If

                ' The next pass zeroes the other residual along the new direction.
                If BeforeLHS Then
                    BeforeLHS = False
                Else
                    BeforeLHS = True
                End If

            Loop ' bisection loop
            rotationLHS = G1(1)
            rotationRHS = G1(2)
            reaction(R1) = rotationLHS
            reaction(R2) = rotationRHS

            reaction(R3) = (integral1 - reaction(R1) * (span1 + span2 + span3) - reaction(R2) * (span2 + span3)) / span3
            reaction(R4) = integral2 - reaction(R1) - reaction(R2) - reaction(R3)
            physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
            ' Start gradient that brings node R4 to zero, as in the two-span form.
            DisinningHog = (-deflection(R4) / (span1 + span2 + span3))
            ' now perform the final load
            ' test for hogging 
            physics(x, load, shear, moment, deflection, EI, reaction, DisinningHog)
            'swap to sagging condition and then calculate deflection
            For i As Integer = 1 To elements
                Dim momentave As Double
                momentave = moment(i) / 2 + moment(i + 1) / 2
                If momentave > 0 Then 'element must act in a hogging state
                    EI(i) = EI_hog_Fv(Math.Abs(shear(i)) / 2 + Math.Abs(shear(i + 1) / 2))
                Else
                    EI(i) = EIsag
                End If

            Next
            ' As in the two-span form, there is no pass limit, and the returned arrays predate
            ' this EI update.
            If Not Math.Abs(reaction(1) - gradientHOG) > 0.001 Then Exit Do
            gradientHOG = reaction(1)
        Loop
    End Sub

    ''' <summary>
    ''' The value is EIhog_noshear*(EIhog_k + EIhog_m*Fv/FvRd), floored at 10% of EIhog_noshear. For
    ''' example, with EIhog_noshear=100, EIhog_k=1, EIhog_m=-0.5 and FvRd=20, Fv=10 gives 75, while
    ''' Fv=80 gives -100 and so the floor of 10.
    ''' </summary>
    Private Function EI_hog_Fv(ByVal Fv As Double) As Double
        EI_hog_Fv = Math.Max(0.1 * m_EIhog_noshear, (m_EIhog_noshear * (m_EIhog_k + m_EIhog_m * (Fv / m_FvRd))))

    End Function


    Private Sub swap(ByRef a As Double, ByRef b As Double)
        Dim x As Double
        x = a
        a = b
        b = x
    End Sub

End Class
End Namespace

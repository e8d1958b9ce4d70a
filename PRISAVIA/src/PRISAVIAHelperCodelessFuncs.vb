''' <summary>
''' Helpers for a composite deck slab design: effective span lengths, hogging moment redistribution,
''' mesh selection with diameter and area lookup, reinforcement self-weight, deck rib geometry, mesh
''' cover checks, copying of deck resistances, and array and pair extremum searches. Most routines
''' read or write module-level records (Mesh, Bar, Deck, Slab, CS, lLoad) and the flags typeofdeck
''' and conStage rather than taking parameters. SelectMesh writes Mesh.type and then calls
''' getMeshdia, which fills Mesh.dia and Mesh.A from that type. getReinfMass and chkCoverSMD read
''' Mesh, so a mesh should be chosen before either of them runs.
''' </summary>
Module PRISAVIAHelperCodelessFuncs
    Public Sub calcCSLeff(ByVal span_type As Integer, ByVal Deck_bearingW As Double, ByVal Deck_h As Double,
                              ByVal member_span As Double, ByVal deck_prop As Integer, ByVal Support_Width As Double,
                              ByVal prop_Width As Double, ByRef nospans As Double, ByRef clearspan As Double,
                              ByRef Leff_C As Double)

        'Get clear distance
        If deck_prop = 0 Then
            ' Spans are in metres and widths in millimetres, hence the /1000; e.g. member_span 6
            ' and Support_Width 200 give a clearspan of 5.8.
            clearspan = member_span - Support_Width / 1000
        Else
            ' With props the span is split into deck_prop+1 equal bays, and half of each end width
            ' is removed; e.g. 6 m, one prop, widths 200 and 100 give 3 - 0.15 = 2.85.
            clearspan = member_span / (deck_prop + 1) - (Support_Width + prop_Width) / 2 / 1000
        End If

        ' The deck type comes from the module-level typeofdeck, not from a parameter, so it has to
        ' be set before this call.
        If typeofdeck = typeofdeck_index.Deep_Deck Then
            ' The effective length is the bay length or the clear span plus the bearing, whichever
            ' is smaller.
            Leff_C = Math.Min(member_span / (deck_prop + 1), clearspan + Deck_bearingW / 1000)
        Else
            Leff_C = Math.Min(member_span / (deck_prop + 1), clearspan + Deck_h / 1000)
        End If

        ' span_type scales the bay count, so nospans is bays times span_type.
        nospans = (deck_prop + 1) * span_type
    End Sub

    Public Sub calcNSLeff(ByVal beam_span As Single, ByVal Support_width As Single, ByVal deck_type As typeofdeck_index, ByVal deck_bearing As Single, ByVal slab_h As Single, ByVal deck_yp As Single, ByRef Leff_N As Single, ByRef clear_span As Single)
        ' Unlike calcCSLeff, no props are considered here, and the deck type is passed in.
        clear_span = beam_span - Support_width / 1000.0F
        If deck_type = typeofdeck_index.Deep_Deck Then
            Leff_N = Math.Min(beam_span, clear_span + deck_bearing / 1000.0F)
        Else
            ' For example, beam_span 6, Support_width 200, slab_h 130 and deck_yp 50 give min(6,
            ' 5.8 + 0.13 - 0.05) = 5.88.
            Leff_N = Math.Min(beam_span, clear_span + slab_h / 1000.0F - deck_yp / 1000.0F)
        End If
    End Sub

    Public Sub RedistributeBM(ByVal deck_prop As Integer, ByVal pdlim As Single, ByVal L As Single, ByVal sagMres As Single,
                              ByVal sagMom As Single, ByVal hogMom As Single, ByVal oaShearSup As Single,
                              ByVal LHSreaction As Single, ByVal ShearSup As Single, ByRef MW As Single,
                              ByRef VW As Single, ByRef pd As Single, ByRef LHSreactionW As Single, ByRef ShearSupW As Single)
        ' pd is a percentage, and it stays 0 on the propped branch.
        pd = 0.0!
        If deck_prop = 0 Then
            If sagMres > sagMom Then
                ' The sagging reserve is converted into a percentage of the hogging moment and
                ' capped at pdlim; e.g. sagMres 30, sagMom 25 and hogMom 40 give 2*5/40*100 = 25%.
                ' With hogMom 0 the Single division gives +Infinity, so pdlim is used.
                pd = Math.Min(2.0F * (sagMres - sagMom) / hogMom * 100.0F, pdlim)
            Else
                pd = 0.0!
            End If

            ' With pd = 25 and hogMom 40, the redistributed moment is 30.
            MW = (1 - pd / 100.0F) * hogMom
            ' The moment released is spread over span L; with L = 6 and 10 released, VW drops by
            ' 10/6*2 = 3.33.
            VW = oaShearSup - pd / 100.0F * hogMom / L * 2
            ' The end reaction gains the same moment over L (1.67 in the example) that ShearSup
            ' loses below.
            LHSreactionW = LHSreaction + pd / 100.0F * hogMom / L
            ShearSupW = ShearSup - pd / 100.0F * hogMom / L
        Else
            ' With props no redistribution is applied, and the inputs pass through unchanged.
            MW = hogMom
            VW = oaShearSup
            ShearSupW = ShearSup
            LHSreactionW = LHSreaction
        End If
    End Sub

    Public Function SelectMesh(ByVal MinMesh As Single) As String
        ' Only indices 1 to 6 are used, and they are sorted by descending area.
        Dim MeshA(6) As Single

        MeshA(1) = 786.0!
        MeshA(2) = 504.0!
        MeshA(3) = 393.0!
        MeshA(4) = 252.0!
        MeshA(5) = 193.0!
        MeshA(6) = 142.0!

        ' This message stays the result when MinMesh exceeds the largest area, and Mesh.A then
        ' keeps its earlier value.
        Mesh.type = "Not possible to provide adequate mesh reinforcement"
        ' Every test runs in turn, so the last one that passes wins, which is the smallest area
        ' still at least MinMesh; e.g. 200 passes 786, 504, 393 and 252 but not 193, giving A252.
        If MinMesh <= MeshA(1) Then
            Mesh.type = "2xA393"
            Mesh.A = MeshA(1)
        End If
        If MinMesh <= MeshA(2) Then
            Mesh.type = "2xA252"
            Mesh.A = MeshA(2)
        End If
        If MinMesh <= MeshA(3) Then
            Mesh.type = "A393"
            Mesh.A = MeshA(3)
        End If
        If MinMesh <= MeshA(4) Then
            Mesh.type = "A252"
            Mesh.A = MeshA(4)
        End If
        If MinMesh <= MeshA(5) Then
            Mesh.type = "A193"
            Mesh.A = MeshA(5)
        End If

        If MinMesh <= MeshA(6) Then
            Mesh.type = "A142"
            Mesh.A = MeshA(6)
        End If

        ' The return value is taken before getMeshdia, which may rename a single-layer type to its
        ' "2x" form when Mesh.layer is not 1.
        SelectMesh = Mesh.type

        Call getMeshdia()
    End Function

    Public Sub getMeshdia()
        ' A type matching none of these lines leaves Mesh.dia unchanged.
        If Mesh.type = "A98" Then Mesh.dia = 5.0 'This is a invalid Mesh size for top reinf
        If Mesh.type = "A142" Then Mesh.dia = 6.0
        If Mesh.type = "A193" Then Mesh.dia = 7.0
        If Mesh.type = "A252" Then Mesh.dia = 8.0
        If Mesh.type = "A393" Then Mesh.dia = 10.0
        If Mesh.type = "2xA142" Then Mesh.dia = 6.0
        If Mesh.type = "2xA193" Then Mesh.dia = 7.0
        If Mesh.type = "2xA252" Then Mesh.dia = 8.0
        If Mesh.type = "2xA393" Then Mesh.dia = 10.0

        If Mesh.type = "668" Then Mesh.dia = 4.0
        If Mesh.type = "665" Then Mesh.dia = 5.3
        If Mesh.type = "664" Then Mesh.dia = 6.0
        If Mesh.type = "663" Then Mesh.dia = 6.3
        If Mesh.type = "662" Then Mesh.dia = 7.1
        If Mesh.type = "661" Then Mesh.dia = 7.5

        If Mesh.type = "SE62" Then Mesh.dia = 6.1
        If Mesh.type = "SL72" Then Mesh.dia = 6.75
        If Mesh.type = "SE72" Then Mesh.dia = 7.0
        If Mesh.type = "SE930" Then Mesh.dia = 9.0
        If Mesh.type = "SE82" Then Mesh.dia = 8.0
        If Mesh.type = "SL92" Then Mesh.dia = 8.55
        If Mesh.type = "SL102" Then Mesh.dia = 9.5

        ' The prefix tests give any HD10 or HD12 spacing a diameter, but only the spacings listed
        ' in the Select below get an area.
        If Mesh.type = "HD10" OrElse Mesh.type.StartsWith("HD10@") Then Mesh.dia = 10.0
        If Mesh.type = "HD12" OrElse Mesh.type.StartsWith("HD12@") Then Mesh.dia = 12.0

        'get mesh area
        Select Case Mesh.type
            Case "668"
                ' For single-layer types, Mesh.layer 1 keeps the catalogue area; any other value
                ' doubles the area and renames the type to its "2x" form.
                If Mesh.layer = 1 Then
                    Mesh.A = 83.8F
                Else
                    Mesh.A = 167.6F
                    Mesh.type = "2x668"
                End If
            Case "665"
                If Mesh.layer = 1 Then
                    Mesh.A = 147.2F
                Else
                    Mesh.A = 294.4F
                    Mesh.type = "2x665"
                End If
            Case "664"
                If Mesh.layer = 1 Then
                    Mesh.A = 185.6F
                Else
                    Mesh.A = 371.2F
                    Mesh.type = "2x664"
                End If
            Case "663"
                If Mesh.layer = 1 Then
                    Mesh.A = 207.9F
                Else
                    Mesh.A = 415.8F
                    Mesh.type = "2x663"
                End If
            Case "662"
                If Mesh.layer = 1 Then
                    Mesh.A = 264.1F
                Else
                    Mesh.A = 528.2F
                    Mesh.type = "2x662"
                End If
            Case "661"
                If Mesh.layer = 1 Then
                    Mesh.A = 294.7F
                Else
                    Mesh.A = 589.4F
                    Mesh.type = "2x661"
                End If
            Case "A98"
                If Mesh.layer = 1 Then
                    Mesh.A = 98.0F
                Else
                    Mesh.A = 196.0F
                    Mesh.type = "2xA98"
                End If
            Case "A142"
                If Mesh.layer = 1 Then
                    Mesh.A = 142.0F
                Else
                    Mesh.A = 284.0F
                    Mesh.type = "2xA142"
                End If
            Case "A193"
                If Mesh.layer = 1 Then
                    Mesh.A = 193.0F
                Else
                    Mesh.A = 386.0F
                    Mesh.type = "2xA193"
                End If
            Case "A252"
                If Mesh.layer = 1 Then
                    Mesh.A = 252.0F
                Else
                    Mesh.A = 504.0F
                    Mesh.type = "2xA252"
                End If
            Case "A393"
                If Mesh.layer = 1 Then
                    Mesh.A = 393.0F
                Else
                    Mesh.A = 786.0F
                    Mesh.type = "2xA393"
                End If
            ' Types that already carry "2x" get the doubled area regardless of Mesh.layer.
            Case "2xA142"
                Mesh.A = 284.0F
            Case "2xA193"
                Mesh.A = 386.0F
            Case "2xA252"
                Mesh.A = 504.0F
            Case "2xA393"
                Mesh.A = 786.0F
            Case "SE62"
                Mesh.A = 146.0F
            Case "SL72"
                Mesh.A = 179.0F
            Case "SE72"
                Mesh.A = 192.0F
            Case "SE930"
                Mesh.A = 212.0F
            Case "SE82"
                Mesh.A = 251.0F
            Case "HD10@300"
                Mesh.A = 262.0F
            Case "SL92"
                Mesh.A = 290.0F
            Case "HD10@250"
                Mesh.A = 314.0F
            Case "SL102"
                Mesh.A = 354.0F
            Case "HD12@300"
                Mesh.A = 377.0F
            Case "HD10@200"
                Mesh.A = 393.0F
            Case "HD12@250"
                Mesh.A = 452.0F
            Case "HD10@150"
                Mesh.A = 524.0F
        End Select
    End Sub

    Public Sub getReinfMass(ByRef Load_reinft As Double)
        Dim mass As Single

        'Get bar weight
        mass = CSng(3.1415926 * (Bar.dia / 2) ^ 2) 'in mm2
        mass = mass / 1000000.0F                 'in m2
        mass = mass * 7850                       '(=kg/m) area in m2 times density in kg/m3
        ' Deck.st is a pitch in millimetres, so this is the bar count per metre; a zero pitch
        ' would give infinity.
        Dim x As Single = 1000 / Deck.st         'No of bars per m width of deck width
        mass = mass * x
        mass = mass * 9.81 / 1000                'in kN
        mass = mass * 1.15                       'apply material factor
        Bar.wt = mass

        'add Mesh weight
        mass = Mesh.A / 1000000.0F
        mass = mass * 7850
        mass = mass * 9.81 / 1000
        mass = mass * 2 * 1.15
        Mesh.wt = mass

        'both Mesh and Bar
        Load_reinft = CDbl(Bar.wt) + CDbl(Mesh.wt)
        ' The total is returned and also stored in lLoad.reinft.
        lLoad.reinft = Load_reinft
    End Sub

    Public Sub calcGeomData(ByRef Ap As Single, ByRef Aw As Single, ByRef Dw As Single, ByRef ds As Single,
                            ByRef xw As Single)
        Dim yp As Single
        Dim wc As Single
        Dim wt As Single

        ' This is the horizontal run of one sloping web: half of the pitch left after both rib
        ' widths. Abs keeps it non-negative; e.g. st 300, wtr 120 and wcr 150 give 15.
        xw = Math.Abs((Deck.st - Deck.wtr - Deck.wcr) / 2)
        ' This is the web slope length, found by Pythagoras with the deck height; e.g. 15 and 60
        ' give 61.85.
        Dw = Math.Sqrt(xw ^ 2 + Deck.h ^ 2)
        ' This is the steel area of two webs of thickness Deck.t per metre width; e.g. t 0.9 gives
        ' 2*61.85*0.9*1000/300 = 371.1.
        Aw = 2 * Dw * Deck.t * 1000 / Deck.st

        'Trapezoid
        wc = Deck.wcr * Deck.t * 1000 / Deck.st 'strip
        wt = Deck.wtr * Deck.t * 1000 / Deck.st
        Ap = Deck.Ap
        yp = Deck.yp
        ' The effective depth is the slab depth less the deck centroid height Deck.yp.
        ds = Slab.h - yp
    End Sub

    Public Sub chkCoverSMD(ByRef Fail As Boolean)
        Fail = False
        ' Each mesh type here has its own minimum cover, and a cover below it fails. Types not
        ' listed leave Fail False and limitCover and CalculatedMesh unchanged.
        Select Case Mesh.type
            Case "A142"
                If Mesh.cover < 15 Then Fail = True Else Fail = False
                Mesh.limitCover = 15.0!
                Mesh.CalculatedMesh = "A142"
            Case "A193"
                If Mesh.cover < 15 Then Fail = True Else Fail = False
                Mesh.limitCover = 15.0!
                Mesh.CalculatedMesh = "A193"
            Case "A252"
                If Mesh.cover < 16 Then Fail = True Else Fail = False
                Mesh.limitCover = 16.0!
                Mesh.CalculatedMesh = "A252"
            Case "A393"
                If Mesh.cover < 20 Then Fail = True Else Fail = False
                Mesh.limitCover = 20.0!
                Mesh.CalculatedMesh = "A393"
            Case "2xA142"
                If Mesh.cover < 18 Then Fail = True Else Fail = False
                Mesh.limitCover = 18.0!
                Mesh.CalculatedMesh = "2xA142"
            Case "2xA193"
                If Mesh.cover < 21 Then Fail = True Else Fail = False
                Mesh.limitCover = 21.0!
                Mesh.CalculatedMesh = "2xA193"
            Case "2xA252"
                If Mesh.cover < 24 Then Fail = True Else Fail = False
                Mesh.limitCover = 24.0!
                Mesh.CalculatedMesh = "2xA252"
            Case "2xA393"
                If Mesh.cover < 30 Then Fail = True Else Fail = False
                Mesh.limitCover = 30.0!
                Mesh.CalculatedMesh = "2xA393"
        End Select
        ' msgDisplay always mirrors the outcome of the cover check.
        If Fail = True Then Mesh.msgDisplay = True Else Mesh.msgDisplay = False
    End Sub

    Public Sub calcResistances()
        ' The deck resistances are copied only at stage 1; at any other stage CS keeps its
        ' previous values.
        If conStage <> 1 Then
            Exit Sub
        End If
        CS.MrP = Deck.MrP
        CS.MrN = Deck.MrN
        CS.Vr = Deck.Vr
        CS.Pw = Deck.Pw

    End Sub

    Public Sub FindMax(ByVal yy() As Single, ByVal Pos() As Single, ByRef Valmax As Single, ByRef Pos_max As Single)
        Dim i As Single
        ' Index 0 is skipped. If no element beats -Infinity, for example when every element is NaN
        ' or only index 0 exists, Pos_max is left untouched.
        Valmax = Single.NegativeInfinity
        For i = 1 To UBound(yy)
            ' The strict comparison keeps the first position when the maximum occurs more than
            ' once, and Pos must be at least as long as yy.
            If yy(i) > Valmax Then
                Valmax = yy(i)
                Pos_max = Pos(i)
            End If
        Next
    End Sub

    Public Sub FindMin(ByVal Mat1() As Single, ByVal Posi() As Single, ByRef Valmax As Single,
                       ByRef Position_max As Single)
        Dim i As Single
        ' Despite its name, Valmax receives the minimum here. Index 0 is skipped as in FindMax,
        ' and the first minimum found is kept.
        Valmax = Single.PositiveInfinity
        For i = 1 To UBound(Mat1)
            If Mat1(i) < Valmax Then
                Valmax = Mat1(i)
                Position_max = Posi(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The arguments are passed ByRef but never changed, and b is returned on a tie or a NaN
    ''' comparison.
    ''' </summary>
    Public Function MAX(ByRef A As Single, ByRef b As Single) As Single
        If A > b Then
            MAX = A
        Else
            MAX = b
        End If
    End Function

    Public Function MIN(ByRef A As Single, ByRef b As Single) As Single
        ' As in MAX, a tie or a NaN comparison returns b.
        If A < b Then
            MIN = A
        Else
            MIN = b
        End If
    End Function
End Module

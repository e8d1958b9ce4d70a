' file for the BS5950 controller module - contains the major subroutine calls for the BS5950 code
Module BS5950Controller

    Private tM() As Single
    Private tV() As Single
    Private Defi() As Single
    Private defA() As Single

''' <summary>
''' Runs the stages chosen by anCode: "INIT" and "ALL" reset FAIL and the stored deflections, "CONS"
''' and "ALL" run the construction stage, "NORM" and "ALL" run the non-composite stage. FAIL is
''' forced True at the end whenever lError_Code is nonzero.
''' </summary>
Public Sub Analyse_BS(ByRef FAIL As Boolean, ByRef anCode As String)

Dim Id, Is_, Ftr, FS, dlcp, Wcrit2, Scrit2 As Single
Dim str_ As String = String.Empty
Dim str1, Mx1, smax1, rm1, pv1, sv1, wc1, bmv1, wcm1 As Single
Dim Ast1, csdef1, svpc, Fwebcrush As Single
Dim Fbm, Fsh, FshR, steel_height As Single
Dim spanTyp As spanType_index
Dim simplySupportedCheck As Boolean = False
Dim savedSpanTyp As Integer = 0
     strix = String.Empty
    NS.Initialize()  ' zero the non-composite structural values
    CS.Initialize()  ' zero the composite structural values
    Fire.initialize()   ' zero the fire data results
    If InitFlag Then
        MainController.outputReset()   ' flag used to initialize the output graph information
        InitFlag = False
    End If
    If anCode = "CONS" Then     ' the deflection at the end of the construction stage must be zero

        CS.def = 0
        CS.def1 = 0
        CS.defSuperPonding = 0
     End If

    If anCode = "INIT" Or anCode = "ALL" Then
        FAIL = False
        Err.Clear()
        ufs.cs = 0
        ufs.ns = 0
        ufs.def = 0
        lLoad.dlcp = 0
        CS.def = 0
        CS.def1 = 0
        CS.defSuperPonding = 0

    End If

' calculate the effective cross-sectional area
'
    Bar.A = (3.1415926 * Bar.dia ^ 2) / 4
    ' Bar area per metre width, e.g. a 10 mm bar at 200 mm spacing gives 78.5 * 1000 / 200 = 392.7
    ' mm2/m.
    Bar.Apm = Bar.A * 1000 / Deck.st   ' mm2/m
'calculate the bar sizes and areas of shear mesh
'
    PRISAVIAHelperCodelessFuncs.getMeshdia()
    Deck.Em = 205   ' take as standard
    If SpanType = spanType_index.stDOUBLEorCONTINUOUS Then
        ' A continuous slab is checked on its longer span, so unequal spans are designed for the
        ' worse one.
        SPAN = Math.Max(SPAN1, SPAN2)  ' use the largest span when analysing the continuous slab
    Else
        SPAN = SPAN1
    End If


    If (anCode = "CONS") Or (anCode = "ALL") Then   ' carry out the construction phase analysis
        conStage = 1
        ' SpanType is forced to single only for the construction checks and is put back after
        ' them, so the later stage sees the original value.
        If AnOptions.SimplySupportedCS Then
            spanTyp = SpanType
            SpanType = spanType_index.stSINGLE
            simplySupportedCheck = True
        End If

        MainController.calcLoads(conStage, steel_height)

        Call MainController.MinimumMesh(FAIL, "")
        ' This product is passed to chkBM and chkCSDeflection, and the value 2 selects the
        ' re-analysis path below.
        savedSpanTyp = (Deck.Prop + 1) * CInt(SpanType)
        double_equal = New BSDoubleEqualSpan

        double_equal.noruns = 1

        BSStrucAanalysis.calcCSForces_BS()    ' calculates the reactions and then the bending moments

' the structural analysis is deemed complete

        If savedSpanTyp = 2 Then

            ' CS.def1 must take the first-pass deflection before loads and forces are
            ' recalculated, because the second pass overwrites CS.def.
            If (SpanType = spanType_index.stDOUBLEorCONTINUOUS And Math.Abs(SPAN1 - SPAN2) > 0.01) Or (AnOptions.IEMflag = False) Then
                CS.def1 = CS.def
            End If
        Else
            CS.def1 = CS.def
        End If
        ' Stop before the design checks if the analysis set an error code.
        If lError_Code <> 0 Then
            If simplySupportedCheck Then
                SpanType = spanTyp
            End If
            Return
        End If
        If savedSpanTyp = 2 Then
            If (SpanType = spanType_index.stDOUBLEorCONTINUOUS And Math.Abs(SPAN1 - SPAN2) > 0.01) Or (AnOptions.IEMflag = False) Then
                Call MainController.calcLoads(conStage, steel_height)
                BSStrucAanalysis.calcCSForces_BS()
            End If
        Else
            Call MainController.calcLoads(conStage, steel_height)
            BSStrucAanalysis.calcCSForces_BS()
        End If
'
' Now carry out the design checks
'
' calculate the limiting resistances
'
        Call PRISAVIAHelperCodelessFuncs.calcResistances()
'
' check the web cripping
' The applied loads on the bearings must not exceed Fwpv
'
        Call BSDesignChecks.chkWebCrush(FAIL, strix)  ' Check the reactions are OK

  ' chk bm
        Call BSDesignChecks.chkBM(FAIL, Mx1, str1, rm1, pv1, sv1, wc1, bmv1, Fbm, wcm1, strix, savedSpanTyp)
        Call BSDesignChecks.chkV(FAIL, smax1, rm1, Fsh, FshR, Fwebcrush, svpc, wcm1, strix)
        Call BSDesignChecks.chkBMV(FAIL, strix)
        Call BSDesignChecks.chkWCandBM(FAIL, strix)
        Call BSDesignChecks.chkCSDeflection(savedSpanTyp, FAIL, strix)


    End If
    If simplySupportedCheck Then
        SpanType = spanTyp
    End If
    ' With permanent formwork the non-composite stage and the fire check are skipped entirely.
    If Not AnOptions.PermanentFormwork Then
        If (anCode = "NORM") Or (anCode = "ALL") Then    ' carry out the non-composite phase

            conStage = 2    ' start of the non-composite construction stage
            MainController.calcLoads(conStage, steel_height)
            BSStrucAanalysis.calcNSForces_BS(tM, tV, Defi, defA)  ' calculate the reactions and bending moments

' the analysis is considered complete for the construction stage
            Call MainController.MinimumMesh(FAIL, "")
            If lError_Code <> 0 Then
                Return
            End If
            ' -1 takes the place of savedSpanTyp for this stage.
            Call BSDesignChecks.chkBM(FAIL, Mx1, str1, rm1, pv1, sv1, wc1, bmv1, Fbm, wcm1, strix, -1)
            Call BSDesignChecks.chkShearBond(FAIL, wcm1, strix)
            Call BSDesignChecks.chkV(FAIL, smax1, rm1, Fsh, FshR, Fwebcrush, svpc, wcm1, strix)
            Call BSDesignChecks.chkPunchShear(rm1, Ast1, csdef1, wcm1, str_, Id, Is_, Ftr, FS, strix)
            Call BSDesignChecks.chkNSDeflection(FAIL, strix)
            Call BSDesignChecks.chkDynamics(FAIL, dlcp, strix)

            ' Fibre-reinforced slabs cannot go on to the fire check without fire data, so the run
            ' ends with an error.
            If Slab.reinfType = reinforcement_type.rtFibre Then
                If FireDataCount = 0 And Fibre.Flag Then
                    lError_Code = -2147219503
                    lError_Message = "Fire fibre data were not supplied."
                    lError_Source = "Method: Analyse Module: Analysis 1.vb"
                    FAIL = True
                    Reset()
                    Return
                End If
            End If

            Call BSDesignChecks.chkFire_BS(FAIL, FIL1, FIL2, Scrit2, Wcrit2)
            If lError_Code <> 0 Then
                Return
            End If

        End If
    End If

    If lError_Code <> 0 Then
        FAIL = True
    End If

End Sub
''' <summary>
''' Qk is looked up by stud diameter and concrete grade. Any fcu other than 25, 30 or 35 gets the
''' highest value, including grades below 25. Any diameter other than 19 or 16 leaves Qk at 0.
''' </summary>
Public Sub Table5(ByRef Qk As Single)

' table from BS5950 - Part 4 1994 page 14 table 5

Qk = 0
If stud.dia = 19 Then
    If Slab.fcu = 25 Then
        Qk = 95
    ElseIf Slab.fcu = 30 Then
        Qk = 100
    ElseIf Slab.fcu = 35 Then
        Qk = 104
    Else
        Qk = 109
    End If
ElseIf stud.dia = 16 Then
    If Slab.fcu = 25 Then
        Qk = 70
    ElseIf Slab.fcu = 30 Then
        Qk = 74
    ElseIf Slab.fcu = 35 Then
        Qk = 78
    Else
        Qk = 82
    End If
End If
End Sub

End Module

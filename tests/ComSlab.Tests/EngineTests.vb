Imports Engine = PRISAVIA.PRISAVIA_DLL.PRISAVIA

' The engine on its own, given its inputs the way the controller's PRISAVIAManager sets them.
Public Class EngineTests

    ' A 60 mm re-entrant style shallow deck, 1.0 mm, S350, under a 130 mm normal weight C30 slab.
    Friend Shared Function NewSlab(code As Integer, span As Single) As Engine
        Dim p As New Engine
        p.curProject_iCode = code
        p.iLocale = If(code = 3, 2, 1)
        p.curVersion = 99
        p.typeofdeck = 1
        p.spanType = 1
        p.span1 = span
        p.span2 = span
        p.span = span
        p.supwidth = 100
        p.deck_Prop = 0
        p.propWidth = 100
        p.deck_h = 60 : p.deck_t = 1.0 : p.deck_tn = 0.96 : p.deck_py = 350 : p.deck_pyR = 350 : p.deck_pyFireMax = 350
        p.deck_st = 300 : p.deck_wtr = 120 : p.deck_wcr = 160 : p.deck_wt = 0.12 : p.deck_yp = 30
        p.deck_ap = 1600 : p.deck_ape = 1500 : p.deck_Ix = 1200000 : p.Ixh = 1000000 : p.deck_Em = 210
        p.deck_Mr = 160 : p.deck_Kr = 0.05 : p.deck_MrN = 9.0 : p.deck_MrP = 8.5 : p.deck_Pw = 60 : p.deck_bearingW = 50
        p.deck_MplRd = 9.0 : p.deck_MfRd = 3.0 : p.deck_PNA = 30 : p.deck_intRadius = 3 : p.deck_tauuRD = 0.3
        p.WCC = 130 : p.deck_volume = 0.03 : p.deck_FibreDataRefYield = 350
        p.iem_flag = True
        p.slab_h = 130 : p.slab_type = 0 : p.slab_rhoW = 2400 : p.slab_rhoD = 2350 : p.slab_alpha = 10
        p.slab_fcu = 37 : p.slab_fck = 30 : p.slab_class = "C30"
        p.slab_reinfType = 1 : p.mesh_type = "A142" : p.mesh_cover = 30 : p.mesh_layer = 1 : p.mesh_py = 500
        p.bar_dia = 0 : p.bar_py = 500 : p.bar_yr = 25
        p.stud_use = False : p.stud_dia = 19 : p.stud_no = 0
        p.lLoad_ilo = 3.5 : p.lLoad_ilp = 1.0 : p.lLoad_scs = 0.5 : p.lLoad_sfi = 0 : p.slab_hs = 0 : p.slab_RhoS = 0
        p.lLoad_cdL = 180 : p.lLoad_cdLA = 20 : p.lLoad_cdLnP = 130 : p.lLoad_cdLAnP = 30
        p.lLoad_idL = 350 : p.lLoad_idLA = 20 : p.lLoad_tdL = 250 : p.lLoad_tdLA = 30 : p.lLoad_NFL = 5
        p.psf_dead = 1.4 : p.psf_live = 1.6 : p.psf_sdead = 1.4 : p.psf_FIRE = 1.0
        p.Europsf_gamma_G = 1.35 : p.Europsf_gamma_Q = 1.5 : p.Europsf_gamma_M0 = 1.0 : p.Europsf_gamma_M1 = 1.0
        p.Europsf_gamma_C = 1.5 : p.Europsf_gamma_S = 1.15 : p.Europsf_gamma_VS = 1.25 : p.Europsf_xi = 0.925
        p.Europsf_psi0 = 0.7 : p.Europsf_psi1 = 0.5 : p.Europsf_psi2 = 0.3
        p.ANZsf_phi_cs = 0.8 : p.ANZsf_phi_v = 0.7 : p.ANZsf_phi_sr = 0.8 : p.ANZsf_phi_ls = 0.8
        p.fire_Meth = 0 : p.fire_prd = 60 : p.fire_Pro = 0.8 : p.fire_prdmax = 120
        p.deck_LongShearMeth = 0
        ' Slab temperatures (degrees / 10) at depths 10..100 mm for 0, 30, 60 ... 240 minutes,
        ' a normal and a lightweight row for each period.
        For Each minutes In {0, 30, 60, 90, 120, 180, 240}
            For Each factor In {1.0, 0.85}
                Dim t(9) As Single
                For d = 0 To 9
                    t(d) = CSng(2 + factor * 34.5 * Math.Log10(8 * minutes + 1) * Math.Exp(-(d + 1) * 10 / 30.0))
                Next
                p.addFireData(t(0), t(1), t(2), t(3), t(4), t(5), t(6), t(7), t(8), t(9))
            Next
        Next
        Return p
    End Function

    Private Shared Function Run(p As Engine) As Single()
        Assert.True(p.analyse(), p.Error_Message)
        Assert.True(p.printCS(), p.Error_Message)
        Assert.True(p.printNS(), p.Error_Message)
        Assert.True(p.CalcGraphics(51), p.Error_Message)
        Return {p.ufs_aa, p.ufs_bb, p.ufs_cc, p.ufs_ff, p.ufs_gg, p.ufs_hh, p.ufs_ii, p.ufs_kk}
    End Function

    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    <InlineData(3)>
    Public Sub AnalysisGivesFiniteUnityFactors(code As Integer)
        Dim uf = Run(NewSlab(code, 3.0))
        Assert.All(uf, Sub(f) Assert.True(Not Single.IsNaN(f) AndAlso Not Single.IsInfinity(f) AndAlso f >= 0, String.Join(" ", uf)))
        Assert.True(uf.Max() > 0, String.Join(" ", uf))
    End Sub

    ' An unpropped 7 m span overstresses the deck in construction and deflects too much; 3 m passes.
    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    <InlineData(3)>
    Public Sub OverlongSpanFailsWhereAShortOnePasses(code As Integer)
        Dim shortSpan = Run(NewSlab(code, 3.0))
        Dim longSpan = Run(NewSlab(code, 7.0))
        Assert.True(shortSpan.Max() < 1, String.Join(" ", shortSpan))
        Assert.True(longSpan(0) > 1 AndAlso longSpan(6) > 1, String.Join(" ", longSpan))
        Assert.True(longSpan(3) > shortSpan(3))
    End Sub
    ' A minimum bar (1) is sized from 6 mm on the first analysis as on every later one.
    <Fact>
    Public Sub AMinimumBarGivesTheSameResultOnEveryAnalysis()
        Dim p = NewSlab(2, 3.0)
        p.bar_dia = 1
        Assert.True(p.analyse(), p.Error_Message)
        Dim first = {p.ufs_ff, p.fire_Msag}
        Assert.True(p.analyse(), p.Error_Message)
        Assert.Equal(first, {p.ufs_ff, p.fire_Msag})
    End Sub

    ' Outside Australia and New Zealand the AS/NZS construction stage takes the caller's ild.
    <Fact>
    Public Sub AnAsNzsLocaleWithoutItsOwnIldUsesTheOneGiven()
        Dim p = NewSlab(3, 3.0)
        p.iLocale = 1
        p.lLoad_ild = 2
        Run(p)
        Assert.Equal(2, p.lLoad_ild)
    End Sub

    ' BS5950 graphics at another point count, even before an analysis, draw the 51-point curve of
    ' the slab given.
    <Fact>
    Public Sub Bs5950GraphicsAtAnyPointCountDrawTheSlabGiven()
        Run(NewSlab(1, 3.0))
        Dim p = NewSlab(1, 5.0)
        Assert.True(p.addPointLoad(3, 3, 300, 0, 1500, 200), p.Error_Message)
        Assert.True(p.CalcGraphics(11), p.Error_Message)
        Dim positions = Enumerable.Range(1, 11).Select(Function(i) p.Position(i)).ToArray()
        Dim deflections = Enumerable.Range(1, 11).Select(Function(i) p.DefT(i)).ToArray()
        Run(p)
        For i = 0 To 10
            Assert.Equal(p.Position(5 * i + 1), positions(i), 3)
            Assert.Equal(p.DefT(5 * i + 1), deflections(i), 3)
        Next
    End Sub
End Class

' Provides a COM-visible calculation object. Clients set slab, deck, load and factor inputs
' through properties and add methods, run the analysis, and then read results and sampled
' diagrams. Most public setters only fill private l-prefixed fields; SetGlobalsFromProps copies
' those fields into the shared modGLB structures when analyse or printCS runs, while printNS
' analyses the globals as they stand. Result properties read modGLB, Deck, Slab, Fire and the
' result objects directly, so results live in shared module state rather than in the instance.
' CalcGraphics must follow a successful analysis to fill the arrays behind tM, tV, DefT, Position
' and tMplRd. Failures set Error_Code, Error_Message and Error_Source instead of raising.
Imports System.Runtime.InteropServices

Namespace PRISAVIA_DLL
<ProgId("LORVARA.GDADLL2"), ComVisible(True), Guid("8c0f7ee9-dbe3-418f-81f6-e96fedbd773b"), ClassInterface(ClassInterfaceType.None), ComDefaultInterface(GetType(IGDAClass))> _
Partial Public Class PRISAVIA
    Implements IGDAClass
#Region "PRISAVIA Control"
    ''' <summary>
    ''' Returns the instance that modGLB last registered. The constructor registers each new PRISAVIA, so
    ''' with several instances alive this may be a different object than Me.
    ''' </summary>
    Public ReadOnly Property PrisaviaProject As PRISAVIA
        Get
            Return modGLB.PrisaviaProject
        End Get
    End Property
    ''' <summary>
    ''' The load counters start at 1 because addParallelLoad, addPointLoad and addPerpendicularLoad
    ''' write at the current index and then advance it, and analyse takes each count as the index
    ''' minus 1. A new object with no loads therefore gives NUMALL = NUMALR = 0. reset runs before
    ''' the instance registers itself in modGLB.PrisaviaProject, so registration is the last step of
    ''' construction.
    ''' </summary>
    Sub New()
        index_all = 1
        index_alr = 1
        index_point = 1
        reset()
        modGLB.PrisaviaProject = Me
    End Sub
#End Region
#Region "PRISAVIA Information Calc Errors"
    ''' <summary>
    ''' Error_Code, Error_Message and Error_Source together form one error report. The setters are
    ''' Friend, so COM clients can only read them; inside this class the l-prefixed fields are
    ''' written directly. Code 0 with empty strings means the last checked call recorded nothing.
    ''' Members that do not call ClearErrorProps leave the previous report in place.
    ''' </summary>
    Property Error_Code As Integer Implements IGDAClass.Error_Code
        Get
            Error_Code = lError_Code
        End Get
        Friend Set(ByVal Value As Integer)
            ' The Friend setter writes the same field that ClearErrorProps and the failure paths
            ' write, so other code in the assembly can report through this instance.
            lError_Code = Value
        End Set
    End Property
    Property Error_Message As String Implements IGDAClass.Error_Message
        Get
            Error_Message = lError_Message
        End Get
        Friend Set(ByVal Value As String)
            ' The message text is built per failure, and several of them include the valid range,
            ' for example the current point count.
            lError_Message = Value
        End Set
    End Property
    Property Error_Source As String Implements IGDAClass.Error_Source
        Get
            Error_Source = lError_Source
        End Get
        Friend Set(ByVal Value As String)
            ' The source names the property or method that failed, for example "Property: tV" or
            ' "Method: CalcGraphics".
            lError_Source = Value
        End Set
    End Property
#End Region
#Region "variables for results display"
    ''' <summary>
    ''' Every indexed diagram getter follows the same steps. It clears the error report, refuses to
    ''' read before CalcGraphics has succeeded, checks Index against 1..NumberOfGraphicsPoints, and
    ''' then picks the array element by design code. A failure returns 0 and sets the error report
    ''' instead of raising, so a caller must test Error_Code to tell a real 0 from a rejected read.
    ''' </summary>
    ReadOnly Property tMplRd(ByVal Index As Integer) As Single Implements IGDAClass.tMplRd

        Get
            ' Clearing first means that even a rejected read replaces the previous report with
            ' this property's own.
            Call ClearErrorProps()

            ' In this class CalcGraphicsCalledFlag is set True only at the end of a successful
            ' CalcGraphics. It is cleared when analyse, printCS or printNS fail, so this getter
            ' returns 0 rather than values from a failed run.
            If CalcGraphicsCalledFlag = False Then
                tMplRd = 0
                lError_Code = -2147219495
                lError_Message = "CalcGraphics method should be called before accessing this property."
                lError_Source = "Property: tMplRd"
                Exit Property
            End If

            ' The public index is 1-based for every design code. With 51 graphics points, Index 0
            ' or 52 is rejected here before any array is touched.
            If Index < 1 Or Index > NumberOfGraphicsPoints Then
                tMplRd = 0
                lError_Code = -2147219494
                ' The message carries the current bound, for example "Index is out of range:
                ' 1-51." after CalcGraphics(51).
                lError_Message = "Index is out of range: 1-" & NumberOfGraphicsPoints & "."
                lError_Source = "Property: tMplRd"
                Exit Property
            End If

            ' The BS5950 branch of CalcGraphics fills no tMPlRda, so that code reports 0. The
            ' EC3_EC4 and ANZS branches fill tMPlRda from index 0, so Index 1 reads element 0.
            ' There is no Case Else, so any other icode leaves the result at 0.
            Select Case curProject.icode
                Case design_code.BS5950
                    tMplRd = 0
                Case design_code.EC3_EC4, design_code.ANZS
                    tMplRd = CSng(tMPlRda(Index - 1))
            End Select

        End Get
    End Property

    ReadOnly Property tV(ByVal Index As Integer) As Single Implements IGDAClass.tV

        Get
            Call ClearErrorProps()

            ' Shear needs the same CalcGraphics precondition as the moment getters, because tVa is
            ' sized and filled only there.
            If CalcGraphicsCalledFlag = False Then
                tV = 0
                lError_Code = -2147219497
                lError_Message = "CalcGraphics method should be called before accessing this property."
                lError_Source = "Property: tV"
                Exit Property
            End If

            If Index < 1 Or Index > NumberOfGraphicsPoints Then
                tV = 0
                lError_Code = -2147219496
                lError_Message = "Index is out of range: 1-" & NumberOfGraphicsPoints & "."
                lError_Source = "Property: tV"
                Exit Property
            End If

            ' The two array layouts differ. The BS5950 branch fills tVa(1..n) and leaves tVa(0) at
            ' 0, while the EC3_EC4 and ANZS branches fill tVa(0..n-1). With n = 51, Index 1 reads
            ' tVa(1) under BS5950 but tVa(0) under EC3_EC4; both are the first point, at position
            ' 0.
            Select Case curProject.icode
                Case design_code.BS5950
                    tV = CSng(tVa(Index))
                Case design_code.EC3_EC4, design_code.ANZS
                    tV = CSng(tVa(Index - 1))
            End Select

        End Get
    End Property

    ''' <summary>
    ''' tMa already holds the negated analysis moment, because CalcGraphics stores -NS.Mi, -M_des or
    ''' the closed form. This getter passes that stored sign on unchanged.
    ''' </summary>
    ReadOnly Property tM(ByVal Index As Integer) As Single Implements IGDAClass.tM

        Get
            Call ClearErrorProps()

            If CalcGraphicsCalledFlag = False Then
                tM = 0
                lError_Code = -2147219495
                lError_Message = "CalcGraphics method should be called before accessing this property."
                lError_Source = "Property: tM"
                Exit Property
            End If

            ' The bound is NumberOfGraphicsPoints, the count of the last successful CalcGraphics,
            ' not nPoints, which CalcGraphics can restore to an earlier value.
            If Index < 1 Or Index > NumberOfGraphicsPoints Then
                tM = 0
                lError_Code = -2147219494
                lError_Message = "Index is out of range: 1-" & NumberOfGraphicsPoints & "."
                lError_Source = "Property: tM"
                Exit Property
            End If

            Select Case curProject.icode
                Case design_code.BS5950
                    tM = CSng(tMa(Index))
                Case design_code.EC3_EC4, design_code.ANZS
                    tM = CSng(tMa(Index - 1))
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Total deflection at the Index-th graphics point. It has the same precondition and bounds as
    ''' tM, with a sign flip on the way out.
    ''' </summary>
    ReadOnly Property DefT(ByVal Index As Integer) As Single Implements IGDAClass.DefT
        Get
            Call ClearErrorProps()

            If CalcGraphicsCalledFlag = False Then
                DefT = 0
                lError_Code = -2147219493
                lError_Message = "CalcGraphics method should be called before accessing this property."
                lError_Source = "Property: DefT"
                Exit Property
            End If

            If Index < 1 Or Index > NumberOfGraphicsPoints Then
                DefT = 0
                lError_Code = -2147219492
                lError_Message = "Index is out of range: 1-" & NumberOfGraphicsPoints & "."
                lError_Source = "Property: DefT"
                Exit Property
            End If


            Select Case curProject.icode
                Case design_code.BS5950
                    ' DefTa is negated on return. For example, the BS5950 no-load closed form
                    ' stores NS.defpr + NS.def + NS.defA at midspan, and that sum comes back here
                    ' with its sign reversed.
                    DefT = CSng(-DefTa(Index))
                Case design_code.EC3_EC4, design_code.ANZS
                    DefT = CSng(-DefTa(Index - 1))
            End Select


        End Get
    End Property

    ''' <summary>
    ''' Returns the position along the span that matches the same Index in tM, tV and DefT, so the
    ''' four can be plotted together.
    ''' </summary>
    ReadOnly Property Position(ByVal Index As Integer) As Single Implements IGDAClass.Position
        Get
            Call ClearErrorProps()

            If CalcGraphicsCalledFlag = False Then
                Position = 0
                lError_Code = -2147219491
                lError_Message = "CalcGraphics method should be called before accessing this property."
                lError_Source = "Property: Position"
                Exit Property
            End If

            If Index < 1 Or Index > NumberOfGraphicsPoints Then
                Position = 0
                lError_Code = -2147219490
                lError_Message = "Index is out of range: 1-" & NumberOfGraphicsPoints & "."
                lError_Source = "Property: Position"
                Exit Property
            End If

            ' Under BS5950, Positiona(i) = t/(n-1)·(i-1) with t = Slab.Leff. For t = 3 and n = 51,
            ' Index 1 gives 0, Index 2 gives 0.06 and Index 51 gives 3. Under EC3_EC4 and ANZS the
            ' value is interpolated from the SLS element centroids instead.
            Select Case curProject.icode
                Case design_code.BS5950
                    Position = CSng(Positiona(Index))
                Case design_code.EC3_EC4, design_code.ANZS
                    Position = CSng(Positiona(Index - 1))
            End Select


        End Get
    End Property

    ''' <summary>
    ''' The fire arrays are indexed directly by the 1-based Index, and the bound is FireCalcPoints
    ''' rather than NumberOfGraphicsPoints. These getters do not check the CalcGraphics flag, so
    ''' they can be read whenever the fire results exist.
    ''' </summary>
    ReadOnly Property Fire_xi(ByVal Index As Integer) As Single Implements IGDAClass.Fire_xi

        Get
            Call ClearErrorProps()

            If Index < 1 Or Index > FireCalcPoints Then
                Fire_xi = 0
                lError_Code = -2147219489
                lError_Message = "Index is out of range: 1-" & FireCalcPoints & "."
                lError_Source = "Property: Fire_xi"
                Exit Property
            End If

            ' A Nothing array yields 0 with no error recorded, so an empty error report does not
            ' prove the fire calculation ran.
            If Fire.xi Is Nothing Then
                Fire_xi = 0
            Else
                Fire_xi = Fire.xi(Index)
            End If
        End Get
    End Property

    ReadOnly Property Fire_Mi(ByVal Index As Integer) As Single Implements IGDAClass.Fire_Mi

        Get
            Call ClearErrorProps()

            ' The same FireCalcPoints bound as Fire_xi applies, so xi, Mi and di are read as
            ' matching points of one fire result set.
            If Index < 1 Or Index > FireCalcPoints Then
                Fire_Mi = 0
                lError_Code = -2147219488
                lError_Message = "Index is out of range: 1-" & FireCalcPoints & "."
                lError_Source = "Property: Fire_Mi"
                Exit Property
            End If

            If Fire.Mi Is Nothing Then
                Fire_Mi = 0
            Else
                Fire_Mi = Fire.Mi(Index)
            End If

        End Get
    End Property

    ReadOnly Property Fire_di(ByVal Index As Integer) As Single Implements IGDAClass.Fire_di

        Get
            Call ClearErrorProps()

            If Index < 1 Or Index > FireCalcPoints Then
                Fire_di = 0
                lError_Code = -2147219487
                lError_Message = "Index is out of range: 1-" & FireCalcPoints & "."
                lError_Source = "Property: Fire_di"
                Exit Property
            End If


            ' Fire.di is checked for Nothing separately from Fire.xi, so one array can be present
            ' while another still reads as 0.
            If Fire.di Is Nothing Then
                Fire_di = 0
            Else
                Fire_di = Fire.di(Index)
            End If

        End Get
    End Property

    ''' <summary>
    ''' The scalar fire and fibre results from here to FibreBondUnityFactor read straight from Fire
    ''' or modGLB. They neither clear nor set the error report, so they show whatever the last
    ''' analysis left, or the type default before any run.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property Fire_FibreSpan() As Single Implements IGDAClass.Fire_FibreSpan
        Get
            Return Fire.FibreSpan
        End Get
    End Property

    ''' <summary>
    ''' Fire_Ri has its own bound, FireCalcRPoints, so its valid index range can differ from that of
    ''' Fire_xi, Fire_Mi and Fire_di.
    ''' </summary>
    ReadOnly Property Fire_Ri(ByVal Index As Integer) As Single Implements IGDAClass.Fire_Ri
        Get
            Call ClearErrorProps()

            If Index < 1 Or Index > FireCalcRPoints Then
                Fire_Ri = 0
                lError_Code = -2147219486
                lError_Message = "Index is out of range: 1-" & FireCalcRPoints & "."
                lError_Source = "Property: Fire_Ri"
                Exit Property
            End If


            If Fire.Ri Is Nothing Then
                Fire_Ri = 0
            Else
                Fire_Ri = Fire.Ri(Index)
            End If
        End Get
    End Property
    ''' <summary>
    ''' These fibre results come from modGLB, not from Fire, so clearing or replacing the Fire
    ''' structure does not change them.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property FibreMaxSupMom() As Single Implements IGDAClass.FibreMaxSupMom
        Get
            Return modGLB.FibreMaxSupMom
        End Get
    End Property
    ''' <summary>
    ''' Max_mom and Min_mom are read straight from modGLB and keep their values until an analysis
    ''' writes them again.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property Max_mom() As Single Implements IGDAClass.Max_mom
        Get
            Return modGLB.Max_mom
        End Get
    End Property
    ''' <summary>
    ''' Fire_UF1 and Fire_UF2 read fields of the Fire structure directly, so any code that writes
    ''' Fire changes them at once.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property Fire_UF2() As Single Implements IGDAClass.Fire_UF2
        Get
            Return Fire.UF2
        End Get
    End Property
    <ComVisible(True)> ReadOnly Property FibreMaxSpanLoc() As Single Implements IGDAClass.FibreMaxSpanLoc
        Get
            Return modGLB.FibreMaxSpanLoc
        End Get
    End Property
    <ComVisible(True)> ReadOnly Property FibreMaxSpanMom() As Single Implements IGDAClass.FibreMaxSpanMom
        Get
            Return modGLB.FibreMaxSpanMom
        End Get
    End Property
    <ComVisible(True)> ReadOnly Property Min_mom() As Single Implements IGDAClass.Min_mom
        Get
            Return modGLB.Min_mom
        End Get
    End Property
    <ComVisible(True)> ReadOnly Property Fire_UF1() As Single Implements IGDAClass.Fire_UF1
        Get
            Return Fire.UF1
        End Get
    End Property
    <ComVisible(True)> ReadOnly Property FibreForceinSteelDeck() As Single Implements IGDAClass.FibreForceinSteelDeck
        Get
            Return modGLB.FibreForceinSteelDeck
        End Get
    End Property
    <ComVisible(True)> ReadOnly Property FibreAppliedShear() As Single Implements IGDAClass.FibreAppliedShear
        Get
            Return modGLB.FibreAppliedShear
        End Get
    End Property
    <ComVisible(True)> ReadOnly Property FibreShearBondCapacity() As Single Implements IGDAClass.FibreShearBondCapacity
        Get
            Return modGLB.FibreShearBondCapacity
        End Get
    End Property
    <ComVisible(True)> ReadOnly Property FibreBondUnityFactor() As Single Implements IGDAClass.FibreBondUnityFactor
        Get
            Return modGLB.FibreBondUnityFactor
        End Get
    End Property
#End Region

#Region "variables for input"

    ''' <summary>
    ''' Validated setters such as this one clear the error report, then either store the value or
    ''' keep the previous value and record an error. Nothing is raised, so an invalid 3 is silently
    ''' ignored unless Error_Code is checked. The stored field reaches modGLB.typeofdeck only when
    ''' SetGlobalsFromProps runs.
    ''' </summary>
    <ComVisible(True)> Property typeofdeck() As Integer Implements IGDAClass.typeofdeck 'global
        Get
            typeofdeck = ltypeofdeck
        End Get
        Set(ByVal Value As Integer)
            Call ClearErrorProps()

            If (Value = 0 Or Value = 1 Or Value = 2) Then
                ltypeofdeck = Value
            Else
                lError_Code = -2147219484
                lError_Message = "Valid values for typeofdeck property are: 0,1,2 (Deep, Shallow, CF100)."
                lError_Source = "Property: typeofdeck"
            End If

        End Set
    End Property

    ''' <summary>
    ''' conType, FBond_Lim, pdlim and the other unvalidated inputs accept any value. They are held
    ''' until SetGlobalsFromProps copies them into modGLB.
    ''' </summary>
    <ComVisible(True)> Property conType() As Short Implements IGDAClass.conType 'global
        Get
            conType = lconType
        End Get
        Set(ByVal Value As Short)
            lconType = Value
        End Set
    End Property

    <ComVisible(True)> Property FBond_Lim() As Single Implements IGDAClass.FBond_Lim 'global
        Get
            FBond_Lim = lFbond_Lim
        End Get
        Set(ByVal Value As Single)
            lFbond_Lim = Value
        End Set
    End Property

    <ComVisible(True)> Property pdlim() As Single Implements IGDAClass.pdlim 'global
        Get
            pdlim = lpdlim
        End Get
        Set(ByVal Value As Single)
            lpdlim = Value
        End Set
    End Property

    ''' <summary>
    ''' spanType drives the span2 rule in analyse and the multiplier in noSpans. Both read the
    ''' stored field at once, rather than modGLB.SpanType.
    ''' </summary>
    <ComVisible(True)> Property spanType() As Integer Implements IGDAClass.spanType 'global = 1 single, 2 double/cont, 3 multi.
        Get
            spanType = lspanType
        End Get
        Set(ByVal Value As Integer)
            Call ClearErrorProps()

            ' Only 1, 2 or 3 is accepted. A rejected value leaves lspanType as it was, so analyse
            ' keeps using the earlier span layout.
            If (Value = 1 Or Value = 2 Or Value = 3) Then
                lspanType = Value
            Else
                lError_Code = -2147219481
                lError_Message = "Valid values for spanType property are: 1,2,3 (Single, DoubleOrContinuous, Multiple)."
                lError_Source = "Property: spanType"
            End If

        End Set
    End Property

    ''' <summary>
    ''' The setter writes lspan, but the getter reads modGLB.SPAN, which SetGlobalsFromProps fills
    ''' from lspan. A value set here therefore reads back only after the next analyse or printCS. L
    ''' reads this same property.
    ''' </summary>
    <ComVisible(True)> Property span() As Single Implements IGDAClass.span 'global
        Get
            span = modGLB.SPAN
        End Get
        Set(ByVal Value As Single)
            lspan = Value
        End Set
    End Property

    <ComVisible(True)> Property span1() As Single Implements IGDAClass.span1 'global
        Get
            span1 = lspan1
        End Get
        Set(ByVal Value As Single)
            lspan1 = Value
        End Set
    End Property

    ''' <summary>
    ''' analyse overwrites span2 before copying it: to 0 when spanType is 1, and to span1's value
    ''' when spanType is 3. A value set here survives only with spanType 2.
    ''' </summary>
    <ComVisible(True)> Property span2() As Single Implements IGDAClass.span2 'global
        Get
            span2 = lspan2
        End Get
        Set(ByVal Value As Single)
            lspan2 = Value
        End Set
    End Property

    ''' <summary>
    ''' propWidth and supwidth are copied into modGLB.propWidth and modGLB.SupWidth, before
    ''' modMAIN.Main runs in SetGlobalsFromProps.
    ''' </summary>
    <ComVisible(True)> Property propWidth() As Single Implements IGDAClass.propWidth 'global
        Get
            propWidth = lpropWidth
        End Get
        Set(ByVal Value As Single)
            lpropWidth = Value
        End Set
    End Property

    <ComVisible(True)> Property supwidth() As Single Implements IGDAClass.supwidth 'global
        Get
            supwidth = lsupwidth
        End Get
        Set(ByVal Value As Single)
            lsupwidth = Value
        End Set
    End Property

    ''' <summary>
    ''' NUMALL lives in modGLB as a Single, and analyse sets it to index_all - 1. Between add calls
    ''' and the next analyse it still holds the previous count, which getParallelLoadMy uses as its
    ''' loop bound.
    ''' </summary>
    Property NUMALL() As Single Implements IGDAClass.NUMALL
        Get
            NUMALL = modGLB.NUMALL
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NUMALL = Value
        End Set
    End Property

    ''' <summary>
    ''' NUMALR follows the same rule for perpendicular loads, taken from index_alr - 1 in analyse.
    ''' </summary>
    Property NUMALR() As Single Implements IGDAClass.NUMALR
        Get
            NUMALR = modGLB.NUMALR
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NUMALR = Value
        End Set
    End Property

    Property curVersion() As Integer Implements IGDAClass.curVersion
        Get
            curVersion = lcurVersion
        End Get
        Set(ByVal Value As Integer)
            Call ClearErrorProps()

            ' The setter accepts 0 to 5 and the separate value 99. For example, 6 or -1 records an
            ' error and leaves lcurVersion unchanged.
            If (Value >= 0 And Value <= 5) Or (Value = 99) Then
                lcurVersion = Value
            Else
                lError_Code = -2147219479
                lError_Message = "Valid values for curVersion property are: 0,1,2,3,4,5,99 (DALREBEX, BriveZa, Obtaro, DALREBEX_DeepDeckOnly, WELTATRO, ElmeTro, None)."
                lError_Source = "Property: curVersion"
            End If
        End Set
    End Property

    ''' <summary>
    ''' L divides the span property, which reads modGLB.SPAN, by deck_Prop + 1. SPAN 6000 with one
    ''' prop gives 3000, and with no prop gives the whole span. A newly set span is used here only
    ''' after SetGlobalsFromProps has copied it.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property L() As Single Implements IGDAClass.L
        Get
            L = (SPAN / (deck_Prop + 1))
        End Get
    End Property
    ''' <summary>
    ''' With two or more spans, a continuous deck (deck_simplySupported False) reports half of
    ''' CS.Va, and a simply supported deck reports the full value; a single span always reports
    ''' CS.Va. For example, CS.Va = 12 with noSpans = 2 gives 6 when continuous and 12 when simply
    ''' supported.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property Va1() As Single Implements IGDAClass.Va1
        Get
            If noSpans >= 2 Then
                If deck_simplySupported Then
                    Return CS.Va
                Else
                    Return CS.Va / 2.0F
                End If
            Else
                Return CS.Va
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns half of CS.VaW when there is more than one span, and 0 otherwise. For example,
    ''' noSpans = 2 with CS.VaW = 8 gives 4.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property Va3() As Single Implements IGDAClass.Va3
        Get
            If noSpans > 1 Then
                Return CS.VaW / 2.0F
            Else
                Return 0
            End If
        End Get
    End Property
    ''' <summary>
    ''' Counts spans as (deck_Prop + 1) × spanType, using the stored fields through their
    ''' properties. deck_Prop 1 with spanType 2 gives 4, and deck_Prop 0 with spanType 1 gives 1.
    ''' The result is a Single, so a fractional deck_Prop gives a fractional count, which the
    ''' comparisons in Va1 and Va3 still accept.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property noSpans() As Single Implements IGDAClass.noSpans
        Get
            noSpans = ((deck_Prop + 1) * spanType)
        End Get
    End Property

#Region "properties for section Bar"
    ''' <summary>
    ''' The bar inputs in this region are held in l-prefixed fields and copied into Bar.A, Bar.Apm,
    ''' Bar.dia, Bar.py and Bar.yr by SetGlobalsFromProps.
    ''' </summary>
    <ComVisible(True)> Property bar_a() As Single Implements IGDAClass.bar_a  'global
        Get
            bar_a = lbar_a
        End Get
        Set(ByVal Value As Single)
            lbar_a = Value
        End Set
    End Property
    ''' <summary>
    ''' This read-only result comes straight from Bar, so it changes only when an analysis writes
    ''' it.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property bar_Area_transv_reinf_concentr_load() As Single Implements IGDAClass.bar_Area_transv_reinf_concentr_load
        Get
            Return Bar.Area_transv_reinf_concentr_load
        End Get
    End Property
    <ComVisible(True)> Property bar_apm() As Single Implements IGDAClass.bar_apm  'apm(cm2/m)
        Get
            bar_apm = lbar_apm
        End Get
        Set(ByVal Value As Single)
            lbar_apm = Value
        End Set
    End Property

    ''' <summary>
    ''' calculateBarDia treats a value of 1 as a request to calculate the bar. On the next analyse
    ''' it switches on UserselectedCalulateMinBar and replaces the stored diameter with 6.
    ''' </summary>
    <ComVisible(True)> Property bar_dia() As Single Implements IGDAClass.bar_dia  'global
        Get
            bar_dia = lbar_dia
        End Get
        Set(ByVal Value As Single)
            lbar_dia = Value
        End Set
    End Property
    <ComVisible(True)> Property bar_py() As Single Implements IGDAClass.bar_py  'global
        Get
            bar_py = lbar_py
        End Get
        Set(ByVal Value As Single)
            lbar_py = Value
        End Set
    End Property
    ''' <summary>
    ''' bar_py and bar_yr are copied together with the other bar fields, after modMAIN.Main has run
    ''' in SetGlobalsFromProps.
    ''' </summary>
    <ComVisible(True)> Property bar_yr() As Single Implements IGDAClass.bar_yr  'global
        Get
            bar_yr = lbar_yr
        End Get
        Set(ByVal Value As Single)
            lbar_yr = Value
        End Set
    End Property
#End Region

#Region "properties for section Punch"
    'Bar Reinforcement
    Property punch_ds() As Single Implements IGDAClass.punch_ds  'Punch.ds(mm)
        Get
            ' The punch properties differ from the input fields above. Both the getter and the
            ' Friend setter go straight to the Punch structure, so values written by the analysis
            ' show here at once, with no copy step.
            punch_ds = Punch.ds
        End Get
        Friend Set(ByVal Value As Single)
            Punch.ds = Value
        End Set
    End Property
    Property punch_W_total() As Single Implements IGDAClass.punch_W_total  'Punch.W_total
        Get
            punch_W_total = Punch.W_total
        End Get
        Friend Set(ByVal Value As Single)
            Punch.W_total = Value
        End Set
    End Property
    Property punch_VS() As Single Implements IGDAClass.punch_VS  'Punch.VS(kN/m)
        Get
            punch_VS = Punch.VS
        End Get
        Friend Set(ByVal Value As Single)
            Punch.VS = Value
        End Set
    End Property
    Property punch_shearA() As Single Implements IGDAClass.punch_shearA  'Punch.shearA(cm2/m)
        Get
            punch_shearA = Punch.shearA
        End Get
        Friend Set(ByVal Value As Single)
            Punch.shearA = Value
        End Set
    End Property
    ''' <summary>
    ''' punch_failLoad is a String and punch_loadType an Integer; both are read from Punch exactly
    ''' as the analysis left them.
    ''' </summary>
    Property punch_failLoad() As String Implements IGDAClass.punch_failLoad  'Punch.failLoad
        Get
            punch_failLoad = Punch.failLoad
        End Get
        Friend Set(ByVal Value As String)
            Punch.failLoad = Value
        End Set
    End Property
    Property punch_loadType() As Integer Implements IGDAClass.punch_loadType  'Punch.loadType
        Get
            punch_loadType = Punch.loadType
        End Get
        Friend Set(ByVal Value As Integer)
            Punch.loadType = Value
        End Set
    End Property
    Property punch_punchVMax() As Single Implements IGDAClass.punch_punchVMax  'Punch.punchVMax(kN/m)
        Get
            punch_punchVMax = Punch.punchVMax
        End Get
        Friend Set(ByVal Value As Single)
            Punch.punchVMax = Value
        End Set
    End Property
    Property punch_punchVdes() As Single Implements IGDAClass.punch_punchVdes  'Punch.punchVdes(kN/m)
        Get
            punch_punchVdes = Punch.punchVdes
        End Get
        Friend Set(ByVal Value As Single)
            Punch.punchVdes = Value
        End Set
    End Property
    ''' <summary>
    ''' The EC punching values come from rslt_intermediate and are converted to Single with CSng.
    ''' They reflect the last analysis that filled that object.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property Punch_nu_Rdmax() As Single Implements IGDAClass.Punch_nu_Rdmax
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdmax)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property Punch_nu_Rdc() As Single Implements IGDAClass.Punch_nu_Rdc
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdc)
        End Get
    End Property

    ''' <summary>
    ''' ShearA_conc and ShearA_control are read from the same punching result object as nu_Rdmax and
    ''' nu_Rdc, so all four describe one run.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property Punch_ShearA_conc() As Single Implements IGDAClass.Punch_ShearA_conc
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_conc)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property Punch_ShearA_control() As Single Implements IGDAClass.Punch_ShearA_control
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_control)
        End Get
    End Property

#End Region

#Region "properties for section Vertical_shear_short_span_or_deep_slab"
    ''' <summary>
    ''' Reports the flag held in the vertical shear result object, not the UseDutchVericalShearModel
    ''' input. The input reaches AnOptions only through SetGlobalsFromProps.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property VertShear_DutchModel() As Boolean Implements IGDAClass.VertShear_DutchModel
        Get
            Return rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.UseDutchVericalShearModel
        End Get
    End Property

    ''' <summary>
    ''' Each remaining vertical shear getter reads one field of
    ''' rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section and converts it to Single.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property VertShear_nu_min() As Single Implements IGDAClass.VertShear_nu_min
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.nu_min)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_bw() As Single Implements IGDAClass.VertShear_bw
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.bw)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_C_Rdc() As Single Implements IGDAClass.VertShear_C_Rdc
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.C_Rdc)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_k() As Single Implements IGDAClass.VertShear_k
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.k)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_rho_l() As Single Implements IGDAClass.VertShear_rho_l
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.rho_l)
        End Get
    End Property

    ''' <summary>
    ''' VertShear_dp returns the result field named dp_mm, and VertShear_dp_mesh returns dp_mm_mesh.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property VertShear_dp() As Single Implements IGDAClass.VertShear_dp
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.dp_mm)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_V_Rdc() As Single Implements IGDAClass.VertShear_V_Rdc
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.V_Rdc)
        End Get
    End Property

    ''' <summary>
    ''' The _mesh getters read the mesh fields that parallel nu_min, bw, C_Rdc, k, rho_l, dp and
    ''' V_Rdc above.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property VertShear_nu_min_mesh() As Single Implements IGDAClass.VertShear_nu_min_mesh
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.nu_min_mesh)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_bw_mesh() As Single Implements IGDAClass.VertShear_bw_mesh
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.bw_mesh)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_C_Rdc_mesh() As Single Implements IGDAClass.VertShear_C_Rdc_mesh
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.C_Rdc_mesh)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_k_mesh() As Single Implements IGDAClass.VertShear_k_mesh
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.k_mesh)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_rho_l_mesh() As Single Implements IGDAClass.VertShear_rho_l_mesh
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.rho_l_mesh)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_dp_mesh() As Single Implements IGDAClass.VertShear_dp_mesh
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.dp_mm_mesh)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_V_Rdc_mesh() As Single Implements IGDAClass.VertShear_V_Rdc_mesh
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.V_Rdc_mesh)
        End Get
    End Property

    ''' <summary>
    ''' VertShear_V_Rdc_Vlu returns the result field named Vlu.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property VertShear_V_Rdc_Vlu() As Single Implements IGDAClass.VertShear_V_Rdc_Vlu
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.Vlu)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_a() As Single Implements IGDAClass.VertShear_a
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.a)
        End Get
    End Property

    <ComVisible(True)> ReadOnly Property VertShear_VRd_p() As Single Implements IGDAClass.VertShear_VRd_p
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.VRd_p)
        End Get
    End Property
#End Region
#Region "properties for section Deck"
    ''' <summary>
    ''' Deck inputs with a public setter, such as deck_ap, are stored in l-prefixed fields and reach
    ''' Deck only through SetGlobalsFromProps. Those with a Friend setter, such as deck_br, read and
    ''' write Deck directly and carry values set during analysis.
    ''' </summary>
    <ComVisible(True)> Property deck_ap() As Single Implements IGDAClass.deck_ap  'global
        Get
            deck_ap = ldeck_ap
        End Get
        Set(ByVal Value As Single)
            ldeck_ap = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_ape() As Single Implements IGDAClass.deck_ape  'global
        Get
            deck_ape = ldeck_ape
        End Get
        Set(ByVal Value As Single)
            ldeck_ape = Value
        End Set
    End Property
    ''' <summary>
    ''' Deck.bR is read live, so this value is whatever the last analysis or Friend write left in
    ''' Deck.
    ''' </summary>
    Property deck_br() As Single Implements IGDAClass.deck_br  'global
        Get
            deck_br = Deck.bR
        End Get
        Friend Set(ByVal Value As Single)
            Deck.bR = Value
        End Set
    End Property
    ''' <summary>
    ''' deck_class is a Single stored in Deck.class_Renamed, whereas slab_class further down is a
    ''' String.
    ''' </summary>
    Property deck_class() As Single Implements IGDAClass.deck_class  'global
        Get
            deck_class = Deck.class_Renamed
        End Get
        Friend Set(ByVal Value As Single)
            Deck.class_Renamed = Value
        End Set
    End Property
    Property deck_clearSpan() As Single Implements IGDAClass.deck_clearSpan  'global
        Get
            deck_clearSpan = Deck.clearSpan
        End Get
        Friend Set(ByVal Value As Single)
            Deck.clearSpan = Value
        End Set
    End Property
    Property deck_db() As Single Implements IGDAClass.deck_db  'global
        Get
            deck_db = Deck.db
        End Get
        Friend Set(ByVal Value As Single)
            Deck.db = Value
        End Set
    End Property
    Property deck_dc() As Single Implements IGDAClass.deck_dc  'global
        Get
            deck_dc = Deck.dc
        End Get
        Friend Set(ByVal Value As Single)
            Deck.dc = Value
        End Set
    End Property
    Property deck_dd() As Single Implements IGDAClass.deck_dd  'global
        Get
            deck_dd = Deck.dd
        End Get
        Friend Set(ByVal Value As Single)
            Deck.dd = Value
        End Set
    End Property
    Property deck_ds_m() As Single Implements IGDAClass.deck_ds_m  'global
        Get
            deck_ds_m = Deck.ds_M
        End Get
        Friend Set(ByVal Value As Single)
            Deck.ds_M = Value
        End Set
    End Property
    Property deck_ds_V() As Single Implements IGDAClass.deck_ds_V  'global
        Get
            deck_ds_V = Deck.ds_V
        End Get
        Friend Set(ByVal Value As Single)
            Deck.ds_V = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied into Deck.Em on the next analyse or printCS. printNS does not copy it, so a change
    ''' here is ignored by printNS alone.
    ''' </summary>
    <ComVisible(True)> Property deck_Em() As Single Implements IGDAClass.deck_Em  'global
        Get
            deck_Em = ldeck_Em
        End Get
        Set(ByVal Value As Single)
            ldeck_Em = Value
        End Set
    End Property
    Property deck_Fbar() As Single Implements IGDAClass.deck_Fbar  'global
        Get
            deck_Fbar = Deck.Fbar
        End Get
        Friend Set(ByVal Value As Single)
            Deck.Fbar = Value
        End Set
    End Property
    Property deck_Fcon() As Single Implements IGDAClass.deck_Fcon  'global
        Get
            deck_Fcon = Deck.Fcon
        End Get
        Friend Set(ByVal Value As Single)
            Deck.Fcon = Value
        End Set
    End Property
    Property deck_fdeck() As Single Implements IGDAClass.deck_fdeck  'global
        Get
            deck_fdeck = Deck.Fdeck
        End Get
        Friend Set(ByVal Value As Single)
            Deck.Fdeck = Value
        End Set
    End Property
    ''' <summary>
    ''' deck_h and deck_Ix are copied into Deck.h and Deck.Ix in the same pass as the other deck
    ''' inputs.
    ''' </summary>
    <ComVisible(True)> Property deck_h() As Single Implements IGDAClass.deck_h  'global
        Get
            deck_h = ldeck_h
        End Get
        Set(ByVal Value As Single)
            ldeck_h = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_Ix() As Single Implements IGDAClass.deck_Ix  'global
        Get
            deck_Ix = ldeck_Ix
        End Get
        Set(ByVal Value As Single)
            ldeck_Ix = Value
        End Set
    End Property
    ''' <summary>
    ''' Ix_dyn, Ix_Long and Ix_mean are read from Deck directly and have Friend setters, unlike
    ''' deck_Ix, which is a stored input.
    ''' </summary>
    Property deck_Ix_dyn() As Single Implements IGDAClass.deck_Ix_dyn 'global
        Get
            deck_Ix_dyn = Deck.Ix_dyn
        End Get
        Friend Set(ByVal Value As Single)
            Deck.Ix_dyn = Value
        End Set
    End Property
    Property deck_Ix_Long() As Single Implements IGDAClass.deck_Ix_Long 'global
        Get
            deck_Ix_Long = Deck.Ix_Long
        End Get
        Friend Set(ByVal Value As Single)
            Deck.Ix_Long = Value
        End Set
    End Property
    Property deck_Ix_mean() As Single Implements IGDAClass.deck_Ix_mean 'global
        Get
            deck_Ix_mean = Deck.Ix_mean
        End Get
        Friend Set(ByVal Value As Single)
            Deck.Ix_mean = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_Kr() As Single Implements IGDAClass.deck_Kr  'global
        Get
            deck_Kr = ldeck_Kr
        End Get
        Set(ByVal Value As Single)
            ldeck_Kr = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_Mr() As Single Implements IGDAClass.deck_Mr  'global
        Get
            deck_Mr = ldeck_Mr
        End Get
        Set(ByVal Value As Single)
            ldeck_Mr = Value
        End Set
    End Property
    ''' <summary>
    ''' EIhog_k, EIhog_m, MrN and MrNResidual are copied into the Deck fields of the same names by
    ''' SetGlobalsFromProps.
    ''' </summary>
    <ComVisible(True)> Property deck_EIhog_k() As Single Implements IGDAClass.deck_EIhog_k  'Ibeam
        Get
            deck_EIhog_k = ldeck_EIhog_k
        End Get
        Set(ByVal Value As Single)
            ldeck_EIhog_k = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_EIhog_m() As Single Implements IGDAClass.deck_EIhog_m  'Ibeam
        Get
            deck_EIhog_m = ldeck_EIhog_m
        End Get
        Set(ByVal Value As Single)
            ldeck_EIhog_m = Value
        End Set
    End Property
    ''' <summary>
    ''' Deck.Leff is read live; Slab.Leff, used by CalcGraphics, is a separate field.
    ''' </summary>
    Property deck_leff() As Single Implements IGDAClass.deck_leff  'global
        Get
            deck_leff = Deck.Leff
        End Get
        Friend Set(ByVal Value As Single)
            Deck.Leff = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_MrN() As Single Implements IGDAClass.deck_MrN  'Ibeam
        Get
            deck_MrN = ldeck_MrN
        End Get
        Set(ByVal Value As Single)
            ldeck_MrN = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_MrNResidual() As Single Implements IGDAClass.deck_MrNResidual  'Ibeam
        Get
            deck_MrNResidual = ldeck_MrNResidual
        End Get
        Set(ByVal Value As Single)
            ldeck_MrNResidual = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_MrP() As Single Implements IGDAClass.deck_MrP  'global
        Get
            deck_MrP = ldeck_MrP
        End Get
        Set(ByVal Value As Single)
            ldeck_MrP = Value
        End Set
    End Property
    ''' <summary>
    ''' L and noSpans read this stored prop count at once, before any copy into Deck.Prop. Those two
    ''' can therefore change between analyses while the analysis still uses the older Deck.Prop.
    ''' </summary>
    <ComVisible(True)> Property deck_Prop() As Single Implements IGDAClass.deck_Prop  'global
        Get
            deck_Prop = ldeck_Prop
        End Get
        Set(ByVal Value As Single)
            ldeck_Prop = Value
        End Set
    End Property
    ''' <summary>
    ''' deck_Pw and deck_PwEnd are copied into Deck.Pw and Deck.PwEnd. cs_Pw and cs_PwEnd are
    ''' separate fields in modGLB.CS.
    ''' </summary>
    <ComVisible(True)> Property deck_Pw() As Single Implements IGDAClass.deck_Pw  'global
        Get
            deck_Pw = ldeck_Pw
        End Get
        Set(ByVal Value As Single)
            ldeck_Pw = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_PwEnd() As Single Implements IGDAClass.deck_PwEnd  'global
        Get
            deck_PwEnd = ldeck_PwEnd
        End Get
        Set(ByVal Value As Single)
            ldeck_PwEnd = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied into Deck.deck_volume by SetGlobalsFromProps.
    ''' </summary>
    <ComVisible(True)> Property deck_volume() As Single Implements IGDAClass.deck_volume 'global
        Get
            deck_volume = ldeck_volume
        End Get
        Set(ByVal Value As Single)
            ldeck_volume = Value
        End Set
    End Property
    ''' <summary>
    ''' deck_py, deck_pyR and deck_pyFireMax are copied into Deck.py, Deck.pyR and Deck.pyFireMax
    ''' together.
    ''' </summary>
    <ComVisible(True)> Property deck_py() As Single Implements IGDAClass.deck_py  'global
        Get
            deck_py = ldeck_py
        End Get
        Set(ByVal Value As Single)
            ldeck_py = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_pyFireMax() As Single Implements IGDAClass.deck_pyFireMax  'global
        Get
            deck_pyFireMax = ldeck_pyFireMax
        End Get
        Set(ByVal Value As Single)
            ldeck_pyFireMax = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_pyR() As Single Implements IGDAClass.deck_pyR  'global
        Get
            deck_pyR = ldeck_pyR
        End Get
        Set(ByVal Value As Single)
            ldeck_pyR = Value
        End Set
    End Property
    Property deck_rho() As Single Implements IGDAClass.deck_rho  'global
        Get
            deck_rho = Deck.rho
        End Get
        Friend Set(ByVal Value As Single)
            Deck.rho = Value
        End Set
    End Property
    ''' <summary>
    ''' SetGlobalsFromProps copies this into AnOptions.PermanentFormwork, not into Deck.
    ''' </summary>
    <ComVisible(True)> Property deck_shutter() As Boolean Implements IGDAClass.deck_shutter  'global
        Get
            deck_shutter = ldeck_shutter
        End Get
        Set(ByVal Value As Boolean)
            ldeck_shutter = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied into AnOptions.SimplySupportedCS. Va1 also reads the stored field directly when
    ''' choosing between CS.Va and half of it.
    ''' </summary>
    <ComVisible(True)> Property deck_simplySupported() As Boolean Implements IGDAClass.deck_simplySupported  'global
        Get
            deck_simplySupported = ldeck_simplySupported
        End Get
        Set(ByVal Value As Boolean)
            ldeck_simplySupported = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_st() As Single Implements IGDAClass.deck_st  'global
        Get
            deck_st = ldeck_st
        End Get
        Set(ByVal Value As Single)
            ldeck_st = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_t() As Single Implements IGDAClass.deck_t  'global
        Get
            deck_t = ldeck_t
        End Get
        Set(ByVal Value As Single)
            ldeck_t = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as Deck.tau, under a different name from the property.
    ''' </summary>
    <ComVisible(True)> Property deck_tauuRD() As Single Implements IGDAClass.deck_tauuRD  'global
        Get
            deck_tauuRD = ldeck_tauuRD
        End Get
        Set(ByVal Value As Single)
            ldeck_tauuRD = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_tn() As Single Implements IGDAClass.deck_tn  'global
        Get
            deck_tn = ldeck_tn
        End Get
        Set(ByVal Value As Single)
            ldeck_tn = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_wcr() As Single Implements IGDAClass.deck_wcr  'global
        Get
            deck_wcr = ldeck_wcr
        End Get
        Set(ByVal Value As Single)
            ldeck_wcr = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_wt() As Single Implements IGDAClass.deck_wt  'global
        Get
            deck_wt = ldeck_wt
        End Get
        Set(ByVal Value As Single)
            ldeck_wt = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_wtr() As Single Implements IGDAClass.deck_wtr  'global
        Get
            deck_wtr = ldeck_wtr
        End Get
        Set(ByVal Value As Single)
            ldeck_wtr = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_yp() As Single Implements IGDAClass.deck_yp  'global
        Get
            deck_yp = ldeck_yp
        End Get
        Set(ByVal Value As Single)
            ldeck_yp = Value
        End Set
    End Property
    ''' <summary>
    ''' deck_PNA, deck_bearingW, deck_intRadius, deck_MfRd and deck_MplRd are copied into Deck
    ''' fields of the same names.
    ''' </summary>
    <ComVisible(True)> Property deck_PNA() As Single Implements IGDAClass.deck_PNA 'Ibeam
        Get
            deck_PNA = ldeck_PNA
        End Get
        Set(ByVal Value As Single)
            ldeck_PNA = Value
        End Set
    End Property
    Property deck_z() As Single Implements IGDAClass.deck_z  'global
        Get
            deck_z = Deck.z
        End Get
        Friend Set(ByVal Value As Single)
            Deck.z = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_bearingW() As Single Implements IGDAClass.deck_bearingW  'global
        Get
            deck_bearingW = ldeck_bearingW
        End Get
        Set(ByVal Value As Single)
            ldeck_bearingW = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_intRadius() As Single Implements IGDAClass.deck_intRadius  'global
        Get
            deck_intRadius = ldeck_intRadius
        End Get
        Set(ByVal Value As Single)
            ldeck_intRadius = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_MfRd() As Single Implements IGDAClass.deck_MfRd  'global
        Get
            deck_MfRd = ldeck_MfRd
        End Get
        Set(ByVal Value As Single)
            ldeck_MfRd = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_MplRd() As Single Implements IGDAClass.deck_MplRd  'global
        Get
            deck_MplRd = ldeck_MplRd
        End Get
        Set(ByVal Value As Single)
            ldeck_MplRd = Value
        End Set
    End Property
    ''' <summary>
    ''' These three inputs are copied into Deck.FibreDataRefYield, Deck.MP_lowerlimit and
    ''' Deck.Interaction_limit.
    ''' </summary>
    <ComVisible(True)> Property deck_FibreDataRefYield() As Single Implements IGDAClass.deck_FibreDataRefYield  'black box decles
        Get
            deck_FibreDataRefYield = ldeck_FibreDataRefYield
        End Get
        Set(ByVal Value As Single)
            ldeck_FibreDataRefYield = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_MP_lowerlimit() As Single Implements IGDAClass.deck_MP_lowerlimit  'black box decles
        Get
            deck_MP_lowerlimit = ldeck_MP_lowerlimit
        End Get
        Set(ByVal Value As Single)
            ldeck_MP_lowerlimit = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_Interaction_limit() As Single Implements IGDAClass.deck_Interaction_limit  'black box decles
        Get
            deck_Interaction_limit = ldeck_Interaction_limit
        End Get
        Set(ByVal Value As Single)
            ldeck_Interaction_limit = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied into Deck.RP_factor after modMAIN.Main has run.
    ''' </summary>
    <ComVisible(True)> Property deck_RP_factor() As Single Implements IGDAClass.deck_RP_factor  'Ibeam
        Get
            deck_RP_factor = ldeck_RP_factor
        End Get
        Set(ByVal Value As Single)
            ldeck_RP_factor = Value
        End Set
    End Property
    <ComVisible(True)> Property deck_xcrit() As Single Implements IGDAClass.deck_xcrit  'global
        Get
            deck_xcrit = ldeck_xcrit
        End Get
        Set(ByVal Value As Single)
            ldeck_xcrit = Value
        End Set
    End Property
#End Region
#Region "properties for section SLAB"
    ''' <summary>
    ''' The setter writes lslab_alpha, while the getter reads Slab.alpha, which SetGlobalsFromProps
    ''' fills from that field. A new value therefore reads back only after the next analyse or
    ''' printCS.
    ''' </summary>
    <ComVisible(True)> Property slab_alpha() As Single Implements IGDAClass.slab_alpha  'global
        Get
            slab_alpha = Slab.alpha
        End Get
        Set(ByVal Value As Single)
            lslab_alpha = Value
        End Set
    End Property
    ''' <summary>
    ''' This String input is copied into Slab.class_Renamed without validation.
    ''' </summary>
    <ComVisible(True)> Property slab_class() As String Implements IGDAClass.slab_class  'global
        Get
            slab_class = lslab_class
        End Get
        Set(ByVal Value As String)
            lslab_class = Value
        End Set
    End Property
    ''' <summary>
    ''' The slab properties with Friend setters read Slab directly and carry values the analysis
    ''' sets. CalcGraphics reads Slab.Leff and Slab.clearSpan.
    ''' </summary>
    Property slab_clearSpan() As Single Implements IGDAClass.slab_clearSpan  'global
        Get
            slab_clearSpan = Slab.clearSpan
        End Get
        Friend Set(ByVal Value As Single)
            Slab.clearSpan = Value
        End Set
    End Property
    ''' <summary>
    ''' slab_fck and slab_fcu are stored separately and both copied into Slab on every
    ''' SetGlobalsFromProps, whatever the design code.
    ''' </summary>
    <ComVisible(True)> Property slab_fck() As Single Implements IGDAClass.slab_fck  'global
        Get
            slab_fck = lslab_fck
        End Get
        Set(ByVal Value As Single)
            lslab_fck = Value
        End Set
    End Property
    <ComVisible(True)> Property slab_fcu() As Single Implements IGDAClass.slab_fcu  'global
        Get
            slab_fcu = lslab_fcu
        End Get
        Set(ByVal Value As Single)
            lslab_fcu = Value
        End Set
    End Property
    <ComVisible(True)> Property slab_h() As Single Implements IGDAClass.slab_h  'global
        Get
            slab_h = lslab_h
        End Get
        Set(ByVal Value As Single)
            lslab_h = Value
        End Set
    End Property
    <ComVisible(True)> Property slab_hs() As Single Implements IGDAClass.slab_hs  'global
        Get
            slab_hs = lslab_hs
        End Get
        Set(ByVal Value As Single)
            lslab_hs = Value
        End Set
    End Property
    Property slab_Ix_mean() As Single Implements IGDAClass.slab_Ix_mean  'global
        Get
            slab_Ix_mean = Slab.Ix_mean
        End Get
        Friend Set(ByVal Value As Single)
            Slab.Ix_mean = Value
        End Set
    End Property
    Property slab_Ixu() As Single Implements IGDAClass.slab_Ixu  'global
        Get
            slab_Ixu = Slab.Ixu
        End Get
        Friend Set(ByVal Value As Single)
            Slab.Ixu = Value
        End Set
    End Property
    Property slab_Ixc() As Single Implements IGDAClass.slab_Ixc  'global
        Get
            slab_Ixc = Slab.Ixc
        End Get
        Friend Set(ByVal Value As Single)
            Slab.Ixc = Value
        End Set
    End Property
    ''' <summary>
    ''' Slab.Leff sets the span length that CalcGraphics samples, so it must be set by the analysis
    ''' before CalcGraphics runs.
    ''' </summary>
    Property slab_Leff() As Single Implements IGDAClass.slab_Leff  'global
        Get
            slab_Leff = Slab.Leff
        End Get
        Friend Set(ByVal Value As Single)
            Slab.Leff = Value
        End Set
    End Property
    ''' <summary>
    ''' Accepts only 0 or 1; any other value is rejected with an error and leaves lslab_reinfType
    ''' unchanged.
    ''' </summary>
    <ComVisible(True)> Property slab_reinfType() As Integer Implements IGDAClass.slab_reinfType
        Get
            slab_reinfType = lslab_reinfType
        End Get
        Set(ByVal Value As Integer)
            Call ClearErrorProps()

            If (Value = 0 Or Value = 1) Then
                lslab_reinfType = Value
            Else
                lError_Code = -2147219481
                lError_Message = "Valid values for slab_reinfType property are: 0,1 (Fibre, Mesh)."
                lError_Source = "Property: slab_reinfType"
            End If
        End Set
    End Property
    <ComVisible(True)> Property slab_rhoD() As Single Implements IGDAClass.slab_rhoD  'global
        Get
            slab_rhoD = lslab_rhoD
        End Get
        Set(ByVal Value As Single)
            lslab_rhoD = Value
        End Set
    End Property
    <ComVisible(True)> Property slab_RhoS() As Single Implements IGDAClass.slab_RhoS  'global
        Get
            slab_RhoS = lslab_RhoS
        End Get
        Set(ByVal Value As Single)
            lslab_RhoS = Value
        End Set
    End Property
    <ComVisible(True)> Property slab_rhoW() As Single Implements IGDAClass.slab_rhoW  'global
        Get
            slab_rhoW = lslab_rhoW
        End Get
        Set(ByVal Value As Single)
            lslab_rhoW = Value
        End Set
    End Property
    ''' <summary>
    ''' slab_type is held as a Single and copied into Slab.type.
    ''' </summary>
    <ComVisible(True)> Property slab_type() As Single Implements IGDAClass.slab_type  'global
        Get
            slab_type = lslab_type
        End Get
        Set(ByVal Value As Single)
            lslab_type = Value
        End Set
    End Property
    Property slab_vcd() As Single Implements IGDAClass.slab_vcd  'global
        Get
            slab_vcd = Slab.Vcd
        End Get
        Friend Set(ByVal Value As Single)
            Slab.Vcd = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other slab inputs, this writes Slab.continuity at once, so it takes effect even
    ''' for printNS, which does not copy the stored inputs.
    ''' </summary>
    <ComVisible(True)> Property slab_continuity() As Integer Implements IGDAClass.slab_continuity
        Get
            Return Slab.continuity
        End Get
        Set(ByVal Value As Integer)
            Slab.continuity = Value
        End Set
    End Property
#End Region
#Region "Properties for section FIRE"
    ''' <summary>
    ''' Writes Fire.FireEuroMeth directly, so no SetGlobalsFromProps pass is needed for it to take
    ''' effect.
    ''' </summary>
    <ComVisible(True)> Property fire_euroMeth() As Integer Implements IGDAClass.fire_euroMeth
        Get
            Return Fire.FireEuroMeth
        End Get
        Set(value As Integer)
            Fire.FireEuroMeth = value
        End Set
    End Property


    ''' <summary>
    ''' The fire properties with Friend setters read and write the Fire structure directly and carry
    ''' values set by the analysis.
    ''' </summary>
    Property fire_clearSpan() As Single Implements IGDAClass.fire_clearSpan  'global
        Get
            fire_clearSpan = Fire.clearSpan
        End Get
        Friend Set(ByVal Value As Single)
            Fire.clearSpan = Value
        End Set
    End Property
    Property fire_FIL1() As Single Implements IGDAClass.fire_FIL1  'global
        Get
            fire_FIL1 = FIL1
        End Get
        Friend Set(ByVal Value As Single)
            Fire.FIL1 = Value
        End Set
    End Property
    Property fire_FIL2() As Single Implements IGDAClass.fire_FIL2  'global
        Get
            fire_FIL2 = Fire.FIL2
        End Get
        Friend Set(ByVal Value As Single)
            Fire.FIL2 = Value
        End Set
    End Property
    Property fire_Leff() As Single Implements IGDAClass.fire_Leff  'global
        Get
            fire_Leff = Fire.Leff
        End Get
        Friend Set(ByVal Value As Single)
            Fire.Leff = Value
        End Set
    End Property
    Property fire_Ma() As Single Implements IGDAClass.fire_Ma  'global
        Get
            fire_Ma = Fire.Ma
        End Get
        Friend Set(ByVal Value As Single)
            Fire.Ma = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied into Fire.Meth by SetGlobalsFromProps.
    ''' </summary>
    <ComVisible(True)> Property fire_Meth() As Single Implements IGDAClass.fire_Meth  'global (no calculation of the variable but code is on the variable)
        Get
            fire_Meth = lfire_Meth
        End Get
        Set(ByVal Value As Single)
            lfire_Meth = Value
        End Set
    End Property
    Property fire_Mhog() As Single Implements IGDAClass.fire_Mhog  'global
        Get
            fire_Mhog = Fire.Mhog
        End Get
        Friend Set(ByVal Value As Single)
            Fire.Mhog = Value
        End Set
    End Property
    Property fire_MposMax() As Single Implements IGDAClass.fire_MposMax  'global
        Get
            fire_MposMax = Fire.MposMax
        End Get
        Friend Set(ByVal Value As Single)
            Fire.MposMax = Value
        End Set
    End Property
    Property fire_Mr() As Single Implements IGDAClass.fire_Mr  'global
        Get
            fire_Mr = Fire.Mr
        End Get
        Friend Set(ByVal Value As Single)
            Fire.Mr = Value
        End Set
    End Property
    Property fire_Msag() As Single Implements IGDAClass.fire_Msag  'global
        Get
            fire_Msag = Fire.Msag
        End Get
        Friend Set(ByVal Value As Single)
            Fire.Msag = Value
        End Set
    End Property
    ''' <summary>
    ''' fire_prd and fire_prdmax reach Fire.prd and Fire.prdMax in SetGlobalsFromProps. analyse then
    ''' sets Fibre.Flag to False when prd exceeds prdMax.
    ''' </summary>
    <ComVisible(True)> Property fire_prd() As Single Implements IGDAClass.fire_prd  'code available
        Get
            fire_prd = lfire_prd
        End Get
        Set(ByVal Value As Single)
            lfire_prd = Value
        End Set
    End Property
    <ComVisible(True)> Property fire_prdmax() As Single Implements IGDAClass.fire_prdmax  'global (no calculation of the variable but code is on the variable)
        Get
            fire_prdmax = lfire_prdmax
        End Get
        Set(ByVal Value As Single)
            lfire_prdmax = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied into Fire.Pro in the same block as Fire.Meth, Fire.prd and Fire.prdMax.
    ''' </summary>
    <ComVisible(True)> Property fire_Pro() As Single Implements IGDAClass.fire_Pro  'code available
        Get
            fire_Pro = lfire_Pro
        End Get
        Set(ByVal Value As Single)
            lfire_Pro = Value
        End Set
    End Property
    Property fire_SLW() As Single Implements IGDAClass.fire_SLW  'global
        Get
            fire_SLW = Fire.SLW
        End Get
        Friend Set(ByVal Value As Single)
            Fire.SLW = Value
        End Set
    End Property
    Property fire_upLift() As Single Implements IGDAClass.fire_upLift  'global
        Get
            fire_upLift = Fire.upLift
        End Get
        Friend Set(ByVal Value As Single)
            Fire.upLift = Value
        End Set
    End Property
#End Region '((fire properties))
#Region "properties for section FIBRE"
    ''' <summary>
    ''' These read-only flags come from modGLB and change only when something there sets them.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property Out_fibre() As Boolean Implements IGDAClass.Out_fibre
        Get
            Return modGLB.Out_fibre
        End Get
    End Property
    <ComVisible(True)> ReadOnly Property OutputBendingDeflectionTable() As Boolean Implements IGDAClass.OutputBendingDeflectionTable
        Get
            Return modGLB.OutputBendingDeflectionTable
        End Get
    End Property
    <ComVisible(True)> Property fibre_dosage() As Integer Implements IGDAClass.fibre_dosage
        Get
            fibre_dosage = lfibre_dosage
        End Get
        Set(ByVal Value As Integer)
            ' An unchanged value returns early, so FibreDetails is written only on a real change.
            ' A new value goes into both FibreDetails.novoMesh and FibreDetails.iNovoMesh at once,
            ' without waiting for SetGlobalsFromProps.
            If lfibre_dosage = Value Then Exit Property
            lfibre_dosage = Value
            FibreDetails.novoMesh = Value
            FibreDetails.iNovoMesh = Value
        End Set
    End Property
#End Region '(section fibre)
#Region "properties for section MESH"

    ''' <summary>
    ''' Copied into Mesh.A by SetGlobalsFromProps.
    ''' </summary>
    <ComVisible(True)> Property mesh_A() As Single Implements IGDAClass.mesh_A  'calculated
        Get
            mesh_A = lmesh_A
        End Get
        Set(ByVal Value As Single)
            lmesh_A = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads Mesh.msgDisplay directly; the analysis sets it, and this class only reports it.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property mesh_msgDisplay() As Boolean Implements IGDAClass.mesh_msgDisplay
        Get
            Return Mesh.msgDisplay
        End Get
    End Property
    <ComVisible(True)> Property mesh_cover() As Single Implements IGDAClass.mesh_cover  'global
        Get
            mesh_cover = lmesh_cover
        End Get
        Set(ByVal Value As Single)
            lmesh_cover = Value
        End Set
    End Property
    Property mesh_dia() As Single Implements IGDAClass.mesh_dia  'global
        Get
            mesh_dia = Mesh.dia
        End Get
        Friend Set(ByVal Value As Single)
            Mesh.dia = Value
        End Set
    End Property
    <ComVisible(True)> Property mesh_py() As Single Implements IGDAClass.mesh_py  'global
        Get
            mesh_py = lmesh_py
        End Get
        Set(ByVal Value As Single)
            lmesh_py = Value
        End Set
    End Property
    ''' <summary>
    ''' An empty string asks calculateMesh to choose the mesh. analyse then sets
    ''' UserselectedCalulateMinMesh and stores A142 in this property before the copy into Mesh.type.
    ''' </summary>
    <ComVisible(True)> Property mesh_type() As String Implements IGDAClass.mesh_type  'global
        Get
            mesh_type = lmesh_type
        End Get
        Set(ByVal Value As String)
            lmesh_type = Value
        End Set
    End Property
    ''' <summary>
    ''' mesh_cover, mesh_py and mesh_layer are copied into Mesh.cover, Mesh.py and Mesh.layer.
    ''' </summary>
    <ComVisible(True)> Property mesh_layer() As Integer Implements IGDAClass.mesh_layer  'global
        Get
            mesh_layer = lmesh_layer
        End Get
        Set(ByVal Value As Integer)
            lmesh_layer = Value
        End Set
    End Property
#End Region '(section mesh)
#Region "properties for section Stud"
    ''' <summary>
    ''' The stud inputs with public setters are copied into Stud.dia, Stud.No and Stud.Use. stud_pa,
    ''' stud_pa1 and stud_pa2 read and write Stud directly.
    ''' </summary>
    <ComVisible(True)> Property stud_dia() As Single Implements IGDAClass.stud_dia  'global
        Get
            stud_dia = lstud_dia
        End Get
        Set(ByVal Value As Single)
            lstud_dia = Value
        End Set
    End Property
    ''' <summary>
    ''' stud_no is a Short, so values beyond its range fail in the COM call itself, before this
    ''' setter runs.
    ''' </summary>
    <ComVisible(True)> Property stud_no() As Short Implements IGDAClass.stud_no  'global
        Get
            stud_no = lstud_no
        End Get
        Set(ByVal Value As Short)
            lstud_no = Value
        End Set
    End Property
    <ComVisible(True)> Property stud_use() As Boolean Implements IGDAClass.stud_use  'global
        Get
            stud_use = lstud_use
        End Get
        Set(ByVal Value As Boolean)
            lstud_use = Value
        End Set
    End Property
    Property stud_pa1() As Single Implements IGDAClass.stud_pa1  'global
        Get
            stud_pa1 = Stud.pa1
        End Get
        Friend Set(ByVal Value As Single)
            Stud.pa1 = Value
        End Set
    End Property
    Property stud_pa2() As Single Implements IGDAClass.stud_pa2  'global
        Get
            stud_pa2 = Stud.pa2
        End Get
        Friend Set(ByVal Value As Single)
            Stud.pa2 = Value
        End Set
    End Property
    Property stud_pa() As Single Implements IGDAClass.stud_pa  'global
        Get
            stud_pa = Stud.pa
        End Get
        Friend Set(ByVal Value As Single)
            Stud.pa = Value
        End Set
    End Property
#End Region '(section stud)
#Region "Properties for Section L_LOAD"
    ''' <summary>
    ''' Load inputs with public setters are copied into lLoad by SetGlobalsFromProps. Those with
    ''' Friend setters, such as lLoad_dlc, read lLoad directly and carry values set by the analysis.
    ''' </summary>
    <ComVisible(True)> Property lLoad_ilo() As Single Implements IGDAClass.lLoad_ilo  'global
        Get
            lLoad_ilo = llLoad_ilo
        End Get
        Set(ByVal Value As Single)
            llLoad_ilo = Value
        End Set
    End Property
    <ComVisible(True)> Property lLoad_ilp() As Single Implements IGDAClass.lLoad_ilp  'global
        Get
            lLoad_ilp = llLoad_ilp
        End Get
        Set(ByVal Value As Single)
            llLoad_ilp = Value
        End Set
    End Property
    <ComVisible(True)> Property lLoad_scs() As Single Implements IGDAClass.lLoad_scs  'global
        Get
            lLoad_scs = llLoad_scs
        End Get
        Set(ByVal Value As Single)
            llLoad_scs = Value
        End Set
    End Property
    <ComVisible(True)> Property lLoad_sfi() As Single Implements IGDAClass.lLoad_sfi  'global
        Get
            lLoad_sfi = llLoad_sfi
        End Get
        Set(ByVal Value As Single)
            llLoad_sfi = Value
        End Set
    End Property
    <ComVisible(True)> Property lLoad_ilc() As Single Implements IGDAClass.lLoad_ilc  'global
        Get
            lLoad_ilc = lLoad.ilc
        End Get
        Set(ByVal Value As Single)
            llLoad_ilc = Value
        End Set
    End Property
    ''' <summary>
    ''' The dlc values are read from lLoad live, so they reflect the last analysis rather than any
    ''' client input.
    ''' </summary>
    Property lLoad_dlc() As Single Implements IGDAClass.lLoad_dlc  'global
        Get
            lLoad_dlc = lLoad.dlc
        End Get
        Friend Set(ByVal Value As Single)
            lLoad.dlc = Value
        End Set
    End Property
    Property lLoad_dlcp() As Single Implements IGDAClass.lLoad_dlcp  'global
        Get
            lLoad_dlcp = lLoad.dlcp
        End Get
        Friend Set(ByVal Value As Single)
            lLoad.dlcp = Value
        End Set
    End Property
    Property lLoad_dlcD() As Single Implements IGDAClass.lLoad_dlcD  'global
        Get
            lLoad_dlcD = lLoad.dlcD
        End Get
        Friend Set(ByVal Value As Single)
            lLoad.dlcD = Value
        End Set
    End Property
    Property lLoad_dlcW() As Single Implements IGDAClass.lLoad_dlcW  'global
        Get
            lLoad_dlcW = lLoad.dlcW
        End Get
        Friend Set(ByVal Value As Single)
            lLoad.dlcW = Value
        End Set
    End Property
    Property lLoad_dld() As Single Implements IGDAClass.lLoad_dld  'global
        Get
            lLoad_dld = lLoad.dld
        End Get
        Friend Set(ByVal Value As Single)
            lLoad.dld = Value
        End Set
    End Property
    ''' <summary>
    ''' NFL and the cdL, idL, tdL groups, with their A and nP variants, are copied into the lLoad
    ''' fields of the same names.
    ''' </summary>
    <ComVisible(True)> Property lLoad_NFL() As Single Implements IGDAClass.lLoad_NFL  'global
        Get
            lLoad_NFL = llLoad_NFL
        End Get
        Set(ByVal Value As Single)
            llLoad_NFL = Value
        End Set
    End Property
    <ComVisible(True)> Property lLoad_cdL() As Single Implements IGDAClass.lLoad_cdL  'global
        Get
            lLoad_cdL = llLoad_cdL
        End Get
        Set(ByVal Value As Single)
            llLoad_cdL = Value
        End Set
    End Property
    <ComVisible(True)> Property lLoad_idL() As Single Implements IGDAClass.lLoad_idL  'global
        Get
            lLoad_idL = llLoad_idL
        End Get
        Set(ByVal Value As Single)
            llLoad_idL = Value
        End Set
    End Property
    <ComVisible(True)> Property lLoad_tdL() As Single Implements IGDAClass.lLoad_tdL  'global
        Get
            lLoad_tdL = llLoad_tdL
        End Get
        Set(ByVal Value As Single)
            llLoad_tdL = Value
        End Set
    End Property
    <ComVisible(True)> Property lLoad_cdLA() As Single Implements IGDAClass.lLoad_cdLA  'global
        Get
            lLoad_cdLA = llLoad_cdLA
        End Get
        Set(ByVal Value As Single)
            llLoad_cdLA = Value
        End Set
    End Property
    <ComVisible(True)> Property lLoad_idLA() As Single Implements IGDAClass.lLoad_idLA  'global
        Get
            lLoad_idLA = llLoad_idLA
        End Get
        Set(ByVal Value As Single)
            llLoad_idLA = Value
        End Set
    End Property
    <ComVisible(True)> Property lLoad_tdLA() As Single Implements IGDAClass.lLoad_tdLA  'global
        Get
            lLoad_tdLA = llLoad_tdLA
        End Get
        Set(ByVal Value As Single)
            llLoad_tdLA = Value
        End Set
    End Property
    Property lLoad_ssd() As Single Implements IGDAClass.lLoad_ssd  'global
        Get
            lLoad_ssd = lLoad.ssd
        End Get
        Friend Set(ByVal Value As Single)
            lLoad.ssd = Value
        End Set
    End Property
    Property lLoad_reinft() As Single Implements IGDAClass.lLoad_reinft  'global
        Get
            lLoad_reinft = lLoad.reinft
        End Get
        Friend Set(ByVal Value As Single)
            lLoad.reinft = Value
        End Set
    End Property
    ''' <summary>
    ''' Fire_ilo and Fire_ilp read and write Fire.ilo and Fire.ilp, which are separate from the
    ''' lLoad_ilo and lLoad_ilp inputs.
    ''' </summary>
    Property Fire_ilo() As Single Implements IGDAClass.Fire_ilo  'global
        Get
            Fire_ilo = Fire.ilo
        End Get
        Friend Set(ByVal Value As Single)
            Fire.ilo = Value
        End Set
    End Property
    Property Fire_ilp() As Single Implements IGDAClass.Fire_ilp  'global
        Get
            Fire_ilp = Fire.ilp
        End Get
        Friend Set(ByVal Value As Single)
            Fire.ilp = Value
        End Set
    End Property
    <ComVisible(True)> Property lLoad_cdLnP() As Single Implements IGDAClass.lLoad_cdLnP  'global
        Get
            lLoad_cdLnP = llLoad_cdLnP
        End Get
        Set(ByVal Value As Single)
            llLoad_cdLnP = Value
        End Set
    End Property
    <ComVisible(True)> Property lLoad_cdLAnP() As Single Implements IGDAClass.lLoad_cdLAnP  'global
        Get
            lLoad_cdLAnP = llLoad_cdLAnP
        End Get
        Set(ByVal Value As Single)
            llLoad_cdLAnP = Value
        End Set
    End Property
    ''' <summary>
    ''' The crit values are read from lLoad directly, with Friend setters, like the other
    ''' analysis-filled load fields.
    ''' </summary>
    Property lLoad_cdLnPcrit() As Single Implements IGDAClass.lLoad_cdLnPcrit  'global
        Get
            lLoad_cdLnPcrit = lLoad.cdLnPcrit
        End Get
        Friend Set(ByVal Value As Single)
            lLoad.cdLnPcrit = Value
        End Set
    End Property
    Property lLoad_cdLPcrit() As Single Implements IGDAClass.lLoad_cdLPcrit  'global
        Get
            lLoad_cdLPcrit = lLoad.cdLPcrit
        End Get
        Friend Set(ByVal Value As Single)
            lLoad.cdLPcrit = Value
        End Set
    End Property
#End Region
#Region "psf Properties"
    ''' <summary>
    ''' The psf values are copied into UKpsf.dead, Fire, live and sdead on every
    ''' SetGlobalsFromProps. The Eurocode and ANZ factor sets are copied too, whatever the design
    ''' code.
    ''' </summary>
    <ComVisible(True)> Property psf_dead() As Single Implements IGDAClass.psf_dead  'global
        Get
            psf_dead = lpsf_dead
        End Get
        Set(ByVal Value As Single)
            lpsf_dead = Value
        End Set
    End Property
    <ComVisible(True)> Property psf_FIRE() As Single Implements IGDAClass.psf_FIRE  'global
        Get
            psf_FIRE = lpsf_FIRE
        End Get
        Set(ByVal Value As Single)
            lpsf_FIRE = Value
        End Set
    End Property
    <ComVisible(True)> Property psf_live() As Single Implements IGDAClass.psf_live
        Get
            psf_live = lpsf_live
        End Get
        Set(ByVal Value As Single)
            lpsf_live = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter reads lLoad.ild, while the setter writes llLoad_ild. The two agree only after
    ''' SetGlobalsFromProps has copied the field.
    ''' </summary>
    <ComVisible(True)> Property lLoad_ild() As Single Implements IGDAClass.lLoad_ild
        Get
            lLoad_ild = lLoad.ild
        End Get
        Set(ByVal Value As Single)
            llLoad_ild = Value
        End Set
    End Property
    <ComVisible(True)> Property psf_sdead() As Single Implements IGDAClass.psf_sdead  'global
        Get
            psf_sdead = lpsf_sdead
        End Get
        Set(ByVal Value As Single)
            lpsf_sdead = Value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Eurocode factors are copied into Europsf under shorter names: gamma_G to gamg, gamma_Q to
    ''' gamq, gamma_M0 to gamm0, gamma_M1 to gamm1, gamma_C to gamc and gamma_S to gams. gamma_VS,
    ''' xi and the psi values keep their names.
    ''' </summary>
    <ComVisible(True)> Property Europsf_gamma_G() As Single Implements IGDAClass.Europsf_gamma_G
        Get
            Europsf_gamma_G = lEuropsf_gamma_G
        End Get
        Set(ByVal Value As Single)
            lEuropsf_gamma_G = Value
        End Set
    End Property
    <ComVisible(True)> Property Europsf_gamma_Q() As Single Implements IGDAClass.Europsf_gamma_Q
        Get
            Europsf_gamma_Q = lEuropsf_gamma_Q
        End Get
        Set(ByVal Value As Single)
            lEuropsf_gamma_Q = Value
        End Set
    End Property
    <ComVisible(True)> Property Europsf_gamma_M0() As Single Implements IGDAClass.Europsf_gamma_M0
        Get
            Europsf_gamma_M0 = lEuropsf_gamma_M0
        End Get
        Set(ByVal Value As Single)
            lEuropsf_gamma_M0 = Value
        End Set
    End Property
    <ComVisible(True)> Property Europsf_gamma_M1() As Single Implements IGDAClass.Europsf_gamma_M1
        Get
            Europsf_gamma_M1 = lEuropsf_gamma_M1
        End Get
        Set(ByVal Value As Single)
            lEuropsf_gamma_M1 = Value
        End Set
    End Property
    <ComVisible(True)> Property Europsf_gamma_C() As Single Implements IGDAClass.Europsf_gamma_C
        Get
            Europsf_gamma_C = lEuropsf_gamma_C
        End Get
        Set(ByVal Value As Single)
            lEuropsf_gamma_C = Value
        End Set
    End Property
    <ComVisible(True)> Property Europsf_gamma_S() As Single Implements IGDAClass.Europsf_gamma_S
        Get
            Europsf_gamma_S = lEuropsf_gamma_S
        End Get
        Set(ByVal Value As Single)
            lEuropsf_gamma_S = Value
        End Set
    End Property
    <ComVisible(True)> Property Europsf_gamma_VS() As Single Implements IGDAClass.Europsf_gamma_VS
        Get
            Europsf_gamma_VS = lEuropsf_gamma_VS
        End Get
        Set(ByVal Value As Single)
            lEuropsf_gamma_VS = Value
        End Set
    End Property

    <ComVisible(True)> Property Europsf_xi() As Single Implements IGDAClass.Europsf_xi
        Get
            Europsf_xi = lEuropsf_xi
        End Get
        Set(ByVal Value As Single)
            lEuropsf_xi = Value
        End Set
    End Property
    <ComVisible(True)> Property Europsf_psi0() As Single Implements IGDAClass.Europsf_psi0
        Get
            Europsf_psi0 = lEuropsf_psi0
        End Get
        Set(ByVal Value As Single)
            lEuropsf_psi0 = Value
        End Set
    End Property
    <ComVisible(True)> Property Europsf_psi1() As Single Implements IGDAClass.Europsf_psi1
        Get
            Europsf_psi1 = lEuropsf_psi1
        End Get
        Set(ByVal Value As Single)
            lEuropsf_psi1 = Value
        End Set
    End Property
    <ComVisible(True)> Property Europsf_psi2() As Single Implements IGDAClass.Europsf_psi2
        Get
            Europsf_psi2 = lEuropsf_psi2
        End Get
        Set(ByVal Value As Single)
            lEuropsf_psi2 = Value
        End Set
    End Property

#Region "ANZ psf Properties"

    ''' <summary>
    ''' The four phi factors are copied into ANZsf under the same suffixes.
    ''' </summary>
    <ComVisible(True)> Property ANZsf_phi_v() As Single Implements IGDAClass.ANZsf_phi_v  'global
        Get
            ANZsf_phi_v = lANZsf_phi_v
        End Get
        Set(ByVal Value As Single)
            lANZsf_phi_v = Value
        End Set
    End Property
    <ComVisible(True)> Property ANZsf_phi_cs() As Single Implements IGDAClass.ANZsf_phi_cs  'global
        Get
            ANZsf_phi_cs = lANZsf_phi_cs
        End Get
        Set(ByVal Value As Single)
            lANZsf_phi_cs = Value
        End Set
    End Property
    <ComVisible(True)> Property ANZsf_phi_sr() As Single Implements IGDAClass.ANZsf_phi_sr  'global
        Get
            ANZsf_phi_sr = lANZsf_phi_sr
        End Get
        Set(ByVal Value As Single)
            lANZsf_phi_sr = Value
        End Set
    End Property
    <ComVisible(True)> Property ANZsf_phi_ls() As Single Implements IGDAClass.ANZsf_phi_ls  'global
        Get
            ANZsf_phi_ls = lANZsf_phi_ls
        End Get
        Set(ByVal Value As Single)
            lANZsf_phi_ls = Value
        End Set
    End Property

#End Region '((ANZ section psf))
    ''' <summary>
    ''' Every ufs_ property reads and writes a field of modGLB.ufs through a Friend setter, so COM
    ''' clients see them as read-only results of the last run.
    ''' </summary>
    Property ufs_cs() As Single Implements IGDAClass.ufs_cs  'global
        Get
            ufs_cs = modGLB.ufs.cs
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.cs = Value
        End Set
    End Property
    Property ufs_ns() As Single Implements IGDAClass.ufs_ns  'global
        Get
            ufs_ns = modGLB.ufs.ns
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.ns = Value
        End Set
    End Property
    Property ufs_def() As Single Implements IGDAClass.ufs_def  'global
        Get
            ufs_def = modGLB.ufs.def
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.def = Value
        End Set
    End Property
    Property ufs_Fire() As Single Implements IGDAClass.ufs_Fire  'global
        Get
            ufs_Fire = modGLB.ufs.Fire
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.Fire = Value
        End Set
    End Property
    Property ufs_MAX() As Single Implements IGDAClass.ufs_MAX  'global
        Get
            ufs_MAX = modGLB.ufs.MAX
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.MAX = Value
        End Set
    End Property
    Property ufs_aa() As Single Implements IGDAClass.ufs_aa  'global
        Get
            ufs_aa = modGLB.ufs.aa
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.aa = Value
        End Set
    End Property
    Property ufs_ccEnd() As Single Implements IGDAClass.ufs_ccEnd  'global
        Get
            ufs_ccEnd = modGLB.ufs.ccEnd
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.ccEnd = Value
        End Set
    End Property
    Property ufs_aaP() As Single Implements IGDAClass.ufs_aaP  'global
        Get
            ufs_aaP = modGLB.ufs.aaP
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.aaP = Value
        End Set
    End Property
    Property ufs_aaN() As Single Implements IGDAClass.ufs_aaN  'global
        Get
            ufs_aaN = modGLB.ufs.aaN
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.aaN = Value
        End Set
    End Property
    Property ufs_aaNResidual() As Single Implements IGDAClass.ufs_aaNResidual  'Ibeam
        Get
            ufs_aaNResidual = modGLB.ufs.aaNResidual
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.aaNResidual = Value
        End Set
    End Property
    Property ufs_bb() As Single Implements IGDAClass.ufs_bb  'global
        Get
            ufs_bb = modGLB.ufs.bb
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.bb = Value
        End Set
    End Property
    Property ufs_cc() As Single Implements IGDAClass.ufs_cc  'global
        Get
            ufs_cc = modGLB.ufs.cc
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.cc = Value
        End Set
    End Property
    Property ufs_dd() As Single Implements IGDAClass.ufs_dd  'global conEff
        Get
            ufs_dd = modGLB.ufs.dd
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.dd = Value
        End Set
    End Property
    Property ufs_dd1() As Single Implements IGDAClass.ufs_dd1 'global
        Get
            ufs_dd1 = modGLB.ufs.dd1
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.dd1 = Value
        End Set
    End Property
    Property ufs_dd2() As Single Implements IGDAClass.ufs_dd2  'global
        Get
            ufs_dd2 = modGLB.ufs.dd2
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.dd2 = Value
        End Set
    End Property
    Property ufs_ee() As Single Implements IGDAClass.ufs_ee  'global
        Get
            ufs_ee = modGLB.ufs.ee
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.ee = Value
        End Set
    End Property
    Property ufs_ee1() As Single Implements IGDAClass.ufs_ee1  'global
        Get
            ufs_ee1 = modGLB.ufs.ee1
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.ee1 = Value
        End Set
    End Property
    Property ufs_ee2() As Single Implements IGDAClass.ufs_ee2  'global
        Get
            ufs_ee2 = modGLB.ufs.ee2
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.ee2 = Value
        End Set
    End Property
    Property ufs_ff() As Single Implements IGDAClass.ufs_ff  'global
        Get
            ufs_ff = modGLB.ufs.ff
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.ff = Value
        End Set
    End Property
    Property ufs_gg() As Single Implements IGDAClass.ufs_gg  'global
        Get
            ufs_gg = modGLB.ufs.gg
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.gg = Value
        End Set
    End Property
    Property ufs_hh() As Single Implements IGDAClass.ufs_hh  'global
        Get
            ufs_hh = modGLB.ufs.hh
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.hh = Value
        End Set
    End Property
    Property ufs_ii() As Single Implements IGDAClass.ufs_ii  'global
        Get
            ufs_ii = modGLB.ufs.ii
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.ii = Value
        End Set
    End Property
    Property ufs_i2() As Single Implements IGDAClass.ufs_i2  'global
        Get
            ufs_i2 = modGLB.ufs.i2
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.i2 = Value
        End Set
    End Property
    Property ufs_i21() As Single Implements IGDAClass.ufs_i21  'global
        Get
            ufs_i21 = modGLB.ufs.i21
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.i21 = Value
        End Set
    End Property
    Property ufs_i22() As Single Implements IGDAClass.ufs_i22  'global
        Get
            ufs_i22 = modGLB.ufs.i22
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.i22 = Value
        End Set
    End Property
    Property ufs_jj() As Single Implements IGDAClass.ufs_jj  'global
        Get
            ufs_jj = modGLB.ufs.jj
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.jj = Value
        End Set
    End Property
    Property ufs_kk() As Single Implements IGDAClass.ufs_kk  'global
        Get
            ufs_kk = modGLB.ufs.kk
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.kk = Value
        End Set
    End Property
    Property ufs_ll() As Single Implements IGDAClass.ufs_ll  'global
        Get
            ufs_ll = modGLB.ufs.ll
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.ll = Value
        End Set
    End Property
    Property ufs_mm() As Single Implements IGDAClass.ufs_mm  'global
        Get
            ufs_mm = modGLB.ufs.mm
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.mm = Value
        End Set
    End Property
    Property ufs_nn() As Single Implements IGDAClass.ufs_nn  'global
        Get
            ufs_nn = modGLB.ufs.nn
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.nn = Value
        End Set
    End Property
    Property ufs_oo() As Single Implements IGDAClass.ufs_oo  'global
        Get
            ufs_oo = modGLB.ufs.oo
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.oo = Value
        End Set
    End Property
    Property ufs_pp() As Single Implements IGDAClass.ufs_pp  'global
        Get
            ufs_pp = modGLB.ufs.pp
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.pp = Value
        End Set
    End Property
    Property ufs_pl() As Single Implements IGDAClass.ufs_pl  'global
        Get
            ufs_pl = modGLB.ufs.pl
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.pl = Value
        End Set
    End Property
    Property ufs_R_Case1() As Single Implements IGDAClass.ufs_R_Case1  'global
        Get
            ufs_R_Case1 = modGLB.ufs.R_Case1
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.R_Case1 = Value
        End Set
    End Property
    ''' <summary>
    ''' R_Case1 and R_Case2 sit in modGLB.ufs beside the other factors and are overwritten by each
    ''' analysis that sets them.
    ''' </summary>
    Property ufs_R_Case2() As Single Implements IGDAClass.ufs_R_Case2  'global T D
        Get
            ufs_R_Case2 = modGLB.ufs.R_Case2
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.R_Case2 = Value
        End Set
    End Property
#Region "NS results variables"

    ''' <summary>
    ''' The ns_ properties likewise expose modGLB.NS fields, read-only to COM clients. CalcGraphics
    ''' reads several of the same fields, such as Va, def, defA and defpr.
    ''' </summary>
    Property ns_udlT() As Single Implements IGDAClass.ns_udlT  'global
        Get
            ns_udlT = modGLB.NS.udlT
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.udlT = Value
        End Set
    End Property
    Property ns_MrP() As Single Implements IGDAClass.ns_MrP  'global
        Get
            ns_MrP = modGLB.NS.MrP
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.MrP = Value
        End Set
    End Property
    Property ns_Vr() As Single Implements IGDAClass.ns_Vr  'global for punch and vertical shear calculations
        Get
            ns_Vr = modGLB.NS.Vr
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.Vr = Value
        End Set
    End Property
    Property ns_VS() As Single Implements IGDAClass.ns_VS  'global
        Get
            ns_VS = modGLB.NS.VS
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.VS = Value
        End Set
    End Property
    Property ns_def() As Single Implements IGDAClass.ns_def  'global
        Get
            ns_def = modGLB.NS.def
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.def = Value
        End Set
    End Property

    ''' <summary>
    ''' defA and defD are read from modGLB.NS together with def. The BS5950 no-load diagram sums def
    ''' and defA with defpr.
    ''' </summary>
    Property ns_defA() As Single Implements IGDAClass.ns_defA
        Get
            ns_defA = modGLB.NS.defA
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.defA = Value
        End Set
    End Property

    Property ns_defD() As Single Implements IGDAClass.ns_defD
        Get
            ns_defD = modGLB.NS.defD
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.defD = Value
        End Set
    End Property

    Property ns_V_deck() As Single Implements IGDAClass.ns_V_deck  'global
        Get
            ns_V_deck = modGLB.NS.V_deck
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.V_deck = Value
        End Set
    End Property
    Property ns_V_bar() As Single Implements IGDAClass.ns_V_bar  'global
        Get
            ns_V_bar = modGLB.NS.V_bar
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.V_bar = Value
        End Set
    End Property
    Property ns_M_bar() As Single Implements IGDAClass.ns_M_bar  'global
        Get
            ns_M_bar = modGLB.NS.M_bar
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.M_bar = Value
        End Set
    End Property
    Property ns_V_stud() As Single Implements IGDAClass.ns_V_stud  'global
        Get
            ns_V_stud = modGLB.NS.V_stud
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.V_stud = Value
        End Set
    End Property
    Property ns_vc() As Single Implements IGDAClass.ns_vc  'global
        Get
            ns_vc = modGLB.NS.vc
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.vc = Value
        End Set
    End Property
    Property ns_v() As Single Implements IGDAClass.ns_v  'global
        Get
            ns_v = modGLB.NS.v
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.v = Value
        End Set
    End Property
    Property ns_VRc() As Single Implements IGDAClass.ns_VRc  'global
        Get
            ns_VRc = modGLB.NS.VRc
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.VRc = Value
        End Set
    End Property
    Property ns_VRp() As Single Implements IGDAClass.ns_VRp  'global
        Get
            ns_VRp = modGLB.NS.VRp
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.VRp = Value
        End Set
    End Property
    Property ns_tauRD() As Single Implements IGDAClass.ns_tauRD  'global
        Get
            ns_tauRD = modGLB.NS.tauRD
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.tauRD = Value
        End Set
    End Property
    Property ns_kv() As Single Implements IGDAClass.ns_kv  'global
        Get
            ns_kv = modGLB.NS.kv
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.kv = Value
        End Set
    End Property
    Property ns_eta() As Single Implements IGDAClass.ns_eta  'global
        Get
            ns_eta = modGLB.NS.eta
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.eta = Value
        End Set
    End Property
    Property ns_defP() As Single Implements IGDAClass.ns_defP  'global
        Get
            ns_defP = modGLB.NS.defP
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.defP = Value
        End Set
    End Property
    ''' <summary>
    ''' NS.defpr scales the shape term D1 in the BS5950 branch of CalcGraphics.
    ''' </summary>
    Property ns_defpr() As Single Implements IGDAClass.ns_defpr  'Ibeam
        Get
            ns_defpr = modGLB.NS.defpr
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.defpr = Value
        End Set
    End Property
    Property ns_Vpr() As Single Implements IGDAClass.ns_Vpr  'Ibeam
        Get
            ns_Vpr = modGLB.NS.Vpr
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.Vpr = Value
        End Set
    End Property
    Property ns_Man() As Single Implements IGDAClass.ns_Man  'global
        Get
            ns_Man = modGLB.NS.Man
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.Man = Value
        End Set
    End Property
    ''' <summary>
    ''' NS.Map, and NS.Va further down, are compared with NS.Map2_EC and NS.Va2_EC in CalcGraphics
    ''' to choose which ULS result set is sampled.
    ''' </summary>
    Property ns_Map() As Single Implements IGDAClass.ns_Map  'global
        Get
            ns_Map = modGLB.NS.Map
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.Map = Value
        End Set
    End Property
    Property ns_Va() As Single Implements IGDAClass.ns_Va  'global
        Get
            ns_Va = modGLB.NS.Va
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.Va = Value
        End Set
    End Property
    Property ns_Vas() As Single Implements IGDAClass.ns_Vas  'global
        Get
            ns_Vas = modGLB.NS.Vas
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.Vas = Value
        End Set
    End Property
    Property ns_Av() As Single Implements IGDAClass.ns_Av  'global
        Get
            ns_Av = modGLB.NS.Av
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.Av = Value
        End Set
    End Property
    Property ns_Lv() As Single Implements IGDAClass.ns_Lv  'global
        Get
            ns_Lv = modGLB.NS.Lv
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.Lv = Value
        End Set
    End Property
    Property ns_MposMax() As Single Implements IGDAClass.ns_MposMax  'global
        Get
            ns_MposMax = modGLB.NS.MposMax
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.MposMax = Value
        End Set
    End Property
    Property ns_DiposMax() As Single Implements IGDAClass.ns_DiposMax  'global
        Get
            ns_DiposMax = modGLB.NS.DiposMax
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.DiposMax = Value
        End Set
    End Property
    Property ns_DAposMax() As Single Implements IGDAClass.ns_DAposMax  'global
        Get
            ns_DAposMax = modGLB.NS.DAposMax
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.DAposMax = Value
        End Set
    End Property
    Property ns_DDposMax() As Single Implements IGDAClass.ns_DDposMax  'global
        Get
            ns_DDposMax = modGLB.NS.DDposMax
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.DDposMax = Value
        End Set
    End Property

    ''' <summary>
    ''' Read from the longitudinal shear result object and converted to Single with CSng.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property NS_P_pbRd() As Single Implements IGDAClass.NS_P_pbRd
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Longitudinal_shear.P_pbRd)
        End Get
    End Property
#End Region '(vars of ns results)
#Region "CS Variables"
    ''' <summary>
    ''' The cs_ properties expose modGLB.CS fields, and most have Friend setters. cs_PwEnd,
    ''' cs_sigma_sag_sls and cs_sigma_hog_sls can be written by clients straight into modGLB.CS.
    ''' cs_VS is a stored input copied into CS.VS.
    ''' </summary>
    Property cs_udlT() As Single Implements IGDAClass.cs_udlT  'global
        Get
            cs_udlT = modGLB.CS.udlT
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.udlT = Value
        End Set
    End Property
    Property cs_MrN() As Single Implements IGDAClass.cs_MrN  'global cs only
        Get
            cs_MrN = modGLB.CS.MrN
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.MrN = Value
        End Set
    End Property
    Property cs_MrP() As Single Implements IGDAClass.cs_MrP  'global
        Get
            cs_MrP = modGLB.CS.MrP
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.MrP = Value
        End Set
    End Property
    Property cs_Vr() As Single Implements IGDAClass.cs_Vr  'global
        Get
            cs_Vr = modGLB.CS.Vr
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.Vr = Value
        End Set
    End Property
    Property cs_Vrv() As Single Implements IGDAClass.cs_Vrv  'global
        Get
            cs_Vrv = modGLB.CS.Vrv
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.Vrv = Value
        End Set
    End Property
    Property cs_Vrb() As Single Implements IGDAClass.cs_Vrb  'global
        Get
            cs_Vrb = modGLB.CS.Vrb
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.Vrb = Value
        End Set
    End Property
    ''' <summary>
    ''' Held in lCS_VS until SetGlobalsFromProps writes CS.VS, so the getter returns the client's
    ''' value, not the one used in analysis.
    ''' </summary>
    <ComVisible(True)> Property cs_VS() As Single Implements IGDAClass.cs_VS  'global
        Get
            cs_VS = lCS_VS
        End Get
        Set(ByVal Value As Single)
            lCS_VS = Value
        End Set
    End Property
    Property cs_Pw() As Single Implements IGDAClass.cs_Pw  'global
        Get
            cs_Pw = modGLB.CS.Pw
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.Pw = Value
        End Set
    End Property
    ''' <summary>
    ''' Writes modGLB.CS.PwEnd directly, so the value takes effect without a copy step.
    ''' </summary>
    <ComVisible(True)> Property cs_PwEnd() As Single Implements IGDAClass.cs_PwEnd  'global
        Get
            cs_PwEnd = modGLB.CS.PwEnd
        End Get
        Set(ByVal Value As Single)
            modGLB.CS.PwEnd = Value
        End Set
    End Property
    ''' <summary>
    ''' cs_pdist is a Short in modGLB.CS.
    ''' </summary>
    Property cs_pdist() As Short Implements IGDAClass.cs_pdist  'global cs only but initiated in vba modules
        Get
            cs_pdist = modGLB.CS.pdist
        End Get
        Friend Set(ByVal Value As Short)
            modGLB.CS.pdist = Value
        End Set
    End Property
    Property cs_def() As Single Implements IGDAClass.cs_def  'global
        Get
            cs_def = modGLB.CS.def
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.def = Value
        End Set
    End Property

    Property cs_def1() As Single Implements IGDAClass.cs_def1  'global
        Get
            cs_def1 = modGLB.CS.def1
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.def1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only value taken from lLoad.dlc_SuperPonding as the analysis left it.
    ''' </summary>
    <ComVisible(True)> ReadOnly Property lLoad_dlcSuperPonding() As Single Implements IGDAClass.lLoad_dlcSuperPonding
        Get
            Return lLoad.dlc_SuperPonding
        End Get
    End Property

    Property cs_defP() As Single Implements IGDAClass.cs_defP  'global
        Get
            cs_defP = modGLB.CS.defP
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.defP = Value
        End Set
    End Property
    Property cs_Vpr() As Single Implements IGDAClass.cs_Vpr  'global
        Get
            cs_Vpr = modGLB.CS.Vpr
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.Vpr = Value
        End Set
    End Property
    Property cs_pv() As Single Implements IGDAClass.cs_pv  'cs global
        Get
            cs_pv = modGLB.CS.pv_Renamed
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.pv_Renamed = Value
        End Set
    End Property
    Property cs_pb() As Single Implements IGDAClass.cs_pb  'global
        Get
            cs_pb = modGLB.CS.pb
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.pb = Value
        End Set
    End Property
    Property cs_Man() As Single Implements IGDAClass.cs_Man  'global cs only but initiated in vba modules
        Get
            cs_Man = modGLB.CS.Man
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.Man = Value
        End Set
    End Property
    Property cs_ManPlastic() As Single Implements IGDAClass.cs_ManPlastic  'global cs only but initiated in vba modules
        Get
            cs_ManPlastic = modGLB.CS.ManPlastic
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.ManPlastic = Value
        End Set
    End Property
    Property cs_MapPlastic() As Single Implements IGDAClass.cs_MapPlastic  'global cs only but initiated in vba modules
        Get
            cs_MapPlastic = modGLB.CS.MapPlastic
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.MapPlastic = Value
        End Set
    End Property
    Property cs_RaMaxEndReac() As Single Implements IGDAClass.cs_RaMaxEndReac  'global cs only
        Get
            cs_RaMaxEndReac = modGLB.CS.RaMaxEndReac
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.RaMaxEndReac = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared Private, so it is reachable only through the IGDAClass interface it implements; its
    ''' setter, unlike most cs_ setters, is not Friend.
    ''' </summary>
    <ComVisible(True)> Private Property cs_RaMaxEndReacplastic() As Single Implements IGDAClass.cs_RaMaxEndReacplastic  'global cs only
        Get
            cs_RaMaxEndReacplastic = modGLB.CS.RaMaxEndReacPlastic
        End Get
        Set(ByVal Value As Single)
            modGLB.CS.RaMaxEndReacPlastic = Value
        End Set
    End Property
    ''' <summary>
    ''' SetGlobalsFromProps assigns this property back to CS.plastic_hinge_at_support, the same
    ''' field its getter reads, so the value carries over unchanged.
    ''' </summary>
    Property cs_plastic_hinge_at_support() As Boolean Implements IGDAClass.cs_plastic_hinge_at_support  'cs global
        Get
            cs_plastic_hinge_at_support = modGLB.CS.plastic_hinge_at_support
        End Get
        Friend Set(ByVal Value As Boolean)
            modGLB.CS.plastic_hinge_at_support = Value
        End Set
    End Property
    Property cs_MrN_Case1() As Single Implements IGDAClass.cs_MrN_Case1  'cs only but initiated in vba modules
        Get
            cs_MrN_Case1 = modGLB.CS.MrN_Case1
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.MrN_Case1 = Value
        End Set
    End Property
    Property cs_MrN_Case2() As Single Implements IGDAClass.cs_MrN_Case2  'cs only but initiated in vba modules
        Get
            cs_MrN_Case2 = modGLB.CS.MrN_Case2
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.MrN_Case2 = Value
        End Set
    End Property
    Property cs_Map() As Single Implements IGDAClass.cs_Map  'global cs only but initiated in vba modules
        Get
            cs_Map = modGLB.CS.Map
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.Map = Value
        End Set
    End Property
    Property cs_MaPn() As Single Implements IGDAClass.cs_MaPn  'cs only but initiated in vba modules
        Get
            cs_MaPn = modGLB.CS.MaPn
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.MaPn = Value
        End Set
    End Property
    Property cs_Va() As Single Implements IGDAClass.cs_Va  'global
        Get
            cs_Va = modGLB.CS.Va
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.Va = Value
        End Set
    End Property
    Property cs_RLM() As Single Implements IGDAClass.cs_RLM  'global
        Get
            cs_RLM = modGLB.CS.RLM
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.RLM = Value
        End Set
    End Property
    Property cs_RLP() As Single Implements IGDAClass.cs_RLP  'global
        Get
            cs_RLP = modGLB.CS.RLP
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.RLP = Value
        End Set
    End Property
    Property cs_VaM() As Single Implements IGDAClass.cs_VaM  'global
        Get
            cs_VaM = modGLB.CS.VaM
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.VaM = Value
        End Set
    End Property
    Property cs_xmP() As Single Implements IGDAClass.cs_xmP  'global
        Get
            cs_xmP = modGLB.CS.xmP
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.xmP = Value
        End Set
    End Property
    Property cs_RcUP() As Single Implements IGDAClass.cs_RcUP  'global
        Get
            cs_RcUP = modGLB.CS.RcUP
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.RcUP = Value
        End Set
    End Property
    Property cs_ManW() As Single Implements IGDAClass.cs_ManW  'global
        Get
            cs_ManW = modGLB.CS.ManW
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.ManW = Value
        End Set
    End Property
    ''' <summary>
    ''' CS.VaW is halved by Va3 when there is more than one span.
    ''' </summary>
    Property cs_VaW() As Single Implements IGDAClass.cs_VaW  'global
        Get
            cs_VaW = modGLB.CS.VaW
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.VaW = Value
        End Set
    End Property
    Property CS_VaMW() As Single Implements IGDAClass.CS_VaMW  'cs only but initiated in vba modules
        Get
            CS_VaMW = modGLB.CS.VaMW
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.VaMW = Value
        End Set
    End Property
    Property cs_VaWMaxReac() As Single Implements IGDAClass.cs_VaWMaxReac  'cs only but initiated in vba modules
        Get
            cs_VaWMaxReac = modGLB.CS.VaWMaxReac
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.VaWMaxReac = Value
        End Set
    End Property
    Property cs_ManWMaxReac() As Single Implements IGDAClass.cs_ManWMaxReac  'cs only but initiated in vba modules
        Get
            cs_ManWMaxReac = modGLB.CS.ManWMaxReac
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.ManWMaxReac = Value
        End Set
    End Property
    Property cs_VaMWMaxReac() As Single Implements IGDAClass.cs_VaMWMaxReac  'cs only but initiated in vba modules
        Get
            cs_VaMWMaxReac = modGLB.CS.VaMWMaxReac
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.VaMWMaxReac = Value
        End Set
    End Property
    Property cs_VaMMaxOverallShear() As Single Implements IGDAClass.cs_VaMMaxOverallShear  'cs only but initiated in vba modules
        Get
            cs_VaMMaxOverallShear = modGLB.CS.VaMMaxOverallShear
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.VaMMaxOverallShear = Value
        End Set
    End Property
    Property cs_VAMWMaxIntermShear() As Single Implements IGDAClass.cs_VAMWMaxIntermShear  'cs only but initiated in vba modules
        Get
            cs_VAMWMaxIntermShear = modGLB.CS.VAMWMaxIntermShear
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.VAMWMaxIntermShear = Value
        End Set
    End Property
    Property cs_ManWMaxIntermShear() As Single Implements IGDAClass.cs_ManWMaxIntermShear  'cs only but initiated in vba modules
        Get
            cs_ManWMaxIntermShear = modGLB.CS.ManWMaxIntermShear
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.ManWMaxIntermShear = Value
        End Set
    End Property
    Property cs_ManSLS() As Single Implements IGDAClass.cs_ManSLS  'cs only but initiated in vba modules
        Get
            cs_ManSLS = modGLB.CS.ManSLS
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.ManSLS = Value
        End Set
    End Property
    Property cs_VaSLSMaxHog() As Single Implements IGDAClass.cs_VaSLSMaxHog  'cs only but initiated in vba modules
        Get
            cs_VaSLSMaxHog = modGLB.CS.VaSLSMaxHog
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.VaSLSMaxHog = Value
        End Set
    End Property
    Property cs_VaSLS() As Single Implements IGDAClass.cs_VaSLS  ' cs only but initiated in vba modules
        Get
            cs_VaSLS = modGLB.CS.VaSLS
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.VaSLS = Value
        End Set
    End Property
    Property cs_ManSLSMaxReact() As Single Implements IGDAClass.cs_ManSLSMaxReact  'cs only but initiated in vba modules
        Get
            cs_ManSLSMaxReact = modGLB.CS.ManSLSMaxReact
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.CS.ManSLSMaxReact = Value
        End Set
    End Property

    ''' <summary>
    ''' The sigma values in modGLB.CS are public read-write, while the matching ufs_ sigma values
    ''' below have Friend setters.
    ''' </summary>
    <ComVisible(True)> Property cs_sigma_sag_sls() As Single Implements IGDAClass.cs_sigma_sag_sls
        Get
            cs_sigma_sag_sls = modGLB.CS.sigma_sag_sls
        End Get
        Set(ByVal Value As Single)
            modGLB.CS.sigma_sag_sls = Value
        End Set
    End Property

    <ComVisible(True)> Property cs_sigma_hog_sls() As Single Implements IGDAClass.cs_sigma_hog_sls
        Get
            cs_sigma_hog_sls = modGLB.CS.sigma_hog_sls
        End Get
        Set(ByVal Value As Single)
            modGLB.CS.sigma_hog_sls = Value
        End Set
    End Property

    Property ufs_sls_sigma_hog() As Single Implements IGDAClass.ufs_sls_sigma_hog  'global
        Get
            ufs_sls_sigma_hog = modGLB.ufs.sls_sigma_hog
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.sls_sigma_hog = Value
        End Set
    End Property

    Property ufs_sls_sigma_sag() As Single Implements IGDAClass.ufs_sls_sigma_sag  'global
        Get
            ufs_sls_sigma_sag = modGLB.ufs.sls_sigma_sag
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.ufs.sls_sigma_sag = Value
        End Set
    End Property
#End Region
#Region "Mesh Table"
    ''' <summary>
    ''' mesh_limitCover and mesh_CalculatedMesh are read from modGLB.Mesh directly and have Friend
    ''' setters.
    ''' </summary>
    Property mesh_limitCover() As Single Implements IGDAClass.mesh_limitCover  'global
        Get
            mesh_limitCover = modGLB.Mesh.limitCover
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.Mesh.limitCover = Value
        End Set
    End Property
    Property mesh_CalculatedMesh() As String Implements IGDAClass.mesh_CalculatedMesh  'global
        Get
            mesh_CalculatedMesh = modGLB.Mesh.CalculatedMesh
        End Get

        Friend Set(ByVal Value As String)
            modGLB.Mesh.CalculatedMesh = Value
        End Set
    End Property
#End Region '((section mesh table 
#Region "properties for section Bar (mesh and bar table in results)"

    ''' <summary>
    ''' Reads modGLB.Bar.CalculatedBar as the last analysis left it.
    ''' </summary>
    Property bar_CalculatedBar() As String Implements IGDAClass.bar_CalculatedBar  'global
        Get
            bar_CalculatedBar = modGLB.Bar.CalculatedBar
        End Get

        Friend Set(ByVal Value As String)
            modGLB.Bar.CalculatedBar = Value
        End Set
    End Property
#End Region '((mesh and bar variables))
#Region "Call_Modify_MRCurve variable for befpr iteration"
    ''' <summary>
    ''' Stored here and copied into Call_Modify_MRCurve on the next SetGlobalsFromProps.
    ''' </summary>
    <ComVisible(True)> Property Run_ModifyMRCurve() As Boolean Implements IGDAClass.Run_ModifyMRCurve
        Get
            Run_ModifyMRCurve = lRun_ModifyMRCurve
        End Get
        Set(ByVal Value As Boolean)
            lRun_ModifyMRCurve = Value
        End Set
    End Property
#End Region ' ((global variables lvariables))
    ''' <summary>
    ''' Copied into modGLB.Vdove in the bar block of SetGlobalsFromProps.
    ''' </summary>
    <ComVisible(True)> Property Vdove() As Single Implements IGDAClass.Vdove  'global
        Get
            Vdove = lVdove
        End Get
        Set(ByVal Value As Single)
            lVdove = Value
        End Set
    End Property
#Region "(IEM flag elimate stud strength restriction)"
    ''' <summary>
    ''' Copied into AnOptions.IEMflag by SetGlobalsFromProps.
    ''' </summary>
    <ComVisible(True)> Property iem_flag() As Boolean Implements IGDAClass.iem_flag
        Get
            iem_flag = liem_flag
        End Get
        Set(ByVal Value As Boolean)
            liem_flag = Value
        End Set
    End Property
#End Region
#Region "(general vars)"
    ''' <summary>
    ''' Copied into AnOptions.UseDutchVericalShearModel. The result-side flag is read back through
    ''' VertShear_DutchModel.
    ''' </summary>
    <ComVisible(True)> Property UseDutchVericalShearModel() As Boolean Implements IGDAClass.UseDutchVericalShearModel
        Get
            Return m_useDutchVericalShearModel
        End Get
        Set(ByVal Value As Boolean)
            m_useDutchVericalShearModel = Value
        End Set
    End Property
    ''' <summary>
    ''' Ixh and WCC are stored in ldeck_ fields and copied into Deck.Ixh and Deck.WCC.
    ''' </summary>
    <ComVisible(True)> Property Ixh() As Single Implements IGDAClass.Ixh
        Get
            Ixh = ldeck_Ixh
        End Get
        Set(ByVal Value As Single)
            ldeck_Ixh = Value
        End Set
    End Property
    <ComVisible(True)> Property WCC() As Single Implements IGDAClass.WCC
        Get
            WCC = ldeck_WCC
        End Get
        Set(ByVal Value As Single)
            ldeck_WCC = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied into curProject.icode at the end of SetGlobalsFromProps. CalcGraphics and the indexed
    ''' getters switch on curProject.icode, so a new code takes effect only after analyse or
    ''' printCS.
    ''' </summary>
    <ComVisible(True)> Property curProject_iCode() As Integer Implements IGDAClass.curProject_iCode
        Get
            curProject_iCode = lcurProject_icode
        End Get
        Set(ByVal Value As Integer)
            lcurProject_icode = Value
        End Set
    End Property
    ''' <summary>
    ''' analyse maps this number to curProject.iLocale and the national annex. Values outside the
    ''' listed cases change neither.
    ''' </summary>
    <ComVisible(True)> Property iLocale() As Integer Implements IGDAClass.iLocale
        Get
            iLocale = lLocale
        End Get
        Set(ByVal Value As Integer)
            lLocale = Value
        End Set
    End Property
#End Region

#Region "(out variables)"

    ''' <summary>
    ''' Apart from out_Fire_total_UDL and out_str, the out_ properties are plain stored fields that
    ''' nothing else in this class reads, so they return exactly what a client last set.
    ''' </summary>
    <ComVisible(True)> Property out_Max_Stat() As Single Implements IGDAClass.out_Max_Stat
        Get
            out_Max_Stat = lout_Max_Stat
        End Get
        Set(ByVal Value As Single)
            lout_Max_Stat = Value
        End Set
    End Property
#End Region
    <ComVisible(True)> Property out_Fire_Span1() As Single Implements IGDAClass.out_Fire_Span1
        Get
            out_Fire_Span1 = lout_Fire_Span1
        End Get
        Set(ByVal Value As Single)
            lout_Fire_Span1 = Value
        End Set
    End Property
    <ComVisible(True)> Property out_Fire_Span2() As Single Implements IGDAClass.out_Fire_Span2
        Get
            out_Fire_Span2 = lout_Fire_Span2
        End Get
        Set(ByVal Value As Single)
            lout_Fire_Span2 = Value
        End Set
    End Property
    <ComVisible(True)> Property out_Fire_Force() As Single Implements IGDAClass.out_Fire_Force
        Get
            out_Fire_Force = lout_Fire_Force
        End Get
        Set(ByVal Value As Single)
            lout_Fire_Force = Value
        End Set
    End Property
    <ComVisible(True)> Property out_Fire_FBond() As Single Implements IGDAClass.out_Fire_FBond
        Get
            out_Fire_FBond = lout_Fire_FBond
        End Get
        Set(ByVal Value As Single)
            lout_Fire_FBond = Value
        End Set
    End Property
    <ComVisible(True)> Property out_Fire_UF_bond() As Single Implements IGDAClass.out_Fire_UF_bond
        Get
            out_Fire_UF_bond = lout_Fire_UF_bond
        End Get
        Set(ByVal Value As Single)
            lout_Fire_UF_bond = Value
        End Set
    End Property
    <ComVisible(True)> Property out_Fire_Adj_mom() As Single Implements IGDAClass.out_Fire_Adj_mom
        Get
            out_Fire_Adj_mom = lout_Fire_Adj_mom
        End Get
        Set(ByVal Value As Single)
            lout_Fire_Adj_mom = Value
        End Set
    End Property
    <ComVisible(True)> ReadOnly Property out_Fire_total_UDL() As Single Implements IGDAClass.out_Fire_total_UDL 'cannot change this value since it could affect mct/tbl2 calculations
        Get
            Return modGLB.Fire.total_UDL
        End Get
    End Property
    <ComVisible(True)> Property out_Slabdata_Frequency() As Single Implements IGDAClass.out_Slabdata_Frequency
        Get
            out_Slabdata_Frequency = lout_Slabdata_Frequency
        End Get
        Set(ByVal Value As Single)
            lout_Slabdata_Frequency = Value
        End Set
    End Property
    <ComVisible(True)> Property out_Bond_Stat() As Single Implements IGDAClass.out_Bond_Stat
        Get
            out_Bond_Stat = lout_Bond_Stat
        End Get
        Set(ByVal Value As Single)
            lout_Bond_Stat = Value
        End Set
    End Property

    <ComVisible(True)> Property out_sigma_sag_sls() As Single Implements IGDAClass.out_sigma_sag_sls
        Get
            out_sigma_sag_sls = lout_sigma_sag_sls
        End Get
        Set(ByVal Value As Single)
            lout_sigma_sag_sls = Value
        End Set
    End Property

    <ComVisible(True)> Property out_sigma_hog_sls() As Single Implements IGDAClass.out_sigma_hog_sls
        Get
            out_sigma_hog_sls = lout_sigma_hog_sls
        End Get
        Set(ByVal Value As Single)
            lout_sigma_hog_sls = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes modGLB.strix directly, so the text is shared with everything else that uses
    ''' that global.
    ''' </summary>
    <ComVisible(True)> Property out_str() As String Implements IGDAClass.out_str
        Get
            out_str = modGLB.strix
        End Get
        Set(ByVal Value As String)
            modGLB.strix = Value
        End Set
    End Property

#Region "optional public function deck rebars"

    ''' <summary>
    ''' The index goes straight to modGLB.NS.xi, so its base is whatever that array uses. A bad
    ''' index or an unset array raises an error, which the handler turns into an error report, and
    ''' the function then returns 0, the Single default.
    ''' </summary>
    <ComVisible(True)> Function ns_xi(ByVal index As Integer) As Single Implements IGDAClass.ns_xi
        On Error GoTo L0
        Call ClearErrorProps()
        ns_xi = modGLB.NS.xi(index)
        Exit Function
L0:
        lError_Code = Err.Number
        lError_Message = Err.Description
        lError_Source = "Function ns_xi"
    End Function
    ''' <summary>
    ''' The same lookup on NS.Vi. Here the error report is written only on failure and is not
    ''' cleared first.
    ''' </summary>
    <ComVisible(True)> Function ns_vi(ByVal index As Integer) As Single Implements IGDAClass.ns_vi
        On Error GoTo L0
        ns_vi = modGLB.NS.Vi(index)
        Exit Function
L0:
        lError_Code = Err.Number
        lError_Message = Err.Description
        lError_Source = "Function ns_vi"
    End Function

    ''' <summary>
    ''' defii, defAi and defDi are read the same way, and each handler returns 0 after a failed
    ''' lookup.
    ''' </summary>
    <ComVisible(True)> Function ns_defii(ByVal index As Integer) As Single Implements IGDAClass.ns_defii
        On Error GoTo L0
        ns_defii = modGLB.NS.defii(index)
        Exit Function
L0:
        lError_Code = Err.Number
        lError_Message = Err.Description
        lError_Source = "Function ns_defii"
    End Function

    <ComVisible(True)> Function ns_defAi(ByVal index As Integer) As Single Implements IGDAClass.ns_defAi
        On Error GoTo L0
        ns_defAi = modGLB.NS.defAi(index)
        Exit Function
L0:
        lError_Code = Err.Number
        lError_Message = Err.Description
        lError_Source = "Function ns_defAi"
    End Function
    <ComVisible(True)> Function ns_defDi(ByVal index As Integer) As Single Implements IGDAClass.ns_defDi
        On Error GoTo L0
        ns_defDi = modGLB.NS.defDi(index)
        Exit Function
L0:
        lError_Code = Err.Number
        lError_Message = Err.Description
        lError_Source = "Function ns_defDi"
    End Function

    ''' <summary>
    ''' Copied into Deck.LongShearMeth. deck_BendingWebCrushingMethod below goes to
    ''' Deck.BendingWebCrushingMethod.
    ''' </summary>
    <ComVisible(True)> Property deck_LongShearMeth() As Integer Implements IGDAClass.deck_LongShearMeth
        Get
            deck_LongShearMeth = ldeck_longShearMeth
        End Get
        Set(ByVal Value As Integer)
            ldeck_longShearMeth = Value
        End Set
    End Property

    <ComVisible(True)> Property deck_BendingWebCrushingMethod() As Integer Implements IGDAClass.deck_BendingWebCrushingMethod
        Get
            deck_BendingWebCrushingMethod = ldeck_BendingWebCrushingMethod
        End Get
        Set(ByVal Value As Integer)
            ldeck_BendingWebCrushingMethod = Value
        End Set
    End Property
#End Region
#End Region

    ''' <summary>
    ''' Each call stores two rows in lLoad.all: row index_all, tagged S, with the dead value, and
    ''' the next row, tagged L, with the live value. Both share b0, tf, start, end and the
    ''' edge-width limit in column 13. On a fresh object the first call fills rows 1 and 2 and
    ''' leaves index_all at 3, so the next analyse sets NUMALL to 2.
    ''' </summary>
    <ComVisible(True)> Function addParallelLoad(dead As Single, live As Single, b0 As Single, tf As Single, loadStart As Single, loadEnd As Single, Optional WidthLimitSlabEdge As Single = 99000.0) As Boolean Implements IGDAClass.addParallelLoad
        ' If an assignment fails, for example because lLoad.all has no room for the row, the
        ' handler records the error and returns False. Rows already written, and an index already
        ' advanced before the failure, stay as they are.
        On Error GoTo L0

        Call ClearErrorProps()

        lLoad.ALLt(index_all) = "S"
        lLoad.all(index_all, 1) = dead       'dead
        lLoad.all(index_all, 2) = b0       'b0
        lLoad.all(index_all, 3) = tf       'tf
        lLoad.all(index_all, 4) = loadStart         'loadStart
        lLoad.all(index_all, 5) = loadEnd         'loadEnd
        lLoad.all(index_all, 13) = WidthLimitSlabEdge
        index_all = index_all + 1

        ' The live row repeats the same geometry, so the dead and live parts of one load stay
        ' adjacent, in S-then-L order.
        lLoad.ALLt(index_all) = "L"
        lLoad.all(index_all, 1) = live        'live
        lLoad.all(index_all, 2) = b0       'b0
        lLoad.all(index_all, 3) = tf       'tf
        lLoad.all(index_all, 4) = loadStart         'loadStart
        lLoad.all(index_all, 5) = loadEnd         'loadEnd
        lLoad.all(index_all, 13) = WidthLimitSlabEdge
        index_all = index_all + 1

        Return True

        Exit Function
L0:
        lError_Code = Err.Number
        lError_Message = Err.Description
        lError_Source = "Method: addParallelLoad"
        Return False
    End Function

    ''' <summary>
    ''' Works like addParallelLoad but uses lLoad.ALR and ALRt, with a single position x in column 4
    ''' instead of a start and end. Each call fills two rows and advances index_alr by 2.
    ''' </summary>
    <ComVisible(True)> Function addPerpendicularLoad(dead As Single, live As Single, b0 As Single, tf As Single, x As Single) As Boolean Implements IGDAClass.addPerpendicularLoad
        On Error GoTo L0

        Call ClearErrorProps()

        lLoad.ALRt(index_alr) = "S"
        lLoad.ALR(index_alr, 1) = dead       'dead
        lLoad.ALR(index_alr, 2) = b0       'b0
        lLoad.ALR(index_alr, 3) = tf       'tf
        lLoad.ALR(index_alr, 4) = x         'x
        index_alr = index_alr + 1

        lLoad.ALRt(index_alr) = "L"
        lLoad.ALR(index_alr, 1) = live        'live
        lLoad.ALR(index_alr, 2) = b0       'b0
        lLoad.ALR(index_alr, 3) = tf       'tf
        lLoad.ALR(index_alr, 4) = x         'x
        index_alr = index_alr + 1

        Return True

        Exit Function
L0:
        lError_Code = Err.Number
        lError_Message = Err.Description
        lError_Source = "Method: addPerpendicularLoad"
        Return False
    End Function

    ''' <summary>
    ''' This five-array overload passes no reinforcement arrays, so getPerpendicularLoadMy grows
    ''' local arrays for columns 14 and 15 that the caller never sees. It returns True in every
    ''' case.
    ''' </summary>
    <ComVisible(True)> Function getPerpendicularLoad(ByRef load_value() As Single, ByRef load_type() As String, ByRef b0() As Single, ByRef tf() As Single, ByRef x() As Single) As Boolean Implements IGDAClass.getPerpendicularLoad
        getPerpendicularLoadMy(load_value, load_type, b0, tf, x)
        Return True
    End Function

    ''' <summary>
    ''' Decodes the UTF-8 bytes of the string into T with DataContractJsonSerializer. Malformed JSON
    ''' raises an exception, which the Json methods below do not catch, so it reaches the caller.
    ''' </summary>
    Private Shared Function JsonDeserialize(Of T)(jsonString As String) As T
        Dim _Serializer = New Runtime.Serialization.Json.DataContractJsonSerializer(GetType(T))
        Dim _Stream As New IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(jsonString))
        JsonDeserialize = CType(_Serializer.ReadObject(_Stream), T)
    End Function

    ''' <summary>
    ''' Writes tp as JSON into a memory stream and decodes the bytes as UTF-8. For example, a String
    ''' array holding S and L becomes ["S","L"].
    ''' </summary>
    Private Shared Function JsonSerialize(Of T)(tp As T) As String
        Dim _Serializer = New Runtime.Serialization.Json.DataContractJsonSerializer(GetType(T))
        Dim _Stream As New System.IO.MemoryStream()
        _Serializer.WriteObject(_Stream, tp)
        JsonSerialize = System.Text.Encoding.UTF8.GetString(_Stream.ToArray)
        _Stream.Close()
    End Function

    ''' <summary>
    ''' Each argument is a JSON array text. The arrays are decoded, overwritten from lLoad.ALR by
    ''' getPerpendicularLoadMy, and re-encoded. With NUMALR = 2, every inner array comes back with
    ''' three elements: index 0 as sent (or empty) and indexes 1 and 2 from the stored loads.
    ''' </summary>
    <ComVisible(True)> Function getPerpendicularLoadJson(ByVal load_value As String, ByVal load_type As String, ByVal b0 As String, ByVal tf As String, ByVal x As String,
                                                         ByVal load_reinfFlagALR As String, ByVal load_reinfTypeALR As String) As String Implements IGDAClass.getPerpendicularLoadJson
        Dim lal_load_value() = JsonDeserialize(Of Single())(load_value)
        Dim lal_load_type() = JsonDeserialize(Of String())(load_type)
        Dim lal_b0() = JsonDeserialize(Of Single())(b0)
        Dim lal_tf() = JsonDeserialize(Of Single())(tf)
        Dim lal_x() = JsonDeserialize(Of Single())(x)

        lal_b0 = JsonDeserialize(Of Single())(b0)
        Dim lal_load_reinfFlagALR = JsonDeserialize(Of Single())(load_reinfFlagALR)
        Dim lal_load_reinfTypeALR = JsonDeserialize(Of Single())(load_reinfTypeALR)

        getPerpendicularLoadMy(lal_load_value, lal_load_type, lal_b0, lal_tf, lal_x, lal_load_reinfFlagALR, lal_load_reinfTypeALR)

        Dim strLoad_Value = JsonSerialize(Of Single())(lal_load_value)
        Dim strLoad_Type = JsonSerialize(Of String())(lal_load_type)
        Dim strB0 = JsonSerialize(Of Single())(lal_b0)
        Dim strTf = JsonSerialize(Of Single())(lal_tf)
        Dim strX = JsonSerialize(Of Single())(lal_x)
        Dim strLoad_reinfFlagALR = JsonSerialize(Of Single())(lal_load_reinfFlagALR)
        Dim strLoad_reinfTypeALR = JsonSerialize(Of Single())(lal_load_reinfTypeALR)
        Dim ArrayOfStrings() As String = {strLoad_Value, strLoad_Type, strB0, strTf, strX, strLoad_reinfFlagALR, strLoad_reinfTypeALR}
        ' The outer encode wraps the seven JSON texts, in order value, type, b0, tf, x, flag and
        ' type, into a JSON array of strings, so the client must decode twice.
        getPerpendicularLoadJson = JsonSerialize(ArrayOfStrings)

    End Function

    ''' <summary>
    ''' Performs the same round trip for parallel loads with nine arrays, read from lLoad.all up to
    ''' NUMALL. The result again holds one JSON text per argument, in argument order.
    ''' </summary>
    <ComVisible(True)> Function getParallelLoadJson(ByVal load_value As String, ByVal load_type As String, ByVal b0 As String, ByVal tf As String, ByVal load_start As String,
                   ByVal load_end As String, ByVal WidthLimitSlabEdge As String, ByVal load_reinfFlagALL As String, ByVal load_reinfTypeALL As String) As String Implements IGDAClass.getParallelLoadJson
        Dim lal_load_value() = JsonDeserialize(Of Single())(load_value)
        Dim lal_load_type() = JsonDeserialize(Of String())(load_type)
        Dim lal_b0() = JsonDeserialize(Of Single())(b0)
        Dim lal_tf() = JsonDeserialize(Of Single())(tf)
        Dim lal_load_start() = JsonDeserialize(Of Single())(load_start)
        Dim lal_load_end() = JsonDeserialize(Of Single())(load_end)
        ' The edge widths are decoded as List(Of Single), not an array, because getParallelLoadMy
        ' writes them by index into an existing list without resizing it. A caller who wants them
        ' back must send at least NUMALL + 1 entries.
        Dim lal_WidthLimitSlabEdge = JsonDeserialize(Of List(Of Single))(WidthLimitSlabEdge)
        If lal_WidthLimitSlabEdge.count = 0 Then
            lal_WidthLimitSlabEdge = New List(Of Single)
        End If
        Dim lal_load_reinfFlagALL = JsonDeserialize(Of Single())(load_reinfFlagALL)
        Dim lal_load_reinfTypeALL = JsonDeserialize(Of Single())(load_reinfTypeALL)
        getParallelLoadMy(lal_load_value, lal_load_type, lal_b0, lal_tf, lal_load_start, lal_load_end, lal_WidthLimitSlabEdge, lal_load_reinfFlagALL, lal_load_reinfTypeALL)

        Dim strLoad_Value = JsonSerialize(Of Single())(lal_load_value)
        Dim strLoad_Type = JsonSerialize(Of String())(lal_load_type)
        Dim strB0 = JsonSerialize(Of Single())(lal_b0)
        Dim strTf = JsonSerialize(Of Single())(lal_tf)
        Dim strLoad_start = JsonSerialize(Of Single())(lal_load_start)
        Dim strLoad_end = JsonSerialize(Of Single())(lal_load_end)
        Dim strWidthLimitSlabEdge = JsonSerialize(Of List(Of Single))(lal_WidthLimitSlabEdge)
        Dim strLoad_reinfFlagALL = JsonSerialize(Of Single())(lal_load_reinfFlagALL)
        Dim strLoad_reinfTypeALL = JsonSerialize(Of Single())(lal_load_reinfTypeALL)
        Dim ArrayOfStrings() As String = {strLoad_Value, strLoad_Type, strB0, strTf, strLoad_start, strLoad_end, strWidthLimitSlabEdge, strLoad_reinfFlagALL, strLoad_reinfTypeALL}
        getParallelLoadJson = JsonSerialize(ArrayOfStrings)
    End Function

    ''' <summary>
    ''' This seven-array overload also returns the reinforcement flag and type columns, 14 and 15,
    ''' of lLoad.ALR.
    ''' </summary>
    <ComVisible(True)> Function getPerpendicularLoad(ByRef load_value() As Single, ByRef load_type() As String, ByRef b0() As Single, ByRef tf() As Single, ByRef x() As Single,
                                                     ByRef load_reinfFlagALR() As Single, ByRef load_reinfTypeALR() As Single) As Boolean Implements IGDAClass.getPerpendicularLoad
        getPerpendicularLoadMy(load_value, load_type, b0, tf, x, load_reinfFlagALR, load_reinfTypeALR)
        Return True
    End Function
    ''' <summary>
    ''' Copies rows 1..NUMALR of lLoad.ALR and ALRt into the caller's arrays, growing each with
    ''' ReDim Preserve so that every array ends at index NUMALR; element 0 is never written. Only
    ''' analyse updates NUMALR, so loads added since the last analyse are not returned. With NUMALR
    ''' = 0 the loop does not run, and the arrays stay exactly as passed.
    ''' </summary>
    Private Function getPerpendicularLoadMy(ByRef load_value() As Single, ByRef load_type() As String, ByRef b0() As Single, ByRef tf() As Single, ByRef x() As Single,
                                                     Optional ByRef load_reinfFlagALR() As Single = Nothing, Optional ByRef load_reinfTypeALR() As Single = Nothing) As Boolean

        For i As Integer = 1 To NUMALR
            ' Resizing one step per row keeps earlier entries. An input array longer than NUMALR +
            ' 1 is cut to two elements on the first pass and then grows only to NUMALR + 1.
            ReDim Preserve load_value(i)
            ReDim Preserve b0(i)
            ReDim Preserve tf(i)
            ReDim Preserve x(i)
            ReDim Preserve load_type(i)
            ReDim Preserve load_reinfFlagALR(i)
            ReDim Preserve load_reinfTypeALR(i)
            load_value(i) = lLoad.ALR(i, 1)       'dead/live
            b0(i) = lLoad.ALR(i, 2)       'b0
            tf(i) = lLoad.ALR(i, 3)       'tf
            x(i) = lLoad.ALR(i, 4)         'x
            load_type(i) = lLoad.ALRt(i)
            ' The add methods in this class do not write columns 14 and 15, so these return
            ' whatever lLoad.ALR holds there.
            load_reinfFlagALR(i) = lLoad.ALR(i, 14)
            load_reinfTypeALR(i) = lLoad.ALR(i, 15)
        Next
        Return True
    End Function

    ''' <summary>
    ''' This overload omits the reinforcement arrays, so they are created locally in
    ''' getParallelLoadMy and discarded.
    ''' </summary>
    <ComVisible(True)> Function getParallelLoad(ByRef load_value() As Single, ByRef load_type() As String, ByRef b0() As Single, ByRef tf() As Single, ByRef load_start() As Single,
                                                ByRef load_end() As Single, Optional ByRef WidthLimitSlabEdge As List(Of Single) = Nothing) As Boolean Implements IGDAClass.getParallelLoad
        getParallelLoadMy(load_value, load_type, b0, tf, load_start, load_end, WidthLimitSlabEdge)
        Return True
    End Function
    <ComVisible(True)> Function getParallelLoad(ByRef load_value() As Single, ByRef load_type() As String, ByRef b0() As Single, ByRef tf() As Single, ByRef load_start() As Single,
                        ByRef load_end() As Single, ByRef WidthLimitSlabEdge As List(Of Single), ByRef load_reinfFlagALL() As Single, ByRef load_reinfTypeALL() As Single) As Boolean Implements IGDAClass.getParallelLoad
        getParallelLoadMy(load_value, load_type, b0, tf, load_start, load_end, WidthLimitSlabEdge, load_reinfFlagALL, load_reinfTypeALL)
        Return True
    End Function

    ''' <summary>
    ''' Performs the same copy for rows 1..NUMALL of lLoad.all: start and end from columns 4 and 5,
    ''' the edge width from column 13, and the reinforcement values from columns 14 and 15.
    ''' </summary>
    Private Function getParallelLoadMy(ByRef load_value() As Single, ByRef load_type() As String, ByRef b0() As Single, ByRef tf() As Single, ByRef load_start() As Single,
                                ByRef load_end() As Single, Optional ByRef WidthLimitSlabEdge As List(Of Single) = Nothing,
                                    Optional ByRef load_reinfFlagALL() As Single = Nothing, Optional ByRef load_reinfTypeALL() As Single = Nothing) As Boolean

        For i As Integer = 1 To NUMALL
            ReDim Preserve load_value(i)
            ReDim Preserve b0(i)
            ReDim Preserve tf(i)
            ReDim Preserve load_start(i)
            ReDim Preserve load_end(i)
            ReDim Preserve load_type(i)
            ReDim Preserve load_reinfFlagALL(i)
            ReDim Preserve load_reinfTypeALL(i)
            load_value(i) = lLoad.all(i, 1)       'dead
            b0(i) = lLoad.all(i, 2)       'b0
            tf(i) = lLoad.all(i, 3)       'tf
            load_start(i) = lLoad.all(i, 4)        'dx
            load_end(i) = lLoad.all(i, 5)       'x
            load_type(i) = lLoad.ALLt(i)
            ' The list is written by index and never grown, so with NUMALL = 3 it must already
            ' hold at least four items. A Nothing or empty list is skipped.
            If Not IsNothing(WidthLimitSlabEdge) AndAlso WidthLimitSlabEdge.count <> 0 Then WidthLimitSlabEdge(i) = lLoad.all(i, 13)
            load_reinfFlagALL(i) = lLoad.all(i, 14)
            load_reinfTypeALL(i) = lLoad.all(i, 15)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Spreads a point load as a uniform load over a patch of the given length centred on location.
    ''' The patch runs from location - length/2 to location + length/2, and each value is divided by
    ''' length/1000. For location 2000, length 500 and dead 10, the rows span 1750 to 2250 and carry
    ''' 10 / 0.5 = 20.
    ''' </summary>
    <ComVisible(True)> Function addPointLoad(dead As Single, live As Single, b0 As Single, tf As Single, location As Single, length As Single, Optional WidthLimitSlabEdge As Single = 99000.0) As Boolean Implements IGDAClass.addPointLoad
        On Error GoTo L0

        Call ClearErrorProps()

        lLoad.ALLt(index_all) = "S"
        Dim dx, x2, Ls As Single
        dx = location - length / 2
        x2 = location + length / 2
        Ls = Math.Abs(x2 - dx)
        ' The zero check avoids dividing by zero, but the rows are still added, so a zero length
        ' stores two zero-valued rows. A negative length gives the same magnitude through
        ' Math.Abs, with a start that lies after the end.
        If Ls = 0 Then
            dead = 0
        Else
            dead = dead / (Ls / 1000)
        End If
        lLoad.all(index_all, 1) = dead        'dead
        lLoad.all(index_all, 2) = b0       'b0
        lLoad.all(index_all, 3) = tf       'tf
        lLoad.all(index_all, 4) = location - length / 2         'loadStart
        lLoad.all(index_all, 5) = location + length / 2         'loadEnd
        lLoad.all(index_all, 13) = WidthLimitSlabEdge
        index_all = index_all + 1

        lLoad.ALLt(index_all) = "L"
        If Ls = 0 Then
            live = 0
        Else
            live = live / (Ls / 1000)
        End If
        lLoad.all(index_all, 1) = live           'live
        lLoad.all(index_all, 2) = b0       'b0
        lLoad.all(index_all, 3) = tf       'tf
        lLoad.all(index_all, 4) = location - length / 2          'loadStart
        lLoad.all(index_all, 5) = location + length / 2         'loadEnd
        lLoad.all(index_all, 13) = WidthLimitSlabEdge
        index_all = index_all + 1

        Return True

        Exit Function
L0:
        lError_Code = Err.Number
        lError_Message = Err.Description
        lError_Source = "Method: addPointLoad"
        Return False
    End Function
    ''' <summary>
    ''' Appends the ten items to the flat 1-based buffer lFireDataArray, then rebuilds FireDataArray
    ''' from the whole buffer on every call, multiplying each value by 10. On the second call the
    ''' counter is 2, the buffer grows to index 20 and the items land at 11 to 20. Row 2 of
    ''' FireDataArray then equals lFireDataArray(11..20) × 10.
    ''' </summary>
    <ComVisible(True)> Function addFireData(Item1 As Single, Item2 As Single, Item3 As Single, Item4 As Single, Item5 As Single, Item6 As Single, Item7 As Single, Item8 As Single, Item9 As Single, Item10 As Single) As Boolean Implements IGDAClass.addFireData
        On Error GoTo L0
        Call ClearErrorProps()
        lFireDataArrayCounter = lFireDataArrayCounter + 1
        Dim index As Long
        index = lFireDataArrayCounter
        ReDim Preserve lFireDataArray(index * 10)
        index = (index - 1) * 10 + 1
        lFireDataArray(index) = Item1
        lFireDataArray(index + 1) = Item2
        lFireDataArray(index + 2) = Item3
        lFireDataArray(index + 3) = Item4
        lFireDataArray(index + 4) = Item5
        lFireDataArray(index + 5) = Item6
        lFireDataArray(index + 6) = Item7
        lFireDataArray(index + 7) = Item8
        lFireDataArray(index + 8) = Item9
        lFireDataArray(index + 9) = Item10
        ' ReDim without Preserve discards the old grid, which is why every stored set is copied
        ' again from the buffer.
        ReDim FireDataArray(lFireDataArrayCounter, 10)
        index = 1
        For i = 1 To lFireDataArrayCounter
            For j = 1 To 10
                FireDataArray(i, j) = lFireDataArray(index) * 10
                index = index + 1
            Next
        Next
        Return True
        Exit Function
L0:
        lError_Code = Err.Number
        lError_Message = Err.Description
        lError_Source = "Method: addFireData"
        Return False
    End Function
    ''' <summary>
    ''' Appends one reading to five parallel modGLB arrays at position FireDataCount, starting at 1,
    ''' and sets modGLB.DataPts to the count minus one. After three calls the arrays run 1..3 and
    ''' DataPts is 2.
    ''' </summary>
    <ComVisible(True)> Function addFireFibreData(Phi As Single, MomRes As Single, Eav As Single, DeckForce As Single, DMom As Single) As Boolean Implements IGDAClass.addFireFibreData
        On Error GoTo L0
        Call ClearErrorProps()
        FireDataCount = FireDataCount + 1
        ReDim Preserve modGLB.Phi(FireDataCount)
        ReDim Preserve modGLB.Mom_Res(FireDataCount)
        ReDim Preserve modGLB.eav(FireDataCount)
        ReDim Preserve modGLB.DeckForce(FireDataCount)
        ReDim Preserve modGLB.DMom(FireDataCount)
        modGLB.Phi(FireDataCount) = Phi
        modGLB.Mom_Res(FireDataCount) = MomRes
        modGLB.eav(FireDataCount) = Eav
        modGLB.DeckForce(FireDataCount) = DeckForce
        modGLB.DMom(FireDataCount) = DMom

        modGLB.DataPts = FireDataCount - 1

        Return True
        Exit Function
L0:
        lError_Code = Err.Number
        lError_Message = Err.Description
        lError_Source = "Method: addFireFibreData"
        Return False
    End Function
    ''' <summary>
    ''' Erases both fire-data arrays and zeroes the counter, so the next addFireData starts again at
    ''' row 1.
    ''' </summary>
    Private Sub ClearFireData()
        Erase lFireDataArray
        Erase FireDataArray
        lFireDataArrayCounter = 0
    End Sub
    ''' <summary>
    ''' Erases the fibre arrays and resets both counts, so the next addFireFibreData writes at index
    ''' 1 and DataPts returns to 0.
    ''' </summary>
    Private Sub ClearFireFibreData()
        Erase Phi
        Erase Mom_Res
        Erase eav
        Erase DeckForce
        Erase DMom
        FireDataCount = 0
        DataPts = 0
    End Sub

    ''' <summary>
    ''' Runs a full analysis. Bar and mesh defaults are applied, span2 is adjusted by spanType,
    ''' stored inputs are copied into the globals, locale and fibre flag are set, load counts are
    ''' fixed from the indexes, and MainController.Analyse runs with type ALL. The method returns
    ''' Not temp, so a True temp means failure; on failure every called flag is cleared so the
    ''' result getters refuse stale data.
    ''' </summary>
    <ComVisible(True)> Function analyse() As Boolean Implements IGDAClass.analyse
        Dim temp As Boolean
        ' These two run on every analyse and may replace the bar diameter and mesh type inputs, so
        ' they run before the inputs are copied.
        calculateBarDia()
        calculateMesh()

        ' spanType 1 forces span2 to 0, and spanType 3 copies span1 into span2; spanType 2 keeps
        ' the span2 the client set. These writes go to the stored fields before
        ' SetGlobalsFromProps copies them.
        If spanType = 1 Then
            span2 = 0
        ElseIf spanType = 2 Then
        ElseIf spanType = 3 Then
            span2 = span1
        End If

        SetGlobalsFromProps()
        ' The report is cleared after the inputs are copied and before the locale mapping and
        ' analysis, so earlier reports do not carry into this run.
        Call ClearErrorProps()
        ' Maps iLocale to curProject.iLocale and the national annex: 0 to 3 all use the UK annex,
        ' 4 Ireland and 5 Netherlands. 7 sets the Australian locale but leaves curProject.iNAD as
        ' it was, and 6 or any unlisted value changes neither.
        Select Case iLocale
            Case 0
                curProject.iLocale = modGLB.en_locale.L06_other
                curProject.iNAD = lorvaraEurocodeTypes.common.types.en_EC_NADs.NAD_UK
            Case 1
                curProject.iLocale = modGLB.en_locale.L01_UK
                curProject.iNAD = lorvaraEurocodeTypes.common.types.en_EC_NADs.NAD_UK
            Case 2
                curProject.iLocale = modGLB.en_locale.L02_NewZealand
                curProject.iNAD = lorvaraEurocodeTypes.common.types.en_EC_NADs.NAD_UK
            Case 3
                curProject.iLocale = modGLB.en_locale.L03_rest_of_the_world
                curProject.iNAD = lorvaraEurocodeTypes.common.types.en_EC_NADs.NAD_UK
            Case 4
                curProject.iLocale = modGLB.en_locale.L04_Ireland
                curProject.iNAD = lorvaraEurocodeTypes.common.types.en_EC_NADs.NAD_Ireland
            Case 5
                curProject.iLocale = modGLB.en_locale.L05_Netherlands
                curProject.iNAD = lorvaraEurocodeTypes.common.types.en_EC_NADs.NAD_Holland
            Case 7
                curProject.iLocale = modGLB.en_locale.L07_Australia
        End Select

        ' Fire.prd and Fire.prdMax were just copied from fire_prd and fire_prdmax. For prd 120 and
        ' prdmax 90 Fibre.Flag becomes False; equal values keep it True.
        If Fire.prd > Fire.prdMax Then
            Fibre.Flag = False
        Else
            Fibre.Flag = True
        End If

        ' Each add call advances its index by two, so after one parallel load and one point load
        ' index_all is 5 and NUMALL becomes 4.
        NUMALR = index_alr - 1
        NUMALL = index_all - 1

        Dim anaType = "ALL"
        MainController.Analyse(temp, anaType)
        analyse = Not (temp)


        ' Clearing all four flags makes the diagram getters return 0 with an error until a later
        ' analysis and CalcGraphics succeed.
        If temp = True Then
            AnalyseCalledFlag = False
            PrintCSCalledFlag = False
            PrintNSCalledFlag = False
            CalcGraphicsCalledFlag = False
        Else
            AnalyseCalledFlag = True

        End If
    End Function

    ''' <summary>
    ''' Builds major.minor.build.private from the file version of this assembly's file, reading the
    ''' version information once per part.
    ''' </summary>
    <ComVisible(True)> Function getVersion() As String Implements IGDAClass.getVersion
        getVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMajorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMinorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileBuildPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FilePrivatePart
    End Function
    ''' <summary>
    ''' Resets the output, copies the stored inputs and runs the analysis with type CONS. Unlike
    ''' analyse, it does not apply the bar and mesh defaults, adjust span2 or update NUMALL and
    ''' NUMALR, so it uses the load counts from the last analyse.
    ''' </summary>
    <ComVisible(True)> Function printCS() As Boolean Implements IGDAClass.printCS
        Dim anaType As String = "CONS"
        Call ClearErrorProps()
        Call MainController.outputReset()
        Call SetGlobalsFromProps()
        ' No status variable is passed, so success is judged only by lError_Code still being 0
        ' after the run.
        Call MainController.Analyse(Nothing, anaType)

        If lError_Code = 0 Then
            PrintCSCalledFlag = True
            printCS = True
        Else
            AnalyseCalledFlag = False
            PrintCSCalledFlag = False
            PrintNSCalledFlag = False
            CalcGraphicsCalledFlag = False
            printCS = False
        End If
    End Function
    ''' <summary>
    ''' Runs the analysis with type NORM on the globals as they stand. It does not call
    ''' SetGlobalsFromProps, so inputs changed since the last analyse or printCS are not seen. The
    ''' flag line always leaves GlobalVariablesWereSetFromInputPropertiesFlag True.
    ''' </summary>
    <ComVisible(True)> Function printNS() As Boolean Implements IGDAClass.printNS
        Call ClearErrorProps()
        If Not GlobalVariablesWereSetFromInputPropertiesFlag Then GlobalVariablesWereSetFromInputPropertiesFlag = True
        Call MainController.Analyse(Nothing, "NORM")
        ' InitFlag is set after the run, as CalcGraphics does before its own reruns.
        InitFlag = True
        If lError_Code = 0 Then
            PrintNSCalledFlag = True
            printNS = True
        Else
            AnalyseCalledFlag = False
            PrintCSCalledFlag = False
            PrintNSCalledFlag = False
            CalcGraphicsCalledFlag = False
            printNS = False
        End If
    End Function

    ''' <summary>
    ''' bar_dia = 1 asks for a calculated minimum bar. The flag is sticky because after the first
    ''' analyse bar_dia holds 6 instead of 1, and the Or keeps the request alive on later runs.
    ''' Example: set 1 and analyse, and the flag is True with diameter 6; analyse again, and the
    ''' flag stays True although bar_dia now reads 6.
    ''' </summary>
    Private Sub calculateBarDia()
        If bar_dia = 1 Or UserselectedCalulateMinBar = True Then
            UserselectedCalulateMinBar = True
        Else
            UserselectedCalulateMinBar = False
        End If

        If (bar_dia = 1) Then
            bar_dia = 6
        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern for the mesh. An empty mesh_type sets the sticky
    ''' UserselectedCalulateMinMesh flag and is replaced by A142, so later analyses keep the request
    ''' even though mesh_type is no longer empty.
    ''' </summary>
    Private Sub calculateMesh()
        If mesh_type = "" Or UserselectedCalulateMinMesh = True Then
            UserselectedCalulateMinMesh = True
        Else
            UserselectedCalulateMinMesh = False
        End If
        If mesh_type = "" Then mesh_type = "A142"
    End Sub

    ''' <summary>
    ''' Reads modGLB.NS.pv_Renamed, the NS counterpart of cs_pv.
    ''' </summary>
    Property ns_pv() As Single Implements IGDAClass.ns_pv
        Get
            ns_pv = modGLB.NS.pv_Renamed
        End Get
        Friend Set(ByVal Value As Single)
            modGLB.NS.pv_Renamed = Value
        End Set
    End Property

    ''' <summary>
    ''' Resets the report to 0 and empty strings. Validated setters, add methods, indexed getters
    ''' and the analysis entry points call it first, so each report covers only the latest of those
    ''' calls.
    ''' </summary>
    Private Sub ClearErrorProps()
        lError_Code = 0
        lError_Message = ""
        lError_Source = ""
    End Sub
    ''' <summary>
    ''' Fills the diagram arrays read by tM, tV, DefT, Position and tMplRd at NumberOfPoints evenly
    ''' spaced positions along Slab.Leff. The BS5950 branch reruns analyse when needed, then samples
    ''' modGLB.NS, reading it directly for 51 points and interpolating otherwise. The EC3_EC4 and
    ''' ANZS branches interpolate the element results in rslt_pim and do not rerun the analysis.
    ''' After a rerun, the earlier state is rebuilt.
    ''' </summary>
    <ComVisible(True)> Function CalcGraphics(ByVal NumberOfPoints As Integer) As Boolean Implements IGDAClass.CalcGraphics
        Dim AnalyseCalled_Initial As Boolean
        Dim PrintCSCalled_Initial As Boolean
        Dim PrintNSCalled_Initial As Boolean
        Dim nPoints_Initial As Integer
        Dim recalculateNeeded As Boolean
        Dim analyseStatus As Boolean
        ' The flags and nPoints are captured first, because the analyse call below changes them
        ' and the restore step at the end needs the caller's original state.
        AnalyseCalled_Initial = AnalyseCalledFlag
        PrintCSCalled_Initial = PrintCSCalledFlag
        PrintNSCalled_Initial = PrintNSCalledFlag
        nPoints_Initial = nPoints
        recalculateNeeded = False
        Select Case curProject.icode
            Case design_code.BS5950
                Dim nPts, i As Integer

                nPts = NumberOfPoints
                ' With exactly 51 points the NS arrays are read at indexes 1 to 51 without
                ' interpolation, so they must hold at least that many entries.
                If nPts = 51 Then
                    On Error GoTo L0
                    CalcGraphicsCalledFlag = False
                    Call ClearErrorProps()
                    If Not NumberOfPoints > 0 Then
                        lError_Code = -2147219498
                        lError_Message = "NumberOfPoints value should be greater than 0."
                        lError_Source = "Method: CalcGraphics"
                        Return False
                    End If
                    ' Example: after an analyse with nPoints 51, asking for 51 again reuses the
                    ' results, but asking for 101 sets nPoints to 101 and reruns analyse. If the
                    ' last analyse failed or none has run, the rerun happens whatever the count.
                    If Not nPoints_Initial = NumberOfPoints Then
                        recalculateNeeded = True
                    ElseIf Not AnalyseCalled_Initial Then
                        recalculateNeeded = True
                    End If
                    If recalculateNeeded Then
                        InitFlag = True
                        nPoints = NumberOfPoints
                        analyseStatus = analyse()
                        ' A failed rerun returns False at once, leaving nPoints at the new value
                        ' and CalcGraphicsCalledFlag False.
                        If Not analyseStatus Then Return False
                    End If
                    ReDim tMa(nPts)
                    ReDim tVa(nPts)
                    ReDim Positiona(nPts)
                    ReDim DefTa(nPts)
                    ' These locals reuse the names tM and tV and shadow the properties inside this
                    ' method. Only the tMa, tVa, DefTa and Positiona fields are read later by the
                    ' getters.
                    Dim tM(nPts), tV(nPts) As Single
                    Dim D1(nPts) As Double
                    Dim t As Single, da As Single, bb As Single
                    bb = Slab.clearSpan
                    t = Slab.Leff
                    Dim EI As Single
                    ' EI and the bracket below work together. The bracket equals x(t³ − 2t·x² +
                    ' x³)/24 × 10^9, which is 0 at both ends. Dividing by EI scales it so that D1
                    ' equals NS.defpr exactly where NS.xi(i) = t/2, and is 0 at x = 0 and x = t.
                    EI = 0.013020833333333334 * t * (t * 1000) ^ 3
                    For i = 1 To nPts
                        da = NS.xi(i)
                        Dim tt As Single
                        tt = -0.041666666666666664 * (2 * t * (da) ^ 3 - (da) ^ 4 - ((t) ^ 3) * da) * (10 ^ 9)
                        D1(i) = tt / EI * NS.defpr
                    Next i

                    For i = 1 To nPts
                        ' For t = 3 and 51 points, the step is 3/50 = 0.06, so point 1 is at 0 and
                        ' point 51 at 3.
                        Positiona(i) = (((t) / (nPts - 1)) * (i - 1))
                        ' Deflection at each point is the sum of NS.defii, NS.defAi and the D1
                        ' shape term; moment is stored negated so that tM passes that sign on.
                        DefTa(i) = NS.defii(i) + NS.defAi(i) + D1(i)
                        tMa(i) = -NS.Mi(i)
                        tVa(i) = NS.Vi(i)
                    Next i
                    ' With no parallel or perpendicular loads, the sampled arrays are replaced by
                    ' closed forms. For t = 3 and NS.Va = 10, the midspan moment is 10/3·2.25 − 15
                    ' = −7.5, and the shear falls from 10 at x = 0 to −10 at x = 3. The midspan
                    ' deflection equals NS.defpr + NS.def + NS.defA.
                    If (NUMALL = 0 And NUMALR = 0) Then
                        Dim ED1, ED11 As Single
                        EI = 0.013020833333333334 * t * (t * 1000) ^ 3
                        For i = 1 To nPts
                            ED1 = ((t) / (nPts - 1) * (i - 1))
                            tMa(i) = NS.Va / t * (ED1) ^ 2 - NS.Va * ED1
                            tVa(i) = (1 - 2 * ED1 / t) * NS.Va
                            ED11 = -0.041666666666666664 * (2 * t * (ED1) ^ 3 - (ED1) ^ 4 - ((t) ^ 3) * (ED1)) * (10 ^ 9)
                            DefTa(i) = ED11 / (EI) * (NS.defpr + NS.def + NS.defA)
                        Next i
                    End If
                Else
                    On Error GoTo L0
                    CalcGraphicsCalledFlag = False
                    Call ClearErrorProps()
                    ' NumberOfPoints of 0 or less is rejected here, before any array is sized or
                    ' the analysis rerun.
                    If Not NumberOfPoints > 0 Then
                        lError_Code = -2147219498
                        lError_Message = "NumberOfPoints value should be greater than 0."
                        lError_Source = "Method: CalcGraphics"
                        Return False
                    End If
                    If Not nPoints_Initial = NumberOfPoints Then
                        recalculateNeeded = True
                    ElseIf Not AnalyseCalled_Initial Then
                        recalculateNeeded = True
                    End If
                    If recalculateNeeded Then
                        InitFlag = True
                        nPoints = NumberOfPoints
                        analyseStatus = analyse()
                        If Not analyseStatus Then Return False
                    End If
                    'calculate positions
                    Dim tt As New lorvaraEurocodeSupportCalcs.lorvara_cls_utils
                    ReDim tMa(nPts)
                    ReDim tVa(nPts)
                    ReDim Positiona(nPts)
                    ReDim DefTa(nPts)
                    Dim tM(nPts), tV(nPts) As Single
                    Dim D1(nPts) As Double
                    Dim t As Single, da As Single, bb As Single
                    bb = Slab.clearSpan
                    t = Slab.Leff
                    Dim dxi As Double
                    ' Sampling positions start at 0 and step by Leff/(N−1), so N = 5 with Leff = 4
                    ' gives 0, 1, 2, 3 and 4. xitemp has one more slot than needed, and its last
                    ' element stays 0.
                    dxi = Slab.Leff / (NumberOfPoints - 1)
                    Dim xitemp(NumberOfPoints) As Double
                    xitemp(0) = 0
                    For i = 0 To NumberOfPoints - 1
                        If i > 0 Then
                            xitemp(i) = xitemp(i - 1) + dxi
                        End If
                    Next i


                    Dim EI As Single
                    EI = 0.013020833333333334 * t * (t * 1000) ^ 3
                    For i = 1 To nPts
                        ' xitemp is 0-based while the output arrays are 1-based here, hence
                        ' xitemp(i − 1) for point i.
                        da = xitemp(i - 1)
                        Dim ttd As Single
                        ttd = -0.041666666666666664 * (2 * t * (da) ^ 3 - (da) ^ 4 - ((t) ^ 3) * da) * (10 ^ 9)
                        D1(i) = ttd / EI * NS.defpr
                    Next i
                    ' Element 0 of tMa and tVa is unused in the BS5950 layout, because the getters
                    ' read Index directly, so it is set to 0.
                    tMa(0) = 0
                    tVa(0) = 0
                    For i = 1 To nPts
                        Positiona(i) = (((t) / (nPts - 1)) * (i - 1))
                        Dim ttt As Double, tttA As Double = 0
                        ' The two deflection parts are summed as in the 51-point path.
                        tt.SimpleInterpolation(xitemp(i - 1), NS.xi, NS.defii, ttt)
                        tt.SimpleInterpolation(xitemp(i - 1), NS.xi, NS.defAi, tttA)
                        ttt += tttA + D1(i)
                        DefTa(i) = ttt
                        ' ttt is reset before the moment lookup so that no part of the deflection
                        ' total leaks into it; the shear lookup then reuses ttt.
                        ttt = 0
                        tt.SimpleInterpolation(xitemp(i - 1), NS.xi, NS.Mi, ttt)
                        tMa(i) = -ttt
                        tt.SimpleInterpolation(xitemp(i - 1), NS.xi, NS.Vi, ttt)
                        tVa(i) = ttt
                    Next i
                    ' The same no-load closed form as the 51-point path, evaluated at the evenly
                    ' spaced positions.
                    If (NUMALL = 0 And NUMALR = 0) Then
                        Dim ED1, ED11 As Single
                        EI = 0.013020833333333334 * t * (t * 1000) ^ 3
                        For i = 1 To nPts
                            ED1 = ((t) / (nPts - 1) * (i - 1))
                            tMa(i) = NS.Va / t * (ED1) ^ 2 - NS.Va * ED1
                            tVa(i) = (1 - 2 * ED1 / t) * NS.Va
                            ED11 = -0.041666666666666664 * (2 * t * (ED1) ^ 3 - (ED1) ^ 4 - ((t) ^ 3) * (ED1)) * (10 ^ 9)
                            DefTa(i) = ED11 / (EI) * (NS.defpr + NS.def + NS.defA)
                        Next i
                    End If
                End If

            ' The Eurocode branch works on 0-based arrays of NumberOfPoints entries and takes its
            ' values from rslt_pim rather than from modGLB.NS. It neither checks NumberOfPoints
            ' nor reruns the analysis, so a prior successful analyse is its precondition.
            Case design_code.EC3_EC4

                Dim dxi As Double
                dxi = Slab.Leff / (NumberOfPoints - 1)
                ' xitemp holds NumberOfPoints positions from 0 to Slab.Leff; for 11 points and
                ' Leff 5 the step is 0.5.
                Dim xitemp(NumberOfPoints - 1) As Double

                ' All ULS arrays are sized from the centroid count of the first ULS case, so the
                ' M_des, V_des and M_plRd arrays of both cases are expected to be no longer than
                ' that. CopyTo fails on a longer source.
                Dim oElem1Steel(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object
                Dim oElem1Conc(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object

                Dim oElem2Steel(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object
                Dim oElem2Conc(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object

                Dim oPosition(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object
                ' Position here is a local array and shadows the Position property for the rest of
                ' this branch.
                Dim Position(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object

                rslt_pim.slab_res1_uls_lc1.M_des.CopyTo(oElem1Steel)
                rslt_pim.slab_res1_uls_lc1.V_des.CopyTo(oElem2Steel)

                rslt_pim.slab_res2_uls_lc2.M_des.CopyTo(oElem1Conc)
                rslt_pim.slab_res2_uls_lc2.V_des.CopyTo(oElem2Conc)

                Dim oElem4Steel1(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object
                Dim oElem4Conc1(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object

                rslt_pim.slab_res1_uls_lc1.M_plRd.CopyTo(oElem4Steel1)
                rslt_pim.slab_res2_uls_lc2.M_plRd.CopyTo(oElem4Conc1)

                rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.CopyTo(Position)

                For i As Integer = 0 To Position.Length - 1
                    oPosition(i) = Position(i)
                Next

                Dim tt As New lorvaraEurocodeSupportCalcs.lorvara_cls_utils

                ReDim tMa(NumberOfPoints - 1)
                ReDim tVa(NumberOfPoints - 1)
                ReDim tMPlRda(NumberOfPoints - 1)
                xitemp(0) = 0
                For i = 0 To NumberOfPoints - 1
                    If i > 0 Then
                        xitemp(i) = xitemp(i - 1) + dxi
                    End If
                Next

                Dim temp As Double
                Dim tempMPlRd As Double
                For i As Integer = 0 To NumberOfPoints - 1
                    ' When NS.Map equals NS.Map2_EC, the moment and plastic resistance come from
                    ' the second ULS case; otherwise they come from the first. The shear choice
                    ' below tests NS.Va against NS.Va2_EC on its own, so moment and shear can come
                    ' from different cases.
                    If (NS.Map = NS.Map2_EC) Then
                        tt.SimpleInterpolation(xitemp(i), oPosition, oElem1Conc, temp)
                        tt.SimpleInterpolation(xitemp(i), oPosition, oElem4Conc1, tempMPlRd)
                    Else

                        tt.SimpleInterpolation(xitemp(i), oPosition, oElem1Steel, temp)
                        tt.SimpleInterpolation(xitemp(i), oPosition, oElem4Steel1, tempMPlRd)
                    End If

                    ' Moment and resistance are stored negated, matching the sign the tM and
                    ' tMplRd getters pass on.
                    tMa(i) = -temp
                    tMPlRda(i) = -tempMPlRd

                    If i < NumberOfPoints Then

                        If (NS.Va = NS.Va2_EC) Then
                            tt.SimpleInterpolation(xitemp(i), oPosition, oElem2Conc, temp)
                        Else
                            tt.SimpleInterpolation(xitemp(i), oPosition, oElem2Steel, temp)
                        End If

                        tVa(i) = temp
                    End If

                Next i

                ' Deflection is taken from the SLS imposed-occupancy-partitions result, whose
                ' centroid positions can differ from the ULS ones, hence the separate position
                ' array.
                Dim oElem4Conc2(rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions.element_centroid_from_origin.Count - 1) As Object

                rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions.element_centroid_from_origin.CopyTo(oElem4Conc2)
                ReDim DefTa(NumberOfPoints - 1)

                Dim oElemDefiiConc(oElem4Conc2.Length - 1) As Object
                Dim oElemDefAiConc(oElem4Conc2.Length - 1) As Object
                Dim oElemDefPropRemConc(oElem4Conc2.Length - 1) As Object

                ' The loop bound is NS.defii.Length, while the target arrays are sized from the
                ' SLS centroid count, so NS.defii, defAi and defPropRem must not be longer than
                ' that count.
                For i = 0 To NS.defii.Length - 1
                    oElemDefiiConc(i) = NS.defii(i)
                    oElemDefAiConc(i) = NS.defAi(i)
                    oElemDefPropRemConc(i) = NS.defPropRem(i)
                Next
                Dim oElem4Conc1Total(oElemDefiiConc.Length - 1) As Object
                For i = 0 To oElemDefiiConc.Length - 1
                    ' The total deflection at each centroid is the sum of NS.defii, NS.defAi and
                    ' NS.defPropRem, added as Object values.
                    oElem4Conc1Total(i) = oElemDefiiConc(i) + oElemDefAiConc(i) + oElemDefPropRemConc(i)
                Next
                ReDim DefTa(NumberOfPoints - 1)


                For i As Integer = 0 To NumberOfPoints - 1
                    tt.SimpleInterpolation(xitemp(i), oElem4Conc2, oElem4Conc1Total, temp)
                    ' The interpolated total is multiplied by 1000 before it is stored; DefT then
                    ' negates it.
                    DefTa(i) = temp * 1000
                Next

                Dim Position1(oElem4Conc2.Length - 1) As Object
                For i As Integer = 0 To Position1.Length - 1
                    Position1(i) = oElem4Conc2(i)
                Next


                ReDim Positiona(NumberOfPoints - 1)
                Dim AuxPosition As Double = 0
                For i As Integer = 0 To NumberOfPoints - 1
                    ' Each reported position comes from interpolating the SLS centroid positions
                    ' at xitemp(i), the same lookup used for the deflection at that point.
                    tt.SimpleInterpolation(xitemp(i), oElem4Conc2, Position1, AuxPosition)
                    Positiona(i) = AuxPosition

                Next

            ' Mirrors the EC3_EC4 branch step for step, using the ANZS utility class for
            ' interpolation and the same rslt_pim result objects.
            Case design_code.ANZS
                Dim dxi As Double
                dxi = Slab.Leff / (NumberOfPoints - 1)
                Dim xitemp(NumberOfPoints - 1) As Double
                Dim i As Integer

                Dim oElem1Steel(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object
                Dim oElem1Conc(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object

                Dim oElem2Steel(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object
                Dim oElem2Conc(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object

                Dim oPosition(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object
                Dim Position(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object

                rslt_pim.slab_res1_uls_lc1.M_des.CopyTo(oElem1Steel)
                rslt_pim.slab_res1_uls_lc1.V_des.CopyTo(oElem2Steel)

                rslt_pim.slab_res2_uls_lc2.M_des.CopyTo(oElem1Conc)
                rslt_pim.slab_res2_uls_lc2.V_des.CopyTo(oElem2Conc)

                Dim oElem4Steel1(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object
                Dim oElem4Conc1(rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.Count - 1) As Object

                rslt_pim.slab_res1_uls_lc1.M_plRd.CopyTo(oElem4Steel1)
                rslt_pim.slab_res2_uls_lc2.M_plRd.CopyTo(oElem4Conc1)

                rslt_pim.slab_res1_uls_lc1.element_centroid_from_origin.CopyTo(Position)

                For i = 0 To Position.Length - 1
                    oPosition(i) = Position(i)
                Next

                Dim tt As New lorvaraANZSSupportCalcs.lorvara_cls_utils

                ReDim tMa(NumberOfPoints - 1)
                ReDim tVa(NumberOfPoints - 1)
                ReDim tMPlRda(NumberOfPoints - 1)
                xitemp(0) = 0
                For i = 0 To NumberOfPoints - 1
                    If i > 0 Then
                        xitemp(i) = xitemp(i - 1) + dxi
                    End If
                Next
                Dim temp As Double
                Dim tempMPlRd As Double
                For i = 0 To NumberOfPoints - 1
                    ' The same case selection as the Eurocode branch: NS.Map against NS.Map2_EC
                    ' for moment, and NS.Va against NS.Va2_EC for shear.
                    If (NS.Map = NS.Map2_EC) Then
                        tt.SimpleInterpolation(xitemp(i), oPosition, oElem1Conc, temp)
                        tt.SimpleInterpolation(xitemp(i), oPosition, oElem4Conc1, tempMPlRd)
                    Else
                        tt.SimpleInterpolation(xitemp(i), oPosition, oElem1Steel, temp)
                        tt.SimpleInterpolation(xitemp(i), oPosition, oElem4Steel1, tempMPlRd)
                    End If
                    tMa(i) = -temp
                    tMPlRda(i) = -tempMPlRd


                    If i < NumberOfPoints Then
                        If (NS.Va = NS.Va2_EC) Then
                            tt.SimpleInterpolation(xitemp(i), oPosition, oElem2Conc, temp)
                        Else
                            tt.SimpleInterpolation(xitemp(i), oPosition, oElem2Steel, temp)
                        End If
                        tVa(i) = temp
                    End If

                Next i

                Dim oElem4Conc2(rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions.element_centroid_from_origin.Count - 1) As Object

                rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions.element_centroid_from_origin.CopyTo(oElem4Conc2)
                ReDim DefTa(NumberOfPoints - 1)

                Dim oElemDefiiConc(oElem4Conc2.Length - 1) As Object
                Dim oElemDefAiConc(oElem4Conc2.Length - 1) As Object
                Dim oElemDefPropRemConc(oElem4Conc2.Length - 1) As Object
                For i = 0 To NS.defii.Length - 1
                    oElemDefiiConc(i) = NS.defii(i)
                    oElemDefAiConc(i) = NS.defAi(i)
                    oElemDefPropRemConc(i) = NS.defPropRem(i)
                Next

                Dim oElem4Conc1Total(oElemDefiiConc.Length - 1) As Object
                For i = 0 To oElemDefiiConc.Length - 1
                    oElem4Conc1Total(i) = oElemDefiiConc(i) + oElemDefAiConc(i) + oElemDefPropRemConc(i)
                Next
                ReDim DefTa(NumberOfPoints - 1)
                For i = 0 To NumberOfPoints - 1
                    tt.SimpleInterpolation(xitemp(i), oElem4Conc2, oElem4Conc1Total, temp)
                    ' Scaled by 1000 as in the Eurocode branch, so DefT reports both codes on the
                    ' same basis.
                    DefTa(i) = temp * 1000
                Next

                Dim Position1(oElem4Conc2.Length - 1) As Object
                For i = 0 To Position1.Length - 1
                    Position1(i) = oElem4Conc2(i)
                Next

                ReDim Positiona(NumberOfPoints - 1)

                Dim AuxPosition As Double = 0
                For i = 0 To NumberOfPoints - 1
                    tt.SimpleInterpolation(xitemp(i), oElem4Conc2, Position1, AuxPosition)
                    Positiona(i) = AuxPosition

                Next
        End Select

        ' Recorded for every design code. The indexed getters use it as their upper bound, so it
        ' has to match the array lengths just built.
        NumberOfGraphicsPoints = NumberOfPoints

        ' Only a BS5950 rerun sets recalculateNeeded. The earlier nPoints is restored, and each
        ' step the caller had already run is repeated in the order analyse, printCS, printNS, so
        ' the shared results again match the caller's point count.
        If recalculateNeeded And (AnalyseCalled_Initial Or PrintCSCalled_Initial Or PrintNSCalled_Initial) Then

            nPoints = nPoints_Initial
            InitFlag = True

            If AnalyseCalled_Initial Then
                analyseStatus = analyse()
                ' A failure in any rerun returns False without setting CalcGraphicsCalledFlag,
                ' even though the diagram arrays are already filled.
                If Not analyseStatus Then Return False
            End If

            If PrintCSCalled_Initial Then
                analyseStatus = printCS()
                If Not analyseStatus Then Return False
            End If

            If PrintNSCalled_Initial Then
                analyseStatus = printNS()
                If Not analyseStatus Then Return False
            End If
        End If

        CalcGraphicsCalledFlag = True
        CalcGraphics = True
        Exit Function
' Only errors raised after an On Error GoTo L0 has run, which happens in the BS5950 branch, arrive
' here. The handler copies Err into the report and returns False.
L0:
        lError_Code = Err.Number
        lError_Message = Err.Description
        lError_Source = "Method: CalcGraphics"
        CalcGraphics = False

    End Function

    ''' <summary>
    ''' Copies every stored input field into the shared structures in one pass. modMAIN.Main runs
    ''' between the two groups: the span and general settings are in place when it runs, and
    ''' everything assigned after it, from Bar onwards, replaces whatever Main left in those fields.
    ''' </summary>
    Private Sub SetGlobalsFromProps()

        modGLB.typeofdeck = ltypeofdeck 'global
        modGLB.conType = lconType 'global
        modGLB.FBond_Lim = lFbond_Lim 'global
        modGLB.pdlim = lpdlim 'global
        modGLB.SpanType = lspanType 'global
        ' SPAN comes from lspan; this is the value the span getter and L read back.
        modGLB.SPAN = lspan          'global
        modGLB.SPAN1 = lspan1 'global
        modGLB.SPAN2 = lspan2 'global
        modGLB.propWidth = lpropWidth 'global
        modGLB.SupWidth = lsupwidth 'global
        modGLB.curVersion = lcurVersion
        Call modMAIN.Main()
        'two sections of variables

        Bar.A = lbar_a 'global
        Bar.Apm = lbar_apm 'global
        Bar.dia = lbar_dia 'global
        Bar.py = lbar_py 'global
        Bar.yr = lbar_yr 'global
        modGLB.Vdove = lVdove 'global 
        Deck.Ap = ldeck_ap
        Deck.Ape = ldeck_ape
        Deck.Em = ldeck_Em 'global
        Deck.h = ldeck_h 'global
        Deck.Ix = ldeck_Ix 'global
        Deck.Kr = ldeck_Kr 'global
        Deck.Mr = ldeck_Mr 'global
        Deck.EIhog_k = ldeck_EIhog_k
        Deck.EIhog_m = ldeck_EIhog_m
        Deck.MrN = ldeck_MrN
        Deck.MrP = ldeck_MrP 'global
        Deck.Prop = ldeck_Prop 'global
        Deck.Pw = ldeck_Pw 'global
        Deck.PwEnd = ldeck_PwEnd 'global
        Deck.LongShearMeth = ldeck_longShearMeth 'global
        Deck.BendingWebCrushingMethod = ldeck_BendingWebCrushingMethod
        Deck.py = ldeck_py 'global
        Deck.pyR = ldeck_pyR 'global
        Deck.pyFireMax = ldeck_pyFireMax 'global
        ' These two deck inputs go to AnOptions rather than Deck.
        AnOptions.PermanentFormwork = ldeck_shutter 'global
        AnOptions.SimplySupportedCS = ldeck_simplySupported 'global
        Deck.st = ldeck_st 'global
        Deck.t = ldeck_t 'global
        ' deck_tauuRD is stored under the shorter name Deck.tau.
        Deck.tau = ldeck_tauuRD 'global
        Deck.tn = ldeck_tn 'global
        Deck.wcr = ldeck_wcr 'global
        Deck.wt = ldeck_wt 'global
        Deck.wtr = ldeck_wtr 'global
        Deck.yp = ldeck_yp 'global
        Deck.PNA = ldeck_PNA
        Deck.bearingW = ldeck_bearingW
        Deck.intRadius = ldeck_intRadius
        Deck.MfRd = ldeck_MfRd
        Deck.MplRd = ldeck_MplRd
        Deck.FibreDataRefYield = ldeck_FibreDataRefYield
        Deck.Ixh = ldeck_Ixh
        Deck.WCC = ldeck_WCC
        Deck.MP_lowerlimit = ldeck_MP_lowerlimit
        Deck.Interaction_limit = ldeck_Interaction_limit
        Deck.RP_factor = ldeck_RP_factor
        Deck.MrNResidual = ldeck_MrNResidual
        Deck.deck_volume = ldeck_volume
        CS.plastic_hinge_at_support = cs_plastic_hinge_at_support

        Slab.alpha = lslab_alpha 'global
        Slab.class_Renamed = lslab_class 'global
        Slab.fck = lslab_fck 'global
        Slab.fcu = lslab_fcu 'global
        Slab.h = lslab_h 'global
        Slab.hs = lslab_hs 'global
        ' slab_reinfType has already been limited to 0 or 1 by its setter.
        Slab.reinfType = lslab_reinfType 'global
        Slab.rhoD = lslab_rhoD 'global
        Slab.RhoS = lslab_RhoS 'global
        Slab.rhoW = lslab_rhoW 'global
        Slab.type = lslab_type 'global

        ' The fire inputs are copied before analyse compares Fire.prd with Fire.prdMax to set
        ' Fibre.Flag.
        Fire.Meth = lfire_Meth         'global (no calculation of the variable but code is on the variable)
        Fire.prd = lfire_prd                 'code available
        Fire.prdMax = lfire_prdmax 'global       (no calculation of the variable but code is on the variable)
        Fire.Pro = lfire_Pro                   'code available

        Mesh.A = lmesh_A
        Mesh.cover = lmesh_cover 'global
        Mesh.py = lmesh_py 'global
        Mesh.type = lmesh_type 'global
        Mesh.layer = lmesh_layer 'global
        Stud.dia = lstud_dia 'global
        Stud.No = lstud_no 'global
        Stud.Use = lstud_use 'global

        ' Only the lLoad fields listed here are copied; lLoad values with Friend setters stay as
        ' the analysis set them.
        lLoad.ilo = llLoad_ilo 'global
        lLoad.ilp = llLoad_ilp 'global
        lLoad.scs = llLoad_scs 'global
        lLoad.sfi = llLoad_sfi 'global
        lLoad.ild = llLoad_ild
        lLoad.NFL = llLoad_NFL
        lLoad.cdL = llLoad_cdL
        lLoad.idL = llLoad_idL
        lLoad.tdL = llLoad_tdL
        lLoad.cdLA = llLoad_cdLA
        lLoad.idLA = llLoad_idLA
        lLoad.tdLA = llLoad_tdLA
        lLoad.cdLnP = llLoad_cdLnP
        lLoad.cdLAnP = llLoad_cdLAnP

        ' UKpsf

        UKpsf.dead = lpsf_dead     'global
        UKpsf.Fire = lpsf_FIRE     'global
        UKpsf.live = lpsf_live     'global
        UKpsf.sdead = lpsf_sdead     'global

        ' All factor sets are copied on every call, whichever design code curProject.icode holds.
        Europsf.gamg = lEuropsf_gamma_G
        Europsf.gamq = lEuropsf_gamma_Q
        Europsf.gamm0 = lEuropsf_gamma_M0
        Europsf.gamm1 = lEuropsf_gamma_M1
        Europsf.gamc = lEuropsf_gamma_C
        Europsf.gams = lEuropsf_gamma_S
        Europsf.gamma_VS = lEuropsf_gamma_VS
        Europsf.xi = lEuropsf_xi
        Europsf.psi0 = lEuropsf_psi0
        Europsf.psi1 = lEuropsf_psi1
        Europsf.psi2 = lEuropsf_psi2
        ' ANZsf
        ANZsf.phi_v = lANZsf_phi_v             'global
        ANZsf.phi_cs = lANZsf_phi_cs           'global
        ANZsf.phi_sr = lANZsf_phi_sr           'global
        ANZsf.phi_ls = lANZsf_phi_ls          'global
        ' cs_VS is the only cs_ input held in a field, and it is copied here into CS.VS.
        CS.VS = lCS_VS
        Call_Modify_MRCurve = lRun_ModifyMRCurve
        AnOptions.IEMflag = liem_flag
        ' The design code is assigned last. CalcGraphics and the indexed getters switch on
        ' curProject.icode, so a new curProject_iCode takes effect only once this copy has run.
        curProject.icode = lcurProject_icode
        AnOptions.UseDutchVericalShearModel = m_useDutchVericalShearModel
    End Sub
End Class
End Namespace

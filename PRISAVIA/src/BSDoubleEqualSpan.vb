''' <summary>
''' Two-span beam with span L on each side of the middle support c, carrying w1 on the first span
''' and w2 on the second. EIs is used between each end and the zero-moment point near it, and EIh
''' between those points and the middle support.
''' </summary>
Public Class BSDoubleEqualSpan

    Dim m_w1 As Double
    Dim m_w2 As Double
    Dim m_EIs As Double
    Dim m_EIh As Double
    Dim m_Ra As Double
    Dim m_Rc As Double
    Dim m_Re As Double
    Dim m_ta As Double
    Dim m_tc As Double
    Dim m_te As Double
    Dim m_Msmax As Double
    Dim m_Mhmax As Double
    Dim m_d1 As Double
    Dim m_d2 As Double
    Dim m_S1 As Double
    Dim m_S2 As Double
    Dim m_MAX_SHEAR As Double
    Dim m_MAX_MOMENT As Double
    Dim m_MAX_REACTION As Double
    Dim m_MAX_DEFLECTION As Double
    Public m_noruns As Integer
    Dim m_SPAN As Double

    '    member of class
    Public WriteOnly Property inp_SPAN() As Double
        Set(ByVal Value As Double)
            m_SPAN = Value
        End Set
    End Property

    '    member of class
    Public WriteOnly Property inp_w1() As Double
        Set(ByVal Value As Double)
            m_w1 = Value
        End Set
    End Property
    '    member of class
    Public WriteOnly Property inp_w2() As Double
        Set(ByVal Value As Double)
            m_w2 = Value
        End Set
    End Property

    '    member of class
    Public WriteOnly Property inp_EIs() As Double
        Set(ByVal Value As Double)
            m_EIs = Value
        End Set
    End Property
    '    member of class
    Public WriteOnly Property inp_EIh() As Double
        Set(ByVal Value As Double)
            m_EIh = Value
        End Set
    End Property
    '    member of class

    Public ReadOnly Property res_R_a() As Double
        Get
            res_R_a = m_Ra
        End Get
    End Property
    '    member of class
    Public ReadOnly Property res_R_c() As Double
        Get
            res_R_c = m_Rc
        End Get
    End Property

    '    member of class
    Public ReadOnly Property res_R_e() As Double
        Get
            res_R_e = m_Re
        End Get
    End Property
    '    member of class
    Public ReadOnly Property res_t_a() As Double
        Get
            res_t_a = m_ta
        End Get
    End Property

    '    member of class

    Public ReadOnly Property res_t_c() As Double
        Get
            res_t_c = m_tc
        End Get
    End Property

    '    member of class

    Public ReadOnly Property res_t_e() As Double
        Get
            res_t_e = m_te
        End Get

    End Property
    '    member of class

    Public ReadOnly Property res_Msmax() As Double
        Get
            res_Msmax = m_Msmax
        End Get
    End Property

    '    member of class

    Public ReadOnly Property res_Mhmax() As Double
        Get
            res_Mhmax = m_Mhmax
        End Get
    End Property
    '    member of class

    Public ReadOnly Property res_d1() As Double
        Get
            res_d1 = m_d1

        End Get
    End Property

    Public ReadOnly Property res_d2() As Double
        Get
            res_d2 = m_d2
        End Get
    End Property

    Public ReadOnly Property res_S1() As Double
        Get
            res_S1 = m_S1
        End Get
    End Property


    Public ReadOnly Property res_S2() As Double
        Get
            res_S2 = m_S2
        End Get
    End Property


    Public Property pri_MAX_SHEAR() As Double
        Get
            pri_MAX_SHEAR = m_MAX_SHEAR
        End Get
        Set(ByVal Value As Double)
            m_MAX_SHEAR = Value
        End Set
    End Property
    Public Property pri_MAX_MOMENT() As Double
        Get
            pri_MAX_MOMENT = m_MAX_MOMENT
        End Get
        Set(ByVal Value As Double)
            m_MAX_MOMENT = Value
        End Set
    End Property
    Public Property pri_MAX_REACTION() As Double
        Get
            pri_MAX_REACTION = m_MAX_REACTION
        End Get
        Set(ByVal Value As Double)
            m_MAX_REACTION = Value
        End Set
    End Property
    Public Property pri_MAX_DEFLECTION() As Double
        Get
            pri_MAX_DEFLECTION = m_MAX_DEFLECTION
        End Get
        Set(ByVal Value As Double)
            m_MAX_DEFLECTION = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as Integer, so a fractional value is rounded by CInt.
    ''' </summary>
    Public Property noruns() As Double
        Get
            noruns = m_noruns
        End Get
        Set(ByVal Value As Double)
            m_noruns = CInt(Value)
        End Set
    End Property

 ''' <summary>
 ''' The inp_ values must be set before this is called. w1 must be nonzero because it is a divisor
 ''' throughout.
 ''' </summary>
 Public Sub solver()

'
' Ra = reaction a
' Rc = reaction c (middle support reaction)
' Re = reaction e
' ta = deflection at a
' tc = deflection at c
' te = deflection at e
' L = length of region Ra
' L1 = total length
' m1 = value of loading region w1 at start of region L1
' m as if based counted from 0 as the origin
' actually load region counted from Lend1 only
' so the value of m1 = value of load at distance 2 * L - Lend1 - Lend2
'
    Dim myRa, myRc, myRe, myta, mytc, myte As Double
    Dim L, w1, w2, EIs, EIh, L1 As Double
    Dim i, k As Double
    L = m_SPAN   ' half the span
    w1 = m_w1    '1kN loading
    w2 = m_w2    ' 1kN loading
    EIs = m_EIs   '1Nmm2
    EIh = m_EIh  '1Nmm2
'
' conventional structural analysis - slope and deflection method
' moving load on continuous beam to determine when a half the support moment is
' equal to the first span mid-span moment.
' iteration routine to determine what it is, but it may not be a closed form solution
'  special condition when w2 = 0
'
    If w2 <= 0 Then
        solver2(myRa, myRc, myRe, myta, mytc, myte)
    Else
        Dim z0 As Double
        Dim zi As Double
' conventional structural analysis - that done in modular design these values are for the work
        i = w2 / w1

        z0 = 0
        zi = (1 + i ^ 3) / 24 * (1 / EIs - 1 / EIh) * z0 ^ 4 - (1 + i ^ 2) * L / 6 * (1 / EIs - 1 / EIh) * z0 ^ 3 + (1 + i) * L ^ 2 / 4 * (1 / EIs - 1 / EIh) * z0 ^ 2 - L ^ 3 * z0 / (3 * EIs) + (1 + 1 / i) * L ^ 4 / (24 * EIs)

        ' Steps z0 up from 0 in increments of 0.0001 until the compatibility expression reaches
        ' zero. This limits the resolution to 0.0001 length units, and a root at 0.5 takes 5000
        ' steps.
        Do While zi > 0
            z0 = z0 + 0.0001
            zi = (1 + i ^ 3) / 24 * (1 / EIs - 1 / EIh) * z0 ^ 4 - (1 + i ^ 2) * L / 6 * (1 / EIs - 1 / EIh) * z0 ^ 3 + (1 + i) * L ^ 2 / 4 * (1 / EIs - 1 / EIh) * z0 ^ 2 - L ^ 3 * z0 / (3 * EIs) + (1 + 1 / i) * L ^ 4 / (24 * EIs)
        Loop
        k = z0 * i
        ' Worked example with EIs = EIh, w1 = w2 = 1 and L = 3: z0 = L/4 = 0.75, so Re = Ra =
        ' 1.125 (3wL/8) and Rc = 6 - 2.25 = 3.75.
        myRe = w2 / 2 * (L - z0)  ' reaction at e
        myRa = w1 / 2 * (L - k) ' reaction at a
' reaction at c
        myRc = L * w1 + L * w2 - myRa - myRe    ' reaction at the middle of the beam
' intermediate formula no.1
        mytc = w1 / L * (((L - k) ^ 4) / (24 * EIs) - (L - k) ^ 2 * k ^ 2 / (4 * EIh) - (L - k) * k ^ 3 / (3 * EIh) - k ^ 4 / (8 * EIh))
        myta = w1 * (2 * myRa / w1) ^ 3 / (24 * EIs) - w1 * (L - 2 * myRa / w1) ^ 3 / (6 * EIh) - myRa * (L - 2 * myRa / w1) ^ 2 / (2 * EIh) - mytc 'intermediate formula no.2
        myte = w2 * (2 * myRe / w2) ^ 3 / (24 * EIs) - w2 * (L - 2 * myRe / w2) ^ 3 / (6 * EIh) - myRe * (L - 2 * myRe / w2) ^ 2 / (2 * EIh) + mytc ' intermediate formula no.3
        m_Ra = CDbl(myRa)
        m_Rc = CDbl(myRc)
        m_Re = CDbl(myRe)
        m_ta = CDbl(myta)
        m_tc = CDbl(mytc)
        m_te = CDbl(myte)
        L1 = 2 * L - 2 * myRe / w2
        ' A negative Re from this method means the result is replaced by the solver2 solution.
        If 2 * myRe / w2 < 0 Then
            solver2(myRa, myRc, myRe, myta, mytc, myte)
        End If
    End If
' now for deflections and bending moments
' smallest nxn of nxn half the length  of beam
    Dim k1 As Integer
    Dim deltax As Double
    k1 = 0
    Dim defcrit As Double
    Dim defcrit1 As Double
    Dim defcalc As Double
    Dim my As Double
    Dim validm As Double
    Dim validi As Double
    Dim MSp As Double
    Dim hSp As Double
    defcrit = 0
    defcrit1 = 0
    validm = 0
    validi = 0

    ' Span 1 is sampled at 101 points, x = 0 to L. Its moment is -Ra x + w1 x^2 / 2, which is zero
    ' at x = 2 Ra / w1. Sagging moments are therefore negative.
    Do     ' values below the uls line

    deltax = k1 * L / 100     ' distance from the end of the beam arranged in 100 divisions

    defcalc = def(deltax, L, w1, w2, EIs, EIh, myRa, myRc, myRe, myta, mytc, myte)
    my = -myRa * deltax + w1 * deltax ^ 2 / 2
    If Math.Abs(defcalc) > Math.Abs(defcrit) Then
        defcrit = defcalc
    End If
    If my < validm Then
        validm = my
    End If
    If my > validi Then
        validi = my
    End If
        k1 = k1 + 1
    Loop While k1 <= 100

    ' Span 2 restarts at k1 = 100, so x = L is sampled in both loops. defcrit holds the largest
    ' magnitude on span 1 and defcrit1 the largest on span 2.
    k1 = 100
    Do  ' values above the inflection point
        deltax = k1 * L / 100
        defcalc = def(deltax, L, w1, w2, EIs, EIh, myRa, myRc, myRe, myta, mytc, myte)
        my = -myRa * deltax + w1 * deltax ^ 2 / 2 - myRc * (deltax - L) - w1 * (deltax - L) ^ 2 / 2 + w2 * (deltax - L) ^ 2 / 2
        If Math.Abs(defcalc) > Math.Abs(defcrit1) Then
            defcrit1 = defcalc
        End If
        If my < validm Then
            validm = my
        End If

        If my > validi Then
            validi = my
        End If
        k1 = k1 + 1
    Loop While k1 <= 200
    ' The most negative moment is reported as a positive sagging moment, and the most positive
    ' moment as the hogging moment.
    MSp = -validm    ' sagging moment
    hSp = validi
    m_Msmax = MSp
    m_Mhmax = hSp
    m_d1 = defcrit
    m_d2 = defcrit1

    Dim myt6, myt8 As Double
    ' Shear just left of the middle support. In the worked example it is 3 - 1.125 = 1.875, and
    ' the shear to the right is 3.75 - 1.875 = 1.875.
    myt6 = -myRa + w1 * L    ' Sd1 the value of the shear force at L
    myt8 = (myt6 - myRc) * (-1)  'Sd2 the value of the shear force at L+
    m_S1 = myt6
    m_S2 = myt8
    Dim zk As Double
    zk = myt6
    If myt6 < myt8 Then
        zk = myt8
    End If
End Sub
''' <summary>
''' This is the case with an unloaded second span. Here Re = -w1 i / 2 is zero or negative, and te
''' is set to 0.
''' </summary>
Private Sub solver2(ByRef Ra As Object, ByRef Rc As Object, ByRef Re As Object, ByRef ta As Object, ByRef tc As Object, ByRef te As Object)

    Dim L, w1, w2, EIs, EIh As Double
    Dim i As Double
    L = m_SPAN   ' half the span
    w1 = m_w1    '1kN loading
    w2 = m_w2    ' 1kN loading
    EIs = m_EIs   '1Nmm2
    EIh = m_EIh  '1Nmm2
    i = 0
    Dim zi As Double
    zi = w1 / 24 * (1 / EIs - 1 / EIh) * i ^ 4 - w1 * L / 6 * (1 / EIs - 1 / EIh) * i ^ 3 + w1 * L ^ 2 / 4 * (1 / EIs - 1 / EIh) * i ^ 2 - w1 * L ^ 3 * i / 6 * (1 / EIs + 1 / EIh) + w1 * L ^ 4 / (24 * EIs) + w2 * L ^ 4 / (24 * EIh)

    Do While zi > 0
        i = i + 0.0001
        zi = w1 / 24 * (1 / EIs - 1 / EIh) * i ^ 4 - w1 * L / 6 * (1 / EIs - 1 / EIh) * i ^ 3 + w1 * L ^ 2 / 4 * (1 / EIs - 1 / EIh) * i ^ 2 - w1 * L ^ 3 * i / 6 * (1 / EIs + 1 / EIh) + w1 * L ^ 4 / (24 * EIs) + w2 * L ^ 4 / (24 * EIh)
    Loop
    Re = w2 * L / 2 - w1 * i / 2
    Ra = w1 / 2 * (L - i)
    Rc = L * w1 + L * w2 - Ra - Re
    tc = w2 * L ^ 3 / (8 * EIh) - Re * L ^ 2 / (3 * EIh)
    ta = w1 * (2 * Ra / w1) ^ 3 / (24 * EIs) - w1 * (L - 2 * Ra / w1) ^ 3 / (6 * EIh) - Ra * (L - 2 * Ra / w1) ^ 2 / (2 * EIh) - tc
    te = 0
    m_Ra = CDbl(Ra)
    m_Rc = CDbl(Rc)
    m_Re = CDbl(Re)
    m_ta = CDbl(ta)
    m_tc = CDbl(tc)
    m_te = CDbl(te)
End Sub

'    This function needs to be placed at a local level
'    It is the function used to calculate the value deflection
' at x
Private Function def(ByVal x As Double, ByVal L As Double, ByVal w1 As Double, ByVal w2 As Double, ByVal EIs As Double, ByVal EIh As Double, ByVal Ra As Double, ByVal Rc As Double, ByVal Re As Double, ByVal ta As Double, ByVal tc As Double, ByVal te As Double)
    Dim a, L1 As Double
    Dim Rp As Object
    ' a is the zero-moment point of span 1, where x = 2 Ra / w1.
    a = 2 * Ra / w1
    If w2 > 0 Then   'part of the beam is unloaded
        L1 = 2 * L - 2 * Re / w2
        Rp = Re
    Else
        L1 = 2 * L
        Rp = -Re

    End If
' prior to reach point of zero bending moment change uncracked state properties
    If x <= a Then
        def = Ra * x ^ 3 / (6 * EIs) - w1 * x ^ 4 / (24 * EIs) - (ta + w1 * a ^ 3 / (24 * EIs)) * x
    ElseIf x <= L Then 'up to the mid-span point use this formula
        def = (Ra + w1 * (L - a)) * (L - x) ^ 3 / (6 * EIh) - w1 * (L - x) ^ 4 / (24 * EIh) - (Ra * (L - a) + w1 * (L - a) ^ 2 / 2) * (L - x) ^ 2 / (2 * EIh) - tc * (L - x)
    ElseIf x <= L1 Then
        def = (Rp + w2 * (L1 - L)) * (x - L) ^ 3 / (6 * EIh) - w2 * (x - L) ^ 4 / (24 * EIh) - (Rp * (L1 - L) + w2 * (L1 - L) ^ 2 / 2) * (x - L) ^ 2 / (2 * EIh) + tc * (x - L)
    Else
        def = Re * (2 * L - x) ^ 3 / (6 * EIs) - w2 * (2 * L - x) ^ 4 / (24 * EIs) - (te + w2 * (2 * L - L1) ^ 3 / (24 * EIs)) * (2 * L - x)
    End If
End Function

    ''' <summary>
    ''' Zeroes the inputs and results and always returns True. m_SPAN, m_noruns and the pri_MAX_
    ''' values are left unchanged.
    ''' </summary>
    Public Function Init() As Boolean

        m_w1 = 0
        m_w2 = 0
        m_EIs = 0
        m_EIh = 0
        m_Ra = 0
        m_Rc = 0
        m_Re = 0
        m_ta = 0
        m_tc = 0
        m_te = 0
        m_Msmax = 0
        m_Mhmax = 0
        m_d1 = 0
        m_d2 = 0
        m_S1 = 0
        m_S2 = 0
        Init = True

    End Function
End Class

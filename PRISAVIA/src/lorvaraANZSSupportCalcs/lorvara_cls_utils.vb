' Provides numeric helpers for the support calculations: piecewise-linear lookup in a pair of
' parallel arrays, picking the smallest or largest of three or six values along with its argument
' position, and finding extremes over an ArrayList, a whole Double array or a clamped slice of
' one. Every method is an instance member and keeps no state between calls, so calls can come in
' any order. Results come back either as return values or through ByRef arguments, which are the
' interpolated X and the position indx.
Namespace lorvaraANZSSupportCalcs
Public Class lorvara_cls_utils

    '==============================================================================================
    '   Linear interpolation between two sets of data.
    Public Sub SimpleInterpolation(ByVal LHS_key As Double, _
                         ByVal LHS() As Double, _
                         ByVal tBody() As Double, _
                         ByRef X As Double)
        Dim X1, X2, Y1, Y2, x0 As Double
        ' Tests each adjacent pair of LHS breakpoints and, where LHS_key lies between them,
        ' interpolates the matching tBody values. tBody is read with the same index as LHS, so it
        ' must be at least as long as LHS. The loop does not stop at a match, so a key equal to an
        ' inner breakpoint is computed by the later segment, which gives the same value. Example:
        ' LHS = {0, 10, 20}, tBody = {100, 200, 400} and key 15 match at I = 2, so X = 200 + (15 -
        ' 10) * (400 - 200) / (20 - 10) = 300.
        For I As Integer = 1 To (LHS.Length - 1)
            If LHS_key >= LHS(I - 1) And LHS_key <= LHS(I) Then
                X1 = tBody(I - 1)
                X2 = tBody(I)
                Y1 = LHS(I - 1)
                Y2 = LHS(I)
                x0 = LHS_key
                X = X1 + (((x0 - Y1) * (X2 - X1)) / (Y2 - Y1))
            End If
        Next I
        ' Keys outside the span of the first and last breakpoints are clamped, not extrapolated: a
        ' key below the smaller end gives tBody(0), and a key above the larger end gives the last
        ' tBody entry. If neither the loop nor this clamp assigns X, X keeps the value the caller
        ' passed in.
        If LHS_key < Math.Min(LHS(0), LHS(LHS.Length - 1)) Then
            X = tBody(0)
        ElseIf LHS_key > Math.Max(LHS(0), LHS(LHS.Length - 1)) Then
            X = tBody(LHS.Length - 1)
        End If
    End Sub

    Public Sub SimpleInterpolation(ByVal LHS_key As Double, _
                            ByVal LHS() As Object, _
                            ByVal tBody() As Object, _
                            ByRef X As Double)
        Dim X1, X2, Y1, Y2, x0 As Double
        ' Does the same lookup as the Double overload on Object arrays. The bounds tests convert
        ' with CDbl and the assignments rely on implicit conversion to Double, so every element
        ' must be convertible to a number.
        For I As Integer = 1 To (LHS.Length - 1)
            If LHS_key >= CDbl(LHS(I - 1)) And LHS_key <= CDbl(LHS(I)) Then
                X1 = tBody(I - 1)
                X2 = tBody(I)
                Y1 = LHS(I - 1)
                Y2 = LHS(I)
                x0 = LHS_key
                X = X1 + (((x0 - Y1) * (X2 - X1)) / (Y2 - Y1))
            End If
        Next I
        ' Clamps like the Double overload, converting the end values before Min and Max compare
        ' them.
        If LHS_key < Math.Min(CDbl(LHS(0)), CDbl(LHS(LHS.Length - 1))) Then
            X = tBody(0)
        ElseIf LHS_key > Math.Max(CDbl(LHS(0)), CDbl(LHS(LHS.Length - 1))) Then
            X = tBody(LHS.Length - 1)
        End If
    End Sub

    '============================================================================================
    '   MIN3:
    '       returns the value and its index (indx) of the minimum value of
    '       3 numbers
    Public Function MIN3(ByRef indx As Integer, _
                    ByVal A As Single, _
                    ByVal B As Single, _
                    Optional ByVal C As Single = Single.PositiveInfinity) _
                            As Single

        ' Ties go to the earliest argument, because each test uses <= and A is tried first: A = B
        ' = 2 and C = 5 give indx 1. An omitted C defaults to positive infinity, so only A and B
        ' compete.
        If A <= B And A <= C Then
            indx = 1
            Return A
        ElseIf B <= A And B <= C Then
            indx = 2
            Return B
        Else
            indx = 3
            Return C
        End If
    End Function

    Public Function MIN3(ByRef indx As Integer, _
                    ByVal A As Double, _
                    ByVal B As Double, _
                    Optional ByVal C As Double = Double.PositiveInfinity) _
                        As Double

        ' Double version of the Single MIN3, with the same tie rule and the same default for C.
        If A <= B And A <= C Then
            indx = 1
            Return A
        ElseIf B <= A And B <= C Then
            indx = 2
            Return B
        Else
            indx = 3
            Return C
        End If
    End Function

    '============================================================================================
    '   MAX3:
    '       returns the value and its index (indx) of the maximum value of
    '       3 numbers
    Public Function MAX3(ByRef indx As Integer, _
                    ByVal A As Single, _
                    ByVal B As Single, _
                    Optional ByVal C As Single = Single.NegativeInfinity) _
                        As Single

        ' Mirrors MIN3 with >=, so the earliest of equal maxima wins: A = 4, B = 7, C = 7 returns
        ' 7 with indx 2. An omitted C defaults to negative infinity and is not returned when A and
        ' B are ordinary numbers.
        If A >= B And A >= C Then
            indx = 1
            Return A
        ElseIf B >= A And B >= C Then
            indx = 2
            Return B
        Else
            indx = 3
            Return C
        End If
    End Function

    Public Function MAX3(ByRef indx As Integer, _
                    ByVal A As Double, _
                    ByVal B As Double, _
                    Optional ByVal C As Double = Double.NegativeInfinity) As Double

        ' Double version of the Single MAX3, with the same test order and tie handling.
        If A >= B And A >= C Then
            indx = 1
            Return A
        ElseIf B >= A And B >= C Then
            indx = 2
            Return B
        Else
            indx = 3
            Return C
        End If
    End Function

    '============================================================================================
    '   MIN6:
    '       returns the value and its index (indx) of the minimum value of
    '       6 numbers
    Public Function MIN6(ByRef indx As Integer, _
                    ByVal A As Single, _
                    ByVal B As Single, _
                    ByVal C As Single, _
                    ByVal D As Single, _
                    ByVal E As Single, _
                    ByVal F As Single) As Single

        ' Each branch needs its candidate to be no larger than all the others, tried in argument
        ' order, so equal minima report the lowest position. F is returned through the Else branch
        ' once A to E are ruled out. Example: (3, 1, 1, 5, 2, 4) returns 1 with indx 2.
        If A <= B And A <= C And A <= D And A <= E And A <= F Then
            indx = 1
            Return A
        ElseIf B <= A And B <= C And B <= C And B <= D And B <= E And B <= F Then
            indx = 2
            Return B
        ElseIf C <= A And C <= B And C <= D And C <= E And C <= F Then
            indx = 3
            Return C
        ElseIf D <= A And D <= B And D <= C And D <= E And D <= F Then
            indx = 4
            Return D
        ElseIf E <= A And E <= B And E <= C And E <= D And E <= F Then
            indx = 5
            Return E
        Else
            indx = 6
            Return F
        End If
    End Function

    Public Function MIN6(ByRef indx As Integer, _
                ByVal A As Double, _
                ByVal B As Double, _
                ByVal C As Double, _
                ByVal D As Double, _
                ByVal E As Double, _
                ByVal F As Double) As Double

        ' Double counterpart of the Single MIN6, with the same test order.
        If A <= B And A <= C And A <= D And A <= E And A <= F Then
            indx = 1
            Return A
        ElseIf B <= A And B <= C And B <= C And B <= D And B <= E And B <= F Then
            indx = 2
            Return B
        ElseIf C <= A And C <= B And C <= D And C <= E And C <= F Then
            indx = 3
            Return C
        ElseIf D <= A And D <= B And D <= C And D <= E And D <= F Then
            indx = 4
            Return D
        ElseIf E <= A And E <= B And E <= C And E <= D And E <= F Then
            indx = 5
            Return E
        Else
            indx = 6
            Return F
        End If
    End Function

    '============================================================================================
    '   MAX6:
    '       returns the value and its index (indx) of the maximum value of
    '       6 numbers
    Public Function MAX6(ByRef indx As Integer, _
                    ByVal A As Single, _
                    ByVal B As Single, _
                    ByVal C As Single, _
                    ByVal D As Single, _
                  ByVal E As Single, _
                  ByVal F As Single) As Single

        ' Uses the MIN6 scheme with >=, so equal maxima report the lowest position: (2, 9, 4, 9,
        ' 1, 0) returns 9 with indx 2.
        If A >= B And A >= C And A >= D And A >= E And A >= F Then
            indx = 1
            Return A
        ElseIf B >= A And B >= C And B >= C And B >= D And B >= E And B >= F Then
            indx = 2
            Return B
        ElseIf C >= A And C >= B And C >= D And C >= E And C >= F Then
            indx = 3
            Return C
        ElseIf D >= A And D >= B And D >= C And D >= E And D >= F Then
            indx = 4
            Return D
        ElseIf E >= A And E >= B And E >= C And E >= D And E >= F Then
            indx = 5
            Return E
        Else
            indx = 6
            Return F
        End If
    End Function


    Public Function MAX5(ByRef indx As Integer, _
                    ByVal A As Double, _
                    ByVal B As Double, _
                    ByVal C As Double, _
                    ByVal D As Double, _
                  ByVal E As Double, _
                  ByVal F As Double) As Double

        ' Takes six Double arguments and selects like the Single MAX6, returning indx from 1 to 6.
        If A >= B And A >= C And A >= D And A >= E And A >= F Then
            indx = 1
            Return A
        ElseIf B >= A And B >= C And B >= C And B >= D And B >= E And B >= F Then
            indx = 2
            Return B
        ElseIf C >= A And C >= B And C >= D And C >= E And C >= F Then
            indx = 3
            Return C
        ElseIf D >= A And D >= B And D >= C And D >= E And D >= F Then
            indx = 4
            Return D
        ElseIf E >= A And E >= B And E >= C And E >= D And E >= F Then
            indx = 5
            Return E
        Else
            indx = 6
            Return F
        End If
    End Function

    '============================================================================================
    '   returns the maximum of an ArrayList
    Public Function get_maximum_of_arrayList(ByVal myarraylist As ArrayList) As Double
        ' An empty list returns negative infinity. Each item goes through CType, so items must be
        ' convertible to Double.
        Dim result As Double = Double.NegativeInfinity
        For i As Integer = 0 To myarraylist.Count - 1
            result = Math.Max(CType(myarraylist.Item(i), Double), result)
        Next i
        Return result
    End Function

    '============================================================================================
    '   returns the minimum of an ArrayList
    Public Function get_minimum_of_arrayList(ByVal myarraylist As ArrayList) As Double
        ' An empty list returns positive infinity. Otherwise the running Math.Min keeps the
        ' smallest converted item.
        Dim result As Double = Double.PositiveInfinity
        For i As Integer = 0 To myarraylist.Count - 1
            result = Math.Min(CType(myarraylist.Item(i), Double), result)
        Next i
        Return result
    End Function

    '============================================================================================
    '   returns the maximum of an array
    Public Function get_maximum_of_array(ByVal myarray() As Double) As Double
        Dim a() As Double, Result As Double, val As Integer
        val = myarray.Length - 1
        ' Copies the input into a, growing it with ReDim Preserve, then sorts the copy so the
        ' caller's array keeps its order. After the ascending sort, the last element is the
        ' maximum. An empty input never creates a, so Array.Sort receives Nothing and raises
        ' ArgumentNullException.
        For i As Integer = 0 To val
            ReDim Preserve a(i)
            a(i) = myarray(i)
        Next
        Array.Sort(a)
        Result = a(a.Length - 1)
        Return Result
    End Function

    Public Function get_maximum_of_array(ByVal myarray() As Double, ByVal startindx As Integer, ByVal endindx As Integer) As Double
        Dim a() As Double, Result As Double, val As Integer
        val = myarray.Length - 1
        ' Out-of-range bounds are clamped, not rejected: with five elements, startindx -2 and
        ' endindx 10 become 0 and 4. The slice is copied into a from index 0, so myarray is left
        ' unchanged. A range that is still empty after clamping leaves a as Nothing.
        If endindx > val Then
            endindx = val
        End If
        If startindx < 0 Then
            startindx = 0
        End If
        For i As Integer = startindx To endindx
            ReDim Preserve a(i - startindx)
            a(i - startindx) = myarray(i)
        Next
        Array.Sort(a)
        Result = a(a.Length - 1)
        Return Result
    End Function

    '============================================================================================
    '   returns the minimum of an array
    Public Function get_minimum_of_array(ByVal myarray() As Double) As Double
        Dim a() As Double, Result As Double, val As Integer
        val = myarray.Length - 1
        ' Same copy-and-sort approach as get_maximum_of_array, but reads the minimum from the
        ' front of the sorted copy.
        For i As Integer = 0 To val
            ReDim Preserve a(i)
            a(i) = myarray(i)
        Next
        Array.Sort(a)
        Result = a(0)
        Return Result
    End Function

    Public Function get_minimum_of_array(ByVal myarray() As Double, ByVal startindx As Integer, ByVal endindx As Integer) As Double
        Dim a() As Double, Result As Double, val As Integer
        val = myarray.Length - 1
        ' Clamps the bounds like the ranged maximum, then takes the first element of the sorted
        ' slice. Example: myarray = {5, 3, 8, 1} with startindx 0 and endindx 2 sorts {5, 3, 8}
        ' and returns 3.
        If endindx > val Then
            endindx = val
        End If
        If startindx < 0 Then
            startindx = 0
        End If
        For i As Integer = startindx To endindx
            ReDim Preserve a(i - startindx)
            a(i - startindx) = myarray(i)
        Next
        Array.Sort(a)
        Result = a(0)
        Return Result
    End Function

End Class
End Namespace

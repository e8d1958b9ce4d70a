' Numeric helpers for the support calculations. They do piecewise-linear table lookup with
' clamping at the table ends, and they find the smallest or largest of three or five values while
' reporting which argument won. They also give the minimum or maximum of an ArrayList, of a whole
' array or of an index range of an array. The methods share no state and need no call order; each
' reads only its arguments and hands back results through its return value or a ByRef output.
Namespace lorvaraEurocodeSupportCalcs
    Public Class lorvara_cls_utils

        ''' <summary>
        ''' Sets X by linear interpolation of tBody against the key column LHS. A segment matches
        ''' only when LHS(i-1) &lt;= LHS_key &lt;= LHS(i), so LHS is read in ascending order. The
        ''' loop does not stop at a match, so a key on a shared point is set by the later segment,
        ''' which gives the same value. Example: LHS {0,10,20}, tBody {1,3,7} and key 15 use the
        ''' second segment, X = 3 + (15-10)*(7-3)/(20-10) = 5. If no segment matches and the key
        ''' lies within the end values, X keeps the value passed in.
        ''' </summary>
        Sub SimpleInterpolation(ByVal LHS_key As Double, ByVal LHS() As Double, ByVal tBody() As Double, ByRef X As Double)

            Dim X1, X2, Y1, Y2, x7 As Double

            For i As Integer = 1 To LHS.Length - 1

                If LHS_key >= LHS(i - 1) And LHS_key <= LHS(i) Then

                    X1 = tBody(i - 1)
                    X2 = tBody(i)
                    Y1 = LHS(i - 1)
                    Y2 = LHS(i)
                    x7 = LHS_key

                    X = X1 + (x7 - Y1) * (X2 - X1) / (Y2 - Y1)

                End If

            Next

            ' Keys outside the range of the first and last LHS values take the end table values
            ' rather than being extrapolated. With the example table, key -5 gives 1 and key 25
            ' gives 7.
            If LHS_key < Math.Min(LHS(0), LHS(LHS.Length - 1)) Then

                X = tBody(0)

            ElseIf LHS_key > Math.Max(LHS(0), LHS(LHS.Length - 1)) Then

                X = tBody(LHS.Length - 1)

            End If


        End Sub

        ''' <summary>
        ''' Same lookup for tables held as Object arrays. Each element goes through CDbl, so every
        ''' entry must convert to Double or the call fails.
        ''' </summary>
        Sub SimpleInterpolation(ByVal LHS_key As Double, ByVal LHS As Object(), ByVal tBody As Object(), ByRef X As Double)

            Dim X1, X2, Y1, Y2, x7 As Double

            For i As Integer = 1 To LHS.Length - 1

                If LHS_key >= CDbl(LHS(i - 1)) And LHS_key <= CDbl(LHS(i)) Then

                    X1 = CDbl(tBody(i - 1))
                    X2 = CDbl(tBody(i))
                    Y1 = CDbl(LHS(i - 1))
                    Y2 = CDbl(LHS(i))
                    x7 = LHS_key

                    X = X1 + (x7 - Y1) * (X2 - X1) / (Y2 - Y1)

                End If

            Next
            If LHS_key < Math.Min(CDbl(LHS(0)), CDbl(LHS(LHS.Length - 1))) Then

                X = CDbl(tBody(0))

            ElseIf LHS_key > Math.Max(CDbl(LHS(0)), CDbl(LHS(LHS.Length - 1))) Then

                X = CDbl(tBody(LHS.Length - 1))

            End If

        End Sub

        ''' <summary>
        ''' Returns the smallest of A, B and C and sets indx to 1, 2 or 3 for the argument chosen.
        ''' Ties go to the earliest argument: MIN3(i, 2, 2, 5) returns 2 with i = 1. When C is
        ''' omitted it is positive infinity, so a call with finite A and B picks one of those two.
        ''' </summary>
        Function MIN3(ByRef indx As Integer, ByVal A As Single, ByVal B As Single, Optional ByVal C As Single = Single.PositiveInfinity) As Single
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

        Function MIN3(ByRef indx As Integer, ByVal A As Double, ByVal B As Double, Optional ByVal C As Double = Double.PositiveInfinity) As Double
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

        ''' <summary>
        ''' Largest of A, B and C, with indx 1 to 3 and ties going to the earliest argument. The
        ''' default C of negative infinity keeps a call with finite A and B choosing between them:
        ''' MAX3(i, 4, 9) returns 9 with i = 2.
        ''' </summary>
        Function MAX3(ByRef indx As Integer, ByVal A As Single, ByVal B As Single, Optional ByVal C As Single = Single.NegativeInfinity) As Single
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

        Function MAX3(ByRef indx As Integer, ByVal A As Double, ByVal B As Double, Optional ByVal C As Double = Double.NegativeInfinity) As Double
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

        ''' <summary>
        ''' Each branch tests one candidate against all the others, so ties resolve to the first of
        ''' the equal arguments and E is the fallback. Example: 3, 1, 1, 4, 2 returns 1 with indx =
        ''' 2.
        ''' </summary>
        Function MIN5(ByRef indx As Integer, ByVal A As Single, ByVal B As Single, ByVal C As Single, ByVal D As Single, ByVal E As Single) As Single
            If A <= B And A <= C And A <= D And A <= E Then
                indx = 1
                Return A
            ElseIf B <= A And B <= C And B <= C And B <= D And B <= E Then
                indx = 2
                Return B
            ElseIf C <= A And C <= B And C <= D And C <= E Then
                indx = 3
                Return C
            ElseIf D <= A And D <= B And D <= C And D <= E Then
                indx = 4
                Return D
            Else
                indx = 5
                Return E
            End If
        End Function

        Function MIN5(ByRef indx As Integer, ByVal A As Double, ByVal B As Double, ByVal C As Double, ByVal D As Double, ByVal E As Double) As Double
            If A <= B And A <= C And A <= D And A <= E Then
                indx = 1
                Return A
            ElseIf B <= A And B <= C And B <= C And B <= D And B <= E Then
                indx = 2
                Return B
            ElseIf C <= A And C <= B And C <= D And C <= E Then
                indx = 3
                Return C
            ElseIf D <= A And D <= B And D <= C And D <= E Then
                indx = 4
                Return D
            Else
                indx = 5
                Return E
            End If
        End Function

        ''' <summary>
        ''' Same branch order and tie rule as MIN5: 3, 8, 8, 4, 2 returns 8 with indx = 2.
        ''' </summary>
        Function MAX5(ByRef indx As Integer, ByVal A As Single, ByVal B As Single, ByVal C As Single, ByVal D As Single, ByVal E As Single) As Single

            If A >= B And A >= C And A >= D And A >= E Then
                indx = 1
                Return A
            ElseIf B >= A And B >= C And B >= C And B >= D And B >= E Then
                indx = 2
                Return B
            ElseIf C >= A And C >= B And C >= D And C >= E Then
                indx = 3
                Return C
            ElseIf D >= A And D >= B And D >= C And D >= E Then
                indx = 4
                Return D
            Else
                indx = 5
                Return E
            End If

        End Function

        Function MAX5(ByRef indx As Integer, ByVal A As Double, ByVal B As Double, ByVal C As Double, ByVal D As Double, ByVal E As Double) As Double

            If A >= B And A >= C And A >= D And A >= E Then
                indx = 1
                Return A
            ElseIf B >= A And B >= C And B >= C And B >= D And B >= E Then
                indx = 2
                Return B
            ElseIf C >= A And C >= B And C >= D And C >= E Then
                indx = 3
                Return C
            ElseIf D >= A And D >= B And D >= C And D >= E Then
                indx = 4
                Return D
            Else
                indx = 5
                Return E
            End If

        End Function

        ''' <summary>
        ''' Folds Math.Max from negative infinity, so an empty list returns Double.NegativeInfinity.
        ''' Each item goes through CDbl and must convert to Double.
        ''' </summary>
        Function get_maximum_of_arrayList(ByVal myarraylist As ArrayList) As Double

            Dim myMax As Double = Double.NegativeInfinity

            For i As Integer = 0 To myarraylist.Count - 1
                myMax = Math.Max(CDbl(myarraylist(i)), myMax)
            Next

            Return myMax

        End Function

        ''' <summary>
        ''' Mirror scan from positive infinity, which is the result for an empty list.
        ''' </summary>
        Function get_minimum_of_arrayList(ByVal myarraylist As ArrayList) As Double

            Dim myMax As Double = Double.PositiveInfinity

            For i As Integer = 0 To myarraylist.Count - 1
                myMax = Math.Min(CDbl(myarraylist(i)), myMax)
            Next

            Return myMax

        End Function

        Public Function get_maximum_of_array(ByVal myarray As Double()) As Double

            Dim myarraysize As Integer = myarray.Length - 1

            ' Values are copied into a new array grown one slot at a time, so the in-place
            ' Array.Sort leaves the caller's array in its order. An empty input leaves the copy as
            ' Nothing, and Array.Sort then throws ArgumentNullException.
            Dim mynewarray() As Double = Nothing

            For i As Integer = 0 To myarraysize
                ReDim Preserve mynewarray(i)
                mynewarray(i) = myarray(i)
            Next

            System.Array.Sort(mynewarray)

            ' After the ascending sort the last element is the largest.
            get_maximum_of_array = mynewarray(mynewarray.Length - 1)

        End Function

        Public Function get_maximum_of_array(ByVal myarray As Double(), ByVal startindx As Integer, ByVal endindx As Integer) As Double

            Dim myarraysize As Integer = myarray.Length - 1

            ' The range is clamped to the array bounds: for a five-element array, start -2 and end
            ' 9 become 0 and 4. A start past the end copies nothing, so the sort of Nothing
            ' throws.
            If endindx > myarraysize Then endindx = myarraysize
            If startindx < 0 Then startindx = 0


            Dim mynewarray() As Double = Nothing

            For i As Integer = startindx To endindx
                ' Subtracting startindx fills the copy from index 0: start 2 and end 4 copy
                ' myarray(2..4) into mynewarray(0..2).
                ReDim Preserve mynewarray(i - startindx)
                mynewarray(i - startindx) = myarray(i)
            Next

            System.Array.Sort(mynewarray)

            get_maximum_of_array = mynewarray(mynewarray.Length - 1)

        End Function

        Public Function get_minimum_of_array(ByVal myarray As Double()) As Double

            Dim myarraysize As Integer = myarray.Length - 1

            Dim mynewarray() As Double = Nothing


            For i As Integer = 0 To myarraysize
                ReDim Preserve mynewarray(i)
                mynewarray(i) = myarray(i)
            Next

            System.Array.Sort(mynewarray)

            ' The ascending sort puts the smallest value at index 0.
            get_minimum_of_array = mynewarray(0)

        End Function

        Public Function get_minimum_of_array(ByVal myarray As Double(), ByVal startindx As Integer, ByVal endindx As Integer) As Double

            Dim myarraysize As Integer = myarray.Length - 1

            ' Same clamping and copying as the range maximum; only the element read after the sort
            ' differs.
            If endindx > myarraysize Then endindx = myarraysize
            If startindx < 0 Then startindx = 0


            Dim mynewarray() As Double = Nothing


            For i As Integer = startindx To endindx
                ReDim Preserve mynewarray(i - startindx)
                mynewarray(i - startindx) = myarray(i)
            Next

            System.Array.Sort(mynewarray)

            get_minimum_of_array = mynewarray(0)

        End Function


    End Class
End Namespace

''' <summary>
''' Fits a least-squares polynomial of degree Npower to the X/Y points and evaluates it. Aarray
''' builds the normal-equation matrix, where entry (i, j) is the sum of x^(i+j-2). Barray builds the
''' right-hand side, where entry i is the sum of x^(i-1)·y; both are 1-based. PolyFit solves that
''' system by Gaussian elimination and back substitution, returning coefficients where element i
''' multiplies x^(i-1), and PolyVal evaluates such a vector. Example: points (1,1) and (2,3) with
''' Npower 1 give A = [[2,3],[3,5]], B = [4,7] and coefficients [-1, 2], so y = -1 + 2x.
''' </summary>
Public Class ClassCurveFit
    Public Property X As Double()
    Public Property Y As Double()
    Public Property Npower As Integer
    Public Sub New(ByVal xarray() As Double, ByVal yarray() As Double, ByVal N As Integer)
        Me.X = xarray
        Me.Y = yarray
        Me.Npower = N
    End Sub
    Public ReadOnly Property PointCount() As Integer
        Get
            ' Only indices 1 to PointCount are read, so with both arrays of length 11 (UBound 10)
            ' the count is 9 and elements 0 and 10 are never used.
            Return Math.Min(UBound(X), UBound(Y)) - 1
        End Get
    End Property

    Public ReadOnly Property Aarray() As Double(,)
        Get
            ' Fixed 21×21 storage, so Npower can be at most 19; entries beyond row and column
            ' Npower+1 stay zero and PolyFit never reads them.
            Dim tArray(20, 20) As Double
            Dim i, j, k, n As Integer
            tArray(1, 1) = PointCount
            For n = 2 To Npower + 1
                For k = 1 To PointCount
                    tArray(1, n) = tArray(1, n) + X(k) ^ (n - 1)
                Next k
            Next n
            For i = 2 To Npower + 1
                For j = 1 To Npower + 1
                    For k = 1 To PointCount
                        tArray(i, j) = tArray(i, j) + X(k) ^ (i + j - 2)
                    Next k
                Next j
            Next i
            Return tArray
        End Get
    End Property
    Public ReadOnly Property Barray() As Double()
        Get
            Dim tArray(Npower + 1) As Double
            Dim i, j, k As Integer
            For k = 1 To PointCount
                tArray(1) = tArray(1) + Y(k)
            Next k
            For i = 2 To Npower + 1
                For j = 1 To Npower + 1
                    For k = 1 To PointCount
                        ' The j loop only has effect at j = 1, so each row i is accumulated once.
                        If j = 1 Then tArray(i) = tArray(i) + X(k) ^ (i - 1) * Y(k)
                    Next k
                Next j
            Next i
            Return tArray
        End Get
    End Property

    Public Function PolyFit() As Double()
        ' Aarray and Barray build fresh arrays on each access, so the elimination below works on
        ' private copies.
        Dim OriginalAarray As Double(,) = Me.Aarray
        Dim Barray As Double() = Me.Barray
        ' X here is a local back-substitution accumulator that hides the X property.
        Dim Temp, X, Remp As Double
        Dim i, j, k As Integer
        Dim p As Integer = UBound(Barray)
        Dim Carray((p)) As Double
        Dim BhaveZero As Integer
        For k = 1 To p
            BhaveZero = 0
            Dim SwapCount As Integer = 0
            Dim Plain As Integer = 0
            For i = k To p
                If OriginalAarray(i, k) = 0 Then
                    BhaveZero = BhaveZero + 1
                End If
            Next i
            ' Rows with a zero in column k are swapped toward the bottom, then left out of the
            ' scaling and subtraction for this column.
            For i = k To p - BhaveZero
                If OriginalAarray(i, k) = 0 Then
                    SwapCount = SwapCount + 1
                    For Plain = k To p
                        Remp = OriginalAarray(i, Plain)
                        OriginalAarray(i, Plain) = OriginalAarray(p - SwapCount + 1, Plain)
                        OriginalAarray(p - SwapCount + 1, Plain) = Remp
                    Next Plain
                    Remp = Barray(i)
                    Barray(i) = Barray(p - SwapCount + 1)
                    Barray(p - SwapCount + 1) = Remp
                End If
            Next i
            ' Dividing each remaining row by its column-k entry makes that entry 1, so subtracting
            ' row k from the rows below clears column k.
            For j = k To p - BhaveZero
                Temp = OriginalAarray(j, k)
                For Plain = k To p
                    OriginalAarray(j, Plain) = OriginalAarray(j, Plain) / Temp
                Next Plain
                Barray(j) = Barray(j) / Temp
            Next j

            For i = k + 1 To p - BhaveZero
                For Plain = k To p
                    OriginalAarray(i, Plain) = OriginalAarray(i, Plain) - _
                    OriginalAarray(k, Plain)
                Next Plain
                Barray(i) = Barray(i) - Barray(k)
            Next i
        Next k
        ' Sets everything below the diagonal to exactly zero so back substitution sees an
        ' upper-triangular matrix.
        For k = 1 To p
            For j = 1 To k - 1
                OriginalAarray(k, j) = 0
            Next j
        Next k

        Carray(p) = Barray(p) / OriginalAarray(p, p)
        For j = p - 1 To 1 Step -1
            X = 0
            For k = j + 1 To p
                X = X + OriginalAarray(j, k) * Carray(k)
            Next k
            Carray(j) = (Barray(j) - X) / OriginalAarray(j, j)
        Next j

        Return Carray
    End Function

    Public Function PolyVal(ByVal P() As Double, ByVal xvalue As Double) As Double
        Dim i As Integer
        Dim yvalue As Double = 0
        For i = 1 To UBound(P)
            yvalue = yvalue + P(i) * xvalue ^ (i - 1)
        Next i
        Return yvalue
    End Function
End Class

Namespace VBABase

    ''' <summary>
    ''' One value per bar, the type of every series in a user formula (Close, AVG(C, 10), ...).
    ''' Operators work bar by bar, so "AVG(C, 10) > AVG(C, 20)" gives a series that is -1 (True) on
    ''' the bars where it holds and 0 elsewhere. A number in a formula is a constant series that
    ''' stands for the same value on every bar.
    ''' </summary>
    Public Class CSeries
        ''' <summary>
        ''' Per-bar values of a non-constant series; a constant leaves this Nothing, so Values and
        ''' the conversion to Single() give Nothing for a constant.
        ''' </summary>
        Private mafValues() As Single
        ''' <summary>
        ''' Meaningful only while mbConstant is True, and then it stands for every bar.
        ''' </summary>
        Private mfConstant As Single
        Private mbConstant As Boolean

        Public Sub New(ByVal afValues() As Single)
            ' A Nothing argument becomes an empty array, so Count returns 0 instead of throwing.
            If afValues Is Nothing Then afValues = New Single() {}
            ' The caller's array is kept by reference and not copied, so later writes to it show
            ' through this series.
            mafValues = afValues
        End Sub

        ''' <summary>
        ''' Reached only from the conversion operators and Apply, which is how constants are
        ''' created.
        ''' </summary>
        Private Sub New(ByVal fConstant As Single, ByVal bConstant As Boolean)
            mfConstant = fConstant
            mbConstant = bConstant
        End Sub

        Public ReadOnly Property IsConstant() As Boolean
            Get
                Return mbConstant
            End Get
        End Property

        ''' <summary>
        ''' Number of bars; a constant has none of its own and takes the length of the series it
        ''' meets.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                If mbConstant Then Return 0
                Return mafValues.Length
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal nBar As Integer) As Single
            Get
                ' A constant ignores nBar, so any index, even beyond a partner series' length,
                ' returns the same value.
                If mbConstant Then Return mfConstant
                ' A bar outside 0 to Count-1 throws IndexOutOfRangeException.
                Return mafValues(nBar)
            End Get
        End Property

        Public ReadOnly Property Values() As Single()
            Get
                Return mafValues
            End Get
        End Property

        Private Delegate Function BinaryOp(ByVal a As Single, ByVal b As Single) As Single

        ''' <summary>
        ''' Combines two operands bar by bar through fn. Two constants give a constant, with fn
        ''' called once. Otherwise a constant has Count 0, so the result takes the other operand's
        ''' length. Example: a 5-bar series plus constant 2 gives 5 bars, each x+2. Two non-constant
        ''' operands must have equal Count, because both are read up to the longer length.
        ''' </summary>
        Private Shared Function Apply(ByVal a As CSeries, ByVal b As CSeries, ByVal fn As BinaryOp) As CSeries
            If a.mbConstant AndAlso b.mbConstant Then Return New CSeries(fn(a.mfConstant, b.mfConstant), True)
            ' Two empty series give Max(0,0)-1 = -1, a zero-length array, and the loop below does
            ' not run.
            Dim afOut(Math.Max(a.Count, b.Count) - 1) As Single
            For i As Integer = 0 To afOut.Length - 1
                afOut(i) = fn(a(i), b(i))
            Next
            Return New CSeries(afOut)
        End Function

        ''' <summary>
        ''' Maps True to -1 and False to 0, matching VB's numeric True.
        ''' </summary>
        Private Shared Function Flag(ByVal b As Boolean) As Single
            Return CSng(IIf(b, -1, 0))
        End Function

        ''' <summary>
        ''' These widening conversions let plain numbers and Booleans appear directly as operands. A
        ''' Double is narrowed to Single.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal f As Single) As CSeries
            Return New CSeries(f, True)
        End Operator

        Public Shared Widening Operator CType(ByVal d As Double) As CSeries
            Return New CSeries(CSng(d), True)
        End Operator

        Public Shared Widening Operator CType(ByVal b As Boolean) As CSeries
            Return New CSeries(Flag(b), True)
        End Operator

        Public Shared Widening Operator CType(ByVal af() As Single) As CSeries
            Return New CSeries(af)
        End Operator

        Public Shared Widening Operator CType(ByVal o As CSeries) As Single()
            Return o.mafValues
        End Operator

        Public Shared Operator +(ByVal a As CSeries, ByVal b As CSeries) As CSeries
            Return Apply(a, b, Function(x, y) x + y)
        End Operator

        Public Shared Operator -(ByVal a As CSeries, ByVal b As CSeries) As CSeries
            Return Apply(a, b, Function(x, y) x - y)
        End Operator

        Public Shared Operator -(ByVal a As CSeries) As CSeries
            ' The constant 0 only fills Apply's second slot and is never read, so the result keeps
            ' a's length.
            Return Apply(a, 0.0F, Function(x, y) -x)
        End Operator

        Public Shared Operator *(ByVal a As CSeries, ByVal b As CSeries) As CSeries
            Return Apply(a, b, Function(x, y) x * y)
        End Operator

        Public Shared Operator /(ByVal a As CSeries, ByVal b As CSeries) As CSeries
            ' A zero divisor gives 0 rather than Infinity or NaN. For example, 6/3 gives 2 and 6/0
            ' gives 0.
            Return Apply(a, b, Function(x, y) CSng(IIf(y = 0, 0, x / y)))
        End Operator

        Public Shared Operator >(ByVal a As CSeries, ByVal b As CSeries) As CSeries
            Return Apply(a, b, Function(x, y) Flag(x > y))
        End Operator

        Public Shared Operator <(ByVal a As CSeries, ByVal b As CSeries) As CSeries
            Return Apply(a, b, Function(x, y) Flag(x < y))
        End Operator

        Public Shared Operator >=(ByVal a As CSeries, ByVal b As CSeries) As CSeries
            Return Apply(a, b, Function(x, y) Flag(x >= y))
        End Operator

        Public Shared Operator <=(ByVal a As CSeries, ByVal b As CSeries) As CSeries
            Return Apply(a, b, Function(x, y) Flag(x <= y))
        End Operator

        Public Shared Operator =(ByVal a As CSeries, ByVal b As CSeries) As CSeries
            Return Apply(a, b, Function(x, y) Flag(x = y))
        End Operator

        Public Shared Operator <>(ByVal a As CSeries, ByVal b As CSeries) As CSeries
            Return Apply(a, b, Function(x, y) Flag(x <> y))
        End Operator

        Public Shared Operator And(ByVal a As CSeries, ByVal b As CSeries) As CSeries
            ' This is logical, not bitwise: any nonzero value counts as True, so 2 And 1 gives -1,
            ' where integer And would give 0.
            Return Apply(a, b, Function(x, y) Flag(x <> 0 AndAlso y <> 0))
        End Operator

        Public Shared Operator Or(ByVal a As CSeries, ByVal b As CSeries) As CSeries
            Return Apply(a, b, Function(x, y) Flag(x <> 0 OrElse y <> 0))
        End Operator

        Public Shared Operator Not(ByVal a As CSeries) As CSeries
            ' Zero becomes -1 and any nonzero value becomes 0.
            Return Apply(a, 0.0F, Function(x, y) Flag(x = 0))
        End Operator
    End Class

End Namespace

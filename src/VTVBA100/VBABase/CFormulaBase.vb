Imports DravoNo

Namespace VBABase

    ''' <summary>
    ''' The class every compiled user formula inherits: CIDE.Compile wraps the text of each saved
    ''' script ("Return AVG(C, 10) > AVG(C, 20)") as the body of Formula in a class of its own. The
    ''' formula reads the bars of the symbol it is evaluated for through the series below.
    ''' </summary>
    Public MustInherit Class CFormulaBase
        Private mnNumRec As Integer
        Private moOpen As CSeries
        Private moHigh As CSeries
        Private moLow As CSeries
        Private moClose As CSeries
        Private moVolume As CSeries
        Private moLongScore As CSeries
        Private moShortScore As CSeries

        ''' <summary>
        ''' The formula text: returns a series, or a number or Boolean that stands for every bar.
        ''' </summary>
        Protected MustOverride Function Formula() As CSeries

        ''' <summary>
        ''' Evaluates the formula on the bars of oDP; a constant result stands for every bar. A language
        ''' function that failed leaves VTLanguage100._modMain._GetVBAFailure set.
        ''' </summary>
        Friend Function Evaluate(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal anLongScore() As Short, ByVal anShortScore() As Short) As CSeries
            Dim oResult As CSeries

            mnNumRec = oDP.NumRec
            moOpen = New CSeries(oDP.ArrOpen)
            moHigh = New CSeries(oDP.ArrHigh)
            moLow = New CSeries(oDP.ArrLow)
            moClose = New CSeries(oDP.ArrClose)
            moVolume = New CSeries(oDP.ArrVolume)
            moLongScore = New CSeries(ToSingles(anLongScore))
            moShortScore = New CSeries(ToSingles(anShortScore))

            ' The language functions a formula calls read the same bars, compute through the
            ' caller's indicator library (or the program's own), and raise the failure flag when
            ' they cannot compute.
            VTLanguage100._modMain.SymbolData = oDP
            VTLanguage100._modIndicators._Initialize(If(oIndicators, New VTIndi100.CIndicatorLib))
            VTLanguage100._modMain._SetVBAFailure(False)
            oResult = Formula()
            If oResult.IsConstant Then
                Dim afAll(mnNumRec - 1) As Single
                For i As Integer = 0 To mnNumRec - 1
                    afAll(i) = oResult(0)
                Next
                oResult = New CSeries(afAll)
            End If
            Return oResult
        End Function

        Private Shared Function ToSingles(ByVal anScore() As Short) As Single()
            If anScore Is Nothing Then Return Nothing
            Dim afOut(anScore.Length - 1) As Single
            For i As Integer = 0 To anScore.Length - 1
                afOut(i) = anScore(i)
            Next
            Return afOut
        End Function

        Protected ReadOnly Property NumRec() As Integer
            Get
                Return mnNumRec
            End Get
        End Property

        Protected ReadOnly Property Open() As CSeries
            Get
                Return moOpen
            End Get
        End Property

        Protected ReadOnly Property High() As CSeries
            Get
                Return moHigh
            End Get
        End Property

        Protected ReadOnly Property Low() As CSeries
            Get
                Return moLow
            End Get
        End Property

        Protected ReadOnly Property Close() As CSeries
            Get
                Return moClose
            End Get
        End Property

        Protected ReadOnly Property Volume() As CSeries
            Get
                Return moVolume
            End Get
        End Property

        Protected ReadOnly Property O() As CSeries
            Get
                Return moOpen
            End Get
        End Property

        Protected ReadOnly Property H() As CSeries
            Get
                Return moHigh
            End Get
        End Property

        Protected ReadOnly Property L() As CSeries
            Get
                Return moLow
            End Get
        End Property

        Protected ReadOnly Property C() As CSeries
            Get
                Return moClose
            End Get
        End Property

        Protected ReadOnly Property V() As CSeries
            Get
                Return moVolume
            End Get
        End Property

        Protected ReadOnly Property LongScore() As CSeries
            Get
                Return moLongScore
            End Get
        End Property

        Protected ReadOnly Property ShortScore() As CSeries
            Get
                Return moShortScore
            End Get
        End Property

        ''' <summary>
        ''' AVG(C, 10): the short name the scan rules use for the language's Average (VTLanguage100).
        ''' </summary>
        Protected Function AVG(ByVal oData As CSeries, ByVal nPeriods As Integer) As CSeries
            Return VTLanguage100._modIndicators.Average(oData, nPeriods)
        End Function
    End Class

End Namespace

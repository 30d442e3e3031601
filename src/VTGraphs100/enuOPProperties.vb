''' <summary>
''' The property numbers that the drawing objects take in SetProperties/GetProperties: the
''' corners (Date1/Value1, Date2/Value2, and the outside range's further levels Value3/Value4),
''' the line style (AllowChanged) and whether the drawing is kept for the exchange (bForExchange).
''' They lie apart from DravoNo's graph property numbers.
''' </summary>
Public Enum enuOPProperties
    Date1 = 100
    Value1 = 101
    Date2 = 102
    Value2 = 103
    Value3 = 104
    Value4 = 105
    AllowChanged = 106
    bForExchange = 107
End Enum

''' <summary>The property numbers of a drawing's outline: BorderWidth draws the rectangle's border.</summary>
Public Enum enuOTGraphBarPropBar
    BorderWidth = 109
End Enum

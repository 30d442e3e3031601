''' <summary>
''' Single precision, so values taken from TypeIVParamsDouble keep only about seven significant
''' digits.
''' </summary>
Public Structure TypeIVParams
    Dim IVA As Single ' Added to support IVs from Cache File
    Dim IVB As Single
    Dim IVC As Single
    Dim IVD As Single
    Dim IVE As Single
    Dim IVAvg As Single
    Dim VolSum As Single 'can be used to show total volume for filters with IV
    Dim OISum As Single 'can be used to show total open interest for filters with IV
End Structure

''' <summary>
''' Double counterpart of TypeIVParams, with the same fields in the same order.
''' </summary>
Public Structure TypeIVParamsDouble
    Dim IVA As Double ' Added to support IVs from Cache File
    Dim IVB As Double
    Dim IVC As Double
    Dim IVD As Double
    Dim IVE As Double
    Dim IVAvg As Double
    Dim VolSum As Double 'can be used to show total volume for filters with IV
    Dim OISum As Double 'can be used to show total open interest for filters with IV
End Structure

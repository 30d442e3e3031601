''' <summary>One day of an optionable symbol's history: the rate and the calls' and puts' implied volatility.</summary>
Public Structure TypeOptionableHistoryRecord
    Dim [Date] As Date
    Dim fInterestRate As Single
    Dim tParamsCalls As TypeIVParams
    Dim tParamsPuts As TypeIVParams
End Structure

''' <summary>
''' Holds read-only settings for one fee or commission: security type, per-share and per-million
''' rates, per-execution and per-order caps, rounding, and buy or sell applicability.
''' </summary>
Public Class CFixFee
  Public ReadOnly SecurityType As String
  Public ReadOnly Name As String
  Public ReadOnly IsCommission As Boolean
  Public ReadOnly IsFee As Boolean
  Public ReadOnly PerShare As Double
  Public ReadOnly PerMillion As Double
  Public ReadOnly CapPerExecution As Double
  Public ReadOnly CapPerOrder As Double
  Public ReadOnly RoundUp As Boolean
  Public ReadOnly AssessedOnBuy As Boolean
  Public ReadOnly AssessedOnSell As Boolean
End Class

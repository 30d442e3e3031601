''' <summary>
''' All fields are ReadOnly, so they can only be set by an initializer or a constructor.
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

  Public Sub New(ByVal SecurityType As String, ByVal Name As String, ByVal IsCommission As Boolean, ByVal IsFee As Boolean, ByVal PerShare As Double, ByVal PerMillion As Double, ByVal CapPerExecution As Double, ByVal CapPerOrder As Double, ByVal RoundUp As Boolean, ByVal AssessedOnBuy As Boolean, ByVal AssessedOnSell As Boolean)
    Me.SecurityType = SecurityType
    Me.Name = Name
    Me.IsCommission = IsCommission
    Me.IsFee = IsFee
    Me.PerShare = PerShare
    Me.PerMillion = PerMillion
    Me.CapPerExecution = CapPerExecution
    Me.CapPerOrder = CapPerOrder
    Me.RoundUp = RoundUp
    Me.AssessedOnBuy = AssessedOnBuy
    Me.AssessedOnSell = AssessedOnSell
  End Sub
End Class

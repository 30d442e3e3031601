' Stores the settings of one order class or leg as plain fields, with no validation or change
' tracking. These cover the option contract, expiration, ITM flag, offset amount, roll, quantity
' percent, and the long and leg flags.
Imports DravoNo

''' <summary>
''' The class is Friend and every property is Private, so other code in the assembly reaches these
''' values only through an IOrderClassInfo reference.
''' </summary>
Friend Class COrderClassInfo
  Implements IOrderClassInfo

  Private mnLegID As Integer

  ''' <summary>
  ''' Until a caller sets them through the interface, the contract is Nothing, the numbers are 0 and
  ''' the flags are False.
  ''' </summary>
  Private mnOrderClass As IOrder.enuOrderClass
  Private moOptionContract As IOption
  Private mbOptionITM As Boolean
  Private mnOptionExpiration As Integer
  ''' <summary>
  ''' Single-precision values, so the offset amount and quantity percent carry about seven
  ''' significant digits.
  ''' </summary>
  Private mfOptionOffsetAmount As Single
  Private mnOptionRoll As Integer
  Private mfQuantityPercent As Single
  Private mbLong As Boolean
  Private mbLeg As Boolean

  Private Property ILegID() As Integer Implements IOrderClassInfo.LegID
    Get
      ILegID = mnLegID
    End Get
    Set(ByVal nValue As Integer)
      mnLegID = nValue
    End Set
  End Property

  Private Property IOrderClass() As IOrder.enuOrderClass Implements IOrderClassInfo.OrderClass
    Get
      IOrderClass = mnOrderClass
    End Get
    Set(ByVal nValue As IOrder.enuOrderClass)
      mnOrderClass = nValue
    End Set
  End Property

  Private Property IOptionExpiration() As Integer Implements IOrderClassInfo.OptionExpiration
    Get
      IOptionExpiration = mnOptionExpiration
    End Get
    Set(ByVal nValue As Integer)
      mnOptionExpiration = nValue
    End Set
  End Property

  Private Property IOptionITM() As Boolean Implements IOrderClassInfo.OptionITM
    Get
      IOptionITM = mbOptionITM
    End Get
    Set(ByVal nValue As Boolean)
      mbOptionITM = nValue
    End Set
  End Property

  Private Property IOptionOffsetAmount() As Single Implements IOrderClassInfo.OptionOffsetAmount
    Get
      IOptionOffsetAmount = mfOptionOffsetAmount
    End Get
    Set(ByVal nValue As Single)
      mfOptionOffsetAmount = nValue
    End Set
  End Property

  Private Property IOptionRoll() As Integer Implements IOrderClassInfo.OptionRoll
    Get
      IOptionRoll = mnOptionRoll
    End Get
    Set(ByVal nValue As Integer)
      mnOptionRoll = nValue
    End Set
  End Property

  ''' <summary>
  ''' Keeps the reference it is given, so changes made to that option object elsewhere are visible
  ''' through this property.
  ''' </summary>
  Private Property IOptionContract() As IOption Implements IOrderClassInfo.OptionContract
    Get
      IOptionContract = moOptionContract
    End Get
    Set(ByVal oValue As IOption)
      moOptionContract = oValue
    End Set
  End Property

  Private Property IQuantityPercent() As Single Implements IOrderClassInfo.QuantityPercent
    Get
      IQuantityPercent = mfQuantityPercent
    End Get
    Set(ByVal nValue As Single)
      mfQuantityPercent = nValue
    End Set
  End Property

  Private Property IsLong() As Boolean Implements IOrderClassInfo.IsLong
    Get
      IsLong = mbLong
    End Get
    Set(ByVal nValue As Boolean)
      mbLong = nValue
    End Set
  End Property

  Private Property IsLeg() As Boolean Implements IOrderClassInfo.IsLeg
    Get
      IsLeg = mbLeg
    End Get
    Set(ByVal nValue As Boolean)
      mbLeg = nValue
    End Set
  End Property

End Class

Imports System.IO
Imports DravoNo

''' <summary>
''' A fulcrum: a price line drawn on a chart through two points (Date1/Price1 to Date2/Price2) that,
''' once the price crosses it (armed, then trading within its cushions), starts a trade plan from a
''' template for an account. It compares equal to another fulcrum only when every setting matches,
''' which is how the fulcrum manager sees that processing changed it. ToBinary/FromBinary keep it in
''' the brokerage database (CFulcrumData).
''' </summary>
Public Class CFulcrum
    Implements IFulcrum

    ''' <summary>
    ''' These 42 fields are the fulcrum's entire state. CopyProperties, CompareTo and ToBinary each
    ''' visit them in this same order, and FromBinary reads them back in that order. A new field
    ''' must be added to all four methods, at the same position in ToBinary and FromBinary, or
    ''' clones, change checks and saved fulcrums will leave it out.
    ''' </summary>
    Private m_FulcrumID As Integer
    ''' <summary>
    ''' Active reads only this field: the enuActive, enuArmed and enuInTrade values give True and
    ''' every other value gives False.
    ''' </summary>
    Private m_State As IFulcrum.enuFulcrumState
    Private m_AdjustPosition As Boolean
    Private m_ATRPeriods As Integer
    ''' <summary>
    ''' Uses the same enuFulcrumTradeCondition enum as m_TradeCondition. Like every enum field here,
    ''' it is saved as an Int32.
    ''' </summary>
    Private m_ArmedCondition As IFulcrum.enuFulcrumTradeCondition
    ''' <summary>
    ''' The six String fields start as Nothing on a new instance. ToBinary writes Nothing as an
    ''' empty string, so after a save and load these fields hold "" instead.
    ''' </summary>
    Private m_Broker As String
    Private m_Symbol As String
    Private m_Country As String
    Private m_Exchange As String
    Private m_SymbolType As enuSymbolType
    Private m_Periodicity As enuPeriodicity
    ''' <summary>
    ''' A Short, so it takes two bytes in the stream, while the enum fields around it take four.
    ''' </summary>
    Private m_Compression As Short
    ''' <summary>
    ''' The five Date fields start at Date's default value. They are stored as OLE Automation
    ''' doubles through ToOADate and FromOADate, not as ticks.
    ''' </summary>
    Private m_Date1 As Date
    Private m_Date2 As Date
    Private m_DateActivated As Date
    Private m_DateExpired As Date
    Private m_DateLastAnalyzed As Date
    ''' <summary>
    ''' The Single fields are compared with Single.CompareTo, so two NaN values count as equal and a
    ''' NaN sorts below any number.
    ''' </summary>
    Private m_Price1 As Single
    Private m_Price2 As Single
    Private m_TradingCushionActive As Boolean
    Private m_TradingCushion As Single
    Private m_TradingCushionUnit As IOrder.enuOffsetUnit
    Private m_TradingUpperCushionLevel As Single
    Private m_TradingLowerCushionLevel As Single
    Private m_FulcrumCushionActive As Boolean
    Private m_FulcrumCushion As Single
    Private m_FulcrumCushionUnit As IOrder.enuOffsetUnit
    Private m_FulcrumUpperCushionLevel As Single
    Private m_FulcrumLowerCushionLevel As Single
    Private m_FulcrumLevel As Single
    Private m_RespectSignalDirection As Boolean
    Private m_AlwaysActive As Boolean
    Private m_PeriodsActive As Integer
    Private m_PeriodsRemaining As Integer
    Private m_AccountName As String
    Private m_InitialQuantity As Single
    Private m_TradePlan As String
    Private m_ArmedRule As IFulcrum.enuFulcrumArmedRule
    Private m_TradeRule As IFulcrum.enuFulcrumTradeRule
    Private m_TradeCondition As IFulcrum.enuFulcrumTradeCondition
    Private m_ReActivateCount As Integer
    Private m_ArmWithinZone As Boolean

    ''' <summary>
    ''' Returns a fresh fulcrum with every field at its default: 0, False, Nothing, or the default
    ''' Date. This instance is neither copied nor changed; Clone is the method that copies.
    ''' </summary>
    Public Function Initialize() As IFulcrum Implements IFulcrum.Initialize
        Return New CFulcrum
    End Function

    ''' <summary>
    ''' Every field is a value type or an immutable String, so the clone shares no mutable state
    ''' with this object, and later edits to either one do not show in the other.
    ''' </summary>
    Public Function Clone() As IFulcrum Implements IFulcrum.Clone
        Dim oClone As New CFulcrum
        CopyProperties(oClone)
        Return oClone
    End Function

    ''' <summary>Gives oFulcrum every setting of this one (the fulcrum manager saves an edit into the stored fulcrum so).</summary>
    Public Sub CopyProperties(ByVal oFulcrum As IFulcrum) Implements IFulcrum.CopyProperties
        ' Each value goes through the target's IFulcrum setter, in field order, so any logic an
        ' implementation puts in a setter runs for each value. The target's own FulcrumID and
        ' State are overwritten too, not kept.
        oFulcrum.FulcrumID = m_FulcrumID
        oFulcrum.State = m_State
        oFulcrum.AdjustPosition = m_AdjustPosition
        oFulcrum.ATRPeriods = m_ATRPeriods
        oFulcrum.ArmedCondition = m_ArmedCondition
        oFulcrum.Broker = m_Broker
        oFulcrum.Symbol = m_Symbol
        oFulcrum.Country = m_Country
        oFulcrum.Exchange = m_Exchange
        oFulcrum.SymbolType = m_SymbolType
        oFulcrum.Periodicity = m_Periodicity
        oFulcrum.Compression = m_Compression
        oFulcrum.Date1 = m_Date1
        oFulcrum.Date2 = m_Date2
        oFulcrum.DateActivated = m_DateActivated
        oFulcrum.DateExpired = m_DateExpired
        oFulcrum.DateLastAnalyzed = m_DateLastAnalyzed
        oFulcrum.Price1 = m_Price1
        oFulcrum.Price2 = m_Price2
        oFulcrum.TradingCushionActive = m_TradingCushionActive
        oFulcrum.TradingCushion = m_TradingCushion
        oFulcrum.TradingCushionUnit = m_TradingCushionUnit
        oFulcrum.TradingUpperCushionLevel = m_TradingUpperCushionLevel
        oFulcrum.TradingLowerCushionLevel = m_TradingLowerCushionLevel
        oFulcrum.FulcrumCushionActive = m_FulcrumCushionActive
        oFulcrum.FulcrumCushion = m_FulcrumCushion
        oFulcrum.FulcrumCushionUnit = m_FulcrumCushionUnit
        oFulcrum.FulcrumUpperCushionLevel = m_FulcrumUpperCushionLevel
        oFulcrum.FulcrumLowerCushionLevel = m_FulcrumLowerCushionLevel
        oFulcrum.FulcrumLevel = m_FulcrumLevel
        oFulcrum.RespectSignalDirection = m_RespectSignalDirection
        oFulcrum.AlwaysActive = m_AlwaysActive
        oFulcrum.PeriodsActive = m_PeriodsActive
        oFulcrum.PeriodsRemaining = m_PeriodsRemaining
        oFulcrum.AccountName = m_AccountName
        oFulcrum.InitialQuantity = m_InitialQuantity
        oFulcrum.TradePlan = m_TradePlan
        oFulcrum.ArmedRule = m_ArmedRule
        oFulcrum.TradeRule = m_TradeRule
        oFulcrum.TradeCondition = m_TradeCondition
        oFulcrum.ReActivateCount = m_ReActivateCount
        oFulcrum.ArmWithinZone = m_ArmWithinZone
    End Sub

    ''' <summary>0 when every setting matches; else the order of the first setting that differs.</summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' TryCast gives Nothing both for a Nothing argument and for any object that is not an
        ' IFulcrum. Either case returns 1, so this fulcrum ranks after such values and never
        ' equals them.
        Dim oFulcrum As IFulcrum = TryCast(obj, IFulcrum)
        If oFulcrum Is Nothing Then Return 1
        Dim nResult As Integer
        ' Each line returns at the first field that differs, so the sign comes from that field
        ' alone. With FulcrumID 5 against 7, the call returns a negative number here and looks at
        ' no later field. Only when all 42 settings match does it reach Return 0.
        nResult = m_FulcrumID.CompareTo(oFulcrum.FulcrumID) : If nResult <> 0 Then Return nResult
        nResult = m_State.CompareTo(oFulcrum.State) : If nResult <> 0 Then Return nResult
        nResult = m_AdjustPosition.CompareTo(oFulcrum.AdjustPosition) : If nResult <> 0 Then Return nResult
        nResult = m_ATRPeriods.CompareTo(oFulcrum.ATRPeriods) : If nResult <> 0 Then Return nResult
        nResult = m_ArmedCondition.CompareTo(oFulcrum.ArmedCondition) : If nResult <> 0 Then Return nResult
        ' Strings compare by ordinal code values, so case counts: "abc" and "ABC" differ. Nothing
        ' ranks below every string, including "", so a fulcrum holding Nothing does not equal one
        ' loaded from storage that holds "".
        nResult = String.CompareOrdinal(m_Broker, oFulcrum.Broker) : If nResult <> 0 Then Return nResult
        nResult = String.CompareOrdinal(m_Symbol, oFulcrum.Symbol) : If nResult <> 0 Then Return nResult
        nResult = String.CompareOrdinal(m_Country, oFulcrum.Country) : If nResult <> 0 Then Return nResult
        nResult = String.CompareOrdinal(m_Exchange, oFulcrum.Exchange) : If nResult <> 0 Then Return nResult
        nResult = m_SymbolType.CompareTo(oFulcrum.SymbolType) : If nResult <> 0 Then Return nResult
        nResult = m_Periodicity.CompareTo(oFulcrum.Periodicity) : If nResult <> 0 Then Return nResult
        nResult = m_Compression.CompareTo(oFulcrum.Compression) : If nResult <> 0 Then Return nResult
        ' Date.CompareTo compares ticks, so two dates equal only when every tick matches,
        ' including any fraction of a millisecond.
        nResult = m_Date1.CompareTo(oFulcrum.Date1) : If nResult <> 0 Then Return nResult
        nResult = m_Date2.CompareTo(oFulcrum.Date2) : If nResult <> 0 Then Return nResult
        nResult = m_DateActivated.CompareTo(oFulcrum.DateActivated) : If nResult <> 0 Then Return nResult
        nResult = m_DateExpired.CompareTo(oFulcrum.DateExpired) : If nResult <> 0 Then Return nResult
        nResult = m_DateLastAnalyzed.CompareTo(oFulcrum.DateLastAnalyzed) : If nResult <> 0 Then Return nResult
        ' A price that differs only in the last bit of the Single still makes the fulcrums
        ' unequal.
        nResult = m_Price1.CompareTo(oFulcrum.Price1) : If nResult <> 0 Then Return nResult
        nResult = m_Price2.CompareTo(oFulcrum.Price2) : If nResult <> 0 Then Return nResult
        nResult = m_TradingCushionActive.CompareTo(oFulcrum.TradingCushionActive) : If nResult <> 0 Then Return nResult
        nResult = m_TradingCushion.CompareTo(oFulcrum.TradingCushion) : If nResult <> 0 Then Return nResult
        nResult = m_TradingCushionUnit.CompareTo(oFulcrum.TradingCushionUnit) : If nResult <> 0 Then Return nResult
        nResult = m_TradingUpperCushionLevel.CompareTo(oFulcrum.TradingUpperCushionLevel) : If nResult <> 0 Then Return nResult
        nResult = m_TradingLowerCushionLevel.CompareTo(oFulcrum.TradingLowerCushionLevel) : If nResult <> 0 Then Return nResult
        nResult = m_FulcrumCushionActive.CompareTo(oFulcrum.FulcrumCushionActive) : If nResult <> 0 Then Return nResult
        nResult = m_FulcrumCushion.CompareTo(oFulcrum.FulcrumCushion) : If nResult <> 0 Then Return nResult
        nResult = m_FulcrumCushionUnit.CompareTo(oFulcrum.FulcrumCushionUnit) : If nResult <> 0 Then Return nResult
        nResult = m_FulcrumUpperCushionLevel.CompareTo(oFulcrum.FulcrumUpperCushionLevel) : If nResult <> 0 Then Return nResult
        nResult = m_FulcrumLowerCushionLevel.CompareTo(oFulcrum.FulcrumLowerCushionLevel) : If nResult <> 0 Then Return nResult
        nResult = m_FulcrumLevel.CompareTo(oFulcrum.FulcrumLevel) : If nResult <> 0 Then Return nResult
        nResult = m_RespectSignalDirection.CompareTo(oFulcrum.RespectSignalDirection) : If nResult <> 0 Then Return nResult
        nResult = m_AlwaysActive.CompareTo(oFulcrum.AlwaysActive) : If nResult <> 0 Then Return nResult
        nResult = m_PeriodsActive.CompareTo(oFulcrum.PeriodsActive) : If nResult <> 0 Then Return nResult
        nResult = m_PeriodsRemaining.CompareTo(oFulcrum.PeriodsRemaining) : If nResult <> 0 Then Return nResult
        nResult = String.CompareOrdinal(m_AccountName, oFulcrum.AccountName) : If nResult <> 0 Then Return nResult
        nResult = m_InitialQuantity.CompareTo(oFulcrum.InitialQuantity) : If nResult <> 0 Then Return nResult
        nResult = String.CompareOrdinal(m_TradePlan, oFulcrum.TradePlan) : If nResult <> 0 Then Return nResult
        nResult = m_ArmedRule.CompareTo(oFulcrum.ArmedRule) : If nResult <> 0 Then Return nResult
        nResult = m_TradeRule.CompareTo(oFulcrum.TradeRule) : If nResult <> 0 Then Return nResult
        nResult = m_TradeCondition.CompareTo(oFulcrum.TradeCondition) : If nResult <> 0 Then Return nResult
        nResult = m_ReActivateCount.CompareTo(oFulcrum.ReActivateCount) : If nResult <> 0 Then Return nResult
        nResult = m_ArmWithinZone.CompareTo(oFulcrum.ArmWithinZone) : If nResult <> 0 Then Return nResult
        Return 0
    End Function

    ''' <summary>Whether the fulcrum still watches the price (active, armed or trading).</summary>
    Public ReadOnly Property Active() As Boolean Implements IFulcrum.Active
        Get
            ' Any other state value gives False, including one that FromBinary cast from an
            ' integer outside the enum.
            Return m_State = IFulcrum.enuFulcrumState.enuActive OrElse m_State = IFulcrum.enuFulcrumState.enuArmed OrElse m_State = IFulcrum.enuFulcrumState.enuInTrade
        End Get
    End Property

    ''' <summary>
    ''' Writes the 42 settings in a fixed order with no names, count or version mark, so this
    ''' sequence alone defines the byte layout, and FromBinary must read the same types in the same
    ''' order. Enums are written as Int32 through CInt, Booleans as one byte, Singles as four bytes
    ''' and Dates as eight-byte doubles.
    ''' </summary>
    Public Sub ToBinary(ByVal oWriter As BinaryWriter)
        oWriter.Write(m_FulcrumID)
        oWriter.Write(CInt(m_State))
        oWriter.Write(m_AdjustPosition)
        oWriter.Write(m_ATRPeriods)
        oWriter.Write(CInt(m_ArmedCondition))
        ' BinaryWriter.Write(String) throws ArgumentNullException for Nothing, which is why
        ' Nothing is replaced by String.Empty here. Strings are written with a length prefix in
        ' the writer's encoding.
        oWriter.Write(If(m_Broker, String.Empty))
        oWriter.Write(If(m_Symbol, String.Empty))
        oWriter.Write(If(m_Country, String.Empty))
        oWriter.Write(If(m_Exchange, String.Empty))
        oWriter.Write(CInt(m_SymbolType))
        oWriter.Write(CInt(m_Periodicity))
        ' The Short overload writes two bytes, which FromBinary matches with ReadInt16.
        oWriter.Write(m_Compression)
        ' ToOADate turns each Date into a double count of days, and FromBinary reverses it with
        ' FromOADate, which keeps the time to the millisecond.
        oWriter.Write(m_Date1.ToOADate())
        oWriter.Write(m_Date2.ToOADate())
        oWriter.Write(m_DateActivated.ToOADate())
        oWriter.Write(m_DateExpired.ToOADate())
        oWriter.Write(m_DateLastAnalyzed.ToOADate())
        oWriter.Write(m_Price1)
        oWriter.Write(m_Price2)
        oWriter.Write(m_TradingCushionActive)
        oWriter.Write(m_TradingCushion)
        oWriter.Write(CInt(m_TradingCushionUnit))
        oWriter.Write(m_TradingUpperCushionLevel)
        oWriter.Write(m_TradingLowerCushionLevel)
        oWriter.Write(m_FulcrumCushionActive)
        oWriter.Write(m_FulcrumCushion)
        oWriter.Write(CInt(m_FulcrumCushionUnit))
        oWriter.Write(m_FulcrumUpperCushionLevel)
        oWriter.Write(m_FulcrumLowerCushionLevel)
        oWriter.Write(m_FulcrumLevel)
        oWriter.Write(m_RespectSignalDirection)
        oWriter.Write(m_AlwaysActive)
        oWriter.Write(m_PeriodsActive)
        oWriter.Write(m_PeriodsRemaining)
        oWriter.Write(If(m_AccountName, String.Empty))
        oWriter.Write(m_InitialQuantity)
        oWriter.Write(If(m_TradePlan, String.Empty))
        oWriter.Write(CInt(m_ArmedRule))
        oWriter.Write(CInt(m_TradeRule))
        oWriter.Write(CInt(m_TradeCondition))
        oWriter.Write(m_ReActivateCount)
        oWriter.Write(m_ArmWithinZone)
    End Sub

    ''' <summary>
    ''' Overwrites this object's fields in place, reading exactly the sequence ToBinary writes, so
    ''' the reader must be positioned at the start of one fulcrum's data. If the stream ends early,
    ''' BinaryReader throws EndOfStreamException; the fields read so far keep their new values and
    ''' the rest keep their old ones.
    ''' </summary>
    Public Sub FromBinary(ByVal oReader As BinaryReader)
        m_FulcrumID = oReader.ReadInt32()
        ' CType does not check the integer against the enum's members, so an unknown value is
        ' stored as it is. For State, such a value makes Active return False.
        m_State = CType(oReader.ReadInt32(), IFulcrum.enuFulcrumState)
        m_AdjustPosition = oReader.ReadBoolean()
        m_ATRPeriods = oReader.ReadInt32()
        m_ArmedCondition = CType(oReader.ReadInt32(), IFulcrum.enuFulcrumTradeCondition)
        ' ReadString reads a length-prefixed string, so these fields never come back as Nothing.
        m_Broker = oReader.ReadString()
        m_Symbol = oReader.ReadString()
        m_Country = oReader.ReadString()
        m_Exchange = oReader.ReadString()
        m_SymbolType = CType(oReader.ReadInt32(), enuSymbolType)
        m_Periodicity = CType(oReader.ReadInt32(), enuPeriodicity)
        ' This must stay ReadInt16 to match the two-byte Short that ToBinary writes. Reading an
        ' Int32 here would shift every later field by two bytes.
        m_Compression = oReader.ReadInt16()
        ' FromOADate throws ArgumentException for a double outside the range of OLE Automation
        ' dates, which stops the read partway through.
        m_Date1 = Date.FromOADate(oReader.ReadDouble())
        m_Date2 = Date.FromOADate(oReader.ReadDouble())
        m_DateActivated = Date.FromOADate(oReader.ReadDouble())
        m_DateExpired = Date.FromOADate(oReader.ReadDouble())
        m_DateLastAnalyzed = Date.FromOADate(oReader.ReadDouble())
        m_Price1 = oReader.ReadSingle()
        m_Price2 = oReader.ReadSingle()
        m_TradingCushionActive = oReader.ReadBoolean()
        m_TradingCushion = oReader.ReadSingle()
        m_TradingCushionUnit = CType(oReader.ReadInt32(), IOrder.enuOffsetUnit)
        m_TradingUpperCushionLevel = oReader.ReadSingle()
        m_TradingLowerCushionLevel = oReader.ReadSingle()
        m_FulcrumCushionActive = oReader.ReadBoolean()
        m_FulcrumCushion = oReader.ReadSingle()
        m_FulcrumCushionUnit = CType(oReader.ReadInt32(), IOrder.enuOffsetUnit)
        m_FulcrumUpperCushionLevel = oReader.ReadSingle()
        m_FulcrumLowerCushionLevel = oReader.ReadSingle()
        m_FulcrumLevel = oReader.ReadSingle()
        m_RespectSignalDirection = oReader.ReadBoolean()
        m_AlwaysActive = oReader.ReadBoolean()
        m_PeriodsActive = oReader.ReadInt32()
        m_PeriodsRemaining = oReader.ReadInt32()
        m_AccountName = oReader.ReadString()
        m_InitialQuantity = oReader.ReadSingle()
        m_TradePlan = oReader.ReadString()
        m_ArmedRule = CType(oReader.ReadInt32(), IFulcrum.enuFulcrumArmedRule)
        m_TradeRule = CType(oReader.ReadInt32(), IFulcrum.enuFulcrumTradeRule)
        m_TradeCondition = CType(oReader.ReadInt32(), IFulcrum.enuFulcrumTradeCondition)
        m_ReActivateCount = oReader.ReadInt32()
        m_ArmWithinZone = oReader.ReadBoolean()
    End Sub

    ''' <summary>
    ''' These properties store and return their field with no checks and no side effects. No setter
    ''' recomputes another field, so FulcrumLevel and the cushion levels stay as they were set even
    ''' after Price1, Price2 or a cushion changes.
    ''' </summary>
    Public Property FulcrumID() As Integer Implements IFulcrum.FulcrumID
        Get
            Return m_FulcrumID
        End Get
        Set(ByVal value As Integer)
            m_FulcrumID = value
        End Set
    End Property

    ''' <summary>
    ''' This setter is the only way Active changes, since Active reads no other field.
    ''' </summary>
    Public Property State() As IFulcrum.enuFulcrumState Implements IFulcrum.State
        Get
            Return m_State
        End Get
        Set(ByVal value As IFulcrum.enuFulcrumState)
            m_State = value
        End Set
    End Property

    Public Property AdjustPosition() As Boolean Implements IFulcrum.AdjustPosition
        Get
            Return m_AdjustPosition
        End Get
        Set(ByVal value As Boolean)
            m_AdjustPosition = value
        End Set
    End Property

    Public Property ATRPeriods() As Integer Implements IFulcrum.ATRPeriods
        Get
            Return m_ATRPeriods
        End Get
        Set(ByVal value As Integer)
            m_ATRPeriods = value
        End Set
    End Property

    Public Property ArmedCondition() As IFulcrum.enuFulcrumTradeCondition Implements IFulcrum.ArmedCondition
        Get
            Return m_ArmedCondition
        End Get
        Set(ByVal value As IFulcrum.enuFulcrumTradeCondition)
            m_ArmedCondition = value
        End Set
    End Property

    Public Property Broker() As String Implements IFulcrum.Broker
        Get
            Return m_Broker
        End Get
        Set(ByVal value As String)
            m_Broker = value
        End Set
    End Property

    ''' <summary>
    ''' CompareTo compares this ordinally, so a change of case alone counts as a change of the
    ''' fulcrum.
    ''' </summary>
    Public Property Symbol() As String Implements IFulcrum.Symbol
        Get
            Return m_Symbol
        End Get
        Set(ByVal value As String)
            m_Symbol = value
        End Set
    End Property

    Public Property Country() As String Implements IFulcrum.Country
        Get
            Return m_Country
        End Get
        Set(ByVal value As String)
            m_Country = value
        End Set
    End Property

    Public Property Exchange() As String Implements IFulcrum.Exchange
        Get
            Return m_Exchange
        End Get
        Set(ByVal value As String)
            m_Exchange = value
        End Set
    End Property

    Public Property SymbolType() As enuSymbolType Implements IFulcrum.SymbolType
        Get
            Return m_SymbolType
        End Get
        Set(ByVal value As enuSymbolType)
            m_SymbolType = value
        End Set
    End Property

    Public Property Periodicity() As enuPeriodicity Implements IFulcrum.Periodicity
        Get
            Return m_Periodicity
        End Get
        Set(ByVal value As enuPeriodicity)
            m_Periodicity = value
        End Set
    End Property

    ''' <summary>
    ''' The value is written as two bytes, and CompareTo checks it after Periodicity.
    ''' </summary>
    Public Property Compression() As Short Implements IFulcrum.Compression
        Get
            Return m_Compression
        End Get
        Set(ByVal value As Short)
            m_Compression = value
        End Set
    End Property

    ''' <summary>
    ''' CompareTo sees a difference in ticks here, while a save and load keeps only whole
    ''' milliseconds.
    ''' </summary>
    Public Property Date1() As Date Implements IFulcrum.Date1
        Get
            Return m_Date1
        End Get
        Set(ByVal value As Date)
            m_Date1 = value
        End Set
    End Property

    Public Property Date2() As Date Implements IFulcrum.Date2
        Get
            Return m_Date2
        End Get
        Set(ByVal value As Date)
            m_Date2 = value
        End Set
    End Property

    Public Property DateActivated() As Date Implements IFulcrum.DateActivated
        Get
            Return m_DateActivated
        End Get
        Set(ByVal value As Date)
            m_DateActivated = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the default Date until a caller sets it; nothing in this class assigns it.
    ''' </summary>
    Public Property DateExpired() As Date Implements IFulcrum.DateExpired
        Get
            Return m_DateExpired
        End Get
        Set(ByVal value As Date)
            m_DateExpired = value
        End Set
    End Property

    Public Property DateLastAnalyzed() As Date Implements IFulcrum.DateLastAnalyzed
        Get
            Return m_DateLastAnalyzed
        End Get
        Set(ByVal value As Date)
            m_DateLastAnalyzed = value
        End Set
    End Property

    Public Property Price1() As Single Implements IFulcrum.Price1
        Get
            Return m_Price1
        End Get
        Set(ByVal value As Single)
            m_Price1 = value
        End Set
    End Property

    Public Property Price2() As Single Implements IFulcrum.Price2
        Get
            Return m_Price2
        End Get
        Set(ByVal value As Single)
            m_Price2 = value
        End Set
    End Property

    ''' <summary>
    ''' The flag and the cushion values are separate fields: turning the flag off leaves
    ''' TradingCushion, its unit and both levels as they were.
    ''' </summary>
    Public Property TradingCushionActive() As Boolean Implements IFulcrum.TradingCushionActive
        Get
            Return m_TradingCushionActive
        End Get
        Set(ByVal value As Boolean)
            m_TradingCushionActive = value
        End Set
    End Property

    Public Property TradingCushion() As Single Implements IFulcrum.TradingCushion
        Get
            Return m_TradingCushion
        End Get
        Set(ByVal value As Single)
            m_TradingCushion = value
        End Set
    End Property

    Public Property TradingCushionUnit() As IOrder.enuOffsetUnit Implements IFulcrum.TradingCushionUnit
        Get
            Return m_TradingCushionUnit
        End Get
        Set(ByVal value As IOrder.enuOffsetUnit)
            m_TradingCushionUnit = value
        End Set
    End Property

    Public Property TradingUpperCushionLevel() As Single Implements IFulcrum.TradingUpperCushionLevel
        Get
            Return m_TradingUpperCushionLevel
        End Get
        Set(ByVal value As Single)
            m_TradingUpperCushionLevel = value
        End Set
    End Property

    Public Property TradingLowerCushionLevel() As Single Implements IFulcrum.TradingLowerCushionLevel
        Get
            Return m_TradingLowerCushionLevel
        End Get
        Set(ByVal value As Single)
            m_TradingLowerCushionLevel = value
        End Set
    End Property

    ''' <summary>
    ''' Same as the trading cushion: this flag does not clear or recompute FulcrumCushion, its unit
    ''' or the two levels.
    ''' </summary>
    Public Property FulcrumCushionActive() As Boolean Implements IFulcrum.FulcrumCushionActive
        Get
            Return m_FulcrumCushionActive
        End Get
        Set(ByVal value As Boolean)
            m_FulcrumCushionActive = value
        End Set
    End Property

    Public Property FulcrumCushion() As Single Implements IFulcrum.FulcrumCushion
        Get
            Return m_FulcrumCushion
        End Get
        Set(ByVal value As Single)
            m_FulcrumCushion = value
        End Set
    End Property

    Public Property FulcrumCushionUnit() As IOrder.enuOffsetUnit Implements IFulcrum.FulcrumCushionUnit
        Get
            Return m_FulcrumCushionUnit
        End Get
        Set(ByVal value As IOrder.enuOffsetUnit)
            m_FulcrumCushionUnit = value
        End Set
    End Property

    Public Property FulcrumUpperCushionLevel() As Single Implements IFulcrum.FulcrumUpperCushionLevel
        Get
            Return m_FulcrumUpperCushionLevel
        End Get
        Set(ByVal value As Single)
            m_FulcrumUpperCushionLevel = value
        End Set
    End Property

    Public Property FulcrumLowerCushionLevel() As Single Implements IFulcrum.FulcrumLowerCushionLevel
        Get
            Return m_FulcrumLowerCushionLevel
        End Get
        Set(ByVal value As Single)
            m_FulcrumLowerCushionLevel = value
        End Set
    End Property

    Public Property FulcrumLevel() As Single Implements IFulcrum.FulcrumLevel
        Get
            Return m_FulcrumLevel
        End Get
        Set(ByVal value As Single)
            m_FulcrumLevel = value
        End Set
    End Property

    Public Property RespectSignalDirection() As Boolean Implements IFulcrum.RespectSignalDirection
        Get
            Return m_RespectSignalDirection
        End Get
        Set(ByVal value As Boolean)
            m_RespectSignalDirection = value
        End Set
    End Property

    Public Property AlwaysActive() As Boolean Implements IFulcrum.AlwaysActive
        Get
            Return m_AlwaysActive
        End Get
        Set(ByVal value As Boolean)
            m_AlwaysActive = value
        End Set
    End Property

    ''' <summary>
    ''' A plain Integer with no range check, so a negative value is stored, compared and saved like
    ''' any other.
    ''' </summary>
    Public Property PeriodsActive() As Integer Implements IFulcrum.PeriodsActive
        Get
            Return m_PeriodsActive
        End Get
        Set(ByVal value As Integer)
            m_PeriodsActive = value
        End Set
    End Property

    ''' <summary>
    ''' No code in this class counts this value down; it changes only through this setter,
    ''' CopyProperties or FromBinary.
    ''' </summary>
    Public Property PeriodsRemaining() As Integer Implements IFulcrum.PeriodsRemaining
        Get
            Return m_PeriodsRemaining
        End Get
        Set(ByVal value As Integer)
            m_PeriodsRemaining = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts Nothing, but comes back as "" after ToBinary and FromBinary, and CompareTo then
    ''' reports a difference from the unsaved fulcrum.
    ''' </summary>
    Public Property AccountName() As String Implements IFulcrum.AccountName
        Get
            Return m_AccountName
        End Get
        Set(ByVal value As String)
            m_AccountName = value
        End Set
    End Property

    Public Property InitialQuantity() As Single Implements IFulcrum.InitialQuantity
        Get
            Return m_InitialQuantity
        End Get
        Set(ByVal value As Single)
            m_InitialQuantity = value
        End Set
    End Property

    ''' <summary>
    ''' Same Nothing-to-empty rule as AccountName after a save and load.
    ''' </summary>
    Public Property TradePlan() As String Implements IFulcrum.TradePlan
        Get
            Return m_TradePlan
        End Get
        Set(ByVal value As String)
            m_TradePlan = value
        End Set
    End Property

    Public Property ArmedRule() As IFulcrum.enuFulcrumArmedRule Implements IFulcrum.ArmedRule
        Get
            Return m_ArmedRule
        End Get
        Set(ByVal value As IFulcrum.enuFulcrumArmedRule)
            m_ArmedRule = value
        End Set
    End Property

    Public Property TradeRule() As IFulcrum.enuFulcrumTradeRule Implements IFulcrum.TradeRule
        Get
            Return m_TradeRule
        End Get
        Set(ByVal value As IFulcrum.enuFulcrumTradeRule)
            m_TradeRule = value
        End Set
    End Property

    Public Property TradeCondition() As IFulcrum.enuFulcrumTradeCondition Implements IFulcrum.TradeCondition
        Get
            Return m_TradeCondition
        End Get
        Set(ByVal value As IFulcrum.enuFulcrumTradeCondition)
            m_TradeCondition = value
        End Set
    End Property

    ''' <summary>
    ''' This class never changes the count by itself; only this setter, CopyProperties and
    ''' FromBinary assign it.
    ''' </summary>
    Public Property ReActivateCount() As Integer Implements IFulcrum.ReActivateCount
        Get
            Return m_ReActivateCount
        End Get
        Set(ByVal value As Integer)
            m_ReActivateCount = value
        End Set
    End Property

    ''' <summary>
    ''' The last setting in every sequence (copy, compare, write and read). A new setting added
    ''' after it must follow it in all four methods.
    ''' </summary>
    Public Property ArmWithinZone() As Boolean Implements IFulcrum.ArmWithinZone
        Get
            Return m_ArmWithinZone
        End Get
        Set(ByVal value As Boolean)
            m_ArmWithinZone = value
        End Set
    End Property

End Class

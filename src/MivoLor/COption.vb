Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' One option contract's terms: its symbol (and the symbol it had before), its underlying, call
''' or put, strike, expiration, unit and its kind (weekly, regular or quarterly). Options order by
''' expiration, then strike, then calls before puts.
''' </summary>
Public Class COption
    Implements IOption

    Private msSymbol As String = ""
    Private msOldSymbol As String = ""
    Private msUnderlyingSymbol As String = ""
    Private mbCall As Boolean
    Private mfStrikePrice As Single
    Private mdExpirationDate As Date
    Private mnUnit As Integer = 1
    Private mbIsFromRealChain As Boolean
    Private mnType As enuOptionType

    Public Sub New()
    End Sub

    Public Sub New(ByVal sSymbol As String, ByVal sUnderlyingSymbol As String, ByVal bCall As Boolean, ByVal fStrikePrice As Single, ByVal dExpirationDate As Date)
        msSymbol = sSymbol
        msUnderlyingSymbol = sUnderlyingSymbol
        mbCall = bCall
        mfStrikePrice = fStrikePrice
        mdExpirationDate = dExpirationDate
        mbIsFromRealChain = True
    End Sub

    Public Function Clone() As IOption Implements IOption.Clone
        Dim oClone As New COption
        oClone.CopyProperties(Me)
        Return oClone
    End Function

    Public Sub CopyProperties(ByVal oSource As IOption) Implements IOption.CopyProperties
        msSymbol = oSource.Symbol
        msOldSymbol = oSource.OldSymbol
        msUnderlyingSymbol = oSource.UnderlyingSymbol
        mbCall = oSource.Call
        mfStrikePrice = oSource.StrikePrice
        mdExpirationDate = oSource.ExpirationDate
        mnUnit = oSource.Unit
        mbIsFromRealChain = oSource.IsFromRealChain
        mnType = oSource.Type
    End Sub

    Public Sub ToBinary(ByVal oWriter As IO.BinaryWriter) Implements IOption.ToBinary
        oWriter.Write(msSymbol)
        oWriter.Write(msOldSymbol)
        oWriter.Write(msUnderlyingSymbol)
        oWriter.Write(mbCall)
        oWriter.Write(mfStrikePrice)
        oWriter.Write(mdExpirationDate.Ticks)
        oWriter.Write(mnUnit)
        oWriter.Write(mbIsFromRealChain)
        oWriter.Write(CInt(mnType))
    End Sub

    Public Sub FromBinary(ByVal oReader As IO.BinaryReader) Implements IOption.FromBinary
        msSymbol = oReader.ReadString
        msOldSymbol = oReader.ReadString
        msUnderlyingSymbol = oReader.ReadString
        mbCall = oReader.ReadBoolean
        mfStrikePrice = oReader.ReadSingle
        mdExpirationDate = New Date(oReader.ReadInt64)
        mnUnit = oReader.ReadInt32
        mbIsFromRealChain = oReader.ReadBoolean
        mnType = CType(oReader.ReadInt32, enuOptionType)
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim oOther As IOption = DirectCast(obj, IOption)
        Dim nRet As Integer = mdExpirationDate.CompareTo(oOther.ExpirationDate)
        If nRet = 0 Then nRet = mfStrikePrice.CompareTo(oOther.StrikePrice)
        If nRet = 0 Then nRet = oOther.Call.CompareTo(mbCall)
        Return nRet
    End Function

    Public Property Symbol() As String Implements IOption.Symbol
        Get
            Return msSymbol
        End Get
        Set(ByVal value As String)
            msSymbol = value
        End Set
    End Property

    Public Property OldSymbol() As String Implements IOption.OldSymbol
        Get
            Return msOldSymbol
        End Get
        Set(ByVal value As String)
            msOldSymbol = value
        End Set
    End Property

    Public Property UnderlyingSymbol() As String Implements IOption.UnderlyingSymbol
        Get
            Return msUnderlyingSymbol
        End Get
        Set(ByVal value As String)
            msUnderlyingSymbol = value
        End Set
    End Property

    Public Property [Call]() As Boolean Implements IOption.Call
        Get
            Return mbCall
        End Get
        Set(ByVal value As Boolean)
            mbCall = value
        End Set
    End Property

    Public Property StrikePrice() As Single Implements IOption.StrikePrice
        Get
            Return mfStrikePrice
        End Get
        Set(ByVal value As Single)
            mfStrikePrice = value
        End Set
    End Property

    Public Property ExpirationDate() As Date Implements IOption.ExpirationDate
        Get
            Return mdExpirationDate
        End Get
        Set(ByVal value As Date)
            mdExpirationDate = value
        End Set
    End Property

    Public Property Unit() As Integer Implements IOption.Unit
        Get
            Return mnUnit
        End Get
        Set(ByVal value As Integer)
            mnUnit = value
        End Set
    End Property

    Public Property IsFromRealChain() As Boolean Implements IOption.IsFromRealChain
        Get
            Return mbIsFromRealChain
        End Get
        Set(ByVal value As Boolean)
            mbIsFromRealChain = value
        End Set
    End Property

    Public Property Type() As enuOptionType Implements IOption.Type
        Get
            Return mnType
        End Get
        Set(ByVal value As enuOptionType)
            mnType = value
        End Set
    End Property

    Public ReadOnly Property IsRegular() As Boolean Implements IOption.IsRegular
        Get
            Return mnType = enuOptionType.enuRegular
        End Get
    End Property

    Public ReadOnly Property IsWeekly() As Boolean Implements IOption.IsWeekly
        Get
            Return mnType = enuOptionType.enuWeekly
        End Get
    End Property

    Public ReadOnly Property IsQuarterly() As Boolean Implements IOption.IsQuarterly
        Get
            Return mnType = enuOptionType.enuQuarterly
        End Get
    End Property

End Class

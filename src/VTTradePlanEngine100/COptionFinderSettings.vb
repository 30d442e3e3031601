Imports DravoNo.modOTError
Imports VTUtility100
Imports DravoNo
Imports System.IO
Partial Public Class COptionFinderSettings
    Implements IOptionFinderSettings

    ''' <summary>
    ''' Every LoadData and SaveData call in this class passes this name as its section, so all
    ''' settings of one instance sit under one section of whatever CIni opens. Load and Save must
    ''' keep using the same constant, because values written under one section name are not looked
    ''' up under another.
    ''' </summary>
    Private Const SECTION_SETTINGS As String = "OptionFinderSettings"

    ''' <summary>Settings with empty target formulas, which the setters compare new values with.</summary>
    Public Sub New()
        ' Only the fifteen string fields get explicit values here. Every other field starts at the
        ' language default: 0 for the numbers, False for the flags and the number 0 for the three
        ' enums. These empty strings are also what lets a fresh instance go through ToBinary and
        ' through the string setters without first calling Load.
        msPointPrice = String.Empty : msPointTime = String.Empty : msPointLoss = String.Empty
        msRangePrice1 = String.Empty : msRangeTime1 = String.Empty : msRangePrice2 = String.Empty : msRangeTime2 = String.Empty
        msRangeLoss1 = String.Empty : msRangeLoss2 = String.Empty
        msDoubleRangePrice1 = String.Empty : msDoubleRangeTime1 = String.Empty : msDoubleRangePrice2 = String.Empty
        msDoubleRangeTime2 = String.Empty : msDoubleRangePrice3 = String.Empty : msDoubleRangePrice4 = String.Empty
    End Sub

    ''' <summary>
    ''' Set by the tracked setters when a new value differs from the stored one. Cleared only at the
    ''' end of a Load or Save that completes. FromBinary and the untracked setters never change it.
    ''' </summary>
    Private mbDirty As Boolean

    'Defined option tracking setting. 
    Private mnTargetType As IOptionFinderSettings.enuOptionTargetType
    ''' <summary>
    ''' The fifteen string fields hold text exactly as it was set, loaded or read from the stream;
    ''' nothing in this class parses or checks it. ToBinary, FromBinary and the CompareTo chain
    ''' visit them in this declared order. Load, Save and Clone match each field by key or property
    ''' name, so their order is free.
    ''' </summary>
    Private msPointPrice As String
    Private msPointTime As String
    Private msPointLoss As String
    Private msRangePrice1 As String
    Private msRangeTime1 As String
    Private msRangePrice2 As String
    Private msRangeTime2 As String
    Private msRangeLoss1 As String
    Private msRangeLoss2 As String
    Private msDoubleRangePrice1 As String
    Private msDoubleRangeTime1 As String
    Private msDoubleRangePrice2 As String
    Private msDoubleRangeTime2 As String
    Private msDoubleRangePrice3 As String
    Private msDoubleRangePrice4 As String

    ''' <summary>
    ''' Load falls back to True for this flag, unlike ApplyFilters and RunAllPlans, which fall back
    ''' to False. It travels in every form the class supports: the settings file, the binary stream,
    ''' Clone and CompareTo.
    ''' </summary>
    Private mbRiskFixedLoss As Boolean
    ''' <summary>
    ''' The three curve label flags are kept in the settings file only. ToBinary and FromBinary skip
    ''' them.
    ''' </summary>
    Private mbCurveLabelsPercent As Boolean
    Private mbCurveLabelsPoints As Boolean
    Private mbCurveLabelsTotalGain As Boolean
    ''' <summary>
    ''' The margin bounds are Double while the price, volume, spread and IV bounds are Single.
    ''' BinaryWriter writes 8 bytes for a Double and 4 for a Single, so changing a field's type here
    ''' also changes the width of its slot in the binary layout and shifts every field read after
    ''' it.
    ''' </summary>
    Private mdMarginMin As Double
    Private mdMarginMax As Double
    ''' <summary>
    ''' Each Min and Max pair is stored as two independent values. Nothing in this class checks that
    ''' a minimum stays at or below its maximum, so a pair such as PriceMin 5 and PriceMax 1 is
    ''' kept, saved and streamed as given.
    ''' </summary>
    Private mfPriceMin As Single
    Private mfPriceMax As Single
    Private mfVolumeMin As Single
    Private mfVolumeMax As Single
    ''' <summary>
    ''' Exposed as BidAskSpreadMin and BidAskSpreadMax, while the fields and the settings keys keep
    ''' the BASpread spelling. All three names refer to the same two values.
    ''' </summary>
    Private mfBASpreadMin As Single
    Private mfBASpreadMax As Single
    ''' <summary>
    ''' The gain bounds are kept in the settings file only. ToBinary and FromBinary skip them.
    ''' </summary>
    Private mfGainUnitMin As Single
    Private mfGainUnitMax As Single
    Private mfGainTotalValueMin As Single
    Private mfGainTotalValueMax As Single

    ''' <summary>
    ''' Unlike the gain bounds declared just above, the IV bounds are part of the binary layout.
    ''' There they are written right after the spread bounds and right before the two plan flags.
    ''' </summary>
    Private mfIVMin As Single
    Private mfIVMax As Single

    ''' <summary>
    ''' Both flags are in the settings file, the binary stream, Clone and CompareTo, and both fall
    ''' back to False on Load. In the binary layout they come right after IVMax and before
    ''' LossAmount.
    ''' </summary>
    Private mbRunAllPlans As Boolean
    Private mbApplyFilters As Boolean

    ''' <summary>
    ''' Example: with no LossAmount key, Load sets this to 2.0 and both adjusted amounts to 2.0. If
    ''' AdjustedLossAmount1 is then set to 1.5, the next Load puts it back to 2.0, or to whatever
    ''' LossAmount the file holds by then. Changing LossAmount through its setter does not touch the
    ''' adjusted amounts; only Load copies the value across.
    ''' </summary>
    Private mdLossAmount As Double
    ''' <summary>
    ''' Both adjusted amounts are reset from mdLossAmount on Load and have no settings file keys.
    ''' They travel only through the binary stream, Clone and CompareTo.
    ''' </summary>
    Private mdAdjustedLossAmount1 As Double
    Private mdAdjustedLossAmount2 As Double
    ''' <summary>
    ''' Kept in memory and in the binary stream only; Load and Save never touch it.
    ''' </summary>
    Private mfIVMultiplier As Single

    ''' <summary>
    ''' Load falls back to 5000 for this bound and to 1000 for CalcRiskMax. Both are tracked by
    ''' their setters and follow the adjusted loss amounts in the binary layout.
    ''' </summary>
    Private mdCalcMarginMax As Double
    Private mdCalcRiskMax As Double
    ''' <summary>
    ''' A Single like the other price values. In the binary layout it is the last Single, after
    ''' IVMultiplier and just before the direction enum.
    ''' </summary>
    Private mfMaxPriceAtExpiration As Single

    'Used for VerticalTrader
    Private mnOptionFinderDirection As IOptionFinderSettings.enuOptionFinderDirection
    ''' <summary>
    ''' Stored in the settings file but not in the binary stream, so FromBinary keeps whatever value
    ''' was already here.
    ''' </summary>
    Private mnOptionLabelJustify As IOptionFinderSettings.enuOptionLabelJustify
#Region "Member interfaces and saving"
    ''' <summary>
    ''' Writes the binary layout field by field in a fixed order, with no names, count or version
    ''' marker. FromBinary must read exactly the same types in exactly the same order. Any field
    ''' added, removed or moved here has to change there the same way, and streams written before
    ''' the change can then no longer be read back correctly. The curve label flags, the gain
    ''' filters and the label justification are not part of this layout.
    ''' </summary>
    Public Sub ToBinary(oWriter As System.IO.BinaryWriter) Implements IOptionFinderSettings.ToBinary
        ' Starts empty and is passed to FilterNativeException in the Catch filter; whatever text
        ' it holds when the handler runs is appended to the logged stack trace under the native
        ' exception heading. LogError also gets Err.Number and Err.Description, which VB fills
        ' from the caught exception when the Catch block is entered. Every method and getter with
        ' a Catch in this class repeats this pattern with its own local sStack.
        Dim sStack As String = String.Empty

        ' Nothing is rolled back on failure. Bytes already written before an exception stay in the
        ' writer's stream, so a caught exception can leave a partial record there, ahead of
        ' anything the caller writes next.
        Try
            With oWriter
                ' CInt turns the enum into its Int32 value, which BinaryWriter writes as 4 bytes;
                ' FromBinary reads it with ReadInt32 and casts it back. Worked size: the
                ' fixed-width fields are two Int32, three Booleans, seven Doubles and ten Singles,
                ' which makes 8 + 3 + 56 + 40 = 107 bytes. A fresh instance adds 15 one-byte
                ' length prefixes for its empty strings, 122 bytes in all.
                .Write(CInt(mnTargetType))
                ' BinaryWriter writes each string with a length prefix and throws on a Nothing
                ' string, so every string field must hold a value before this is called.
                .Write(msPointPrice)
                .Write(msPointTime)
                .Write(msPointLoss)
                .Write(msRangePrice1)
                .Write(msRangeTime1)
                .Write(msRangePrice2)
                .Write(msRangeTime2)
                .Write(msRangeLoss1)
                .Write(msRangeLoss2)
                .Write(msDoubleRangePrice1)
                .Write(msDoubleRangeTime1)
                .Write(msDoubleRangePrice2)
                .Write(msDoubleRangeTime2)
                .Write(msDoubleRangePrice3)
                .Write(msDoubleRangePrice4)
                ' Write(Boolean) puts a single byte in the stream, 1 for True and 0 for False, and
                ' ReadBoolean in FromBinary reads it back.
                .Write(mbRiskFixedLoss)
                .Write(mdMarginMin)
                .Write(mdMarginMax)
                .Write(mfPriceMin)
                .Write(mfPriceMax)
                .Write(mfVolumeMin)
                .Write(mfVolumeMax)
                .Write(mfBASpreadMin)
                .Write(mfBASpreadMax)
                .Write(mfIVMin)
                .Write(mfIVMax)
                .Write(mbRunAllPlans)
                .Write(mbApplyFilters)
                ' LossAmount is followed directly by both adjusted amounts. The stream therefore
                ' keeps any adjustments made since the last Load, while the settings file keeps
                ' only LossAmount.
                .Write(mdLossAmount)
                .Write(mdAdjustedLossAmount1)
                .Write(mdAdjustedLossAmount2)
                .Write(mdCalcMarginMax)
                .Write(mdCalcRiskMax)
                ' Only FromBinary has to follow this order. CompareTo and Clone visit IVMultiplier
                ' and MaxPriceAtExpiration in other orders, which has no effect on the layout.
                .Write(mfIVMultiplier)
                .Write(mfMaxPriceAtExpiration)
                ' Last field of the binary layout; the matching ReadInt32 is the last read in
                ' FromBinary.
                .Write(CInt(mnOptionFinderDirection))
            End With

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
            ' The filter runs FilterNativeException first. An exception it rejects is not caught
            ' here and passes on to the caller.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the layout written by ToBinary, in the same order and with the same types. Fields
    ''' outside that layout (curve label flags, gain filters, label justification) keep whatever
    ''' they held before the call. Fields are assigned directly, not through the setters, so the
    ''' dirty flag stays as it was. If the stream ends early, the fields read before that point
    ''' already hold new values while the rest keep their old ones.
    ''' </summary>
    Public Sub FromBinary(oReader As System.IO.BinaryReader) Implements IOptionFinderSettings.FromBinary
        Dim sStack As String = String.Empty

        ' ReadString, ReadInt32 and the other reads throw EndOfStreamException when the stream
        ' runs out. That exception reaches the Catch filter below like any other.
        Try
            With oReader

                ' The enum arrives as a plain Int32, and CType does not check it against the
                ' defined members. An unknown number is stored as is.
                mnTargetType = CType(.ReadInt32, IOptionFinderSettings.enuOptionTargetType)
                ' Each ReadString first reads the length prefix that ToBinary wrote and then that
                ' many bytes. A stream written with a different field order therefore makes later
                ' reads take bytes meant for other fields rather than stop at once.
                msPointPrice = .ReadString
                msPointTime = .ReadString
                msPointLoss = .ReadString
                msRangePrice1 = .ReadString
                msRangeTime1 = .ReadString
                msRangePrice2 = .ReadString
                msRangeTime2 = .ReadString
                msRangeLoss1 = .ReadString
                msRangeLoss2 = .ReadString
                msDoubleRangePrice1 = .ReadString
                msDoubleRangeTime1 = .ReadString
                msDoubleRangePrice2 = .ReadString
                msDoubleRangeTime2 = .ReadString
                msDoubleRangePrice3 = .ReadString
                msDoubleRangePrice4 = .ReadString
                ' ReadBoolean returns True for any nonzero byte, so only a zero byte reads back as
                ' False.
                mbRiskFixedLoss = .ReadBoolean
                mdMarginMin = .ReadDouble
                mdMarginMax = .ReadDouble
                mfPriceMin = .ReadSingle
                mfPriceMax = .ReadSingle
                mfVolumeMin = .ReadSingle
                mfVolumeMax = .ReadSingle
                mfBASpreadMin = .ReadSingle
                mfBASpreadMax = .ReadSingle
                mfIVMin = .ReadSingle
                mfIVMax = .ReadSingle
                mbRunAllPlans = .ReadBoolean
                mbApplyFilters = .ReadBoolean
                ' These reads take the adjusted amounts from the stream as written, where Load
                ' would reset them to LossAmount. After FromBinary the two adjusted amounts can
                ' therefore differ from LossAmount.
                mdLossAmount = .ReadDouble
                mdAdjustedLossAmount1 = .ReadDouble
                mdAdjustedLossAmount2 = .ReadDouble
                mdCalcMarginMax = .ReadDouble
                mdCalcRiskMax = .ReadDouble
                mfIVMultiplier = .ReadSingle
                mfMaxPriceAtExpiration = .ReadSingle
                ' The reader is left just past this Int32, so a caller can go on reading its own
                ' data from the same stream after the settings.
                mnOptionFinderDirection = CType(.ReadInt32, IOptionFinderSettings.enuOptionFinderDirection)
            End With

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reads each setting by key, so unlike FromBinary the order of these calls does not matter. A
    ''' key only has to be spelled the same as in Save. IVMultiplier and the two adjusted loss
    ''' amounts have no keys here.
    ''' </summary>
    Public Sub Load(sPath As String, sTableName As String) Implements IOptionFinderSettings.Load
        Dim sStack As String = String.Empty

        Try
            ' Load opens its source with the path and table name it is given, and Save opens one
            ' with its own two arguments. The two calls see the same stored values only when they
            ' receive matching arguments.
            Dim oIni As New CIni(sPath, sTableName)

            ' The fallbacks here differ from the constructor's defaults. A fresh instance has
            ' MarginMin 0, PriceMin 0 and VolumeMin 0, while a Load that finds no keys gives 100,
            ' 0.25 and 100.
            mbApplyFilters = oIni.LoadData(SECTION_SETTINGS, "ApplyFilters", False)
            mbRunAllPlans = oIni.LoadData(SECTION_SETTINGS, "RunAllPlans", False)
            mbRiskFixedLoss = oIni.LoadData(SECTION_SETTINGS, "RiskFixedLoss", True)

            ' Of the three curve label flags, only CurveLabelsPercent falls back to True. A Load
            ' that finds none of these keys leaves Percent True and Points and TotalGain False.
            mbCurveLabelsPercent = oIni.LoadData(SECTION_SETTINGS, "CurveLabelsPercent", True)
            mbCurveLabelsPoints = oIni.LoadData(SECTION_SETTINGS, "CurveLabelsPoints", False)
            mbCurveLabelsTotalGain = oIni.LoadData(SECTION_SETTINGS, "CurveLabelsTotalGain", False)

            mdMarginMin = oIni.LoadData(SECTION_SETTINGS, "MarginMin", 100.0)
            ' Upper bounds fall back to the largest value of their type. The spread, IV and gain
            ' lower bounds fall back to the smallest. Margin, price and volume lower bounds fall
            ' back to finite values (100, 0.25 and 100).
            mdMarginMax = oIni.LoadData(SECTION_SETTINGS, "MarginMax", Double.MaxValue)
            mfPriceMin = oIni.LoadData(SECTION_SETTINGS, "PriceMin", 0.25F)
            mfPriceMax = oIni.LoadData(SECTION_SETTINGS, "PriceMax", Single.MaxValue)
            mfVolumeMin = oIni.LoadData(SECTION_SETTINGS, "VolumeMin", 100.0F)
            mfVolumeMax = oIni.LoadData(SECTION_SETTINGS, "VolumeMax", Single.MaxValue)
            mfBASpreadMin = oIni.LoadData(SECTION_SETTINGS, "BASpreadMin", Single.MinValue)
            mfBASpreadMax = oIni.LoadData(SECTION_SETTINGS, "BASpreadMax", Single.MaxValue)

            mfIVMin = oIni.LoadData(SECTION_SETTINGS, "IVMin", Single.MinValue)
            mfIVMax = oIni.LoadData(SECTION_SETTINGS, "IVMax", Single.MaxValue)

            ' The gain bounds are read Max first, then Min, the reverse of the other pairs. Each
            ' key is read on its own, so this order has no effect on the result.
            mfGainTotalValueMax = oIni.LoadData(SECTION_SETTINGS, "GainTotalValueMax", Single.MaxValue)
            mfGainTotalValueMin = oIni.LoadData(SECTION_SETTINGS, "GainTotalValueMin", Single.MinValue)
            mfGainUnitMax = oIni.LoadData(SECTION_SETTINGS, "GainUnitMax", Single.MaxValue)
            mfGainUnitMin = oIni.LoadData(SECTION_SETTINGS, "GainUnitMin", Single.MinValue)

            mnTargetType = oIni.LoadData(SECTION_SETTINGS, "OptionTargetType", IOptionFinderSettings.enuOptionTargetType.TargetPointPriceTime)
            ' The formula fallbacks are plain text and are stored unchanged. A fresh instance
            ' holds empty strings in these fields until Load runs, so the two starting states
            ' differ. Example: PointPrice is empty after New but "ATR(14)" after a Load that finds
            ' no PointPrice key.
            msPointPrice = oIni.LoadData(SECTION_SETTINGS, "PointPrice", "ATR(14)")
            msPointTime = oIni.LoadData(SECTION_SETTINGS, "PointTime", "10")
            msPointLoss = oIni.LoadData(SECTION_SETTINGS, "PointLoss", "-ATR(14)")
            msRangePrice1 = oIni.LoadData(SECTION_SETTINGS, "RangePrice1", "2 * ATR(14)")
            ' The time settings fall back to the text "10" and "20". They are strings like the
            ' price formulas, and nothing here converts them to numbers.
            msRangeTime1 = oIni.LoadData(SECTION_SETTINGS, "RangeTime1", "10")
            msRangePrice2 = oIni.LoadData(SECTION_SETTINGS, "RangePrice2", "ATR(14)")
            msRangeTime2 = oIni.LoadData(SECTION_SETTINGS, "RangeTime2", "20")
            msRangeLoss1 = oIni.LoadData(SECTION_SETTINGS, "RangeLoss1", "2.5 * ATR(14)")
            msRangeLoss2 = oIni.LoadData(SECTION_SETTINGS, "RangeLoss2", "0.5 * ATR(14)")
            msDoubleRangePrice1 = oIni.LoadData(SECTION_SETTINGS, "DoubleRangePrice1", "2 * ATR(14)")
            msDoubleRangeTime1 = oIni.LoadData(SECTION_SETTINGS, "DoubleRangeTime1", "10")
            msDoubleRangePrice2 = oIni.LoadData(SECTION_SETTINGS, "DoubleRangePrice2", "ATR(14)")
            msDoubleRangeTime2 = oIni.LoadData(SECTION_SETTINGS, "DoubleRangeTime2", "20")
            msDoubleRangePrice3 = oIni.LoadData(SECTION_SETTINGS, "DoubleRangePrice3", "-ATR(14)")
            ' The fallback keeps a space between the minus sign and the 2. Text is stored exactly,
            ' so setting "-2 * ATR(14)" later through the setter counts as a change.
            msDoubleRangePrice4 = oIni.LoadData(SECTION_SETTINGS, "DoubleRangePrice4", "- 2 * ATR(14)")
            mdCalcMarginMax = oIni.LoadData(SECTION_SETTINGS, "CalcMarginMax", 5000.0)
            mdCalcRiskMax = oIni.LoadData(SECTION_SETTINGS, "CalcRiskMax", 1000.0)
            ' The key is MaxPriceAtExp, shorter than the field name; Save uses the same key. The
            ' integer 2 is widened to Single.
            mfMaxPriceAtExpiration = oIni.LoadData(SECTION_SETTINGS, "MaxPriceAtExp", 2)

            ' Direction falls back to enuBoth and label justification to enuLeft.
            mnOptionFinderDirection = oIni.LoadData(SECTION_SETTINGS, "OptionFinderDirection", IOptionFinderSettings.enuOptionFinderDirection.enuBoth)
            mnOptionLabelJustify = oIni.LoadData(SECTION_SETTINGS, "OptionLabelJustify", IOptionFinderSettings.enuOptionLabelJustify.enuLeft)

            ' LossAmount must be read before the two copies after Dispose. Those copies take
            ' whatever mdLossAmount holds at that point, so reading it after them would seed the
            ' adjusted amounts with the value from before this Load.
            mdLossAmount = oIni.LoadData(SECTION_SETTINGS, "LossAmount", 2.0)

            ' Dispose comes after the last LoadData call, so every read uses the open object.
            oIni.Dispose()
            oIni = Nothing

            ' The adjusted loss amounts have no keys of their own in the settings file. Each Load
            ' restarts both from LossAmount, which discards any adjustment made earlier.
            mdAdjustedLossAmount1 = mdLossAmount
            mdAdjustedLossAmount2 = mdLossAmount

            ' Load assigns fields directly, so the setters never mark anything here. This line is
            ' what clears changes made through the setters before the reload.
            mbDirty = False

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
            ' When this Catch runs, fields assigned by the LoadData calls that had already
            ' returned keep their new values and the rest keep their old ones. mbDirty is left as
            ' it was, because the line that clears it was not reached.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the same keys Load reads. A key renamed in one place but not the other makes Load
    ''' miss that setting. IVMultiplier and the adjusted loss amounts are not written.
    ''' </summary>
    Public Sub Save(sPath As String, sTableName As String) Implements IOptionFinderSettings.Save
        Dim sStack As String = String.Empty

        Try
            Dim oIni As New CIni(sPath, sTableName)

            ' Boolean, Double, Single and String values are passed to SaveData as they are; only
            ' the three enums are converted with CInt first. Each value is read straight from its
            ' field, not through the getters.
            oIni.SaveData(SECTION_SETTINGS, "ApplyFilters", mbApplyFilters)
            oIni.SaveData(SECTION_SETTINGS, "RunAllPlans", mbRunAllPlans)
            oIni.SaveData(SECTION_SETTINGS, "RiskFixedLoss", mbRiskFixedLoss)

            oIni.SaveData(SECTION_SETTINGS, "CurveLabelsPercent", mbCurveLabelsPercent)
            oIni.SaveData(SECTION_SETTINGS, "CurveLabelsPoints", mbCurveLabelsPoints)
            oIni.SaveData(SECTION_SETTINGS, "CurveLabelsTotalGain", mbCurveLabelsTotalGain)

            oIni.SaveData(SECTION_SETTINGS, "MarginMin", mdMarginMin)
            oIni.SaveData(SECTION_SETTINGS, "MarginMax", mdMarginMax)
            oIni.SaveData(SECTION_SETTINGS, "PriceMin", mfPriceMin)
            oIni.SaveData(SECTION_SETTINGS, "PriceMax", mfPriceMax)
            oIni.SaveData(SECTION_SETTINGS, "VolumeMin", mfVolumeMin)
            oIni.SaveData(SECTION_SETTINGS, "VolumeMax", mfVolumeMax)
            oIni.SaveData(SECTION_SETTINGS, "BASpreadMin", mfBASpreadMin)
            oIni.SaveData(SECTION_SETTINGS, "BASpreadMax", mfBASpreadMax)

            oIni.SaveData(SECTION_SETTINGS, "IVMin", mfIVMin)
            oIni.SaveData(SECTION_SETTINGS, "IVMax", mfIVMax)
            ' Gain bounds are written Max before Min, in the same order Load reads them. As with
            ' Load, only the key names tie the two methods together.
            oIni.SaveData(SECTION_SETTINGS, "GainTotalValueMax", mfGainTotalValueMax)
            oIni.SaveData(SECTION_SETTINGS, "GainTotalValueMin", mfGainTotalValueMin)
            oIni.SaveData(SECTION_SETTINGS, "GainUnitMax", mfGainUnitMax)
            oIni.SaveData(SECTION_SETTINGS, "GainUnitMin", mfGainUnitMin)

            ' Enums are stored as their Int32 values, here and in the binary stream. Renumbering a
            ' member of these enums changes what existing files and streams load as.
            oIni.SaveData(SECTION_SETTINGS, "OptionTargetType", CInt(mnTargetType))
            oIni.SaveData(SECTION_SETTINGS, "PointPrice", msPointPrice)
            oIni.SaveData(SECTION_SETTINGS, "PointTime", msPointTime)
            oIni.SaveData(SECTION_SETTINGS, "PointLoss", msPointLoss)
            oIni.SaveData(SECTION_SETTINGS, "RangePrice1", msRangePrice1)
            oIni.SaveData(SECTION_SETTINGS, "RangeTime1", msRangeTime1)
            oIni.SaveData(SECTION_SETTINGS, "RangePrice2", msRangePrice2)
            oIni.SaveData(SECTION_SETTINGS, "RangeTime2", msRangeTime2)
            oIni.SaveData(SECTION_SETTINGS, "RangeLoss1", msRangeLoss1)
            oIni.SaveData(SECTION_SETTINGS, "RangeLoss2", msRangeLoss2)
            oIni.SaveData(SECTION_SETTINGS, "DoubleRangePrice1", msDoubleRangePrice1)
            oIni.SaveData(SECTION_SETTINGS, "DoubleRangeTime1", msDoubleRangeTime1)
            oIni.SaveData(SECTION_SETTINGS, "DoubleRangePrice2", msDoubleRangePrice2)
            oIni.SaveData(SECTION_SETTINGS, "DoubleRangeTime2", msDoubleRangeTime2)
            oIni.SaveData(SECTION_SETTINGS, "DoubleRangePrice3", msDoubleRangePrice3)
            oIni.SaveData(SECTION_SETTINGS, "DoubleRangePrice4", msDoubleRangePrice4)
            oIni.SaveData(SECTION_SETTINGS, "CalcMarginMax", mdCalcMarginMax)
            oIni.SaveData(SECTION_SETTINGS, "CalcRiskMax", mdCalcRiskMax)
            oIni.SaveData(SECTION_SETTINGS, "MaxPriceAtExp", mfMaxPriceAtExpiration)

            oIni.SaveData(SECTION_SETTINGS, "OptionFinderDirection", CInt(mnOptionFinderDirection))
            ' OptionLabelJustify is saved here even though ToBinary leaves it out. After a
            ' FromBinary followed by a Save, the file therefore gets the justification this
            ' instance already held, not one from the stream.
            oIni.SaveData(SECTION_SETTINGS, "OptionLabelJustify", CInt(mnOptionLabelJustify))

            ' Example: with LossAmount 2.0 and AdjustedLossAmount1 1.5, only 2.0 is written.
            ' Loading that file gives 2.0 for LossAmount and for both adjusted amounts.
            oIni.SaveData(SECTION_SETTINGS, "LossAmount", mdLossAmount)

            oIni.Dispose()
            oIni = Nothing

            ' Reached only when every SaveData call and Dispose returned without an exception, so
            ' a failed save leaves the settings marked dirty.
            mbDirty = False

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first nonzero comparison in the listed field order, or 0 when every compared
    ''' field matches. The argument is the receiver of each CompareTo, so the sign is the reverse of
    ''' the usual convention: a positive result means oSettings holds the greater value. Example:
    ''' PriceMin 0.5 in oSettings against 0.25 here gives 1. Booleans order False before True, and
    ''' strings compare culture-aware. oSettings and its string properties must not be Nothing. A
    ''' Nothing string field here just compares as smaller. If an exception is caught below, the
    ''' result stays at 0, the same value as equal.
    ''' </summary>
    Public Function CompareTo(oSettings As IOptionFinderSettings) As Integer Implements IOptionFinderSettings.CompareTo
        ' Holds each field's result in turn. Only a nonzero value is copied to the return value
        ' before the function leaves.
        Dim oValue As Integer
        Dim sStack As String = String.Empty

        Try
            ' Enum CompareTo compares the underlying numbers, so members are ranked by their Int32
            ' values, not by name. Because oSettings is the receiver, a larger number in its
            ' TargetType than in mnTargetType gives a positive result.
            oValue = oSettings.TargetType.CompareTo(mnTargetType)
            ' Assigning to the function name sets the return value, and Exit Function returns it
            ' at once. Once one field differs, no later field is compared. The same three-line
            ' step repeats for every field below.
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            ' For two different formulas, the sign follows the current culture's sort rules, which
            ' can differ from ordinal character order. Identical strings always give 0.
            oValue = oSettings.PointPrice.CompareTo(msPointPrice)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.PointTime.CompareTo(msPointTime)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.PointLoss.CompareTo(msPointLoss)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.RangePrice1.CompareTo(msRangePrice1)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.RangeTime1.CompareTo(msRangeTime1)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.RangePrice2.CompareTo(msRangePrice2)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.RangeTime2.CompareTo(msRangeTime2)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.RangeLoss1.CompareTo(msRangeLoss1)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.RangeLoss2.CompareTo(msRangeLoss2)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.DoubleRangePrice1.CompareTo(msDoubleRangePrice1)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.DoubleRangeTime1.CompareTo(msDoubleRangeTime1)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.DoubleRangePrice2.CompareTo(msDoubleRangePrice2)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.DoubleRangeTime2.CompareTo(msDoubleRangeTime2)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.DoubleRangePrice3.CompareTo(msDoubleRangePrice3)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.DoubleRangePrice4.CompareTo(msDoubleRangePrice4)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            ' Boolean CompareTo ranks False below True. Example: oSettings.RiskFixedLoss True
            ' against mbRiskFixedLoss False gives 1.
            oValue = oSettings.RiskFixedLoss.CompareTo(mbRiskFixedLoss)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If

            ' The curve label flags, and further down the gain bounds and OptionLabelJustify, are
            ' compared even though the binary stream skips them. Two instances that exchanged
            ' settings through ToBinary and FromBinary can still compare as different when those
            ' fields already differed.
            oValue = oSettings.CurveLabelsPercent.CompareTo(mbCurveLabelsPercent)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If

            oValue = oSettings.CurveLabelsPoints.CompareTo(mbCurveLabelsPoints)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If

            oValue = oSettings.CurveLabelsTotalGain.CompareTo(mbCurveLabelsTotalGain)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If

            ' Double and Single CompareTo compare exact values with no tolerance. For example, 0.1
            ' + 0.2 against 0.3 as Doubles gives a nonzero result. NaN ranks below every number
            ' and equals another NaN here, unlike with the = operator.
            oValue = oSettings.MarginMin.CompareTo(mdMarginMin)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.MarginMax.CompareTo(mdMarginMax)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.PriceMin.CompareTo(mfPriceMin)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.PriceMax.CompareTo(mfPriceMax)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.VolumeMin.CompareTo(mfVolumeMin)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.VolumeMax.CompareTo(mfVolumeMax)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            ' BidAskSpreadMin is the interface name for the value kept in mfBASpreadMin, so this
            ' compares the same bound that the BASpreadMin key stores.
            oValue = oSettings.BidAskSpreadMin.CompareTo(mfBASpreadMin)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.BidAskSpreadMax.CompareTo(mfBASpreadMax)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If

            oValue = oSettings.IVMin.CompareTo(mfIVMin)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.IVMax.CompareTo(mfIVMax)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If

            ' Gain bounds are compared Max before Min, as in Load and Save. This order decides
            ' which of the two is reported when both differ.
            oValue = oSettings.GainTotalValueMax.CompareTo(mfGainTotalValueMax)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.GainTotalValueMin.CompareTo(mfGainTotalValueMin)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.GainUnitMax.CompareTo(mfGainUnitMax)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.GainUnitMin.CompareTo(mfGainUnitMin)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If

            ' RunAllPlans and ApplyFilters are compared here, after the gain bounds, although in
            ' the binary layout they sit between IVMax and LossAmount. CompareTo keeps its own
            ' order.
            oValue = oSettings.RunAllPlans.CompareTo(mbRunAllPlans)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.ApplyFilters.CompareTo(mbApplyFilters)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            ' LossAmount is Friend in this class, but it is reached here through the interface,
            ' whose members are public. An oSettings of any implementation is compared the same
            ' way.
            oValue = oSettings.LossAmount.CompareTo(mdLossAmount)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            ' The adjusted amounts are compared although the settings file does not hold them. Two
            ' instances loaded from the same file and then adjusted differently therefore compare
            ' as different.
            oValue = oSettings.AdjustedLossAmount1.CompareTo(mdAdjustedLossAmount1)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.AdjustedLossAmount2.CompareTo(mdAdjustedLossAmount2)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If

            oValue = oSettings.CalcMarginMax.CompareTo(mdCalcMarginMax)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.CalcRiskMax.CompareTo(mdCalcRiskMax)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            ' MaxPriceAtExpiration is compared before IVMultiplier, the opposite of their order in
            ' the binary layout.
            oValue = oSettings.MaxPriceAtExpiration.CompareTo(mfMaxPriceAtExpiration)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            ' IVMultiplier counts here although Load and Save ignore it. An instance loaded from a
            ' file can therefore differ from one that received a multiplier through the stream or
            ' its setter.
            oValue = oSettings.IVMultiplier.CompareTo(mfIVMultiplier)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            oValue = oSettings.OptionFinderDirection.CompareTo(mnOptionFinderDirection)
            If oValue <> 0 Then
                CompareTo = oValue
                Exit Function
            End If
            ' The last comparison is returned as is, so 0 here means every field above matched
            ' too.
            oValue = oSettings.OptionLabelJustify.CompareTo(mnOptionLabelJustify)
            CompareTo = oValue

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
        End Try
    End Function
    ''' <summary>
    ''' Builds a new instance and copies every setting field; only the dirty flag is left out. Most
    ''' values go through the clone's own setters, so the clone's dirty flag is not copied from this
    ''' one. It turns on whenever a copied value differs from what the new instance already held.
    ''' CurveLabelsTotalGain and OptionLabelJustify are written straight to the clone's fields and
    ''' never touch that flag.
    ''' </summary>
    Public Function Clone() As IOptionFinderSettings Implements IOptionFinderSettings.Clone
        Dim sStack As String = String.Empty

        Try
            Dim oCloned As COptionFinderSettings

            ' Each setter below calls CompareTo on the clone's current field, so the string fields
            ' of a fresh instance must not be Nothing by the time they are assigned.
            oCloned = New COptionFinderSettings

            ' Example: on the fresh instance ApplyFilters is False, so copying True makes
            ' CompareTo return nonzero and turns the clone's dirty flag on, while copying False
            ' leaves it off. A clone of settings loaded with the fallbacks is always dirty,
            ' because PriceMin 0.25, for one, differs from the fresh instance's 0.
            oCloned.ApplyFilters = mbApplyFilters
            ' The clone's spread bounds start at 0. Copying Load's fallbacks, Single.MaxValue and
            ' Single.MinValue, therefore makes both of these setters report a change.
            oCloned.BidAskSpreadMax = mfBASpreadMax
            oCloned.BidAskSpreadMin = mfBASpreadMin
            ' The string setters compare against the empty strings set in the constructor. Any
            ' non-empty formula copied here marks the clone dirty as well.
            oCloned.DoubleRangePrice1 = msDoubleRangePrice1
            oCloned.DoubleRangePrice2 = msDoubleRangePrice2
            oCloned.DoubleRangePrice3 = msDoubleRangePrice3
            oCloned.DoubleRangePrice4 = msDoubleRangePrice4
            oCloned.DoubleRangeTime1 = msDoubleRangeTime1
            oCloned.DoubleRangeTime2 = msDoubleRangeTime2
            oCloned.PointLoss = msPointLoss
            oCloned.PointPrice = msPointPrice
            oCloned.PointTime = msPointTime
            oCloned.RangeLoss1 = msRangeLoss1
            oCloned.RangeLoss2 = msRangeLoss2
            oCloned.RangePrice1 = msRangePrice1
            oCloned.RangePrice2 = msRangePrice2
            oCloned.RangeTime1 = msRangeTime1
            oCloned.RangeTime2 = msRangeTime2
            ' TargetType is copied through its tracked setter. Any value other than the number 0,
            ' which the fresh field holds, turns the clone's dirty flag on.
            oCloned.TargetType = mnTargetType
            oCloned.IVMax = mfIVMax
            oCloned.IVMin = mfIVMin
            oCloned.GainTotalValueMax = mfGainTotalValueMax
            oCloned.GainTotalValueMin = mfGainTotalValueMin
            oCloned.GainUnitMax = mfGainUnitMax
            oCloned.GainUnitMin = mfGainUnitMin
            ' IVMultiplier also goes through its setter, but that setter does not track changes,
            ' so this copy never affects the clone's flag.
            oCloned.IVMultiplier = mfIVMultiplier
            oCloned.MarginMax = mdMarginMax
            oCloned.MarginMin = mdMarginMin
            oCloned.PriceMax = mfPriceMax
            oCloned.PriceMin = mfPriceMin
            oCloned.RiskFixedLoss = mbRiskFixedLoss
            oCloned.RunAllPlans = mbRunAllPlans

            ' CurveLabelsPercent and CurveLabelsPoints are Private, but they are reachable here
            ' because the clone is of the same class. Their setters track changes like the public
            ' ones do.
            oCloned.CurveLabelsPercent = mbCurveLabelsPercent
            oCloned.CurveLabelsPoints = mbCurveLabelsPoints

            ' Writing the field directly works because oCloned is declared as
            ' COptionFinderSettings, not as the interface, and private members are visible within
            ' the class.
            oCloned.mbCurveLabelsTotalGain = mbCurveLabelsTotalGain

            oCloned.VolumeMax = mfVolumeMax
            oCloned.VolumeMin = mfVolumeMin
            oCloned.CalcMarginMax = mdCalcMarginMax
            oCloned.CalcRiskMax = mdCalcRiskMax
            oCloned.MaxPriceAtExpiration = mfMaxPriceAtExpiration
            oCloned.OptionFinderDirection = mnOptionFinderDirection
            oCloned.mnOptionLabelJustify = mnOptionLabelJustify
            ' LossAmount is Friend, so it is reachable from inside the class, and its setter is
            ' tracked. It is copied before the adjusted amounts but does not reset them, because
            ' only Load does that.
            oCloned.LossAmount = mdLossAmount
            ' The adjusted amounts are copied as they are, not recomputed from LossAmount, so the
            ' clone keeps any adjustment the source had.
            oCloned.AdjustedLossAmount1 = mdAdjustedLossAmount1
            ' After this copy, every field that CompareTo reads matches the source, so comparing
            ' this instance with the clone gives 0.
            oCloned.AdjustedLossAmount2 = mdAdjustedLossAmount2

            ' If an exception is caught before this line, Clone returns Nothing.
            Clone = oCloned

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
        End Try
    End Function
#End Region

#Region "Member variables and procedures"

    ''' <summary>
    ''' Like every public property with a Try in its getter, this returns the field, or the type's
    ''' default if the Catch handles an exception, because the property name is assigned only inside
    ''' the Try.
    ''' </summary>
    Public Property TargetType As IOptionFinderSettings.enuOptionTargetType Implements IOptionFinderSettings.TargetType
        Get
            Dim sStack As String = String.Empty

            Try
                TargetType = mnTargetType

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(nTargetType As IOptionFinderSettings.enuOptionTargetType)
            ' CompareTo returns an Integer, and with the implicit conversion any nonzero result
            ' counts as True. The flag turns on when the new value differs from the stored one.
            ' Once on, it stays on until Load or Save clears it, even if the old value is set
            ' back.
            mbDirty = If(mbDirty OrElse mnTargetType.CompareTo(nTargetType), True, False)
            mnTargetType = nTargetType
        End Set
    End Property
    Public Property PointPrice As String Implements IOptionFinderSettings.PointPrice
        Get
            Dim sStack As String = String.Empty

            Try
                PointPrice = msPointPrice

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sPointPrice As String)
            ' CompareTo is called on the stored string, so msPointPrice must not be Nothing when
            ' this runs. A new value of Nothing compares as smaller and marks the settings dirty.
            ' String CompareTo is culture-aware, so two strings it ranks as equal do not mark a
            ' change.
            mbDirty = If(mbDirty OrElse msPointPrice.CompareTo(sPointPrice), True, False)
            msPointPrice = sPointPrice
        End Set
    End Property
    Public Property PointTime As String Implements IOptionFinderSettings.PointTime
        Get
            Dim sStack As String = String.Empty

            Try
                PointTime = msPointTime

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sPointTime As String)
            ' Tracked like PointPrice. The text is compared, not a number it may stand for, so
            ' changing PointTime from "10" to "10.0" marks a change.
            mbDirty = If(mbDirty OrElse msPointTime.CompareTo(sPointTime), True, False)
            msPointTime = sPointTime
        End Set
    End Property
    Public Property PointLoss As String Implements IOptionFinderSettings.PointLoss
        Get
            Dim sStack As String = String.Empty

            Try
                PointLoss = msPointLoss

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sPointLoss As String)
            mbDirty = If(mbDirty OrElse msPointLoss.CompareTo(sPointLoss), True, False)
            msPointLoss = sPointLoss
        End Set
    End Property
    Public Property RangePrice1 As String Implements IOptionFinderSettings.RangePrice1
        Get
            Dim sStack As String = String.Empty

            Try
                RangePrice1 = msRangePrice1

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sRangePrice1 As String)
            mbDirty = If(mbDirty OrElse msRangePrice1.CompareTo(sRangePrice1), True, False)
            msRangePrice1 = sRangePrice1
        End Set
    End Property
    Public Property RangeTime1 As String Implements IOptionFinderSettings.RangeTime1
        Get
            Dim sStack As String = String.Empty

            Try
                RangeTime1 = msRangeTime1

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sRangeTime1 As String)
            mbDirty = If(mbDirty OrElse msRangeTime1.CompareTo(sRangeTime1), True, False)
            msRangeTime1 = sRangeTime1
        End Set
    End Property
    Public Property RangePrice2 As String Implements IOptionFinderSettings.RangePrice2
        Get
            Dim sStack As String = String.Empty

            Try
                RangePrice2 = msRangePrice2

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sRangePrice2 As String)
            mbDirty = If(mbDirty OrElse msRangePrice2.CompareTo(sRangePrice2), True, False)
            msRangePrice2 = sRangePrice2
        End Set
    End Property
    Public Property RangeTime2 As String Implements IOptionFinderSettings.RangeTime2
        Get
            Dim sStack As String = String.Empty

            Try
                RangeTime2 = msRangeTime2

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sRangeTime2 As String)
            mbDirty = If(mbDirty OrElse msRangeTime2.CompareTo(sRangeTime2), True, False)
            msRangeTime2 = sRangeTime2
        End Set
    End Property

    Public Property RangeLoss1 As String Implements IOptionFinderSettings.RangeLoss1
        Get
            Dim sStack As String = String.Empty

            Try
                RangeLoss1 = msRangeLoss1

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sRangeLoss1 As String)
            ' Load falls back to "2.5 * ATR(14)" for this formula and "0.5 * ATR(14)" for
            ' RangeLoss2. Assigning either of those to a freshly loaded instance compares as 0 and
            ' leaves the flag alone.
            mbDirty = If(mbDirty OrElse msRangeLoss1.CompareTo(sRangeLoss1), True, False)
            msRangeLoss1 = sRangeLoss1
        End Set
    End Property
    Public Property RangeLoss2 As String Implements IOptionFinderSettings.RangeLoss2
        Get
            Dim sStack As String = String.Empty

            Try
                RangeLoss2 = msRangeLoss2

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sRangeLoss2 As String)
            mbDirty = If(mbDirty OrElse msRangeLoss2.CompareTo(sRangeLoss2), True, False)
            msRangeLoss2 = sRangeLoss2
        End Set
    End Property
    Public Property DoubleRangePrice1 As String Implements IOptionFinderSettings.DoubleRangePrice1
        Get
            Dim sStack As String = String.Empty

            Try
                DoubleRangePrice1 = msDoubleRangePrice1

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sDoubleRangePrice1 As String)
            mbDirty = If(mbDirty OrElse msDoubleRangePrice1.CompareTo(sDoubleRangePrice1), True, False)
            msDoubleRangePrice1 = sDoubleRangePrice1
        End Set
    End Property

    Public Property DoubleRangeTime1 As String Implements IOptionFinderSettings.DoubleRangeTime1
        Get
            Dim sStack As String = String.Empty

            Try
                DoubleRangeTime1 = msDoubleRangeTime1

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sDoubleRangeTime1 As String)
            mbDirty = If(mbDirty OrElse msDoubleRangeTime1.CompareTo(sDoubleRangeTime1), True, False)
            msDoubleRangeTime1 = sDoubleRangeTime1
        End Set
    End Property

    Public Property DoubleRangePrice2 As String Implements IOptionFinderSettings.DoubleRangePrice2
        Get
            Dim sStack As String = String.Empty

            Try
                DoubleRangePrice2 = msDoubleRangePrice2

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sDoubleRangePrice2 As String)
            mbDirty = If(mbDirty OrElse msDoubleRangePrice2.CompareTo(sDoubleRangePrice2), True, False)
            msDoubleRangePrice2 = sDoubleRangePrice2
        End Set
    End Property

    Public Property DoubleRangeTime2 As String Implements IOptionFinderSettings.DoubleRangeTime2
        Get
            Dim sStack As String = String.Empty

            Try
                DoubleRangeTime2 = msDoubleRangeTime2

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sDoubleRangeTime2 As String)
            mbDirty = If(mbDirty OrElse msDoubleRangeTime2.CompareTo(sDoubleRangeTime2), True, False)
            msDoubleRangeTime2 = sDoubleRangeTime2
        End Set
    End Property

    Public Property DoubleRangePrice3 As String Implements IOptionFinderSettings.DoubleRangePrice3
        Get
            Dim sStack As String = String.Empty

            Try
                DoubleRangePrice3 = msDoubleRangePrice3

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sDoubleRangePrice3 As String)
            mbDirty = If(mbDirty OrElse msDoubleRangePrice3.CompareTo(sDoubleRangePrice3), True, False)
            msDoubleRangePrice3 = sDoubleRangePrice3
        End Set
    End Property

    Public Property DoubleRangePrice4 As String Implements IOptionFinderSettings.DoubleRangePrice4
        Get
            Dim sStack As String = String.Empty

            Try
                DoubleRangePrice4 = msDoubleRangePrice4

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(sDoubleRangePrice4 As String)
            mbDirty = If(mbDirty OrElse msDoubleRangePrice4.CompareTo(sDoubleRangePrice4), True, False)
            msDoubleRangePrice4 = sDoubleRangePrice4
        End Set
    End Property
    Public Property ApplyFilters As Boolean Implements IOptionFinderSettings.ApplyFilters
        Get
            Dim sStack As String = String.Empty

            Try
                ApplyFilters = mbApplyFilters

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(bApplyFilters As Boolean)
            ' Example: changing from False to True gives False.CompareTo(True) = -1, which is
            ' nonzero, so the flag turns on. Assigning True again gives 0 and changes nothing.
            mbDirty = If(mbDirty OrElse mbApplyFilters.CompareTo(bApplyFilters), True, False)
            mbApplyFilters = bApplyFilters
        End Set
    End Property
    Public Property RunAllPlans As Boolean Implements IOptionFinderSettings.RunAllPlans
        Get
            Dim sStack As String = String.Empty

            Try
                RunAllPlans = mbRunAllPlans

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(bRunAllPlans As Boolean)
            ' OrElse stops at mbDirty when it is already True, so CompareTo runs only while the
            ' settings are still unchanged since the last Load or Save.
            mbDirty = If(mbDirty OrElse mbRunAllPlans.CompareTo(bRunAllPlans), True, False)
            mbRunAllPlans = bRunAllPlans
        End Set
    End Property
    Public Property RiskFixedLoss As Boolean Implements IOptionFinderSettings.RiskFixedLoss
        Get
            Dim sStack As String = String.Empty

            Try
                RiskFixedLoss = mbRiskFixedLoss

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(bRiskFixedLoss As Boolean)
            mbDirty = If(mbDirty OrElse mbRiskFixedLoss.CompareTo(bRiskFixedLoss), True, False)
            mbRiskFixedLoss = bRiskFixedLoss
        End Set
    End Property



    ''' <summary>
    ''' Private but bound to the interface member, so outside code reaches it only through
    ''' IOptionFinderSettings. Unlike the public properties, it has no exception filter around the
    ''' field access.
    ''' </summary>
    Private Property CurveLabelsPercent As Boolean Implements IOptionFinderSettings.CurveLabelsPercent
        Get
            CurveLabelsPercent = mbCurveLabelsPercent
        End Get
        Set
            ' Value is the implicit parameter of a Set that declares no argument, and it has the
            ' property's type, Boolean. Tracking works exactly as in the public setters.
            mbDirty = If(mbDirty OrElse mbCurveLabelsPercent.CompareTo(Value), True, False)
            mbCurveLabelsPercent = Value
        End Set
    End Property

    Private Property CurveLabelsPoints As Boolean Implements IOptionFinderSettings.CurveLabelsPoints
        Get
            CurveLabelsPoints = mbCurveLabelsPoints
        End Get
        Set
            mbDirty = If(mbDirty OrElse mbCurveLabelsPoints.CompareTo(Value), True, False)
            mbCurveLabelsPoints = Value
        End Set
    End Property

    Private Property CurveLabelsTotalGain As Boolean Implements IOptionFinderSettings.CurveLabelsTotalGain
        Get
            CurveLabelsTotalGain = mbCurveLabelsTotalGain
        End Get
        Set
            ' This setter tracks changes, but Clone bypasses it and copies mbCurveLabelsTotalGain
            ' directly, so a clone never gets its dirty flag from this value.
            mbDirty = If(mbDirty OrElse mbCurveLabelsTotalGain.CompareTo(Value), True, False)
            mbCurveLabelsTotalGain = Value
        End Set
    End Property


    Public Property MarginMin As Double Implements IOptionFinderSettings.MarginMin
        Get
            Dim sStack As String = String.Empty

            Try
                MarginMin = mdMarginMin

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(dMarginMin As Double)
            ' Double CompareTo treats two NaN values as equal, so setting NaN over NaN leaves the
            ' flag off. Setting NaN over 100 gives 100.CompareTo(NaN) = 1 and turns it on.
            mbDirty = If(mbDirty OrElse mdMarginMin.CompareTo(dMarginMin), True, False)
            mdMarginMin = dMarginMin
        End Set
    End Property
    Public Property MarginMax As Double Implements IOptionFinderSettings.MarginMax
        Get
            Dim sStack As String = String.Empty

            Try
                MarginMax = mdMarginMax

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(dMarginMax As Double)
            ' MarginMax falls back to Double.MaxValue on Load. Assigning Double.MaxValue again
            ' compares as 0 and leaves the flag alone.
            mbDirty = If(mbDirty OrElse mdMarginMax.CompareTo(dMarginMax), True, False)
            mdMarginMax = dMarginMax
        End Set
    End Property
    Public Property PriceMin As Single Implements IOptionFinderSettings.PriceMin
        Get
            Dim sStack As String = String.Empty

            Try
                PriceMin = mfPriceMin

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(fPriceMin As Single)
            ' Example: changing PriceMin from 0.25 to 0.5 makes CompareTo return -1, a nonzero
            ' value that turns the flag on. Assigning 0.25 again returns 0 and leaves the flag as
            ' it was.
            mbDirty = If(mbDirty OrElse mfPriceMin.CompareTo(fPriceMin), True, False)
            mfPriceMin = fPriceMin
        End Set
    End Property
    Public Property PriceMax As Single Implements IOptionFinderSettings.PriceMax
        Get
            Dim sStack As String = String.Empty

            Try
                PriceMax = mfPriceMax

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(fPriceMax As Single)
            mbDirty = If(mbDirty OrElse mfPriceMax.CompareTo(fPriceMax), True, False)
            mfPriceMax = fPriceMax
        End Set
    End Property
    Public Property VolumeMin As Single Implements IOptionFinderSettings.VolumeMin
        Get
            Dim sStack As String = String.Empty

            Try
                VolumeMin = mfVolumeMin

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(fVolumeMin As Single)
            ' A fresh instance holds 0 here while Load falls back to 100. The first assignment of
            ' 100 to a fresh instance therefore marks it dirty, and the same assignment after a
            ' Load does not.
            mbDirty = If(mbDirty OrElse mfVolumeMin.CompareTo(fVolumeMin), True, False)
            mfVolumeMin = fVolumeMin
        End Set
    End Property
    Public Property VolumeMax As Single Implements IOptionFinderSettings.VolumeMax
        Get
            Dim sStack As String = String.Empty

            Try
                VolumeMax = mfVolumeMax

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(fVolumeMax As Single)
            mbDirty = If(mbDirty OrElse mfVolumeMax.CompareTo(fVolumeMax), True, False)
            mfVolumeMax = fVolumeMax
        End Set
    End Property
    Public Property BidAskSpreadMin As Single Implements IOptionFinderSettings.BidAskSpreadMin
        Get
            Dim sStack As String = String.Empty

            Try
                BidAskSpreadMin = mfBASpreadMin

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(fBASpreadMin As Single)
            mbDirty = If(mbDirty OrElse mfBASpreadMin.CompareTo(fBASpreadMin), True, False)
            mfBASpreadMin = fBASpreadMin
        End Set
    End Property
    Public Property BidAskSpreadMax As Single Implements IOptionFinderSettings.BidAskSpreadMax
        Get
            Dim sStack As String = String.Empty

            Try
                BidAskSpreadMax = mfBASpreadMax

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(fBASpreadMax As Single)
            mbDirty = If(mbDirty OrElse mfBASpreadMax.CompareTo(fBASpreadMax), True, False)
            mfBASpreadMax = fBASpreadMax
        End Set
    End Property

    ''' <summary>
    ''' Private and bound to the interface member like the curve label flags, so it is reachable
    ''' from outside only through IOptionFinderSettings. These four gain bounds are saved to the
    ''' settings file but are not part of the binary stream.
    ''' </summary>
    Private Property GainUnitMin As Single Implements IOptionFinderSettings.GainUnitMin
        Get
            GainUnitMin = mfGainUnitMin
        End Get
        Set
            ' Tracked like the public setters. Clone reaches this setter and the other three gain
            ' setters directly, because they are members of the same class.
            mbDirty = If(mbDirty OrElse mfGainUnitMin.CompareTo(Value), True, False)
            mfGainUnitMin = Value
        End Set
    End Property

    Private Property GainUnitMax As Single Implements IOptionFinderSettings.GainUnitMax
        Get
            GainUnitMax = mfGainUnitMax
        End Get
        Set
            mbDirty = If(mbDirty OrElse mfGainUnitMax.CompareTo(Value), True, False)
            mfGainUnitMax = Value
        End Set
    End Property

    Private Property GainTotalValueMin As Single Implements IOptionFinderSettings.GainTotalValueMin
        Get
            GainTotalValueMin = mfGainTotalValueMin
        End Get
        Set
            mbDirty = If(mbDirty OrElse mfGainTotalValueMin.CompareTo(Value), True, False)
            mfGainTotalValueMin = Value
        End Set
    End Property

    Private Property GainTotalValueMax As Single Implements IOptionFinderSettings.GainTotalValueMax
        Get
            GainTotalValueMax = mfGainTotalValueMax
        End Get
        Set
            mbDirty = If(mbDirty OrElse mfGainTotalValueMax.CompareTo(Value), True, False)
            mfGainTotalValueMax = Value
        End Set
    End Property

    Public Property IVMin As Single Implements IOptionFinderSettings.IVMin
        Get
            Dim sStack As String = String.Empty

            Try
                IVMin = mfIVMin

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(fIVMin As Single)
            mbDirty = If(mbDirty OrElse mfIVMin.CompareTo(fIVMin), True, False)
            mfIVMin = fIVMin
        End Set
    End Property
    Public Property IVMax As Single Implements IOptionFinderSettings.IVMax
        Get
            Dim sStack As String = String.Empty

            Try
                IVMax = mfIVMax

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(fIVMax As Single)
            mbDirty = If(mbDirty OrElse mfIVMax.CompareTo(fIVMax), True, False)
            mfIVMax = fIVMax
        End Set
    End Property

    ''' <summary>
    ''' Still loaded, saved, copied and compared like the other settings. On every Load it also
    ''' seeds both adjusted loss amounts.
    ''' </summary>
    Friend Property LossAmount As Double Implements IOptionFinderSettings.LossAmount
        Get
            LossAmount = mdLossAmount
        End Get
        Set(dLossAmount As Double)
            ' Changing LossAmount here leaves both adjusted amounts as they were. Example: after a
            ' Load with LossAmount 2.0, setting 3.0 marks the settings dirty, but
            ' AdjustedLossAmount1 stays 2.0 until the next Load. That Load then reads whatever
            ' LossAmount the file holds at that time.
            mbDirty = If(mbDirty OrElse mdLossAmount.CompareTo(dLossAmount), True, False)
            mdLossAmount = dLossAmount
        End Set
    End Property
    Public Property AdjustedLossAmount1 As Double Implements IOptionFinderSettings.AdjustedLossAmount1
        Get
            Dim sStack As String = String.Empty

            Try
                AdjustedLossAmount1 = mdAdjustedLossAmount1

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(dAdjustedLossAmount1 As Double)
            ' Unlike the tracked setters, this one leaves the dirty flag alone. The value is
            ' neither written to nor read from the settings file, and Load overwrites it with
            ' LossAmount.
            mdAdjustedLossAmount1 = dAdjustedLossAmount1
        End Set
    End Property
    Public Property AdjustedLossAmount2 As Double Implements IOptionFinderSettings.AdjustedLossAmount2
        Get
            Dim sStack As String = String.Empty

            Try
                AdjustedLossAmount2 = mdAdjustedLossAmount2

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(dAdjustedLossAmount2 As Double)
            ' Leaves the dirty flag alone. Load overwrites this value with LossAmount, and Save
            ' does not write it.
            mdAdjustedLossAmount2 = dAdjustedLossAmount2
        End Set
    End Property
    Public Property IVMultiplier As Single Implements IOptionFinderSettings.IVMultiplier
        Get
            Dim sStack As String = String.Empty

            Try
                IVMultiplier = mfIVMultiplier

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get
        Set(fIVMultiplier As Single)
            ' Leaves the dirty flag alone. The value travels only through the binary stream, Clone
            ' and CompareTo; Load and Save do not touch it.
            mfIVMultiplier = fIVMultiplier
        End Set
    End Property

    Public Property CalcMarginMax As Double Implements IOptionFinderSettings.CalcMarginMax
        Get
            Dim sStack As String = String.Empty

            Try
                CalcMarginMax = mdCalcMarginMax

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(dCalcMarginMax As Double)
            ' Load falls back to 5000 here. Setting 5000 on a freshly loaded instance compares as
            ' 0 and does not mark a change.
            mbDirty = If(mbDirty OrElse mdCalcMarginMax.CompareTo(dCalcMarginMax), True, False)
            mdCalcMarginMax = dCalcMarginMax
        End Set
    End Property
    Public Property CalcRiskMax As Double Implements IOptionFinderSettings.CalcRiskMax
        Get
            Dim sStack As String = String.Empty

            Try
                CalcRiskMax = mdCalcRiskMax

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(dCalcRiskMax As Double)
            mbDirty = If(mbDirty OrElse mdCalcRiskMax.CompareTo(dCalcRiskMax), True, False)
            mdCalcRiskMax = dCalcRiskMax
        End Set
    End Property

    Public Property MaxPriceAtExpiration As Single Implements IOptionFinderSettings.MaxPriceAtExpiration
        Get
            Dim sStack As String = String.Empty

            Try
                MaxPriceAtExpiration = mfMaxPriceAtExpiration

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get

        Set(fMaxPriceAtExpiration As Single)
            ' Example: Load falls back to 2, and setting 2.5 afterwards gives 2.CompareTo(2.5) =
            ' -1, so the flag turns on.
            mbDirty = If(mbDirty OrElse mfMaxPriceAtExpiration.CompareTo(fMaxPriceAtExpiration), True, False)
            mfMaxPriceAtExpiration = fMaxPriceAtExpiration
        End Set
    End Property
    Public Property OptionFinderDirection As IOptionFinderSettings.enuOptionFinderDirection Implements IOptionFinderSettings.OptionFinderDirection
        Get
            Dim sStack As String = String.Empty

            Try
                OptionFinderDirection = mnOptionFinderDirection

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get
        Set(nOptionFinderDirection As IOptionFinderSettings.enuOptionFinderDirection)
            ' Tracked like the other enum. This value lives in the settings file and in the binary
            ' stream, unlike OptionLabelJustify, which is only in the file.
            mbDirty = If(mbDirty OrElse mnOptionFinderDirection.CompareTo(nOptionFinderDirection), True, False)
            mnOptionFinderDirection = nOptionFinderDirection
        End Set
    End Property
    Public Property OptionLabelJustify As IOptionFinderSettings.enuOptionLabelJustify Implements IOptionFinderSettings.OptionLabelJustify
        Get
            Dim sStack As String = String.Empty

            Try
                OptionLabelJustify = mnOptionLabelJustify

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get
        Set(nOptionLabelJustify As IOptionFinderSettings.enuOptionLabelJustify)
            ' This setter tracks changes, but Clone and Load assign mnOptionLabelJustify directly,
            ' and FromBinary does not touch it, so none of them changes the flag through this
            ' value.
            mbDirty = If(mbDirty OrElse mnOptionLabelJustify.CompareTo(nOptionLabelJustify), True, False)
            mnOptionLabelJustify = nOptionLabelJustify
        End Set
    End Property
    ''' <summary>
    ''' True once any tracked setter has changed a value since the last completed Load or Save.
    ''' FromBinary, AdjustedLossAmount1, AdjustedLossAmount2 and IVMultiplier never set it.
    ''' </summary>
    Public ReadOnly Property Dirty As Boolean Implements IOptionFinderSettings.Dirty
        Get
            Dim sStack As String = String.Empty

            Try
                ' Reading Dirty does not clear it. Only a Load or Save that completes sets it back
                ' to False.
                Dirty = mbDirty

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
            End Try
        End Get
    End Property

#End Region

End Class

Imports System.IO
Imports MivoLor
Imports Xunit

Public Class TypeIVParamsTests

    <Fact>
    Public Sub RecordsRoundTripInBothSizes()
        ' All eight fields are set, including the two sums, which only the V2 record holds.
        Dim tParams As New TypeIVParams With {.fIVA = 0.1F, .fIVB = 0.2F, .fIVC = 0.3F, .fIVD = 0.4F, .fIVE = 0.5F, .fIVAvg = 0.35F, .fVolSum = 1200, .fOISum = 56000}
        Using oStream As New MemoryStream
            Dim oWriter As New BinaryWriter(oStream)
            ' Both records are written back to back, V2 first, into one stream.
            tParams.ToBinary(oWriter, modNSDataStorage.enuPriceType.enuOptionableStatsV2)
            tParams.ToBinary(oWriter, modNSDataStorage.enuPriceType.enuOptionableStats)
            Assert.Equal(TypeIVParams.Size(modNSDataStorage.enuPriceType.enuOptionableStatsV2) + TypeIVParams.Size(modNSDataStorage.enuPriceType.enuOptionableStats), CInt(oStream.Length))
            ' Eight Singles of 4 bytes make the 32-byte V2 record. The 24-byte record holds six,
            ' without the volume and open-interest sums.
            Assert.Equal(32 + 24, CInt(oStream.Length))

            ' The stream is rewound and read in write order, since each read consumes exactly its
            ' own record's size.
            oStream.Position = 0
            Dim oReader As New BinaryReader(oStream)
            Dim tV2, tV1 As TypeIVParams
            tV2.FromBinary(oReader, modNSDataStorage.enuPriceType.enuOptionableStatsV2)
            tV1.FromBinary(oReader, modNSDataStorage.enuPriceType.enuOptionableStats)
            Assert.Equal(0, tV2.CompareTo(tParams))
            ' The smaller record has no sums: they compare only in the V2 record.
            Assert.Equal(0, tV1.CompareTo(tParams, modNSDataStorage.enuPriceType.enuOptionableStats, 4))
            Assert.NotEqual(0, tV1.CompareTo(tParams, modNSDataStorage.enuPriceType.enuOptionableStatsV2, 4))
            ' tV1 starts as a zeroed structure, and the smaller record never sets its sums.
            Assert.Equal(0F, tV1.fVolSum)
        End Using
    End Sub

End Class

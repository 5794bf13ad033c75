Imports System.Runtime.InteropServices

Namespace Localization
''' <summary>
''' Serves strings stored as UTF-8 bytes in EncodedData, with one fixed byte range per getter. The
''' shared constructor decodes the whole array before any getter runs. Each result is kept in
''' CachedStrings after its first decode.
''' </summary>
<StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
Friend Class StringTable

    ''' <summary>
    ''' Holds decoded bytes once the shared constructor finishes. Each getter reads its own offset
    ''' and byte count, so editing this array means recomputing every later offset.
    ''' </summary>
    Friend Shared EncodedData() As Byte
    ''' <summary>
    ''' One slot per getter, indexed by the getter's number. A slot stays Nothing until that getter
    ''' first runs.
    ''' </summary>
    Friend Shared CachedStrings() As String

    ''' <summary>
    ''' Offset and count are in bytes, not characters. A character that UTF-8 encodes in several
    ''' bytes uses several of the count. A range that starts or ends inside such a sequence decodes
    ''' to replacement characters. A range past the end of EncodedData makes GetString throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Private Shared Function DecodeString(index As Integer, offset As Integer, count As Integer) As String
        ' Decodes a new String from the shared bytes on every call; checking the cache is left to
        ' each getter's If, so calling this function directly decodes again even when the slot is
        ' already filled.
        Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, count)
        ' Stored before returning, so the If in each getter skips decoding on later calls. Two
        ' threads calling at once can both decode; each writes an equal string to the same slot.
        CachedStrings(index) = text
        ' Returns the same instance just stored in the slot, so the first caller and every later
        ' cached caller hold one reference, unless two threads raced on the first call.
        Return text
    End Function

#Region "property"

    ''' <summary>
    ''' If evaluates DecodeString only while the slot is Nothing. A count of 0 reads no bytes, so
    ''' offset 0 here does not overlap entry 1.
    ''' </summary>
    Public Shared Function GetString0() As String
        ' CreateSingleLineFont calls this getter twice per font it builds; only the first call in
        ' the process reaches DecodeString, and later calls return the slot.
        Return If(CachedStrings(0), DecodeString(0, 0, 0))
    End Function

    ''' <summary>
    ''' Ranges run back to back: each offset is the previous offset plus its count. For example,
    ''' entry 2 starts at 0 + 14 = 14 and entry 3 at 14 + 20 = 34. Changing one count shifts every
    ''' later offset.
    ''' </summary>
    Public Shared Function GetString1() As String
        ' Entry 1 opens the chain at offset 0 with 14 bytes, covering indices 0 through 13.
        Return If(CachedStrings(1), DecodeString(1, 0, 14))
    End Function

    ''' <summary>
    ''' The first DecodeString argument must match the CachedStrings index in the If; a copied
    ''' getter with a stale index would fill or return another entry's slot.
    ''' </summary>
    Public Shared Function GetString2() As String
        ' Bytes 14 through 33; the next range starts at 14 + 20 = 34.
        Return If(CachedStrings(2), DecodeString(2, 14, 20))
    End Function

    Public Shared Function GetString3() As String
        ' Bytes 34 through 46. A count of 13 bytes may decode to fewer than 13 characters when
        ' some characters take several bytes.
        Return If(CachedStrings(3), DecodeString(3, 34, 13))
    End Function

    Public Shared Function GetString4() As String
        ' 34 + 13 = 47 is this offset; nine bytes end at index 55.
        Return If(CachedStrings(4), DecodeString(4, 47, 9))
    End Function

    Public Shared Function GetString5() As String
        ' 47 + 9 = 56; five bytes cover indices 56 to 60.
        Return If(CachedStrings(5), DecodeString(5, 56, 5))
    End Function

    Public Shared Function GetString6() As String
        ' Once cached, this getter returns the stored string even if the Friend array EncodedData
        ' is changed later, because the If never rereads the bytes.
        Return If(CachedStrings(6), DecodeString(6, 61, 13))
    End Function

    Public Shared Function GetString7() As String
        ' Offsets stay back to back: 61 + 13 = 74 here, and 74 + 11 = 85 starts entry 8.
        Return If(CachedStrings(7), DecodeString(7, 74, 11))
    End Function

    Public Shared Function GetString8() As String
        Return If(CachedStrings(8), DecodeString(8, 85, 7))
    End Function

    Public Shared Function GetString9() As String
        ' 85 + 7 = 92; sixteen bytes reach index 107, one before entry 10 at 108.
        Return If(CachedStrings(9), DecodeString(9, 92, 16))
    End Function

    Public Shared Function GetString10() As String
        Return If(CachedStrings(10), DecodeString(10, 108, 11))
    End Function

    Public Shared Function GetString11() As String
        ' 108 + 11 = 119 is where this nine-byte range begins.
        Return If(CachedStrings(11), DecodeString(11, 119, 9))
    End Function

    Public Shared Function GetString12() As String
        Return If(CachedStrings(12), DecodeString(12, 128, 6))
    End Function

    Public Shared Function GetString13() As String
        ' Twenty-one bytes from 134 through 154; entry 14 picks up at 155.
        Return If(CachedStrings(13), DecodeString(13, 134, 21))
    End Function

    Public Shared Function GetString14() As String
        Return If(CachedStrings(14), DecodeString(14, 155, 18))
    End Function

    Public Shared Function GetString15() As String
        ' Starts at 155 + 18 = 173. Nothing in the class checks that ranges meet or stay apart;
        ' the offsets written in these calls alone keep them aligned.
        Return If(CachedStrings(15), DecodeString(15, 173, 6))
    End Function

    Public Shared Function GetString16() As String
        Return If(CachedStrings(16), DecodeString(16, 179, 8))
    End Function

    Public Shared Function GetString17() As String
        ' 179 + 8 = 187; twelve bytes run to index 198.
        Return If(CachedStrings(17), DecodeString(17, 187, 12))
    End Function

    Public Shared Function GetString18() As String
        ' Editing the bytes of one entry without changing its length leaves every other offset
        ' valid; only a new count forces the later shifts.
        Return If(CachedStrings(18), DecodeString(18, 199, 6))
    End Function

    Public Shared Function GetString19() As String
        ' 199 + 6 = 205 starts this eleven-byte range.
        Return If(CachedStrings(19), DecodeString(19, 205, 11))
    End Function

    Public Shared Function GetString20() As String
        Return If(CachedStrings(20), DecodeString(20, 216, 5))
    End Function

    Public Shared Function GetString21() As String
        ' 216 + 5 = 221; seven bytes end at index 227.
        Return If(CachedStrings(21), DecodeString(21, 221, 7))
    End Function

    Public Shared Function GetString22() As String
        ' To lengthen an entry, raise its count, add the same amount to every later offset, and
        ' re-encode the moved bytes for their new positions, since the key depends on the index.
        Return If(CachedStrings(22), DecodeString(22, 228, 8))
    End Function

    Public Shared Function GetString23() As String
        ' 228 + 8 = 236; twelve bytes reach index 247.
        Return If(CachedStrings(23), DecodeString(23, 236, 12))
    End Function

    Public Shared Function GetString24() As String
        ' Bytes 248 through 251, the last range lying wholly below index 256, where index Xor &HAA
        ' still fits in a byte.
        Return If(CachedStrings(24), DecodeString(24, 248, 4))
    End Function

    Public Shared Function GetString25() As String
        ' Seventeen bytes, 252 through 268, straddle index 256: the constructor's key is 255 Xor
        ' 170 = 85 at index 255 and (256 Xor 170) And &HFF = 170 at 256, the same key as index 0.
        Return If(CachedStrings(25), DecodeString(25, 252, 17))
    End Function

    Public Shared Function GetString26() As String
        ' 252 + 17 = 269; eleven bytes run through 279.
        Return If(CachedStrings(26), DecodeString(26, 269, 11))
    End Function

    Public Shared Function GetString27() As String
        ' Fifteen bytes, 280 through 294.
        Return If(CachedStrings(27), DecodeString(27, 280, 15))
    End Function

    Public Shared Function GetString28() As String
        ' Nine bytes, 295 through 303.
        Return If(CachedStrings(28), DecodeString(28, 295, 9))
    End Function

    ''' <summary>
    ''' Entries 29 to 38 are one byte each at offsets 304 to 313. Entry 28 ends where they start, at
    ''' 295 + 9 = 304.
    ''' </summary>
    Public Shared Function GetString29() As String
        ' A single byte decodes cleanly only if it is a one-byte UTF-8 sequence; any lead or
        ' continuation byte alone decodes to a replacement character.
        Return If(CachedStrings(29), DecodeString(29, 304, 1))
    End Function

    Public Shared Function GetString30() As String
        ' 304 + 1 = 305; entry 31, which takes three bytes, follows at 306.
        Return If(CachedStrings(30), DecodeString(30, 305, 1))
    End Function

    Public Shared Function GetString31() As String
        ' Entry 31 takes three bytes, 306 through 308, so entry 32 starts at 306 + 3 = 309 and the
        ' one-byte run ends with entry 38 at index 315.
        Return If(CachedStrings(31), DecodeString(31, 306, 3))
    End Function

    Public Shared Function GetString32() As String
        ' 306 + 3 = 309, not 307, because of entry 31.
        Return If(CachedStrings(32), DecodeString(32, 309, 1))
    End Function

    Public Shared Function GetString33() As String
        Return If(CachedStrings(33), DecodeString(33, 310, 1))
    End Function

    Public Shared Function GetString34() As String
        ' 310 + 1 = 311.
        Return If(CachedStrings(34), DecodeString(34, 311, 1))
    End Function

    Public Shared Function GetString35() As String
        Return If(CachedStrings(35), DecodeString(35, 312, 1))
    End Function

    Public Shared Function GetString36() As String
        ' 313 + 1 = 314 is the next offset.
        Return If(CachedStrings(36), DecodeString(36, 313, 1))
    End Function

    Public Shared Function GetString37() As String
        Return If(CachedStrings(37), DecodeString(37, 314, 1))
    End Function

    Public Shared Function GetString38() As String
        ' Ends the short run at index 315; entry 39 starts at 316.
        Return If(CachedStrings(38), DecodeString(38, 315, 1))
    End Function

    ''' <summary>
    ''' Entries 39 to 52 take two bytes each, stepping by 2 from 316 to 342. They end at 344, where
    ''' entry 53 starts.
    ''' </summary>
    Public Shared Function GetString39() As String
        ' Two bytes hold either two one-byte characters or one two-byte sequence; a lone lead byte
        ' decodes as a replacement character.
        Return If(CachedStrings(39), DecodeString(39, 316, 2))
    End Function

    Public Shared Function GetString40() As String
        ' 316 + 2 = 318; each later entry in this run adds 2.
        Return If(CachedStrings(40), DecodeString(40, 318, 2))
    End Function

    Public Shared Function GetString41() As String
        Return If(CachedStrings(41), DecodeString(41, 320, 2))
    End Function

    Public Shared Function GetString42() As String
        Return If(CachedStrings(42), DecodeString(42, 322, 2))
    End Function

    Public Shared Function GetString43() As String
        ' Entry n in this run starts at 316 + 2 × (n − 39); for entry 43 that gives 316 + 8 = 324.
        Return If(CachedStrings(43), DecodeString(43, 324, 2))
    End Function

    Public Shared Function GetString44() As String
        Return If(CachedStrings(44), DecodeString(44, 326, 2))
    End Function

    Public Shared Function GetString45() As String
        Return If(CachedStrings(45), DecodeString(45, 328, 2))
    End Function

    Public Shared Function GetString46() As String
        ' Entry 46: 316 + 2 × 7 = 330.
        Return If(CachedStrings(46), DecodeString(46, 330, 2))
    End Function

    Public Shared Function GetString47() As String
        Return If(CachedStrings(47), DecodeString(47, 332, 2))
    End Function

    Public Shared Function GetString48() As String
        Return If(CachedStrings(48), DecodeString(48, 334, 2))
    End Function

    Public Shared Function GetString49() As String
        ' Entry 49: 316 + 2 × 10 = 336.
        Return If(CachedStrings(49), DecodeString(49, 336, 2))
    End Function

    Public Shared Function GetString50() As String
        ' Entry 50: 316 + 2 × 11 = 338.
        Return If(CachedStrings(50), DecodeString(50, 338, 2))
    End Function

    Public Shared Function GetString51() As String
        Return If(CachedStrings(51), DecodeString(51, 340, 2))
    End Function

    Public Shared Function GetString52() As String
        ' Last of the two-byte run, indices 342 and 343.
        Return If(CachedStrings(52), DecodeString(52, 342, 2))
    End Function

    Public Shared Function GetString53() As String
        ' 342 + 2 = 344; fifteen bytes run through 358.
        Return If(CachedStrings(53), DecodeString(53, 344, 15))
    End Function

    Public Shared Function GetString54() As String
        ' 344 + 15 = 359; six bytes through 364.
        Return If(CachedStrings(54), DecodeString(54, 359, 6))
    End Function

    Public Shared Function GetString55() As String
        ' 359 + 6 = 365; eleven bytes through 375.
        Return If(CachedStrings(55), DecodeString(55, 365, 11))
    End Function

    Public Shared Function GetString56() As String
        ' Twenty bytes, 376 through 395; 376 + 20 = 396 starts entry 57.
        Return If(CachedStrings(56), DecodeString(56, 376, 20))
    End Function

    Public Shared Function GetString57() As String
        ' 396 + 14 = 410.
        Return If(CachedStrings(57), DecodeString(57, 396, 14))
    End Function

    Public Shared Function GetString58() As String
        ' 410 + 20 = 430, where entry 59 starts.
        Return If(CachedStrings(58), DecodeString(58, 410, 20))
    End Function

    Public Shared Function GetString59() As String
        ' Fourteen bytes, 430 through 443.
        Return If(CachedStrings(59), DecodeString(59, 430, 14))
    End Function

    Public Shared Function GetString60() As String
        ' 430 + 14 = 444; twelve bytes through 455.
        Return If(CachedStrings(60), DecodeString(60, 444, 12))
    End Function

    Public Shared Function GetString61() As String
        ' 444 + 12 = 456.
        Return If(CachedStrings(61), DecodeString(61, 456, 8))
    End Function

    Public Shared Function GetString62() As String
        ' 456 + 8 = 464.
        Return If(CachedStrings(62), DecodeString(62, 464, 12))
    End Function

    Public Shared Function GetString63() As String
        ' 464 + 12 = 476.
        Return If(CachedStrings(63), DecodeString(63, 476, 6))
    End Function

    Public Shared Function GetString64() As String
        ' 476 + 6 = 482; seven bytes through 488.
        Return If(CachedStrings(64), DecodeString(64, 482, 7))
    End Function

    Public Shared Function GetString65() As String
        ' 482 + 7 = 489.
        Return If(CachedStrings(65), DecodeString(65, 489, 10))
    End Function

    Public Shared Function GetString66() As String
        ' 489 + 10 = 499; nine bytes through 507.
        Return If(CachedStrings(66), DecodeString(66, 499, 9))
    End Function

    Public Shared Function GetString67() As String
        ' Bytes 508 through 514 include index 512, where (512 Xor 170) And &HFF = 170 again
        ' matches the key of index 0.
        Return If(CachedStrings(67), DecodeString(67, 508, 7))
    End Function

    Public Shared Function GetString68() As String
        ' 508 + 7 = 515; thirteen bytes through 527.
        Return If(CachedStrings(68), DecodeString(68, 515, 13))
    End Function

    Public Shared Function GetString69() As String
        ' 515 + 13 = 528.
        Return If(CachedStrings(69), DecodeString(69, 528, 7))
    End Function

    Public Shared Function GetString70() As String
        ' 528 + 7 = 535.
        Return If(CachedStrings(70), DecodeString(70, 535, 6))
    End Function

    Public Shared Function GetString71() As String
        ' 535 + 6 = 541.
        Return If(CachedStrings(71), DecodeString(71, 541, 14))
    End Function

    Public Shared Function GetString72() As String
        ' 541 + 14 = 555; nineteen bytes through 573.
        Return If(CachedStrings(72), DecodeString(72, 555, 19))
    End Function

    Public Shared Function GetString73() As String
        ' 555 + 19 = 574.
        Return If(CachedStrings(73), DecodeString(73, 574, 12))
    End Function

    Public Shared Function GetString74() As String
        ' 574 + 12 = 586.
        Return If(CachedStrings(74), DecodeString(74, 586, 6))
    End Function

    Public Shared Function GetString75() As String
        ' 586 + 6 = 592.
        Return If(CachedStrings(75), DecodeString(75, 592, 6))
    End Function

    Public Shared Function GetString76() As String
        ' 592 + 6 = 598; thirteen bytes through 610.
        Return If(CachedStrings(76), DecodeString(76, 598, 13))
    End Function

    Public Shared Function GetString77() As String
        ' 598 + 13 = 611.
        Return If(CachedStrings(77), DecodeString(77, 611, 17))
    End Function

    Public Shared Function GetString78() As String
        ' 611 + 17 = 628.
        Return If(CachedStrings(78), DecodeString(78, 628, 14))
    End Function

    Public Shared Function GetString79() As String
        ' 628 + 14 = 642.
        Return If(CachedStrings(79), DecodeString(79, 642, 11))
    End Function

    Public Shared Function GetString80() As String
        ' 642 + 11 = 653; seventeen bytes through 669.
        Return If(CachedStrings(80), DecodeString(80, 653, 17))
    End Function

    Public Shared Function GetString81() As String
        ' 653 + 17 = 670.
        Return If(CachedStrings(81), DecodeString(81, 670, 9))
    End Function

    Public Shared Function GetString82() As String
        ' 670 + 9 = 679.
        Return If(CachedStrings(82), DecodeString(82, 679, 6))
    End Function

    Public Shared Function GetString83() As String
        ' Three bytes at 685 to 687, between two six-byte entries.
        Return If(CachedStrings(83), DecodeString(83, 685, 3))
    End Function

    Public Shared Function GetString84() As String
        ' 685 + 3 = 688.
        Return If(CachedStrings(84), DecodeString(84, 688, 6))
    End Function

    Public Shared Function GetString85() As String
        ' 688 + 6 = 694.
        Return If(CachedStrings(85), DecodeString(85, 694, 6))
    End Function

    Public Shared Function GetString86() As String
        ' 694 + 6 = 700.
        Return If(CachedStrings(86), DecodeString(86, 700, 10))
    End Function

    Public Shared Function GetString87() As String
        ' 700 + 10 = 710.
        Return If(CachedStrings(87), DecodeString(87, 710, 11))
    End Function

    Public Shared Function GetString88() As String
        ' 710 + 11 = 721.
        Return If(CachedStrings(88), DecodeString(88, 721, 10))
    End Function

    Public Shared Function GetString89() As String
        ' 721 + 10 = 731; ten bytes through 740.
        Return If(CachedStrings(89), DecodeString(89, 731, 10))
    End Function

    Public Shared Function GetString90() As String
        ' Three bytes, 741 through 743.
        Return If(CachedStrings(90), DecodeString(90, 741, 3))
    End Function

    Public Shared Function GetString91() As String
        ' 741 + 3 = 744.
        Return If(CachedStrings(91), DecodeString(91, 744, 4))
    End Function

    Public Shared Function GetString92() As String
        ' 744 + 4 = 748.
        Return If(CachedStrings(92), DecodeString(92, 748, 4))
    End Function

    Public Shared Function GetString93() As String
        ' 748 + 4 = 752; sixteen bytes through 767.
        Return If(CachedStrings(93), DecodeString(93, 752, 16))
    End Function

    Public Shared Function GetString94() As String
        ' Thirty bytes from 768 through 797, longer than any earlier range; 768 + 30 = 798 starts
        ' entry 95.
        Return If(CachedStrings(94), DecodeString(94, 768, 30))
    End Function

    Public Shared Function GetString95() As String
        ' 798 + 21 = 819.
        Return If(CachedStrings(95), DecodeString(95, 798, 21))
    End Function

    Public Shared Function GetString96() As String
        ' 819 + 22 = 841.
        Return If(CachedStrings(96), DecodeString(96, 819, 22))
    End Function

    Public Shared Function GetString97() As String
        ' 841 + 20 = 861.
        Return If(CachedStrings(97), DecodeString(97, 841, 20))
    End Function

    Public Shared Function GetString98() As String
        ' 861 + 21 = 882.
        Return If(CachedStrings(98), DecodeString(98, 861, 21))
    End Function

    Public Shared Function GetString99() As String
        ' Twenty-five bytes, 882 through 906.
        Return If(CachedStrings(99), DecodeString(99, 882, 25))
    End Function

    Public Shared Function GetString100() As String
        ' 882 + 25 = 907.
        Return If(CachedStrings(100), DecodeString(100, 907, 18))
    End Function

    Public Shared Function GetString101() As String
        ' 907 + 18 = 925.
        Return If(CachedStrings(101), DecodeString(101, 925, 12))
    End Function

    Public Shared Function GetString102() As String
        ' 925 + 12 = 937.
        Return If(CachedStrings(102), DecodeString(102, 937, 11))
    End Function

    Public Shared Function GetString103() As String
        ' 937 + 11 = 948.
        Return If(CachedStrings(103), DecodeString(103, 948, 12))
    End Function

    Public Shared Function GetString104() As String
        ' 948 + 12 = 960.
        Return If(CachedStrings(104), DecodeString(104, 960, 17))
    End Function

    Public Shared Function GetString105() As String
        ' 960 + 17 = 977.
        Return If(CachedStrings(105), DecodeString(105, 977, 13))
    End Function

    Public Shared Function GetString106() As String
        ' Thirty-one bytes, 990 through 1020; the offset is 977 + 13 = 990.
        Return If(CachedStrings(106), DecodeString(106, 990, 31))
    End Function

    Public Shared Function GetString107() As String
        ' A single byte at 1021 between two long ranges; 990 + 31 = 1021.
        Return If(CachedStrings(107), DecodeString(107, 1021, 1))
    End Function

    Public Shared Function GetString108() As String
        ' 1021 + 1 = 1022; seventeen bytes through 1038 cover index 1024, where the key's low
        ' eight bits are again 170.
        Return If(CachedStrings(108), DecodeString(108, 1022, 17))
    End Function

    Public Shared Function GetString109() As String
        ' 1022 + 17 = 1039.
        Return If(CachedStrings(109), DecodeString(109, 1039, 7))
    End Function

    Public Shared Function GetString110() As String
        ' 1039 + 7 = 1046.
        Return If(CachedStrings(110), DecodeString(110, 1046, 5))
    End Function

    Public Shared Function GetString111() As String
        ' Twenty-four bytes, 1051 through 1074; 1046 + 5 = 1051.
        Return If(CachedStrings(111), DecodeString(111, 1051, 24))
    End Function

    Public Shared Function GetString112() As String
        ' 1051 + 24 = 1075.
        Return If(CachedStrings(112), DecodeString(112, 1075, 10))
    End Function

    Public Shared Function GetString113() As String
        ' 1075 + 10 = 1085.
        Return If(CachedStrings(113), DecodeString(113, 1085, 11))
    End Function

    Public Shared Function GetString114() As String
        ' 1096 + 7 = 1103, where the 59-byte entry 115 starts.
        Return If(CachedStrings(114), DecodeString(114, 1096, 7))
    End Function

    ''' <summary>
    ''' This is the longest range, 59 bytes from 1103 through 1161; entry 116 starts at 1103 + 59 =
    ''' 1162.
    ''' </summary>
    Public Shared Function GetString115() As String
        Return If(CachedStrings(115), DecodeString(115, 1103, 59))
    End Function

    Public Shared Function GetString116() As String
        ' Ten bytes, 1162 through 1171.
        Return If(CachedStrings(116), DecodeString(116, 1162, 10))
    End Function

    Public Shared Function GetString117() As String
        ' 1162 + 10 = 1172; fifteen bytes end at index 1186, one before entry 118.
        Return If(CachedStrings(117), DecodeString(117, 1172, 15))
    End Function

    ''' <summary>
    ''' This is the last range, so EncodedData must hold at least 1187 + 1 = 1188 bytes. A new
    ''' getter would start at offset 1188 and use cache index 119, which needs a larger
    ''' CachedStrings.
    ''' </summary>
    Public Shared Function GetString118() As String
        ' CreateSingleLineFont calls this getter once per font; 1172 + 15 = 1187 places this byte
        ' directly after entry 117.
        Return If(CachedStrings(118), DecodeString(118, 1187, 1))
    End Function

#End Region

    ''' <summary>
    ''' Runs once, before the first access to any shared member of StringTable, so the getters see
    ''' decoded bytes.
    ''' </summary>
    Shared Sub New()
        ' New String(118) {} makes 119 slots, indices 0 to 118, one per getter. A getter with
        ' index 119 or higher would throw IndexOutOfRangeException unless this size grows too.
        CachedStrings = New String(118) {}
        ' Values are stored in encoded form: for index i to decode to byte b, store (b Xor i Xor
        ' &HAA) And &HFF, the same formula the loop below applies. If this initializer or the loop
        ' threw, every later use of StringTable would fail with TypeInitializationException.
        EncodedData = New Byte() {250, 194, 203, 221, 219, 221, 201, 253, 208, 198, 214, 200,
195, 208, 233, 204, 217, 201, 215, 202, 209, 217, 200, 157,
225, 210, 222, 194, 150, 228, 209, 199, 227, 237, 196, 232,
236, 234, 224, 203, 237, 237, 244, 207, 231, 234, 225, 195,
245, 245, 236, 185, 208, 254, 241, 248, 211, 225, 249, 240,
250, 212, 251, 248, 136, 132, 174, 134, 128, 155, 162, 140,
143, 134, 172, 128, 132, 130, 136, 173, 159, 146, 159, 145,
138, 183, 153, 148, 149, 155, 132, 203, 180, 130, 128, 129,
165, 165, 155, 172, 186, 140, 185, 191, 176, 166, 174, 181,
149, 162, 176, 229, 153, 174, 170, 171, 187, 177, 168, 159,
167, 167, 164, 190, 184, 153, 177, 162, 100, 78, 95, 7,
0, 1, 96, 76, 64, 70, 76, 98, 83, 85, 86, 64,
84, 79, 108, 92, 70, 75, 111, 73, 75, 95, 85, 114,
67, 69, 70, 80, 100, 127, 40, 125, 107, 119, 120, 45,
113, 119, 121, 100, 60, 75, 101, 103, 127, 119, 46, 74,
106, 126, 114, 121, 115, 97, 116, 83, 99, 99, 96, 122,
4, 47, 13, 5, 11, 27, 9, 41, 7, 15, 5, 21,
3, 37, 17, 17, 14, 20, 22, 56, 14, 15, 16, 4,
51, 3, 0, 29, 15, 33, 17, 7, 46, 42, 38, 40,
2, 38, 63, 57, 0, 44, 56, 112, 1, 53, 43, 48,
42, 25, 55, 33, 24, 48, 50, 41, 20, 60, 62, 37,
21, 63, 49, 54, 193, 194, 220, 200, 194, 198, 207, 131,
235, 206, 193, 198, 195, 228, 204, 192, 217, 208, 209, 205,
223, 211, 213, 222, 241, 219, 213, 210, 221, 245, 219, 217,
238, 165, 193, 228, 239, 232, 233, 206, 234, 230, 227, 234,
196, 232, 232, 225, 171, 169, 170, 181, 171, 172, 168, 168,
164, 164, 168, 168, 167, 167, 165, 167, 219, 223, 217, 223,
223, 215, 222, 221, 208, 209, 210, 213, 212, 209, 214, 221,
201, 203, 203, 207, 202, 199, 203, 207, 166, 150, 136, 133,
180, 152, 140, 179, 165, 165, 188, 186, 167, 181, 169, 129,
163, 161, 165, 173, 247, 129, 171, 171, 174, 251, 139, 173,
167, 179, 185, 231, 145, 187, 181, 178, 189, 132, 160, 167,
67, 64, 77, 102, 91, 91, 2, 100, 79, 66, 71, 68,
101, 79, 65, 70, 81, 104, 76, 75, 87, 84, 89, 114,
71, 71, 115, 89, 83, 84, 95, 96, 100, 111, 109, 123,
98, 102, 98, 104, 44, 74, 109, 96, 97, 98, 71, 109,
127, 120, 115, 76, 112, 123, 121, 111, 126, 122, 126, 116,
90, 118, 118, 112, 6, 59, 26, 12, 24, 6, 9, 26,
50, 17, 5, 23, 15, 2, 19, 95, 56, 14, 12, 13,
17, 17, 63, 28, 28, 16, 21, 29, 53, 22, 26, 22,
47, 39, 10, 60, 58, 59, 35, 35, 115, 32, 36, 39,
102, 46, 41, 53, 53, 41, 44, 30, 44, 48, 41, 45,
16, 60, 40, 99, 19, 49, 50, 48, 201, 223, 219, 229,
207, 205, 201, 193, 147, 147, 142, 232, 203, 198, 195, 192,
246, 218, 218, 220, 210, 142, 140, 241, 211, 209, 213, 221,
133, 248, 214, 217, 227, 250, 253, 236, 174, 206, 226, 234,
238, 230, 186, 213, 227, 255, 240, 199, 245, 227, 215, 251,
242, 246, 237, 232, 247, 210, 254, 246, 250, 242, 216, 244,
136, 142, 132, 208, 192, 166, 129, 140, 133, 134, 172, 128,
132, 130, 136, 220, 182, 154, 154, 156, 146, 205, 171, 148,
150, 135, 152, 209, 176, 150, 151, 129, 165, 185, 242, 157,
171, 183, 184, 143, 173, 187, 151, 168, 162, 179, 130, 164,
185, 175, 183, 171, 157, 183, 185, 190, 185, 145, 191, 169,
131, 167, 167, 188, 78, 78, 125, 89, 93, 70, 72, 72,
2, 71, 79, 86, 72, 100, 76, 64, 89, 80, 122, 86,
70, 125, 93, 94, 89, 68, 81, 67, 82, 68, 118, 84,
105, 96, 127, 104, 124, 107, 127, 65, 99, 97, 101, 109,
50, 41, 42, 43, 86, 122, 122, 124, 114, 42, 79, 105,
107, 127, 117, 98, 80, 120, 122, 97, 35, 6, 24, 6,
28, 27, 56, 8, 26, 23, 64, 50, 18, 30, 8, 0,
9, 40, 12, 0, 18, 26, 92, 51, 19, 30, 21, 37,
19, 15, 0, 38, 62, 50, 36, 44, 61, 14, 40, 41,
12, 34, 45, 36, 40, 38, 41, 32, 25, 46, 42, 43,
59, 49, 40, 9, 55, 43, 36, 2, 34, 46, 56, 48,
236, 196, 198, 221, 253, 219, 213, 193, 199, 239, 193, 195,
195, 203, 231, 208, 200, 201, 221, 215, 202, 235, 217, 197,
198, 224, 196, 200, 218, 210, 242, 218, 228, 255, 219, 253,
247, 227, 233, 202, 240, 236, 245, 241, 196, 232, 252, 195,
245, 245, 236, 223, 241, 241, 232, 206, 230, 234, 252, 244,
218, 246, 246, 240, 134, 173, 135, 135, 154, 161, 141, 128,
135, 165, 143, 143, 146, 180, 144, 156, 150, 158, 180, 152,
156, 154, 144, 181, 151, 154, 151, 153, 130, 177, 155, 155,
190, 152, 188, 176, 162, 170, 128, 172, 160, 166, 172, 145,
180, 162, 178, 172, 191, 172, 158, 182, 176, 171, 143, 169,
171, 191, 181, 147, 163, 163, 160, 186, 68, 120, 77, 93,
109, 90, 94, 95, 71, 77, 84, 103, 73, 73, 80, 118,
78, 66, 84, 92, 124, 74, 72, 73, 93, 93, 126, 84,
65, 117, 65, 65, 126, 100, 102, 77, 75, 67, 73, 89,
71, 65, 117, 117, 114, 104, 106, 68, 74, 75, 84, 64,
92, 106, 104, 105, 125, 125, 83, 80, 88, 84, 81, 89,
44, 4, 6, 29, 61, 27, 21, 1, 7, 37, 15, 19,
11, 51, 1, 29, 14, 54, 23, 11, 27, 95, 58, 18,
28, 7, 3, 95, 88, 89, 32, 29, 35, 56, 104, 47,
33, 33, 56, 109, 43, 48, 96, 32, 42, 53, 33, 36,
62, 34, 120, 48, 48, 44, 40, 60, 62, 63, 53, 53,
119, 8, 116, 60, 217, 139, 193, 199, 221, 219, 205, 193,
206, 198, 196, 129, 210, 200, 132, 249, 252, 212, 214, 205,
205, 227, 239, 201, 203, 223, 213, 244, 216, 195, 209, 199,
170, 223, 237, 241, 250, 175, 223, 249, 251, 239, 229, 161,
232, 230, 233, 224, 180, 181, 182, 205, 251, 231, 232, 189,
193, 231, 233, 253, 243, 213, 225, 225, 158, 132, 134, 170,
162, 160, 191, 168, 163, 130, 162, 131, 215, 213, 215, 177,
146, 158, 216, 154, 139, 141, 142, 152, 156, 135, 208, 130,
130, 142, 152, 144, 234, 162, 187, 233, 163, 160, 168, 164,
164, 170, 165, 165, 232, 231, 128, 170, 250, 162, 183, 172,
254, 168, 189, 179, 166, 243, 164, 190, 246, 164, 181, 163,
79, 11, 91, 65, 79, 65, 75, 72, 81, 28, 65, 66,
82, 78, 82, 64, 106, 90, 95, 92, 114, 94, 69, 88,
64, 112, 95, 93, 90, 82, 87, 65, 99, 100, 102, 57}
        ' Decodes in place: each byte is XORed with its own index and &HAA. The key depends on
        ' position, so inserting or removing one byte changes the key of every later byte. A
        ' second pass of this loop would restore the stored form.
        For index As Integer = 0 To EncodedData.Length - 1
            ' Index Xor &HAA exceeds 255 from index 256 on, e.g. 256 Xor 170 = 426. And &HFF keeps
            ' only the low eight bits; without it CByte would throw OverflowException.
            EncodedData(index) = CByte((EncodedData(index) Xor index Xor &HAA) And &HFF)
        Next
    End Sub

End Class
End Namespace

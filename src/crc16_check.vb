''' <summary>
''' Computes error-check values over byte messages. MB_CRC16 gives a table-driven 16-bit CRC, and
''' MB_CheckSumF gives a one-byte complemented sum. Both read only the first _usDataLen bytes of the
''' caller's array and keep no state between calls, so they can be called in any order. The two
''' lookup tables are fixed and shared by every CRC call.
''' </summary>
Public Class crc16_check

    ''' <summary>
    ''' Lookup table indexed by the 0 to 255 value computed in MB_CRC16; its entry is XORed with the
    ''' old high byte to form the new low byte of the running CRC.
    ''' </summary>
    Private auchCRCHi() As Byte = { _
        &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
        &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
        &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
        &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
        &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
        &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
        &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
        &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
        &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
        &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
        &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
        &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
        &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
        &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
        &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
        &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40}

    ''' <summary>
    ''' Companion table read at the same index; its entry becomes the new high byte of the running
    ''' CRC.
    ''' </summary>
    Private auchCRCLo() As Byte = {
                &H0, &HC0, &HC1, &H1, &HC3, &H3, &H2, &HC2, &HC6, &H6, &H7, &HC7, &H5, &HC5, &HC4, &H4, _
        &HCC, &HC, &HD, &HCD, &HF, &HCF, &HCE, &HE, &HA, &HCA, &HCB, &HB, &HC9, &H9, &H8, &HC8, _
        &HD8, &H18, &H19, &HD9, &H1B, &HDB, &HDA, &H1A, &H1E, &HDE, &HDF, &H1F, &HDD, &H1D, &H1C, _
        &HDC, &H14, &HD4, &HD5, &H15, &HD7, &H17, &H16, &HD6, &HD2, &H12, &H13, &HD3, &H11, &HD1, _
        &HD0, &H10, &HF0, &H30, &H31, &HF1, &H33, &HF3, &HF2, &H32, &H36, &HF6, &HF7, &H37, &HF5, _
        &H35, &H34, &HF4, &H3C, &HFC, &HFD, &H3D, &HFF, &H3F, &H3E, &HFE, &HFA, &H3A, &H3B, &HFB, _
        &H39, &HF9, &HF8, &H38, &H28, &HE8, &HE9, &H29, &HEB, &H2B, &H2A, &HEA, &HEE, &H2E, &H2F, _
        &HEF, &H2D, &HED, &HEC, &H2C, &HE4, &H24, &H25, &HE5, &H27, &HE7, &HE6, &H26, &H22, &HE2, _
        &HE3, &H23, &HE1, &H21, &H20, &HE0, &HA0, &H60, &H61, &HA1, &H63, &HA3, &HA2, &H62, &H66, _
        &HA6, &HA7, &H67, &HA5, &H65, &H64, &HA4, &H6C, &HAC, &HAD, &H6D, &HAF, &H6F, &H6E, &HAE, _
        &HAA, &H6A, &H6B, &HAB, &H69, &HA9, &HA8, &H68, &H78, &HB8, &HB9, &H79, &HBB, &H7B, &H7A, _
        &HBA, &HBE, &H7E, &H7F, &HBF, &H7D, &HBD, &HBC, &H7C, &HB4, &H74, &H75, &HB5, &H77, &HB7, _
        &HB6, &H76, &H72, &HB2, &HB3, &H73, &HB1, &H71, &H70, &HB0, &H50, &H90, &H91, &H51, &H93, _
        &H53, &H52, &H92, &H96, &H56, &H57, &H97, &H55, &H95, &H94, &H54, &H9C, &H5C, &H5D, &H9D, _
        &H5F, &H9F, &H9E, &H5E, &H5A, &H9A, &H9B, &H5B, &H99, &H59, &H58, &H98, &H88, &H48, &H49, _
        &H89, &H4B, &H8B, &H8A, &H4A, &H4E, &H8E, &H8F, &H4F, &H8D, &H4D, &H4C, &H8C, &H44, &H84, _
        &H85, &H45, &H87, &H47, &H46, &H86, &H82, &H42, &H43, &H83, &H41, &H81, &H80, &H40}

    ''' <summary>
    ''' Returns 0 without reading the array when _usDataLen exceeds 256; otherwise the array must
    ''' hold at least _usDataLen bytes.
    ''' </summary>
    Public Function MB_CRC16(ByRef _pushMsg() As Byte, ByVal _usDataLen As UInt16) As UInt16
        ' Both register halves start at &HFF, so a length of 0 skips the loop and returns &HFFFF.
        Dim ucCRCHi As UInt16 = &HFF
        Dim ucCRCLo As UInt16 = &HFF
        Dim iIndex As UInt16
        Dim usMsgIndex As UInt16 = 0

        If _usDataLen > 256 Then Return 0

        Do While (_usDataLen)
            _usDataLen = _usDataLen - 1
            ' Both operands stay within 0 to 255, so the index always lands inside the tables.
            iIndex = ucCRCLo Xor _pushMsg(usMsgIndex)
            ucCRCLo = (ucCRCHi Xor auchCRCHi(iIndex))
            ucCRCHi = auchCRCLo(iIndex)

            usMsgIndex = usMsgIndex + 1
        Loop
        ' The high byte is at most &HFF, so shifting it left by 8 fits in UInt16 without overflow.
        Return ((ucCRCHi << 8) + ucCRCLo)
    End Function

    ''' <summary>
    ''' Returns the bitwise complement of the byte sum modulo 256; e.g. bytes 1, 2, 3 sum to 6, and
    ''' Not 6 gives &amp;HF9.
    ''' </summary>
    Function MB_CheckSumF(ByRef _pushMsg() As Byte, ByVal _usDataLen As UInt16) As Byte
        Dim Check_sum As Integer = 0
        Dim i As Integer = 0
        Dim data_sum As Byte = 0
        ' With length 0 the upper bound is -1, so the loop is skipped and the result is &HFF.
        For i = 0 To _usDataLen - 1
            Check_sum += _pushMsg(i)
        Next
        ' Summing in an Integer avoids Byte overflow, and only the low eight bits are kept here.
        data_sum = Check_sum Mod 256
        data_sum = Not data_sum
        MB_CheckSumF = data_sum
    End Function

End Class

''' <summary>
''' Stores readings in a grid with one row per hour and one column per reading type, and derives a
''' day's average, maximum or minimum for one column. Each statistic returns 0 when the type is
''' above 8 or the day is outside 1 to 30.
''' </summary>
Public Class dev_data

    ''' <summary>
    ''' Holds rows 0 to 730 and columns 0 to 10, but the daily statistics read only rows 0 to 719
    ''' and columns 0 to 8.
    ''' </summary>
    Private envData(730, 10) As Short
    Private envDataTimer(730, 6) As Byte

    Private envGetNum As UInt16 = 0
    Private envGettingStatus As UInt16 = 0

    Private s_retry_cnt As UInt16 = 0

#Region "sync data"

    Public Sub get_data_(ByVal nday As UInt16, ByVal type As UInt16) 'from device

    End Sub

#End Region

    Function day_data_ave(ByVal nday As UInt16, ByVal type As UInt16) As Integer
        Dim tmp_sum_ As Integer = 0
        Dim ave_ As Integer = 0

        Dim i As UInt16, last_row, first_row As UInt16

        If type > 8 Then Return 0
        If nday = 0 Or nday > 30 Then Return 0

        ' Converts the 1-based day into a 0-based block of 24 rows; e.g. nday 2 selects rows 24 to
        ' 47.
        nday = nday - 1
        last_row = nday * 24 + 23
        first_row = nday * 24

        For i = first_row To last_row
            tmp_sum_ += envData(i, type)
        Next

        ' The division is floating-point, and storing it in an Integer rounds to even, so a sum of
        ' 36 (1.5) and a sum of 60 (2.5) both give 2.
        ave_ = tmp_sum_ / 24
        Return ave_
    End Function

    Function day_data_max(ByVal nday As UInt16, ByVal type As UInt16) As UInt16

        ' Because the maximum starts at 0, negative readings never raise it, so a day of
        ' all-negative values returns 0.
        Dim max_ As UInt16 = 0
        Dim i As UInt16, last_row, first_row As UInt16

        If type > 8 Then Return 0
        If nday = 0 Or nday > 30 Then Return 0

        nday = nday - 1
        last_row = nday * 24 + 23
        first_row = nday * 24

        For i = first_row To last_row
            max_ = Math.Max(envData(i, type), max_)
        Next
        Return max_
    End Function

    Function day_data_min(ByVal nday As UInt16, ByVal type As UInt16) As Integer
        ' Starts at the UInt16 maximum, above any Short, so the first hourly value always replaces it.
        Dim min_ As Integer = 65535
        Dim i As UInt16, last_row, first_row As UInt16

        If type > 8 Then Return 0
        If nday = 0 Or nday > 30 Then Return 0

        nday = nday - 1
        last_row = nday * 24 + 23
        first_row = nday * 24

        For i = first_row To last_row
            min_ = Math.Min(envData(i, type), min_)
        Next
        Return min_
    End Function

End Class

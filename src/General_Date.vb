''' <summary>
''' Formats a date in the Japanese imperial calendar as era name, era year, month, day and
''' abbreviated weekday.
''' </summary>
Module General_Date
    Public Function ConvJapaneseEra(SourceDate As DateTime) As String
        Dim calendar As New Globalization.JapaneseCalendar
        Dim culture As New Globalization.CultureInfo("ja-JP", False)
        culture.DateTimeFormat.Calendar = calendar
        '日付書式の定義
        ConvJapaneseEra = SourceDate.ToString("gg y 年 M 月 d 日 (ddd)", culture)
    End Function
End Module

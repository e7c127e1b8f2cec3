' Guesses the text encoding of a file or byte buffer in several passes over the bytes. A binary
' check may report UTF-16LE. A search for JIS escape sequences comes next, then three passes that
' count bytes forming valid Shift_JIS, EUC-JP and UTF-8 sequences. The stream overload registers
' the code-page provider, loads the whole file and rewinds it before handing off to the byte-array
' overload. Nothing is returned when no rule decides.
Option Strict On
Option Explicit On
Public Module General_TextEncoding
    Public Sub UseDotNetFrameworkEncodhing()
        ' Registering the provider makes code pages 932, 51932 and 50220 available to
        ' Encoding.GetEncoding; callers of the byte-array overload must have done this beforehand.
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
    End Sub
    Public Function GetEncoding() As System.Text.Encoding
        Return System.Text.Encoding.UTF8
    End Function
    Public Function GetEncoding(fs As System.IO.FileStream) As System.Text.Encoding
        UseDotNetFrameworkEncodhing()

        ' The buffer spans the whole file; an empty file gives a zero-length array, and the
        ' byte-array overload then returns Nothing.
        Dim byts(0 To CInt(fs.Length - 1)) As Byte

        fs.Read(byts, 0, CInt(fs.Length))
        ' Rewinding lets the caller read the same stream from the start with the returned
        ' encoding.
        fs.Position = 0L

        Return GetEncoding(byts)
    End Function
    Public Function GetEncoding(byts() As Byte) As System.Text.Encoding
        Const AENC = 932
        Const UNIC = 51932

        Dim BytCodeLen As Integer = byts.Length
        Dim Binary_Cnt As Integer = 0
        Dim U16LE_Cnt As Integer = 0
        Dim Utf8_Cnt As Integer = 0
        Dim Eucjp_Cnt As Integer = 0
        Dim Sjis_Cnt As Integer = 0
        Dim i As Integer

        For i = 0 To BytCodeLen - 1
            ' Any byte from 0 to 6, or 127 or 255, marks the data as non-text, which ends
            ' detection right after this loop.
            If byts(i) <= 6 OrElse byts(i) = 127 OrElse byts(i) = 255 Then
                Binary_Cnt += 1
                ' A zero after an ASCII-range byte, not at the first or last position, suggests
                ' UTF-16LE: for 41 00 42 00 the zero at index 1 follows 41, so Unicode is
                ' returned.
                If (BytCodeLen - 1) > i AndAlso byts(i) = 0 AndAlso i > 0 AndAlso byts(i - 1) <= 127 Then
                    U16LE_Cnt += 1
                End If
            End If
        Next i

        If Binary_Cnt > 0 Then
            '非文字檔 
            If U16LE_Cnt > 0 Then
                Return System.Text.Encoding.Unicode
            Else
                Return Nothing
            End If
        End If

        Dim byts1 As Byte
        Dim byts2 As Byte

        For i = 0 To BytCodeLen - 2
            byts1 = byts(i)
            byts2 = byts(i + 1)

            If byts1 = 27 Then '0x1B
                ' An escape followed by a byte of 128 or more ends detection with ASCII before any
                ' escape pattern is checked.
                If byts2 >= 128 Then '如果第二个字符大于128，是ASCII
                    Return System.Text.Encoding.ASCII
                End If

                ' Each length check keeps the look-ahead bytes inside the array; the first
                ' matching sequence decides code page 50220.
                If (BytCodeLen - 2) > i AndAlso byts2 = 36 AndAlso byts(i + 2) = 64 Then 'ESC $ @
                    '日语漢字コード 
                    Return System.Text.Encoding.GetEncoding(50220)
                End If

                If (BytCodeLen - 2) > i AndAlso byts2 = 36 AndAlso byts(i + 2) = 66 Then 'ESC $ B
                    '日语漢字コード 
                    Return System.Text.Encoding.GetEncoding(50220)
                End If

                If (BytCodeLen - 5) > i AndAlso byts2 = 38 AndAlso byts(i + 2) = 64 AndAlso byts(i + 3) = 27 AndAlso byts(i + 4) = 36 AndAlso byts(i + 5) = 66 Then
                    'ESC & @ ESC $ B 
                    '日语漢字コード 
                    Return System.Text.Encoding.GetEncoding(50220)
                End If

                If (BytCodeLen - 3) > i AndAlso byts2 = 36 AndAlso byts(i + 2) = 40 AndAlso byts(i + 3) = 68 Then 'ESC $ ( D
                    '日本語補助漢字コード 
                    Return System.Text.Encoding.GetEncoding(50220)
                End If

                If (BytCodeLen - 2) > i AndAlso byts2 = 40 AndAlso (byts(i + 2) = 66 OrElse byts(i + 2) = 74) Then 'ESC(B ESC(J 
                    '欧文・和文混在コード 
                    Return System.Text.Encoding.GetEncoding(50220)
                End If

                If (BytCodeLen - 2) > i AndAlso byts2 = 40 AndAlso byts(i + 2) = 73 Then 'ESC ( I
                    '半角かな混在コード 
                    Return System.Text.Encoding.GetEncoding(50220)
                End If
            End If
        Next i

        ' Sjis_Cnt counts bytes in valid Shift_JIS pairs; raising i together with Next skips the
        ' trail byte.
        For i = 0 To BytCodeLen - 2
            byts1 = byts(i)
            byts2 = byts(i + 1)
            If (byts1 >= &H81 AndAlso byts1 <= &H9F) OrElse
               (byts1 >= &HE0 AndAlso byts1 <= &HFC) Then
                '1バイト目がSJISの1バイト目として適合するか
                If (byts2 >= &H40 AndAlso byts2 <= &H7E) OrElse
                   (byts2 >= &H80 AndAlso byts2 <= &HFC) Then
                    '2バイト目も適合するか
                    Sjis_Cnt += 2
                    i += 1
                End If
            End If
        Next i

        For i = 0 To BytCodeLen - 2
            byts1 = byts(i)
            byts2 = byts(i + 1)

            ' Two bytes both in A1–FE, or 8E followed by A1–DF, count as two EUC-JP bytes;
            ' advancing i skips the pair's second byte.
            If (byts1 >= &HA1 AndAlso byts1 <= &HFE) AndAlso (byts2 >= &HA1 AndAlso byts2 <= &HFE) OrElse
               (byts1 = &H8E AndAlso byts2 >= &HA1 AndAlso byts2 <= &HDF) Then
                Eucjp_Cnt += 2
                i += 1

            ElseIf (BytCodeLen - 2) > i AndAlso byts1 = &H8F AndAlso byts2 >= &HA1 AndAlso byts2 <= &HFE AndAlso
                   byts(i + 2) >= &HA1 AndAlso byts(i + 2) <= &HFE Then
                ' An 8F lead with two A1–FE bytes counts three, and i moves past all of them.
                Eucjp_Cnt += 3
                i += 2
            End If

        Next i

        ' Utf8_Cnt counts bytes in two- and three-byte UTF-8 sequences. Example: E3 81 82 adds 3
        ' here but only 2 to Sjis_Cnt, so UTF-8 wins.
        For i = 0 To BytCodeLen - 2
            byts1 = byts(i)
            byts2 = byts(i + 1)

            If (byts1 >= &HC0 AndAlso byts1 <= &HDF) AndAlso (byts2 >= &H80 AndAlso byts2 <= &HBF) Then
                Utf8_Cnt += 2
                i += 1

            ElseIf (BytCodeLen - 2) > i AndAlso (byts1 >= &HE0 AndAlso byts1 <= &HEF) AndAlso
                   (byts2 >= &H80 AndAlso byts2 <= &HBF) AndAlso
                   (byts(i + 2) >= &H80 AndAlso byts(i + 2) <= &HBF) Then

                Utf8_Cnt += 3
                i += 2
            End If
        Next i

        ' Only a strict winner is returned: ties, or all three counts at zero as with pure ASCII
        ' text, fall through to Nothing.
        If Eucjp_Cnt > Sjis_Cnt AndAlso Eucjp_Cnt > Utf8_Cnt Then
            'EUC-JP 
            Return System.Text.Encoding.GetEncoding(UNIC)

        ElseIf Sjis_Cnt > Eucjp_Cnt AndAlso Sjis_Cnt > Utf8_Cnt Then
            '' SHIFT_JIS 
            Return System.Text.Encoding.GetEncoding(AENC)

        ElseIf Utf8_Cnt > Eucjp_Cnt AndAlso Utf8_Cnt > Sjis_Cnt Then
            'UTF-8 
            Return System.Text.Encoding.UTF8

        End If

        Return Nothing
    End Function
End Module

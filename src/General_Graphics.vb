' Gathers drawing helpers: DPI lookup, grayscale and opacity rendering through ColorMatrix and
' ImageAttributes, RGB/HSV/HLS colour conversion and blending, text measurement, splitting and
' joining multi-page images, loading files into memory, hex colour strings and screen pixel
' sampling. GetHSV_FromRGB yields hue in degrees (0 to under 360) with saturation and value in 0
' to 1, and GetRGB_FromHSV takes that same scale back; GetGradationColor_HSV and
' GetIndexRandomColor rely on this pair. The multi-page readers decode frames with the WPF imaging
' decoder and pass each one to ConvertBitmapFrameToImage to get a GDI+ Bitmap. The module has no
' fields, so calls share no state.
Option Explicit On

Imports MealServicePlanner.General
Imports System.Drawing.Imaging

Public Module General_Graphics

    ''' <summary>
    ''' 現在ご使用のDPIスケールを取得する関数
    ''' </summary>
    ''' <returns>DPIスケール値(例:1.0, 1.25, 1.5, 2.0 等)</returns>
    Public Function GetDpiScale() As Double
        ' 一時的なFormを使用してコントロールのGraphicsを取得
        Dim dummyForm As New Form()
        ' A throwaway Form supplies a Graphics for the current display. DpiX divided by the 96
        ' baseline gives the scale, e.g. 120 DPI gives 1.25 and 144 gives 1.5. Only the horizontal
        ' DPI is read.
        Dim graphics As Graphics = dummyForm.CreateGraphics()

        ' DPIスケールを計算（96が基準）
        Dim dpiScale As Double = graphics.DpiX / 96.0

        ' The Graphics and the Form are both disposed before returning, so neither is held after
        ' the call.
        graphics.Dispose()
        dummyForm.Dispose()

        Return dpiScale
    End Function

    ''' <summary>
    ''' Returns a new Bitmap of the same size in which each pixel's red, green and blue are replaced
    ''' by one weighted sum, written equally to all three channels, so the result is gray. The
    ''' weights in the first three rows add up to about 1, so white stays white, and the fourth row
    ''' passes alpha through unchanged. The source is not modified, and the caller must dispose the
    ''' returned image.
    ''' </summary>
    Public Function GetGrayScaleImage(ByVal bmpSrc As Bitmap) As Image

        ' グレースケール化のためのColorMatrixオブジェクトを作成する
        Dim grayMx As ColorMatrix = New ColorMatrix(New Single()() _
            {
                New Single() {0.298912F, 0.298912F, 0.298912F, 0, 0},
                New Single() {0.586611F, 0.586611F, 0.586611F, 0, 0},
                New Single() {0.114478F, 0.114478F, 0.114478F, 0, 0},
                New Single() {0, 0, 0, 1, 0},
                New Single() {0, 0, 0, 0, 1}
            }
        )
        ' グレースケール化のためのImageAttributesオブジェクトを作成する
        Dim ia As ImageAttributes = New ImageAttributes()
        ' The matrix is applied to each pixel's colour vector during DrawImage; without it the
        ' copy would be drawn in full colour.
        ia.SetColorMatrix(grayMx)

        ' ImageAttributesを使用して描画

        Dim bmpGray As Bitmap = New Bitmap(bmpSrc.Width, bmpSrc.Height)
        ' The target is a blank Bitmap the size of the source, so the whole source is drawn once
        ' at 1:1 in pixel units.
        Dim g As Graphics = Graphics.FromImage(bmpGray)
        '引数は画像,表示位置X,Y,表示幅X,Y,開始位置,表示幅X,Y,描画ユニット,ImageAttributes
        g.DrawImage(bmpSrc, New Rectangle(0, 0, bmpSrc.Width, bmpSrc.Height), 0, 0, bmpSrc.Width, bmpSrc.Height, GraphicsUnit.Pixel, ia)
        ' The Graphics and ImageAttributes are released here; bmpGray is returned undisposed.
        g.Dispose()
        ia.Dispose()

        Return bmpGray
    End Function

    ''' <summary>
    ''' Converts 0 to 255 channel values into an array of hue in degrees (0 to under 360),
    ''' saturation (0 to 1) and value (0 to 1). The largest channel picks the hue sector, centred on
    ''' 0 for red, 120 for green and 240 for blue. The difference of the other two channels, divided
    ''' by max minus min, shifts the hue by up to 60 degrees. Ties go to the first matching branch
    ''' in red, green, blue order, so any gray (all channels equal) gets hue 0.
    ''' </summary>
    Public Function GetHSV_FromRGB(R As Integer, G As Integer, B As Integer) As Single()

        Dim Hue As Single
        Dim Saturation As Single
        Dim Value As Single
        Dim maxH As Integer = Math.Max(R, Math.Max(G, B))
        Dim minH As Integer = Math.Min(R, Math.Min(G, B))

        If (R >= G) AndAlso (R >= B) Then
            'R値が最大の場合
            maxH = R
            minH = Math.Min(G, B) 'GとBの小さい方が最小
            If (maxH - minH) > 0 Then
                ' Example: R=255, G=128, B=0 gives 60*128/255, about 30.1 degrees. The / operator
                ' divides in floating point, so the fraction is kept.
                Hue = (60 * (G - B)) / (maxH - minH) + 0 '色相計算
            Else
                Hue = 0
            End If
        ElseIf (G >= R) AndAlso (G >= B) Then
            'G値が最大
            maxH = G
            minH = Math.Min(B, R) 'BとRの小さい方が最小
            If (maxH - minH) > 0 Then
                Hue = (60 * (B - R)) / (maxH - minH) + 120 '色相計算
            Else
                Hue = 120
            End If
        ElseIf (B >= G) AndAlso (B >= R) Then
            'B値が最大
            maxH = B
            minH = Math.Min(G, R) 'GとRの小さい方が最小
            If (maxH - minH) > 0 Then
                Hue = (60 * (R - G)) / (maxH - minH) + 240 '色相計算
            Else
                Hue = 240
            End If
        End If
        ' A negative shift in the red sector wraps round: R=255, G=0, B=128 gives about -30.1,
        ' which is stored as 329.9.
        If Hue < 0 Then
            Hue += 360
        End If
        '-----------RGB->HSVならここまで(彩度・明度　計算）
        If maxH > 0 Then
            ' Saturation is the channel spread relative to the maximum, e.g. max 255 and min 0
            ' give 1. Black (max 0) would divide by zero, so it gets 0 instead.
            Saturation = (maxH - minH) / maxH
        Else
            Saturation = 0
        End If
        ' Value is the largest channel scaled to 0 to 1, e.g. 128 gives about 0.502.
        Value = maxH / 255.0

        Return {Hue, Saturation, Value}

    End Function

    ''' <summary>
    ''' Inverse of GetHSV_FromRGB: H is in degrees, S and V are in 0 to 1, and A is passed straight
    ''' through as alpha. The hue wheel is split into six 60-degree sectors. In each sector one
    ''' channel is at full V, one is at the minimum V*(1-S), and one ramps between them by the
    ''' fraction f of the way through the sector. S or V outside 0 to 1 give channel values outside
    ''' 0 to 255, which Color.FromArgb rejects with an exception.
    ''' </summary>
    Public Function GetRGB_FromHSV(H As Single, S As Single, V As Single, A As Integer) As Color

        Dim R As Single
        Dim G As Single
        Dim B As Single

        ' Zero saturation is gray: all channels equal V*255, and each is rounded from Single to
        ' Integer when passed to Color.FromArgb.
        If S = 0 Then
            'HSV値が彩度0の色情報の場合
            R = V * 255
            G = V * 255
            B = V * 255
        Else
            ' Hi is the sector number (0 to 5) and f is the position within it, e.g. H=30 gives
            ' Hi=0 and f=0.5. f is taken against Hi after Mod, so it stays in 0 to 1 only for H
            ' from 0 to under 360.
            Dim Hi As Integer = Math.Floor(H / 60) Mod 6
            Dim f As Double = H / 60 - Hi
            ' VV is the minimum channel and V3 the maximum. V1 falls from V3 toward VV as f rises,
            ' and V2 climbs from VV toward V3. Math.Floor truncates each to an integer.
            Dim VV As Integer = Math.Floor(V * (1 - S) * 255)
            Dim V1 As Integer = Math.Floor(V * (1 - f * S) * 255)
            Dim V2 As Integer = Math.Floor(V * (1 - (1 - f) * S) * 255)
            Dim V3 As Integer = Math.Floor(V * 255)
            ' Tracing H=30, S=1, V=1: VV=0, V1=V2=floor(0.5*255)=127 and V3=255, so case 0 gives
            ' (255, 127, 0).
            Select Case Hi
                Case 0
                    R = V3
                    G = V2
                    B = VV
                Case 1
                    R = V1
                    G = V3
                    B = VV
                Case 2
                    R = VV
                    G = V3
                    B = V2
                Case 3
                    R = VV
                    G = V1
                    B = V3
                Case 4
                    R = V2
                    G = VV
                    B = V3
                ' Hi=5 covers 300 to under 360. For example H=330 with S=V=1 puts red at full,
                ' green at the minimum and blue at V1, giving (255, 0, 127).
                Case Else
                    R = V3
                    G = VV
                    B = V1
            End Select
        End If

        Return Color.FromArgb(A, R, G, B)

    End Function

    ''' <summary>
    ''' Builds a colour from hue in degrees, lightness and saturation in 0 to 1, and alpha A. tmp2
    ''' is the highest channel level and tmp1 the lowest, placed symmetrically around L. Each
    ''' channel samples the same trapezoid profile at its own hue offset: red at H+120, green at H
    ''' and blue at H-120. For H=0, L=0.5, S=1, tmp2=1 and tmp1=0. Red samples 120 (plateau, 1),
    ''' green samples 0 (start of the ramp, 0) and blue samples 240 (floor, 0), giving (255, 0, 0).
    ''' </summary>
    Public Function GetRGB_FromHLS(H As Single, L As Single, S As Single, A As Integer) As Color
        Dim R As Single
        Dim G As Single
        Dim B As Single
        Dim init_R As Single
        Dim init_G As Single
        Dim init_B As Single
        Dim tmp1 As Single
        Dim tmp2 As Single
        ' Above half lightness the upper level is pulled toward 1 instead of past it, e.g. L=0.75
        ' and S=1 give tmp2=1 and tmp1=0.5.
        If L <= 0.5 Then
            tmp2 = L * (1.0F + S)
        Else
            tmp2 = L * (1.0F - S) + S
        End If

        tmp1 = 2.0F * L - tmp2

        ' With no saturation the levels are not needed: the result is gray at L*255 and returns
        ' before any hue sampling.
        If S = 0 Then
            'HSV値が彩度0の色情報の場合
            R = L * 255
            G = L * 255
            B = L * 255
            Return Color.FromArgb(A, R, G, B)
        End If

        init_R = H + 120
        ' The red offset wraps back into 0 to under 360 so that one of the four ranges below
        ' matches; this assumes H itself is already in 0 to under 360.
        If init_R >= 360 Then init_R = init_R - 360
        ' The profile rises from tmp1 to tmp2 over 0 to 60, stays at tmp2 from 60 to 180, falls
        ' back over 180 to 240, and stays at tmp1 from 240 to 360.
        If 0 <= init_R AndAlso init_R < 60 Then
            R = tmp1 + (tmp2 - tmp1) * init_R / 60
        ElseIf 60 <= init_R AndAlso init_R < 180 Then
            R = tmp2
        ElseIf 180 <= init_R AndAlso init_R < 240 Then
            R = tmp1 + (tmp2 - tmp1) * (240 - init_R) / 60
        ElseIf 240 <= init_R AndAlso init_R < 360 Then
            R = tmp1
        End If

        ' Green uses H directly with no wrap, so H is expected in 0 to under 360.
        init_G = H
        If 0 <= init_G AndAlso init_G < 60 Then
            G = tmp1 + (tmp2 - tmp1) * init_G / 60
        ElseIf 60 <= init_G AndAlso init_G < 180 Then
            G = tmp2
        ElseIf 180 <= init_G AndAlso init_G < 240 Then
            G = tmp1 + (tmp2 - tmp1) * (240 - init_G) / 60
        ElseIf 240 <= init_G AndAlso init_G < 360 Then
            G = tmp1
        End If

        init_B = H - 120
        ' The blue offset wraps negatives back up, e.g. H=60 gives 300, which is on the tmp1
        ' floor.
        If init_B < 0 Then init_B += 360
        If 0 <= init_B AndAlso init_B < 60 Then
            B = tmp1 + (tmp2 - tmp1) * init_B / 60
        ElseIf 60 <= init_B AndAlso init_B < 180 Then
            B = tmp2
        ElseIf 180 <= init_B AndAlso init_B < 240 Then
            B = tmp1 + (tmp2 - tmp1) * (240 - init_B) / 60
        ElseIf 240 <= init_B AndAlso init_B < 360 Then
            B = tmp1
        End If

        ' Levels in 0 to 1 become 0 to 255. CInt rounds half to even, e.g. 0.5*255=127.5 becomes
        ' 128.
        Return Color.FromArgb(A, CInt(R * 255), CInt(G * 255), CInt(B * 255))

    End Function

    ''' <summary>
    ''' HSV表色系で中間色を求める
    ''' </summary>
    ''' <param name="StartColor">スタートカラー</param>
    ''' <param name="EndColor">エンドカラー</param>
    ''' <param name="ColorRate">中間色の比率（0〜1）</param>
    ''' <returns>中間色</returns>
    Public Function GetGradationColor_HSV(StartColor As Color, EndColor As Color, ColorRate As Single) As Color

        ' Both endpoints are converted to HSV and each component is interpolated linearly. Hue
        ' moves along the number line, not the shorter way round the wheel, so a start hue of 350
        ' and an end hue of 10 at rate 0.5 give 180.
        Dim ST_HSV() As Single = GetHSV_FromRGB(StartColor.R, StartColor.G, StartColor.B)
        Dim ED_HSV() As Single = GetHSV_FromRGB(EndColor.R, EndColor.G, EndColor.B)

        Dim H As Single = ST_HSV(0) + ((ED_HSV(0) - ST_HSV(0)) * ColorRate)
        Dim S As Single = ST_HSV(1) + ((ED_HSV(1) - ST_HSV(1)) * ColorRate)
        Dim V As Single = ST_HSV(2) + ((ED_HSV(2) - ST_HSV(2)) * ColorRate)

        ' Alpha is fixed at 255, so the inputs' alpha is not carried over.
        Return GetRGB_FromHSV(H, S, V, 255)

    End Function

    ''' <summary>
    ''' RGB表色系で中間色を求める
    ''' </summary>
    ''' <param name="StartColor">スタートカラー</param>
    ''' <param name="EndColor">エンドカラー</param>
    ''' <param name="ColorRate">中間色の比率（0〜1）</param>
    ''' <returns>中間色</returns>
    Public Function GetGradationColor_RGB(StartColor As Color, EndColor As Color, ColorRate As Single) As Color

        ' The channel differences are signed Integers, so fading downward, e.g. from 200 to 50,
        ' gives a negative step.
        Dim D_R As Integer = EndColor.R - StartColor.R
        Dim D_G As Integer = EndColor.G - StartColor.G
        Dim D_B As Integer = EndColor.B - StartColor.B

        ' A Byte plus a Single product yields a Single, which is rounded when stored in the
        ' Integer. Start 0, end 255 and rate 0.5 give 127.5, which rounds to 128. A ColorRate
        ' outside 0 to 1 can push a channel past 0 to 255, and then Color.FromArgb throws.
        Dim R As Integer = StartColor.R + (D_R * ColorRate)
        Dim G As Integer = StartColor.G + (D_G * ColorRate)
        Dim B As Integer = StartColor.B + (D_B * ColorRate)

        ' The three-argument FromArgb makes the result fully opaque whatever the inputs' alpha
        ' was.
        Return Color.FromArgb(R, G, B)

    End Function

    ''' <summary>
    ''' Gives item Index of DataCount a colour whose hue is spread evenly across hMin to hMax, and
    ''' whose saturation and value are random steps within their ranges. The hue range is cut into
    ''' hIndexCnt bands. Consecutive indexes jump from band to band, and each later pass through the
    ''' bands shifts the hue within its band by a fraction of the band width.
    ''' </summary>
    Public Function GetIndexRandomColor(DataCount As Integer, Index As Integer,
                                        hMin As Integer, sMin As Single, vMin As Single,
                                        hMax As Integer, sMax As Single, vMax As Single,
                                        hIndexCnt As Integer, sIndexCnt As Integer, vIndexCnt As Integer) As Color

        ' hIndexCnt must be non-zero. Example: DataCount 10 and hIndexCnt 4 give 2 by integer
        ' division, and the remainder 2 adds one, giving 3.
        Dim hPerCnt As Integer = DataCount \ hIndexCnt
        If DataCount Mod hIndexCnt > 0 Then hPerCnt += 1

        Dim hMinMax As Integer = hMax - hMin
        Dim sMinMax As Single = sMax - sMin
        Dim vMinMax As Single = vMax - vMin

        ' Index Mod hIndexCnt picks the band and Int(Index / hIndexCnt) picks the pass. With hMin
        ' 0, hMax 360, hIndexCnt 4 and hPerCnt 3, each band is 90 wide, and Index 5 gets 1*90 +
        ' 90/3*1 = 120. The Double result is rounded when stored in the Integer.
        Dim hRate As Integer = (Index Mod hIndexCnt) * (hMinMax / hIndexCnt) + (hMinMax / hIndexCnt) / hPerCnt * Int(Index / hIndexCnt)

        ' Math.Abs keeps the random number non-negative, so Mod below yields a step from 0 to the
        ' step count minus 1.
        Dim r_s_Rate As Integer = Math.Abs(GetRandomValue())
        Dim r_v_Rate As Integer = Math.Abs(GetRandomValue())

        ' Mod 360 wraps a hue that runs past a full turn, e.g. hMin 300 plus 120 gives 60.
        Dim h As Single = (hMin + hRate) Mod 360
        ' Saturation and value land on one of sIndexCnt or vIndexCnt evenly spaced steps starting
        ' at the minimum, so the maximum itself is never reached. For example sMin 0.4, sMax 0.8
        ' and 4 steps give 0.4, 0.5, 0.6 or 0.7. The step counts must be non-zero, because Integer
        ' Mod by zero throws.
        Dim s As Single = sMin + ((r_s_Rate Mod sIndexCnt) / sIndexCnt) * sMinMax
        Dim v As Single = vMin + ((r_v_Rate Mod vIndexCnt) / vIndexCnt) * vMinMax

        Dim clr As Color = GetRGB_FromHSV(h, s, v, 255)

        Dim r As Integer = clr.R
        Dim g As Integer = clr.G
        Dim b As Integer = clr.B

        ' Pure white is replaced by mid gray (128, 128, 128), so the function never returns white;
        ' every other colour comes back opaque as computed.
        If r = 255 AndAlso g = 255 AndAlso b = 255 Then
            r = 128
            g = 128
            b = 128
        End If

        Return Color.FromArgb(r, g, b)
    End Function

    ''' <summary>
    ''' Sets the diagonal to 1, which gives a matrix that leaves every colour unchanged when
    ''' applied.
    ''' </summary>
    Public Function GetInitializeColorMatrix() As ColorMatrix

        Dim cMatrix As New ColorMatrix
        cMatrix.Matrix00 = 1.0F
        cMatrix.Matrix11 = 1.0F
        cMatrix.Matrix22 = 1.0F
        cMatrix.Matrix33 = 1.0F
        cMatrix.Matrix44 = 1.0F
        Return cMatrix

    End Function

    ''' <summary>
    ''' Diagonal scaling: m00, m11 and m22 multiply red, green and blue, m33 multiplies alpha, and
    ''' m44 is the homogeneous entry, normally 1. For example m33=0.5 with the rest at 1 draws an
    ''' image at half opacity.
    ''' </summary>
    Public Function GetInitializeColorMatrix(m00 As Single, m11 As Single,
                                             m22 As Single, m33 As Single,
                                             m44 As Single) As ColorMatrix

        Dim cMatrix As New ColorMatrix
        cMatrix.Matrix00 = m00
        cMatrix.Matrix11 = m11
        cMatrix.Matrix22 = m22
        cMatrix.Matrix33 = m33
        cMatrix.Matrix44 = m44
        Return cMatrix

    End Function

    ''' <summary>
    ''' Writes Opacity into the alpha scale of the caller's own matrix before building the
    ''' ImageAttributes, so the caller's matrix keeps the new value afterwards. 0 is fully
    ''' transparent and 1 leaves alpha as it is.
    ''' </summary>
    Public Function GetImageAttributes_Opacity(ByRef cm As ColorMatrix, Opacity As Single) As ImageAttributes
        cm.Matrix33 = Opacity
        Return GetImageAttributes_Opacity(cm)
    End Function

    ''' <summary>
    ''' Wraps the matrix in a new ImageAttributes for use with DrawImage; the caller must dispose
    ''' it.
    ''' </summary>
    Public Function GetImageAttributes_Opacity(ByRef cm As ColorMatrix) As ImageAttributes
        'ImageAttributesオブジェクトの作成
        Dim ia As New ImageAttributes
        'ColorMatrixを設定する
        ia.SetColorMatrix(cm)
        Return ia
    End Function

    ''' <summary>
    ''' 印字するデータサイズ取得（つまり印字サイズなのだが、Clip設定などで制約を受けてしまったり、改行コードを吸ってしまったりと用途が限定されている）
    ''' </summary>
    ''' <param name="gr">描画先のオブジェクト</param>
    ''' <param name="text">印字する文字列</param>
    ''' <param name="fnt">フォント</param>
    ''' <param name="rc">印字にかかわらないが、この大きさに収まるように改行されているかどうかで戻り値が異なるので必要</param>
    ''' <param name="fmt">文字列書式</param>
    ''' <param name="IsNoClip">引っ掛けてしまう要因の一つであるクリッピングを無くすか否か</param>
    Public Function GetDrawStringBound(gr As Graphics, text As String, fnt As Font,
                                       rc As RectangleF, fmt As StringFormat, IsNoClip As Boolean) As RectangleF

        ' Assigning FormatFlags replaces any flags already on fmt instead of adding NoClip to
        ' them, and the change stays on the caller's StringFormat.
        If IsNoClip = True Then fmt.FormatFlags = StringFormatFlags.NoClip

        ' A single range covers the whole string, so MeasureCharacterRanges returns one region and
        ' rgs(0) is its bounding box.
        Dim ranges(0) As CharacterRange
        ranges(0).First = 0
        ranges(0).Length = text.Length

        ' The range is also stored in fmt, so later measurements with the same StringFormat use it
        ' until it is replaced.
        fmt.SetMeasurableCharacterRanges(ranges)

        Dim rgs() As [Region] = gr.MeasureCharacterRanges(text, fnt, rc, fmt)
        ' GetBounds reports the region in gr's current coordinates, so any transform set on gr
        ' changes the result.
        Return rgs(0).GetBounds(gr)

    End Function

    ''' <summary>
    ''' マルチTIFFを解凍してTIFFファイルにして各ページファイルパスを配列返す
    ''' </summary>
    ''' <param name="fileName">対象のマルチTIFFファイル名</param>
    ''' <param name="ExtractDirectoryPath">TIFFファイル解凍して生成するディレクトリパス</param>
    ''' <returns>生成されたファイルパス配列(背景描画を考えてページ１から2枚目の順にしてある)</returns>
    Public Function ExtractMultiTiffImageToFile(fileName As String, ExtractDirectoryPath As String) As String()

        ' The stream stays open across the loop because the decoder, with the default cache
        ' option, may read frame data from it on demand. It is closed only after the last page is
        ' saved.
        Dim tiffStream As New System.IO.FileStream(fileName,
                                         IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
        Dim decoder As System.Windows.Media.Imaging.BitmapDecoder =
            System.Windows.Media.Imaging.BitmapDecoder.Create(
                tiffStream,
                System.Windows.Media.Imaging.BitmapCreateOptions.PreservePixelFormat,
                System.Windows.Media.Imaging.BitmapCacheOption.Default)

        Dim frameCount As Integer = decoder.Frames.Count

        ' One path per frame; a file with zero frames gives an empty array and writes no files.
        Dim ExtractPathArray(frameCount - 1) As String

        If IO.Directory.Exists(ExtractDirectoryPath) = False Then
            IO.Directory.CreateDirectory(ExtractDirectoryPath)
        End If

        For cnt As Integer = 0 To frameCount - 1
            '分離された各ページのパスを会得する
            ExtractPathArray(cnt) = System.IO.Path.Combine(ExtractDirectoryPath, Format(cnt, "00000000") & ".tiff")
            Dim ExtractBmp As Bitmap = ConvertBitmapFrameToImage(decoder.Frames.Item(cnt))
            ' Each converted page is written and disposed at once, so only one page's bitmap is
            ' held at a time.
            ExtractBmp.Save(ExtractPathArray(cnt))
            ExtractBmp.Dispose()
        Next
        tiffStream.Close()

        Return ExtractPathArray

    End Function

    ''' <summary>
    ''' Decodes every frame of a multi-page file into separate in-memory Bitmaps, kept in frame
    ''' order. Each result is built from a re-encoded copy of its frame. The caller owns the
    ''' returned bitmaps and must dispose them.
    ''' </summary>
    Public Function ExtractImagesFromMultipageImage(ByVal fileName As String) As Bitmap()

        Dim fs As New System.IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        Try
            Dim decoder As System.Windows.Media.Imaging.BitmapDecoder = System.Windows.Media.Imaging.BitmapDecoder.Create(fs,
                                        System.Windows.Media.Imaging.BitmapCreateOptions.PreservePixelFormat,
                                        System.Windows.Media.Imaging.BitmapCacheOption.Default)
            Dim frameCount As Integer = decoder.Frames.Count

            Dim bmps(frameCount - 1) As Bitmap '抽出したBitmapを格納するための配列
            Dim cnt As Integer
            For cnt = 0 To frameCount - 1
                Dim bf As System.Windows.Media.Imaging.BitmapFrame = decoder.Frames.Item(cnt)
                bmps(cnt) = ConvertBitmapFrameToImage(bf)
            Next

            Return bmps
        Finally
            ' The stream is closed after every frame has been converted, or when decoding fails.
            fs.Close()
        End Try
    End Function

    ''' <summary>
    ''' Bridges WPF imaging to GDI+: the frame is encoded as BMP into memory and read back with
    ''' Image.FromStream. GDI+ uses the source stream for the life of an image loaded from it, so
    ''' the image is cloned first. Only then are the original image and the stream released, and the
    ''' clone is returned.
    ''' </summary>
    Private Function ConvertBitmapFrameToImage(bmpFrame As System.Windows.Media.Imaging.BitmapFrame) As Bitmap
        'BitmapFrameをBMP形式でエンコードする
        Dim encoder As New System.Windows.Media.Imaging.BmpBitmapEncoder()
        encoder.Frames.Add(bmpFrame)

        'MemoryStreamを作成し、エンコードしたBMPを書き込む
        Dim ms As New System.IO.MemoryStream()
        encoder.Save(ms)

        '書き込んだBMPをImageに変換
        Dim srcImg As Image = Image.FromStream(ms)
        Dim bmp As Bitmap = DirectCast(srcImg.Clone(), Bitmap)
        srcImg.Dispose()

        ms.Close()

        Return bmp
    End Function
    ''' <summary>
    ''' Splits a multi-frame file using GDI+ alone. The first frame dimension listed is used, each
    ''' frame is made active in turn, and a clone is stored while that frame is active.
    ''' Image.FromFile keeps the file open until img is disposed at the end.
    ''' </summary>
    Public Function ExtractMultiImageToBitmap(Filepath As String) As Bitmap()

        Dim img As Image = Image.FromFile(Filepath)
        Dim dimension As System.Drawing.Imaging.FrameDimension = New System.Drawing.Imaging.FrameDimension(img.FrameDimensionsList(0))
        Dim frameCount As Integer = img.GetFrameCount(dimension)
        Dim bmps(frameCount - 1) As Bitmap

        For i As Integer = 0 To frameCount - 1
            img.SelectActiveFrame(dimension, i)
            bmps(i) = DirectCast(img.Clone(), Bitmap)
        Next i
        img.Dispose()

        Return bmps

    End Function

    Public Sub CreateMultiTiff(ByVal savePath As String,
        ByVal imageFiles As String())
        '圧縮設定に「圧縮なし」を指定
        CreateMultiTiff(savePath, imageFiles,
            System.Windows.Media.Imaging.TiffCompressOption.None)
    End Sub

    ''' <summary>
    ''' Joins image files into one multi-page TIFF, with one page per file in array order. Paths may
    ''' be relative or absolute, since the Uri is created with RelativeOrAbsolute. FileMode.Create
    ''' overwrites an existing savePath, and FileShare.None blocks other access to it while
    ''' encoding.
    ''' </summary>
    Public Sub CreateMultiTiff(ByVal savePath As String,
        ByVal imageFiles As String(),
        ByVal compressOption As System.Windows.Media.Imaging.TiffCompressOption)
        'エンコーダの作成
        Dim encoder As _
            New System.Windows.Media.Imaging.TiffBitmapEncoder()
        '圧縮設定
        encoder.Compression = compressOption

        '画像ファイルを開いてBitmapFrameを作成し、エンコーダに追加する
        For Each f As String In imageFiles
            Dim bmp As System.Windows.Media.Imaging.BitmapFrame =
                System.Windows.Media.Imaging.BitmapFrame.Create(
                    New System.Uri(f, System.UriKind.RelativeOrAbsolute))
            encoder.Frames.Add(bmp)
        Next

        'ファイルに保存する
        Dim outStream As New System.IO.FileStream(
            savePath, System.IO.FileMode.Create,
            System.IO.FileAccess.Write,
            System.IO.FileShare.None)
        ' Try/Finally closes the output file even when encoding throws, so no handle on savePath
        ' is left open.
        Try
            encoder.Save(outStream)
        Finally
            outStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Bitmapインスタンスをロックを掛けずに生成する
    ''' </summary>
    ''' <returns>Bitmapインスタンス</returns>
    Public Function CreateBitmap(FilePath As String) As Bitmap

        ' The whole file is copied into memory and the Bitmap is built from that copy, so the file
        ' can be closed straight away. ms is left open, because GDI+ may read from the source
        ' stream for the life of the image.
        Dim fs As New System.IO.FileStream(FilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Dim ms As New System.IO.MemoryStream()
        fs.CopyTo(ms)
        ' CopyTo leaves the position at the end, so the stream is rewound here; otherwise the
        ' Bitmap constructor would find no data.
        ms.Position = 0
        Dim bmp As New Bitmap(ms)
        'Bitmapのロックを防ぐには毎回Closeする
        fs.Close()
        Return bmp

    End Function

    ''' <summary>
    ''' Colorインスタンスより１６進数8桁の色コードを求める
    ''' </summary>
    ''' <param name="clr">Colorインスタンス（16進数への変換対象色情報)</param>
    ''' <returns>16進数のColorCODE文字列</returns>
    Public Function GetHexColor_fromColor(clr As Color) As String
        ' ToArgb packs alpha, red, green and blue into one Integer, and X8 formats it as eight
        ' upper-case hex digits, so opaque red gives #FFFF0000. Opaque colours are negative
        ' Integers, but X formatting prints their bit pattern, not a minus sign.
        Dim cd As Integer = clr.ToArgb
        Dim cdh As String = cd.ToString("X8")  '8けたの16進数に変換("X8"部分)
        Dim cdHex As String = "#" & cdh
        Return cdHex
    End Function

    ''' <summary>
    ''' １６進数で表記された色コードよりColorインスタンスを求める
    ''' </summary>
    ''' <param name="hexColor">16進数で表記されたカラーコード</param>
    ''' <returns>Colorインスタンス</returns>
    Public Function GetColor_fromHexColor(hexColor As String) As Color
        ' ColorTranslator.FromHtml accepts #RRGGBB codes and HTML colour names.
        Return ColorTranslator.FromHtml(hexColor)
    End Function

    ''' <summary>
    ''' スクリーン上に表示されている色を取得する。
    '''　（参考)透過色については実際に表示される色とは異なる
    ''' </summary>
    ''' <param name="p">色を取得する座標。</param>
    ''' <returns>取得した色。</returns>
    Public Function GetPixelColor(p As Point) As Color
        ' Only r.Size (1x1) is used, to copy the single screen pixel at p into the origin of the
        ' bitmap.
        Dim r As New Rectangle(p.X, p.Y, 1, 1)
        '1x1ピクセルのImageオブジェクトの作成
        Using img As New Bitmap(1, 1, Imaging.PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(img)
                Try
                    '画像から色を取得する
                    'CopyFromScreen()の範囲がスクリーン外にはみ出ていると、取得した色が黒くなる
                    g.CopyFromScreen(p.X, p.Y, 0, 0, r.Size, CopyPixelOperation.SourceCopy)
                Catch ex As Exception
                    ' Any capture error is swallowed here, so GetPixel below reads the bitmap as
                    ' it was created instead of a screen colour.
                    Exit Try
                End Try
            End Using
            ' The Graphics has already been disposed at this point, and GetPixel reads the one
            ' pixel before the bitmap is disposed on leaving the Using block.
            Return img.GetPixel(0, 0)
        End Using
    End Function

End Module

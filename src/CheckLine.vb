''' <summary>
''' Provides 2D geometry helpers for single-precision or double coordinates: distance from a point
''' to a line, segment crossing with its intersection point, where a moving point meets a segment,
''' side-of-line sign tests, point-in-polygon tests, the circle through three points, turn
''' direction, and point-on-segment. The three polygon tests cast a horizontal ray from the checked
''' point and count crossings, and an odd count means inside. CheckInPolygon(PointF) uses
''' IsClossLineSegments and GetJugde_WhichSide. CheckInPolygon_Old and the DataTable overload use
''' GetCrossPoint and GetJugde_PointAndLine. No state is shared between calls.
''' </summary>
Public Module CheckLine

    ''' <summary>
    ''' Returns the perpendicular distance from C to the infinite line through A and B, but only
    ''' when C lies strictly inside the bounding box of A and B widened by Range on every side;
    ''' otherwise it returns -1.
    ''' </summary>
    Public Function CheckOnLine(AX As Single, AY As Single, BX As Single, BY As Single, CX As Single, CY As Single, Range As Single) As Single
        'Aからのびる半直線の範囲内にCYがあるか
        '半直線の範囲内にある場合、直線AB上とみます

        Dim blnAX As Boolean
        ' blnAX becomes True when CX falls outside the X span of A and B widened by Range; the
        ' equal and ascending branches run the same test, and the descending branch swaps the
        ' ends. The bounds are strict, so CX exactly at AX - Range counts as outside.
        If AX = BX Then
            If AX - Range < CX AndAlso CX < BX + Range Then
                blnAX = False
            Else
                blnAX = True
            End If
        ElseIf AX < BX Then
            If AX - Range < CX AndAlso CX < BX + Range Then
                blnAX = False
            Else
                blnAX = True
            End If
        Else
            If BX - Range < CX AndAlso CX < AX + Range Then
                blnAX = False
            Else
                blnAX = True
            End If
        End If

        Dim blnAY As Boolean
        ' Same strict widened-span test as for X, applied to the Y coordinates.
        If AY = BY Then
            If AY - Range < CY AndAlso CY < BY + Range Then
                blnAY = False
            Else
                blnAY = True
            End If
        ElseIf AY < BY Then
            If AY - Range < CY AndAlso CY < BY + Range Then
                blnAY = False
            Else
                blnAY = True
            End If
        Else
            If BY - Range < CY AndAlso CY < AY + Range Then
                blnAY = False
            Else
                blnAY = True
            End If
        End If

        ' C is near the segment on both axes, so the distance is measured; vertical and horizontal
        ' lines are handled apart because the slope form below would divide by zero for a vertical
        ' line.
        If blnAX = False AndAlso blnAY = False Then
            '点Ｃと直線ＡＢの距離（点と直線の距離）
            '直線の式 ax + by + c = 0
            '点と直線の距離は |a*x + b*y + c|/√(a^2 + b^2)
            'ただし、垂直、水平の場合もあるので、その点は注意

            Dim A As Double
            Dim B As Double
            Dim C As Double
            Dim D As Double
            Dim L As Double
            ' Vertical line: the distance is just the X gap, for example A=(3,0), B=(3,5), C=(1,2)
            ' gives 2.
            If AX - BX = 0 Then
                A = 0
                L = Math.Abs(CX - AX)
            ElseIf AY - BY = 0 Then
                ' Horizontal line: the distance is the Y gap.
                A = 0
                L = Math.Abs(CY - AY)
            Else
                ' The line is written as slope*x - y + D = 0. For A=(0,0), B=(2,2), C=(2,0): slope
                ' 1, D 0, L = |2 - 0 + 0| / sqrt(1 + 1) ≈ 1.414.
                A = (AY - BY) / (AX - BX)
                B = A
                C = -1
                D = -A * AX + AY
                L = Math.Abs(B * CX + C * CY + D) / Math.Sqrt(Math.Pow(B, 2) + Math.Pow(C, 2))
            End If
            CheckOnLine = CSng(L)
        Else
            ' -1 is the out-of-range marker, so callers can tell it apart from any real distance,
            ' which is never negative.
            CheckOnLine = -1
        End If

    End Function

    ''' <summary>
    ''' 2つの線分が交差しているかを調べる
    ''' </summary>
    ''' <param name="ax">直線1の点1のX座標</param>
    ''' <param name="ay">直線1の点1のY座標</param>
    ''' <param name="bx">直線1の点2のX座標</param>
    ''' <param name="by">直線1の点2のY座標</param>
    ''' <param name="srcX">直線2の点1のX座標</param>
    ''' <param name="srcY">直線2の点1のY座標</param>
    ''' <param name="tgtX">直線2の点2のX座標</param>
    ''' <param name="tgtY">直線2の点2のY座標</param>
    ''' <param name="resultX">交点のX座標(戻り値：True時)</param>
    ''' <param name="resultY">交点のY座標(戻り値：True時)</param>
    ''' <returns>True、2線分は交差している、False、交差していない</returns>
    ''' <remarks>
    '''---------------------------------------------------------
    ''' 【処理内容】
    ''' 2つの線分が交差しているかを調べる
    '''---------------------------------------------------------
    ''' 【履歴】
    '''   2017/05/22 初版
    '''---------------------------------------------------------
    ''' </remarks>
    Public Function IsClossLineSegments(
                                        ByVal ax As Double,
                                        ByVal ay As Double,
                                        ByVal bx As Double,
                                        ByVal by As Double,
                                        ByVal srcX As Double,
                                        ByVal srcY As Double,
                                        ByVal tgtX As Double,
                                        ByVal tgtY As Double,
                                        ByRef resultX As Double,
                                        ByRef resultY As Double) As Boolean

        ' Only strict crossings return True. Touching at an endpoint, or collinear overlap, gives
        ' a zero product, returns False and leaves resultX and resultY unchanged.
        Dim result As Boolean = False

        ' 符号付き面積が正負両方なら線分1をまたいでいる
        Dim area1 As Double = (tgtX - srcX) * (srcY - ay) + (tgtY - srcY) * (ax - srcX)
        ' area1 and area2 are cross products of segment 2's direction with the vectors to each end
        ' of segment 1; their product is negative only when those ends lie strictly on opposite
        ' sides of segment 2's line.
        Dim area2 As Double = (tgtX - srcX) * (srcY - by) + (tgtY - srcY) * (bx - srcX)
        If area1 * area2 < 0 Then
            ' 符号付き面積が正負両方なら線分2をまたいでいる

            Dim area3 As Double = (bx - ax) * (ay - srcY) + (by - ay) * (srcX - ax)
            Dim area4 As Double = (bx - ax) * (ay - tgtY) + (by - ay) * (tgtX - ax)
            If area3 * area4 < 0 Then
                ' 2線分はまたいでいる=>交差している

                ' 交点を求める(直線の交点を求める方法をそのまま利用)
                Dim a1 As Double = ay - by
                ' Each line is put in the form a*x + b*y = c, and the intersection is solved by
                ' Cramer's rule; a strict crossing guarantees the lines are not parallel, so the
                ' denominator is non-zero.
                Dim b1 As Double = bx - ax
                Dim c1 As Double = (bx - ax) * ay - (by - ay) * ax
                Dim a2 As Double = srcY - tgtY
                Dim b2 As Double = tgtX - srcX
                Dim c2 As Double = (tgtX - srcX) * srcY - (tgtY - srcY) * srcX
                ' Example: (0,0)-(2,2) against (0,2)-(2,0) gives a1=-2, b1=2, c1=0, a2=2, b2=2,
                ' c2=4, determinant -8, so the result is (1,1).
                resultX = (c1 * b2 - c2 * b1) / (a1 * b2 - a2 * b1)
                resultY = (a1 * c2 - a2 * c1) / (a1 * b2 - a2 * b1)
                result = True
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' 直線と、対象ポイントを通る指定方向の直線との交点を求める
    ''' </summary>
    ''' <param name="ax">直線の１点目のX座標</param>
    ''' <param name="ay">直線の１点目のY座標</param>
    ''' <param name="bx">直線の２点目のX座標</param>
    ''' <param name="by">直線の２点目のY座標</param>
    ''' <param name="_x">対象ポイントのX座標</param>
    ''' <param name="_y">対象ポイントのY座標</param>
    ''' <param name="spdx">対象ポイントのX軸移動距離(X軸方向移動ありの場合、もしくは移動なしは)X軸移動距離なし場合０</param>
    ''' <param name="spdy">対象ポイントのY軸移動距離(Y軸方向移動ありの場合、もしくは移動なしは)Y軸移動距離なし場合０</param>
    ''' <param name="blnIntersectionJudge">True:直線の範囲内に交点がある場合のみ復帰(範囲外の場合はデフォルト座標が返ります)
    '''                                    Fales:直線の範囲内に交点がない場合も対象ポイントを通る直線との交点を返す</param>
    ''' <param name="DefaultPointX">直線の範囲内に交点がない場合に返すポイント(X座標)</param>
    ''' <param name="DefaultPointY">直線の範囲内に交点がない場合に返すポイント(Y座標)</param>
    ''' <returns>直線上の交点座標</returns>
    ''' <remarks>
    '''---------------------------------------------------------
    ''' 【処理内容】
    ''' 直線と、対象ポイントを通る指定方向の直線との交点を求める
    ''' 
    ''' 参考：ベクトルの内積を使って円と直線の交点を求める
    '''---------------------------------------------------------
    ''' 【履歴】
    '''   2015/07/17 初版
    '''---------------------------------------------------------
    ''' </remarks>
    Public Function GetCrossPoint(
                                  ByVal ax As Double,
                                  ByVal ay As Double,
                                  ByVal bx As Double,
                                  ByVal by As Double,
                                  ByVal _x As Double,
                                  ByVal _y As Double,
                                  ByVal spdx As Double,
                                  ByVal spdy As Double,
                                  ByVal blnIntersectionJudge As Boolean,
                                  ByVal DefaultPointX As Double,
                                  ByVal DefaultPointY As Double
                                ) As PointF

        ' --( Step(1) 変数宣言 )--
        Dim _s As Double
        Dim _nx As Double
        Dim _ny As Double
        Dim _d As Double
        Dim _c As Double
        Dim blnOnLine As Boolean
        Dim _dpx As Double
        Dim vpx1 As Double
        Dim vpy1 As Double
        Dim vpx2 As Double
        Dim vpy2 As Double
        Dim _t As Double
        Dim cpx As Double
        Dim cpy As Double
        Dim _ip As PointF

        ' --( Step(2) 座標指定線分の式作成 (ax + by + c = 0) )--
        _s = bx - ax
        ' The normal of AB is (-(by-ay), bx-ax), which is perpendicular to the direction (bx-ax,
        ' by-ay).
        _nx = (by - ay) * -1                ' 法線ベクトル指定 n
        _ny = _s
        _d = Math.Sqrt(_nx * _nx + _ny * _ny)       ' 法線ベクトル指定(正規化)
        ' If A equals B, _d stays 0, the normal collapses to (0,0), and t becomes NaN below, so no
        ' on-line crossing is reported.
        If _d > 0.0# Then
            _d = 1.0# / _d
        End If
        _nx *= _d                           ' 法線ベクトル指定(正規化) n
        _ny *= _d                           ' 法線ベクトル指定(正規化) n
        ' _c makes n·A + c = 0, so n·P + c is the signed distance of any point P from the line.
        _c = -(ax * _nx + ay * _ny)        ' 直線1の方程式 n・x + c = 0

        ' --( Step(3) 交点位置 ( _x + spd * _t ) の媒介変数 _t を求める )--
        _t = -(_nx * _x + _ny * _y + _c) / (_nx * spdx + _ny * spdy)    ' 内積 ( 0除算の場合、Infinityオーバーフローが発生する )
        ' With n·spd = 0 (a move parallel to the line, or no move) the division gives Infinity or
        ' NaN rather than an error. Example: line (0,0)-(0,10), point (-5,5), move (10,0):
        ' n=(-1,0), c=0, t=0.5, so the crossing is (0,5).
        cpx = _x + spdx * _t                ' _p の x 座標
        cpy = _y + spdy * _t                ' _p の y 座標

        ' --( Step(4) 座標指定線分の範囲内かを判定 )--
        vpx1 = cpx - ax
        vpy1 = cpy - ay
        vpx2 = cpx - bx
        vpy2 = cpy - by
        ' A negative dot product of (cp-A) and (cp-B) means the two vectors point opposite ways,
        ' so cp is strictly between A and B; in the example (0,5)·(0,-5) = -25.
        _dpx = (vpx1 * vpx2 + vpy1 * vpy2)    ' vp1・vp2
        ' Both tests must pass; a NaN t or a NaN dot product fails every comparison, so it lands
        ' in the not-on-line branch.
        If _dpx < 0.0# Then
            ' vp1 と vp2 が同じ向きなら内積は正
            ' vp1 と vp2 が逆向きなら内積は負となり、交点は線分の範囲内であると判定できる
            If 0 < _t AndAlso _t <= 1 Then
                blnOnLine = True       ' 交点が線分上
            Else
                blnOnLine = False      ' 交点は線分上ではない
            End If
        Else
            blnOnLine = False          ' 交点は線分上ではない
        End If

        ' Without the judge flag the raw crossing point is returned even off the segment.
        ' Otherwise the caller's default point serves as the "no crossing" marker. PointF stores
        ' the result as Single.
        If blnOnLine OrElse Not blnIntersectionJudge Then
            ' 直線上交点あり OR 直線上交点なしでも交点戻しの場合
            _ip.X = cpx
            _ip.Y = cpy
        Else
            _ip.X = DefaultPointX
            _ip.Y = DefaultPointY
        End If

        Return _ip

    End Function


    ''' <summary>
    ''' 判定用直線前後判定
    ''' 指定ポイントが直線の始点を決めたとしたら終点より前にあるかの判定(CheckPointは直線の中央より前にあるかの判定)
    ''' CheckPoint (X1,Y1)から(X2,Y2)へ向かう直線とCheckPoint (X1,Y1)からAポイントへの直線の掛け算を行う
    ''' </summary>
    ''' <param name="X1">始点X座標</param>
    ''' <param name="Y1">始点y座標</param>
    ''' <param name="X2">終点X座標</param>
    ''' <param name="Y2">終点Y座標</param>
    ''' <param name="AX">判定ポイントX座標</param>
    ''' <param name="AY">判定ポイントY座標</param>
    ''' <param name="BX">判定ポイントX座標</param>
    ''' <param name="BY">判定ポイントY座標</param>
    ''' <returns>判定結果
    ''' 掛け算の結果正の場合：始点から見て前
    ''' 掛け算の結果負の場合：始点から見て前
    ''' 掛け算の結果0の場合：一致
    ''' </returns>
    ''' <remarks>
    '''---------------------------------------------------------
    ''' 【処理内容】
    ''' 判定用直線前後判定
    ''' 指定ポイントが直線の始点を決めたとしたら終点より前にあるかの判定(CheckPointは直線の中央より前にあるかの判定)
    ''' 
    ''' 
    '''---------------------------------------------------------
    ''' 【履歴】
    '''   2015/09/29 初版
    '''---------------------------------------------------------
    ''' </remarks>
    Public Function GetJugde_PointAndLine(ByVal X1 As Double, ByVal Y1 As Double,
                                          ByVal X2 As Double, ByVal Y2 As Double,
                                          ByVal AX As Double, ByVal AY As Double,
                                          ByVal BX As Double, ByVal BY As Double) As Double

        ' Multiplies the signed areas of A and of B against the line from (X1,Y1) to (X2,Y2). A
        ' negative result means A and B are strictly on opposite sides, a positive one the same
        ' side, and zero means at least one lies on the line.
        Dim wkAns As Double
        Dim wkAns2 As Double
        Dim res As Double

        ' The same cross-product form as GetJugde_WhichSide, applied to A and then to B.
        wkAns = (X2 - X1) * (AY - Y1) + (Y2 - Y1) * (X1 - AX)
        wkAns2 = (X2 - X1) * (BY - Y1) + (Y2 - Y1) * (X1 - BX)

        res = wkAns * wkAns2
        Return res
    End Function

    ''' <summary>
    ''' 判定用：指定した点から見たときに指定した直線のどちらにあるかの判定
    ''' 外積を使用して指定したポイントが直線のどちらにあるかを判定する関数
    ''' </summary>
    ''' <param name="X1">直線の始点X座標</param>
    ''' <param name="Y1">直線の始点Y座標</param>
    ''' <param name="X2">直線の終点X座標</param>
    ''' <param name="Y2">直線の終点Y座標</param>
    ''' <param name="CX">判定するポイントのX座標</param>
    ''' <param name="CY">判定するポイントのY座標</param>
    ''' <returns>判定結果
    ''' 外積結果が正：左にある
    ''' 外積結果が負：右にある
    ''' 外積結果が0 ：直線上にある</returns>
    ''' <remarks>
    '''---------------------------------------------------------
    ''' 【処理内容】
    ''' 判定用：指定した点から見たときに指定した直線のどちらにあるかの判定
    ''' 外積を使用して指定したポイントが直線のどちらにあるかを判定する関数
    ''' </remarks>
    Public Function GetJugde_WhichSide(
                                       ByVal X1 As Double, ByVal Y1 As Double,
                                       ByVal X2 As Double, ByVal Y2 As Double,
                                       ByVal CX As Double, ByVal CY As Double
                                     ) As Double

        ' The result equals the cross product (P2-P1)×(C-P1). For the line (0,0)-(1,0) and C=(0,1)
        ' it returns 1; for C=(0,-1) it returns -1.
        Dim BAx As Double = X2 - X1
        Dim BAy As Double = Y2 - Y1
        Dim CAy As Double = CY - Y1
        Dim CAx As Double = X1 - CX

        Return (BAx * CAy + BAy * CAx)
    End Function


    ''' <summary>
    ''' 指定したポリゴン内に指定したポイントがあるかどうかを判定します
    ''' </summary>
    ''' <param name="pt">ポリゴンを構成する座標値の配列 X=横座標,Y=縦座標</param>
    ''' <param name="CheckPoint">判定するポイントの座標 X=横座標,Y=縦座標</param>
    ''' <returns>判定を返します。True=ポリゴンの内側にある　連続する点(X,Y)が同じ場合、直前の点と同じと判定されます。複数点が同じ値はNG</returns>
    ''' <remarks>
    '''---------------------------------------------------------
    ''' 【処理内容】
    ''' 指定したポリゴン内に指定したポイントがあるかどうかを判定します
    ''' </remarks>
    Public Function CheckInPolygon(ByVal pt() As PointF,
                             ByVal CheckPoint As PointF) As Boolean

        ' Ray casting from CheckPoint toward +X. Vertices lying exactly on the ray are handled one
        ' at a time so that a crossing through a vertex, or along a horizontal edge, is counted
        ' once. All other edges are tested with a strict segment crossing.
        Dim BackTo As Boolean
        Dim Flag As Boolean
        Dim Sum As Integer
        Dim PtX As Double
        Dim PtY As Double
        Dim Pt2X As Double
        Dim Pt2Y As Double
        Dim Jugment1 As Double
        Dim Jugment2 As Double
        Dim Jugment3 As Double
        Dim Jugment4 As Double

        BackTo = False
        Flag = False

        '座標が０の場合
        If pt.Length = 0 Then
            ' An empty polygon never contains the point.
            Return BackTo
        End If

        Sum = 0
        ' PtX becomes the ray length: the largest vertex X minus CheckPoint.X, plus 10, so the ray
        ' ends 10 past the rightmost vertex.
        PtX = Double.MinValue
        For ix As Integer = 0 To pt.Length - 1
            If PtX < pt(ix).X - CheckPoint.X + 10 Then
                PtX = pt(ix).X - CheckPoint.X + 10
            End If
        Next


        Dim CheckLineX1 As Double
        Dim CheckLineY1 As Double
        Dim CheckLineX2 As Double
        Dim CheckLineY2 As Double

        ' The ray segment is fixed here; PtX is reused further down for neighbour coordinates,
        ' which is harmless because the ray end is already stored in CheckLineX2.
        CheckLineX1 = CheckPoint.X
        CheckLineY1 = CheckPoint.Y
        CheckLineX2 = CheckPoint.X + PtX
        CheckLineY2 = CheckPoint.Y

        For ix As Integer = 0 To pt.Length - 1

            ' Vertex exactly on the ray's Y at or right of the point: whether the boundary passes
            ' through depends on which sides its two neighbours lie.
            If pt(ix).Y = CheckLineY1 Then

                If pt(ix).X >= CheckLineX1 Then
                    '対象Ｘ軸が同一の場合

                    If ix = 0 Then
                        ' The neighbours wrap around, so vertex 0's previous is the last vertex
                        ' and the last vertex's next is vertex 0.
                        Pt2X = pt(pt.Length - 1).X
                        Pt2Y = pt(pt.Length - 1).Y

                        PtX = pt(ix + 1).X
                        PtY = pt(ix + 1).Y
                    ElseIf (pt.Length - 1) = ix Then
                        Pt2X = pt(ix - 1).X
                        Pt2Y = pt(ix - 1).Y

                        PtX = pt(0).X
                        PtY = pt(0).Y
                    Else
                        Pt2X = pt(ix - 1).X
                        Pt2Y = pt(ix - 1).Y

                        PtX = pt(ix + 1).X
                        PtY = pt(ix + 1).Y
                    End If

                    ' Jugment2 and Jugment3 give the side of the previous and next neighbour
                    ' relative to the ray line: positive above in math axes, negative below, zero
                    ' on the line.
                    Jugment2 = GetJugde_WhichSide(CheckLineX1, CheckLineY1, CheckLineX2, CheckLineY2, Pt2X, Pt2Y)
                    Jugment3 = GetJugde_WhichSide(CheckLineX1, CheckLineY1, CheckLineX2, CheckLineY2, PtX, PtY)
                    Dim Adjust As Double

                    Adjust = Jugment2 * Jugment3

                    ' Opposite sides means the boundary passes through the vertex, so one
                    ' crossing. Same side means it only touches, so nothing is counted. If both
                    ' neighbours are zero the vertex is inside a horizontal run and is skipped.
                    If Adjust < 0 Then

                        Sum += 1
                        Flag = False
                    ElseIf Adjust > 0 Then

                    ElseIf Adjust = 0 AndAlso (Jugment2 <> 0 OrElse Jugment3 <> 0) Then

                        ' One neighbour lies on the ray line, so this vertex opens or closes a
                        ' horizontal run. The opening vertex stores the side of its off-line
                        ' neighbour (Jugment1 or Jugment4) and sets Flag. The closing vertex
                        ' counts a crossing only if its off-line neighbour is on the opposite
                        ' side.
                        If Jugment2 = 0 Then
                            If Flag = False Then
                                Flag = True
                                Jugment1 = Jugment3
                            ElseIf Jugment4 * Jugment3 < 0 Then
                                Sum += 1
                                Flag = False
                            ElseIf Jugment4 * Jugment3 > 0 Then
                                Flag = False
                            End If
                        ElseIf Jugment3 = 0 Then
                            If Flag = False Then
                                Flag = True
                                Jugment4 = Jugment2
                            ElseIf Jugment1 * Jugment2 < 0 Then
                                Sum += 1
                                Flag = False
                            ElseIf Jugment1 * Jugment2 > 0 Then
                                Flag = False
                            End If
                        End If
                    End If
                End If
            Else
                ' Vertex off the ray line: test the edge from it to the next vertex, wrapping to
                ' vertex 0.
                If (pt.Length - 1) = ix Then
                    PtX = pt(ix).X
                    PtY = pt(ix).Y
                    Pt2X = pt(0).X
                    Pt2Y = pt(0).Y
                Else
                    PtX = pt(ix).X
                    PtY = pt(ix).Y
                    Pt2X = pt(ix + 1).X
                    Pt2Y = pt(ix + 1).Y
                End If

                ' Edges ending on the ray line are skipped; their end vertex is counted in the
                ' branch above.
                If Pt2Y <> CheckLineY1 Then
                    Dim blnInsLinePcXYB As Double = Double.MinValue
                    Dim blnInsLinePcXYC As Double = Double.MinValue

                    'Pcが直線BC上にある。座標が有効範囲内にある。
                    If IsClossLineSegments(PtX, PtY, Pt2X, Pt2Y,
                                                   CheckLineX1, CheckLineY1, CheckLineX2, CheckLineY2,
                                                       blnInsLinePcXYB, blnInsLinePcXYC) Then
                        ' IsClossLineSegments needs a strict crossing, so edges passing left of
                        ' CheckPoint or beyond the ray end are not counted.
                        Sum += 1
                    End If


                End If
            End If
        Next

        ' Example: square (0,0),(10,0),(10,10),(0,10) with point (5,5): the ray reaches (20,5),
        ' only the edge x=10 crosses, Sum=1, so the point is inside.
        If (Sum Mod 2) = 1 Then
            '奇数なら内側
            BackTo = True
        End If

        Return BackTo
    End Function
    ''' <summary>
    ''' 指定したポリゴン内に指定したポイントがあるかどうかを判定します
    ''' </summary>
    ''' <param name="pt">ポリゴンを構成する座標値の配列 X=横座標,Y=縦座標</param>
    ''' <param name="CheckPoint">判定するポイントの座標 X=横座標,Y=縦座標</param>
    ''' <returns>判定を返します。True=ポリゴンの内側にある
    ''' この関数は廃止2015/11/26
    ''' </returns>
    ''' <remarks></remarks>
    Public Function CheckInPolygon_Old(ByVal pt() As PointF,
                             ByVal CheckPoint As PointF) As Boolean

        ' Ray-casting variant that moves from CheckPoint horizontally by sum via GetCrossPoint and
        ' uses GetJugde_PointAndLine for vertices on the ray line.
        Dim BackTo As Boolean
        Dim sum As Double
        Dim CrossCount As Integer   '交差する座標の数
        Dim jj As Integer
        Dim kk As Integer

        BackTo = False
        sum = 0
        CrossCount = 0

        jj = -1
        kk = -1
        ' For a non-negative CheckPoint.X, sum ends at least as large as every vertex X and 10
        ' past one of them; for a negative one it mirrors this downward. jj and kk record the
        ' first and last index.
        For ix As Integer = 0 To pt.Length - 1
            If CheckPoint.X >= 0 Then
                If sum < pt(ix).X Then
                    sum = pt(ix).X + 10.0F
                End If
            Else
                If sum > pt(ix).X Then
                    sum = pt(ix).X - 10.0F
                End If
            End If
            If jj = -1 Then
                jj = ix
            End If
            kk = ix
        Next
        ' Both stay -1 only for an empty array.
        If jj = -1 AndAlso kk = -1 Then
            Return False
        End If

        Dim PoxEndPoint As Double

        Dim KYORI_Y As Double = 0
        Dim PCI_KonPath As PointF = Nothing

        Dim PCX1 As Double     'PCの位置(両格子の線上の座標)
        Dim PCY1 As Double     'PCの位置(両格子の線上の座標)
        Dim PCX2 As Double     'PCの位置(両格子の線上の座標)
        Dim PCY2 As Double     'PCの位置(両格子の線上の座標)

        ' The sentinel (-999999,-999999) is passed to GetCrossPoint as its default point and marks
        ' "no crossing".
        Dim dtpPCInLine As PointF = New PointF(-999999, -999999)



        ' KYORI_Y and PCI_KonPath are reset on each pass, so each vertex is judged on its own.
        For ix As Integer = jj To kk
            PoxEndPoint = sum
            KYORI_Y = 0
            PCI_KonPath = dtpPCInLine

            ' A vertex on the ray line at or right of the point counts only when its two
            ' neighbours are strictly on opposite sides of the horizontal line.
            If CheckPoint.Y = pt(ix).Y Then
                If pt(ix).X >= CheckPoint.X Then    '格子線上のY軸とPCのY軸が等しい場合で、かつPCのX軸が格子線上のX軸より小さい場合
                    If ix = 0 Then
                        PCX1 = pt(kk).X
                        PCY1 = pt(kk).Y
                        PCX2 = pt(ix + 1).X
                        PCY2 = pt(ix + 1).Y
                    ElseIf kk <> ix Then
                        PCX1 = pt(ix - 1).X
                        PCY1 = pt(ix - 1).Y
                        PCX2 = pt(ix + 1).X
                        PCY2 = pt(ix + 1).Y
                    Else
                        PCX1 = pt(ix - 1).X
                        PCY1 = pt(ix - 1).Y
                        PCX2 = pt(jj).X
                        PCY2 = pt(jj).Y
                    End If

                    If GetJugde_PointAndLine(CheckPoint.X, CheckPoint.Y, PoxEndPoint, CheckPoint.Y, PCX1, PCY1, PCX2, PCY2) < 0 Then
                        CrossCount += 1
                    End If
                    KYORI_Y += 1
                End If
            Else
                ' Otherwise the edge from this vertex to the next, wrapping to jj, is tested.
                If kk <> ix Then
                    PCX1 = pt(ix).X
                    PCY1 = pt(ix).Y
                    PCX2 = pt(ix + 1).X
                    PCY2 = pt(ix + 1).Y
                Else
                    '終端の場合は始発とつなえる
                    PCX1 = pt(ix).X
                    PCY1 = pt(ix).Y
                    PCX2 = pt(jj).X
                    PCY2 = pt(jj).Y
                End If
                ' The move is (sum, KYORI_Y), where KYORI_Y is 0, so it is horizontal. Edges
                ' ending on the ray line keep the sentinel and are not counted, and horizontal
                ' edges give a NaN or Infinity t, which GetCrossPoint treats as no crossing.
                If PCY2 <> CheckPoint.Y Then
                    PCI_KonPath = GetCrossPoint(PCX1, PCY1, PCX2, PCY2, CheckPoint.X, CheckPoint.Y, PoxEndPoint, KYORI_Y, True, dtpPCInLine.X, dtpPCInLine.Y)
                End If

                ' A crossing counts only when both coordinates differ from the sentinel.
                If PCI_KonPath.X <> dtpPCInLine.X AndAlso PCI_KonPath.Y <> dtpPCInLine.Y Then
                    CrossCount += 1 '交差到達
                End If
            End If
        Next

        If (CrossCount Mod 2) = 1 Then
            '奇数なら内側
            BackTo = True
        End If

        Return BackTo
    End Function

    ''' <summary>
    ''' 指定したポリゴン内に指定したポイントがあるかどうかを判定します
    ''' </summary>
    ''' <param name="DT">DT</param>
    ''' <param name="clmLon">経路座標,Lonの列</param>
    ''' <param name="clmLat">経路座標,Latの列</param>
    ''' <param name="CheckLon">チェックするLon座標</param>
    ''' <param name="CheckLat">チェックするLat座標</param>
    ''' <returns>判定を返します。True=ポリゴンの内側にある</returns>
    ''' <remarks></remarks>
    Public Function CheckInPolygon(ByVal DT As DataTable,
                             ByVal clmLon As String,
                             ByVal clmLat As String,
                             ByVal CheckLon As Double,
                             ByVal CheckLat As Double) As Boolean

        ' Same algorithm as CheckInPolygon_Old, with Lon as X and Lat as Y read from the DataTable
        ' rows in row order.
        Dim BackTo As Boolean
        Dim sum As Double
        Dim CrossCount As Integer   '交差する座標の数
        Dim jj As Integer
        Dim kk As Integer

        BackTo = False
        sum = 0
        CrossCount = 0
        jj = -1
        kk = -1
        ' Val reads the leading number of each cell, giving 0 when there is none. The margin
        ' beyond the extreme Lon is 1 rather than 10.
        For ix As Integer = 0 To DT.Rows.Count - 1
            If CheckLon >= 0 Then
                If sum < Val(DT.Rows(ix)(clmLon)) Then
                    sum = Val(DT.Rows(ix)(clmLon)) + 1
                End If
            Else
                If sum > Val(DT.Rows(ix)(clmLon)) Then
                    sum = Val(DT.Rows(ix)(clmLon)) - 1
                End If
            End If
            If jj = -1 Then
                jj = ix
            End If
            kk = ix
        Next
        If jj = -1 AndAlso kk = -1 Then
            Return False
        End If

        Dim PoxEndPoint As Double

        Dim KYORI_Y As Double = 0
        Dim PCI_KonPath As PointF = Nothing

        Dim PCX1 As Double     'PCの位置(両格子の線上の座標)
        Dim PCY1 As Double     'PCの位置(両格子の線上の座標)
        Dim PCX2 As Double     'PCの位置(両格子の線上の座標)
        Dim PCY2 As Double     'PCの位置(両格子の線上の座標)

        ' The crossing point comes back as a PointF, so Lon and Lat are compared at Single
        ' precision against the sentinel.
        Dim dtpPCInLine As PointF = New PointF(-999999, -999999)



        For ix As Integer = jj To kk
            PoxEndPoint = sum
            KYORI_Y = 0
            PCI_KonPath = dtpPCInLine

            ' A row on the check latitude at or east of CheckLon is judged by its neighbouring
            ' rows, wrapping around as in the PointF version.
            If Val(DT.Rows(ix)(clmLat)) = CheckLat Then
                If Val(DT.Rows(ix)(clmLon)) >= CheckLon Then    '格子線上のY軸とPCのY軸が等しい場合で、かつPCのX軸が格子線上のX軸より小さい場合

                    If ix = 0 Then
                        PCX1 = Val(DT.Rows(kk)(clmLon))
                        PCY1 = Val(DT.Rows(kk)(clmLat))
                        PCX2 = Val(DT.Rows(ix + 1)(clmLon))
                        PCY2 = Val(DT.Rows(ix + 1)(clmLat))
                    ElseIf kk <> ix Then
                        PCX1 = Val(DT.Rows(ix - 1)(clmLon))
                        PCY1 = Val(DT.Rows(ix - 1)(clmLat))
                        PCX2 = Val(DT.Rows(ix + 1)(clmLon))
                        PCY2 = Val(DT.Rows(ix + 1)(clmLat))
                    Else
                        PCX1 = Val(DT.Rows(ix - 1)(clmLon))
                        PCY1 = Val(DT.Rows(ix - 1)(clmLat))
                        PCX2 = Val(DT.Rows(jj)(clmLon))
                        PCY2 = Val(DT.Rows(jj)(clmLat))
                    End If

                    If GetJugde_PointAndLine(CheckLon, CheckLat, PoxEndPoint, CheckLat, PCX1, PCY1, PCX2, PCY2) < 0 Then
                        CrossCount += 1
                    End If
                    KYORI_Y += 1
                End If
            Else
                If kk <> ix Then
                    PCX1 = Val(DT.Rows(ix)(clmLon))
                    PCY1 = Val(DT.Rows(ix)(clmLat))
                    PCX2 = Val(DT.Rows(ix + 1)(clmLon))
                    PCY2 = Val(DT.Rows(ix + 1)(clmLat))
                Else
                    '終端の場合は始発とつなえる
                    PCX1 = Val(DT.Rows(ix)(clmLon))
                    PCY1 = Val(DT.Rows(ix)(clmLat))
                    PCX2 = Val(DT.Rows(jj)(clmLon))
                    PCY2 = Val(DT.Rows(jj)(clmLat))
                End If
                ' Skipped when the next row lies on the check latitude; PCI_KonPath then keeps the
                ' sentinel, so no crossing is counted.
                If PCY2 <> CheckLat Then
                    PCI_KonPath = GetCrossPoint(PCX1, PCY1, PCX2, PCY2, CheckLon, CheckLat, PoxEndPoint, KYORI_Y, True, dtpPCInLine.X, dtpPCInLine.Y)

                End If

                If PCI_KonPath.X <> dtpPCInLine.X AndAlso PCI_KonPath.Y <> dtpPCInLine.Y Then
                    CrossCount += 1 '交差到達
                End If
            End If
        Next

        If (CrossCount Mod 2) = 1 Then
            '奇数なら内側
            BackTo = True
        End If

        Return BackTo
    End Function

    ''' <summary>
    ''' ３点から外接円の半径を求める関数
    ''' 参考ページ側と変数名変更
    ''' </summary>
    ''' <param name="p1">３点から円の交点のうちの１点</param>
    ''' <param name="p2">３点から円の交点のうちの１点</param>
    ''' <param name="p3">３点から円の交点のうちの１点</param>
    ''' <param name="c">円の中心座標(戻り値)</param>
    ''' <returns>円の半径</returns>
    ''' <remarks></remarks>
    Public Function RadiusOfCircumscribedCircle(
                            ByVal p1 As PointF,
                            ByVal p2 As PointF,
                            ByVal p3 As PointF,
                            ByRef c As PointF
                            ) As Double

        ' The centre is solved from the two perpendicular-bisector equations 2a*x + 2b*y = f and
        ' 2d*x + 2e*y = g. Collinear points make k zero, which gives an Infinity or NaN centre.
        Dim a As Double
        Dim b As Double
        Dim d As Double
        Dim e As Double
        Dim f As Double
        Dim g As Double
        Dim k As Double

        a = p1.X - p2.X
        b = p1.Y - p2.Y
        d = p2.X - p3.X
        e = p2.Y - p3.Y
        f = Math.Pow(p1.X, 2.0) + Math.Pow(p1.Y, 2.0) - (Math.Pow(p2.X, 2.0) + Math.Pow(p2.Y, 2.0))
        g = Math.Pow(p2.X, 2.0) + Math.Pow(p2.Y, 2.0) - (Math.Pow(p3.X, 2.0) + Math.Pow(p3.Y, 2.0))

        ' Example: (0,0),(2,0),(0,2) gives a=-2, b=0, d=2, e=-2, f=-4, g=0, k=8, so the centre is
        ' (1,1) and the radius is sqrt(2). The radius is measured from p1 to the Single-rounded
        ' centre.
        k = 2 * (a * e - b * d)
        c.X = CSng((e * f - b * g) / k)
        c.Y = CSng((-d * f + a * g) / k)

        ' ・円の半径
        Return Math.Sqrt(Math.Pow(p1.X - c.X, 2.0) + Math.Pow(p1.Y - c.Y, 2.0))
    End Function

    ''' <summary>
    ''' ２つの線分の中心を元に２つの線分の回転方向を調べる
    ''' </summary>
    ''' <param name="P">線分Aの始点Point</param>
    ''' <param name="C">２つの線分の中心座標</param>
    ''' <param name="Q">線分Bの終点Point</param>
    ''' <returns>ディスプレイ座標系の場合 正なら時計回り、負なら反時計回り</returns>
    ''' <remarks></remarks>
    Public Function getDirectionOfRotation(ByVal P As PointF,
                                           ByVal C As PointF,
                                           ByVal Q As PointF) As Double

        ' Cross product (P-C)×(Q-C). Example: P=(1,0), C=(0,0), Q=(0,1) gives 1. With Y pointing
        ' down on screen, that is a clockwise turn from P to Q. Zero means P, C and Q are
        ' collinear.
        Return (P.X - C.X) * (Q.Y - C.Y) - (P.Y - C.Y) * (Q.X - C.X)

    End Function


    ''' <summary>
    ''' 指定したポイントが２点のライン上にあるかどうかの判定
    ''' </summary>
    ''' <param name="A"></param>
    ''' <param name="B"></param>
    ''' <param name="P"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PointOnLineSegment( _
                          ByVal A As PointF, _
                          ByVal B As PointF, _
                          ByVal P As PointF _
                          ) As Boolean   'On line is TRUE

        Dim fRet As Boolean = False

        ' First, an inclusive bounding-box test: P must lie within the X and Y spans of A and B,
        ' in either order.
        If ((A.X <= P.X AndAlso P.X <= B.X) OrElse _
         (B.X <= P.X AndAlso P.X <= A.X)) Then
            If ((A.Y <= P.Y AndAlso P.Y <= B.Y) OrElse _
             (B.Y <= P.Y AndAlso P.Y <= A.Y)) Then
                ' Then a collinearity test: twice the signed area of triangle A,B,P must be
                ' exactly zero. Example: A(0,0), B(4,2), P(2,1) gives -4 + 0 + 4 = 0, so the
                ' result is True. Because equality is exact, a point off the line only by Single
                ' rounding returns False.
                If P.Y * (A.X - B.X) + A.Y * (B.X - P.X) + _
                 B.Y * (P.X - A.X) = 0 Then
                    fRet = True
                End If
            End If
        End If

        Return fRet

    End Function
End Module

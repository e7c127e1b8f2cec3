' Base class for printing a page. It holds the settings a page printer needs (page size, margins,
' scale, page index and range, preview, confidential and phase) and draws shared parts such as the
' centred page number in the footer. Derived classes override Paint to draw the page body.
' PageSize, MarginSize and PageIndex must be set before Paint_Footer is called, since it reads
' them.
Option Explicit On

Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Public Class Print_Base

    ''' <summary>
    ''' Read from the main form's font when an instance is created, so that form must exist before
    ''' any Print_Base is constructed. Page numbers are drawn in this face.
    ''' </summary>
    Public fntName As String = StartUp.FrmMain.Font.Name

    ''' <summary>
    ''' Starts as True, while the other flags start at their type defaults.
    ''' </summary>
    Private _IsConfidential As Boolean = True  '秘文字フラグ
    Public Property IsConfidential() As Boolean
        Get
            Return _IsConfidential
        End Get
        Set(value As Boolean)
            _IsConfidential = value
        End Set
    End Property

    Private _IsPreview As Boolean    'プレビューフラグ
    Public Property IsPreview() As Boolean
        Get
            Return _IsPreview
        End Get
        Set(value As Boolean)
            _IsPreview = value
        End Set
    End Property

    Private _PageCount As Integer    'ページ数
    Public Property PageCount() As Integer
        Get
            Return _PageCount
        End Get
        Set(value As Integer)
            _PageCount = value
        End Set
    End Property

    Private _PageSize As Size   'ページサイズ
    Public Property PageSize() As Size
        Get
            Return _PageSize
        End Get
        Set(value As Size)
            _PageSize = value
        End Set
    End Property

    ''' <summary>
    ''' Zero-based: Paint_Footer prints PageIndex + 1.
    ''' </summary>
    Private _PageIndex As Integer '印刷する指定のページインデックス
    Public Property PageIndex() As Integer
        Get
            Return _PageIndex
        End Get
        Set(value As Integer)
            _PageIndex = value
        End Set
    End Property

    Private _PageIndex_Start As Integer '出力対象のページインデックス開始位置
    Public Property PageIndex_Start() As Integer
        Get
            Return _PageIndex_Start
        End Get
        Set(value As Integer)
            _PageIndex_Start = value
        End Set
    End Property

    Private _PageIndex_End As Integer '出力対象のページインデックス終了位置
    Public Property PageIndex_End() As Integer
        Get
            Return _PageIndex_End
        End Get
        Set(value As Integer)
            _PageIndex_End = value
        End Set
    End Property

    Private _PrintScale As Single    '印刷倍率
    Public Property PrintScale() As Single
        Get
            Return _PrintScale
        End Get
        Set(value As Single)
            _PrintScale = value
        End Set
    End Property

    Private _PrintRange As System.Drawing.Printing.PrintRange   '印刷範囲選択
    Public Property PrintRange() As System.Drawing.Printing.PrintRange
        Get
            Return _PrintRange
        End Get
        Set(value As System.Drawing.Printing.PrintRange)
            _PrintRange = value
        End Set
    End Property

    Private _PrintIndex As ArrayList      '印刷ページ配列
    Public Property PrintIndex() As ArrayList
        Get
            Return _PrintIndex
        End Get
        Set(value As ArrayList)
            _PrintIndex = value
        End Set
    End Property

    Private _MarginSize As Single     'マージンサイズ
    Public Property MarginSize() As Single
        Get
            Return _MarginSize
        End Get
        Set(value As Single)
            _MarginSize = value
        End Set
    End Property

    Private _Phase As String    '献立フェーズ(試作・提供)
    Public Property Phase() As String
        Get
            Return _Phase
        End Get
        Set(value As String)
            _Phase = value
        End Set
    End Property

    ''' <summary>
    ''' Print_MSP shifts the drawing origin by the negative of this and HardMarginY when not
    ''' previewing.
    ''' </summary>
    Private _HardMarginX As Single
    Public Property HardMarginX() As Single
        Get
            Return _HardMarginX
        End Get
        Set(value As Single)
            _HardMarginX = value
        End Set
    End Property

    Private _HardMarginY As Single
    Public Property HardMarginY() As Single
        Get
            Return _HardMarginY
        End Get
        Set(value As Single)
            _HardMarginY = value
        End Set
    End Property

    ''' <summary>
    ''' Empty in the base class. Print_MSP overrides it to draw the page chosen by PageIndex.
    ''' </summary>
    Public Overridable Sub Paint(gr As Graphics)

    End Sub

    ''' <summary>
    ''' Splits the header into MaxCellCount + 1 equal columns and 3 equal rows. A header 1120 wide
    ''' and 48 high with 55 cells gives cells of 1120/56 = 20 by 16.
    ''' </summary>
    Public Function GetPrintCellSize(HeaderRect As Rectangle, MaxCellCount As Integer) As SizeF
        Dim CellSize As New SizeF(HeaderRect.Width / (MaxCellCount + 1), HeaderRect.Height / 3)
        Return CellSize
    End Function

    ''' <summary>
    ''' ヘッダー部分
    ''' </summary>
    ''' <param name="gr">Graphicsオブジェクト</param>
    ''' <param name="ZMN_Title">帳票タイトル文字列</param>
    ''' <param name="DisplaySet">DisplaySetオブジェクト</param>
    ''' <param name="HeaderRect">ヘッダー描画領域</param>
    ''' <param name="MaxCellCount">各項目に格納されるセル数の最大値</param>
    ''' <param name="CellSize">セルサイズ</param>
    Public Sub Paint_Header(gr As Graphics,
                            ZMN_Title As String, DisplaySet As DisplaySet, HeaderRect As Rectangle,
                            MaxCellCount As Integer, CellSize As SizeF)

    End Sub

    Public Sub Paint_Footer(gr As Graphics)
        ' The footer is a full-width strip of MarginSize height at the bottom of the page. The
        ' Single MarginSize is rounded to Integer by the Rectangle constructor. For example, page
        ' height 1169 and margin 40 give a strip from y 1129 to 1169.
        Dim Rect As New Rectangle(0, PageSize.Height - MarginSize, PageSize.Width, MarginSize)
        PaintPageNo(gr, PageIndex + 1, Rect)
    End Sub

    Public Sub PaintPageNo(gr As Graphics, PageNo As Integer, Rect As Rectangle)

        Dim ft As New Font(fntName, 9, FontStyle.Regular, GraphicsUnit.Point)
        Dim sf As New StringFormat With {
            .Alignment = StringAlignment.Center,
            .LineAlignment = StringAlignment.Center
        }
        ' Draws the number centred in Rect in a 9-point regular font, e.g. "- 3 -" for PageNo 3.
        gr.DrawString("- " & PageNo & " -", ft, Brushes.Black, Rect, sf)
        ' The font and format are created on each call and disposed here, so none is held between
        ' pages.
        sf.Dispose()
        sf = Nothing
        ft.Dispose()
        ft = Nothing
    End Sub

End Class

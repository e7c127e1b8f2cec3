''' <summary>
''' A collapsible tree-node control: each item shows an expand/collapse icon, a node icon with
''' optional short text and a title, and hosts child items and content controls stacked in its
''' pnlChildren panel. AddToolItem and the AddToolContents overloads attach children through the
''' child's SetParent, which moves the child into pnlChildren and adds the child's height to this
''' item's ExpandHeight. AddToolItem also adds a context-menu entry for the child. SetContents
''' rebuilds icons and heights from the fields, and most property setters re-run it. A mouse press
''' toggles _Expand, calls SetContents, then ParentSizeChange; while collapsed, hovering shows the
''' children as a context menu instead.
''' </summary>
Public Class ucToolItem

    ''' <summary>
    ''' Width of the expand-icon box and also the indent per node level: the MaxExpandImageWidth
    ''' setter sets pnlNodeLevel.Width to Level times this value, e.g. level 2 with 32 gives 64
    ''' pixels.
    ''' </summary>
    Private _MaxExpandImageWidth As Integer = 32
    Private _MaxImageSize As New Size(32, 32)

    'Title
    Private _Title As String

    'Expand
    Private _Expand As Boolean '拡張状態
    Private _ContractImage As Image '格納状態アイコン
    ''' <summary>
    ''' Header height when collapsed; SetContents uses it both for the collapsed height and as the
    ''' part of ExpandHeight that is not child area.
    ''' </summary>
    Private _ContractHeight As Integer = 44
    Private _ExpandImage As Image '拡張状態アイコン
    ''' <summary>
    ''' Field initializers run in order, so this starts at 44. SetParent on each child adds that
    ''' child's height, and RemoveTools resets it to _ContractHeight. Two 44-pixel children give
    ''' 132.
    ''' </summary>
    Private _ExpandHeight As Integer = _ContractHeight

    Private _Image As Image 'ノードアイコン
    Private _ImageText As String
    Private _Level As Integer '現在のノードレベル
    ''' <summary>
    ''' SetContents makes pixels of this color transparent in its copies of the icons.
    ''' </summary>
    Private _TransparentColor As Color = Color.FromArgb(0, 128, 128) '透過色

    ''' <summary>
    ''' Entry created for this item in its parent's context menu by AddToolItem; its Tag points back
    ''' to this item.
    ''' </summary>
    Private _MenuItem As ToolStripMenuItem

    Private _ParentToolItem As ucToolItem 'コントロールコンテナ
    ''' <summary>
    ''' Untyped Collection holding both child ucToolItems and content controls in the order they
    ''' were added. MouseEnter counts it to decide whether to show the menu.
    ''' </summary>
    Private _ToolItems As New Collection

    Public Property Level As Integer
        Get
            Return _Level
        End Get
        Set(value As Integer)
            _Level = value
            ' Setting the level clears the indent. Level * MaxExpandImageWidth is applied only by
            ' the MaxExpandImageWidth setter, so the indent shows only if that setter runs after
            ' Level is set.
            pnlNodeLevel.Width = 0
        End Set
    End Property

    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property

    Public Property MaxExpandImageWidth As Integer
        Get
            Return _MaxExpandImageWidth
        End Get
        Set(value As Integer)
            _MaxExpandImageWidth = value
            pnlNodeLevel.Width = _Level * _MaxExpandImageWidth

        End Set
    End Property

    Public Property MaxImageSize As Size
        Get
            Return _MaxImageSize
        End Get
        Set(value As Size)
            _MaxImageSize = value
            ' Appearance setters re-run SetContents with the current state so icons and sizes
            ' refresh at once.
            SetContents(_Expand)
        End Set
    End Property

    Public Property ContractImage As Image
        Get
            Return _ContractImage
        End Get
        Set(value As Image)
            _ContractImage = value
            SetContents(_Expand)
        End Set
    End Property

    Public Property ContractHeight As Integer
        Get
            Return _ContractHeight
        End Get
        Set(value As Integer)
            ' No refresh here; the new height applies on the next SetContents call.
            _ContractHeight = value
        End Set
    End Property

    Public Property Expand As Boolean
        Get
            Return _Expand
        End Get
        Set(value As Boolean)
            _Expand = value
            SetContents(_Expand)
        End Set
    End Property

    Public Property ExpandImage As Image
        Get
            Return _ExpandImage
        End Get
        Set(value As Image)
            _ExpandImage = value
            SetContents(_Expand)
        End Set
    End Property

    Public Property ExpandHeight As Integer
        Get
            Return _ExpandHeight
        End Get
        Set(value As Integer)
            ' SetParent on a child grows this value through this setter with +=, without
            ' refreshing the layout.
            _ExpandHeight = value
        End Set
    End Property

    Public Property Image As Image
        Get
            Return _Image
        End Get
        Set(value As Image)
            _Image = value
            SetContents(_Expand)
        End Set
    End Property

    Public Property ImageText As String
        Get
            Return _ImageText
        End Get
        Set(value As String)
            _ImageText = value
            SetContents(_Expand)
        End Set
    End Property

    Public Property TransparentColor As Color
        Get
            Return _TransparentColor
        End Get
        Set(value As Color)
            _TransparentColor = value
            SetContents(_Expand)
        End Set
    End Property

    'メニューコントロール
    Public Property MenuItem As ToolStripMenuItem
        Get
            Return _MenuItem
        End Get
        Set(value As ToolStripMenuItem)
            _MenuItem = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows hides any inherited member of the same name. These events forward mouse actions from
    ''' the inner controls to the owner of this item.
    ''' </summary>
    Public Shadows Event IconMouseDown(sender As Object, e As MouseEventArgs)
    Public Shadows Event IconMouseMove(sender As Object, e As MouseEventArgs)
    Public Shadows Event IconMouseUp(sender As Object, e As MouseEventArgs)
    Public Shadows Event ItemClick(sender As Object, e As EventArgs)
    Public Shadows Event IconExpandMouseDown(sender As Object, e As MouseEventArgs)
    Public Shadows Event IconExpandMouseMove(sender As Object, e As MouseEventArgs)
    Public Shadows Event IconExpandMouseUp(sender As Object, e As MouseEventArgs)
    Public Shadows Event ItemMouseEnter(sender As Object, e As EventArgs)
    Public Shadows Event ItemMouseLeave(sender As Object, e As EventArgs)

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds the child's menu label first. With ImageText "A" and Title "Floor" the label is "[ A
    ''' ]    Floor". With no ImageText it is the title alone.
    ''' </summary>
    Public Sub AddToolItem(ToolItem As ucToolItem)

        'メニューコントロール生成
        Dim str As String
        If ToolItem.ImageText = "" Then
            str = ToolItem.Title
        Else
            str = "[ " & ToolItem.ImageText & " ]    " & ToolItem.Title
        End If
        ToolItem.MenuItem = New ToolStripMenuItem(str, ToolItem.Image)
        ' MenuItem_Click reads this Tag to find which child was picked.
        ToolItem.MenuItem.Tag = ToolItem
        ContextMenuStrip1.Items.Add(ToolItem.MenuItem)
        AddHandler ToolItem.MenuItem.Click, AddressOf MenuItem_Click

        ' The child's current Height is what SetParent adds to ExpandHeight, so the child should
        ' already be sized when it is added.
        ToolItem.Level = Level + 1
        ToolItem.SetParent(Me)
        ToolItem.ForeColor = Color.Black
        ToolItem.BackColor = Color.FromArgb(228, 228, 228)
        ToolItem.Dock = DockStyle.Top
        ' In WinForms, controls docked Top are laid out from the back of the z-order. Bringing
        ' each new control to the front puts it below those added before, so children appear in
        ' add order.
        ToolItem.BringToFront()
        _ToolItems.Add(ToolItem)

        ' A node with children takes the normal control color, while its children get the light
        ' gray set above.
        ForeColor = Color.Black
        BackColor = Color.FromKnownColor(KnownColor.Control)

    End Sub

    ''' <summary>
    ''' Content overloads repeat AddToolItem's placement steps but create no menu entry and leave
    ''' Level unchanged. They still count in _ToolItems, so a collapsed node holding only contents
    ''' still shows its (empty) menu on hover.
    ''' </summary>
    Public Sub AddToolContents(ToolContents As ucToolContents_HinagataInfo)

        ToolContents.SetParent(Me)
        ToolContents.ForeColor = Color.Black
        ToolContents.BackColor = Color.FromArgb(228, 228, 228)
        ToolContents.Dock = DockStyle.Top
        ToolContents.BringToFront()
        _ToolItems.Add(ToolContents)

        ForeColor = Color.Black
        BackColor = Color.FromKnownColor(KnownColor.Control)

    End Sub

    Public Sub AddToolContents(ToolContents As ucToolContents_OpenFloorImage)

        ToolContents.SetParent(Me)
        ToolContents.ForeColor = Color.Black
        ToolContents.BackColor = Color.FromArgb(228, 228, 228)
        ToolContents.Dock = DockStyle.Top
        ToolContents.BringToFront()
        _ToolItems.Add(ToolContents)

        ForeColor = Color.Black
        BackColor = Color.FromKnownColor(KnownColor.Control)

    End Sub

    Public Sub AddToolContents(ToolContents As ucToolContents_ImageButton)

        ToolContents.SetParent(Me)
        ToolContents.ForeColor = Color.Black
        ToolContents.BackColor = Color.FromArgb(228, 228, 228)
        ToolContents.Dock = DockStyle.Top
        ToolContents.BringToFront()
        _ToolItems.Add(ToolContents)

        ForeColor = Color.Black
        BackColor = Color.FromKnownColor(KnownColor.Control)

    End Sub

    Public Sub AddToolContents(ToolContents As ucToolContents_KouteiItem)

        ToolContents.SetParent(Me)
        ToolContents.ForeColor = Color.Black
        ToolContents.BackColor = Color.FromArgb(228, 228, 228)
        ToolContents.Dock = DockStyle.Top
        ToolContents.BringToFront()
        _ToolItems.Add(ToolContents)

        ForeColor = Color.Black
        BackColor = Color.FromKnownColor(KnownColor.Control)

    End Sub

    Public Sub AddToolContents(ToolContents As ucToolContents_LabelItem)

        ToolContents.SetParent(Me)
        ToolContents.ForeColor = Color.Black
        ToolContents.BackColor = Color.FromArgb(228, 228, 228)
        ToolContents.Dock = DockStyle.Top
        ToolContents.BringToFront()
        _ToolItems.Add(ToolContents)

        ForeColor = Color.Black
        BackColor = Color.FromKnownColor(KnownColor.Control)

    End Sub

    ''' <summary>
    ''' ByRef changes nothing here, since the body never assigns ToolContents.
    ''' </summary>
    Public Sub AddToolContents(ByRef ToolContents As ucToolContents_KuikiItem)

        ToolContents.SetParent(Me)
        ToolContents.ForeColor = Color.Black
        ToolContents.BackColor = Color.FromArgb(228, 228, 228)
        ToolContents.Dock = DockStyle.Top
        ToolContents.BringToFront()
        _ToolItems.Add(ToolContents)

        ForeColor = Color.Black
        BackColor = Color.FromKnownColor(KnownColor.Control)

    End Sub

    Public Sub AddToolContents(ToolContents As ucToolContents_DousenItem)

        ToolContents.SetParent(Me)
        ToolContents.ForeColor = Color.Black
        ToolContents.BackColor = Color.FromArgb(228, 228, 228)
        ToolContents.Dock = DockStyle.Top
        ToolContents.BringToFront()
        _ToolItems.Add(ToolContents)

        ForeColor = Color.Black
        BackColor = Color.FromKnownColor(KnownColor.Control)

    End Sub

    ''' <summary>
    ''' Only controls whose Name contains "Item" are disposed. Any other control is dropped from the
    ''' list but keeps its place in pnlChildren.
    ''' </summary>
    Public Sub RemoveTools()

        For Each ctrl As Control In _ToolItems
            If ctrl.Name.IndexOf("Item") > -1 Then
                ctrl.Dispose()
                ctrl = Nothing
            End If
        Next

        _ToolItems.Clear()
        _ToolItems = Nothing
        _ToolItems = New Collection
        ' Also drops the menu entries that AddToolItem created for the removed children.
        ContextMenuStrip1.Items.Clear()

        ' With no children the expanded height equals the header. SetContents runs only when
        ' expanded, because a collapsed item is already at header height.
        _ExpandHeight = _ContractHeight
        If _Expand Then
            Call SetContents(_Expand)
        End If

    End Sub

    Public Sub RemoveToolContents(objType As System.Type)

    End Sub

    ''' <summary>
    ''' Moves this control into the parent's pnlChildren and adds its current Height to the parent's
    ''' ExpandHeight. For example, parent 44 plus child 44 gives 88. The parent's own height changes
    ''' only when the parent next runs SetContents.
    ''' </summary>
    Public Shadows Sub SetParent(ParentToolItem As ucToolItem)

        _ParentToolItem = ParentToolItem
        Me.Parent = ParentToolItem.pnlChildren
        Me.Visible = True
        ParentToolItem.ExpandHeight += Me.Height

    End Sub

    Public Sub SetContents(IsExpand As Boolean)

        Me.Height = _MaxImageSize.Height + Me.Padding.Top + Me.Padding.Bottom

        'アイコンサイズ決定
        IconExpand.Size = New Size(_MaxExpandImageWidth, _MaxImageSize.Height)
        ' Node icon size comes from MaxImageSize; the expand box is MaxExpandImageWidth wide and
        ' just as tall.
        Icon.Size = _MaxImageSize
        Dim BackColor As Color
        With Color.FromKnownColor(KnownColor.Control)
            ' Background for the expand icon, each channel of the control color scaled to 90%: a
            ' channel of 200 becomes 180.
            BackColor = Color.FromArgb(.A, .R * 0.9, .G * 0.9, .B * 0.9)
        End With

        '展開/格納アイコン
        If _Expand Then
            If Not IsNothing(_ExpandImage) Then
                ' Works on a copy, so MakeTransparent leaves the caller's image untouched. The old
                ' bitmap is disposed before being replaced.
                Dim tmp As New Bitmap(_ExpandImage)
                tmp.MakeTransparent(_TransparentColor)
                If Not IsNothing(IconExpand.Image) Then IconExpand.Image.Dispose()
                IconExpand.Image = tmp
                IconExpand.BackColor = BackColor
            End If
        Else
            If Not IsNothing(_ContractImage) Then
                Dim tmp As New Bitmap(_ContractImage)
                tmp.MakeTransparent(_TransparentColor)
                If Not IsNothing(IconExpand.Image) Then IconExpand.Image.Dispose()
                IconExpand.Image = tmp
                IconExpand.BackColor = BackColor
            End If
        End If

        ' Collapsed: header height plus bottom padding, children hidden. Expanded: with
        ' ContractHeight 44 and ExpandHeight 132, Height is 132 plus padding and pnlChildren gets
        ' 88.
        If Not IsExpand Then
            Me.Height = _ContractHeight + Me.Padding.Bottom
            pnlChildren.Height = 0
        Else
            If _Expand Then
                Me.Height = _ExpandHeight + Me.Padding.Bottom
                pnlChildren.Height = _ExpandHeight - _ContractHeight
            Else
                Me.Height = _ExpandHeight + Me.Padding.Bottom
                pnlChildren.Height = _ExpandHeight - _ContractHeight
            End If
        End If

        'ノードイメージ
        If Not IsNothing(_Image) Then
            ' When _Image is Nothing, the previous node icon stays in place.
            Dim Image As New Bitmap(_Image)
            Image.MakeTransparent(_TransparentColor)
            If Not IsNothing(Me.Icon.Image) Then Me.Icon.Image.Dispose()
            Me.Icon.Image = Image
        End If

    End Sub

    ''' <summary>
    ''' Routes enter and leave events from the inner controls to this item's handlers, so hovering
    ''' anywhere on the row highlights it.
    ''' </summary>
    Private Sub ucToolGroup_Header_Load(sender As Object, e As EventArgs) Handles Me.Load
        AddHandler Me.pnlNodeLevel.MouseEnter, AddressOf Me.MouseEnter
        AddHandler Me.IconExpand.MouseEnter, AddressOf Me.MouseEnter
        AddHandler Me.Icon.MouseEnter, AddressOf Me.MouseEnter
        AddHandler Me.picCanvas.MouseEnter, AddressOf Me.MouseEnter

        AddHandler Me.pnlNodeLevel.MouseLeave, AddressOf Me.MouseLeave
        AddHandler Me.IconExpand.MouseLeave, AddressOf Me.MouseLeave
        AddHandler Me.Icon.MouseLeave, AddressOf Me.MouseLeave
        AddHandler Me.picCanvas.MouseLeave, AddressOf Me.MouseLeave

    End Sub

    Private Sub ucToolGroup_Header_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown

    End Sub

    Private Sub lblTitle_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Public so MenuItem_Click can call it on a child, which then raises its own ItemClick with
    ''' itself as sender.
    ''' </summary>
    Public Overloads Sub Icon_Click(sender As Object, e As EventArgs) Handles Icon.Click
        RaiseEvent ItemClick(Me, e)
    End Sub

    Private Sub Icon_Paint(sender As Object, e As PaintEventArgs) Handles Icon.Paint

        ' Draws ImageText over the icon in 9pt bold of this control's font family, at the left
        ' edge and centered vertically.
        If _ImageText <> "" Then
            Dim font As New Font(Me.Font.Name, 9.0, FontStyle.Bold, GraphicsUnit.Point)
            Dim sf As New StringFormat()
            sf.LineAlignment = StringAlignment.Center
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(_ImageText, font, Brushes.Black, 0.0, (Me.Icon.Height / 2), sf)
            font.Dispose()
            font = Nothing
            sf.Dispose()
            sf = Nothing
        End If

    End Sub

    ''' <summary>
    ''' When ImageText is set, the width is MaxImageSize.Width + 24 and the height is unchanged:
    ''' 32x32 becomes 56x32. Otherwise the result is MaxImageSize.
    ''' </summary>
    Public Function GetIconSize() As Size

        Dim iSize As Size

        If _ImageText <> "" Then
            Dim font As New Font(Me.Font.Name, 9.0, FontStyle.Bold, GraphicsUnit.Point)
            Dim sf As New StringFormat()
            sf.LineAlignment = StringAlignment.Center
            sf.Alignment = StringAlignment.Near
            Dim bmp As New Bitmap(1, 1)
            Dim grp As Graphics = Graphics.FromImage(bmp)
            Dim rectSize As SizeF = grp.MeasureString(_ImageText, font)
            font.Dispose()
            font = Nothing
            sf.Dispose()
            bmp.Dispose()
            bmp = Nothing
            grp.Dispose()
            grp = Nothing
            iSize.Width = MaxImageSize.Width + 24
            iSize.Height = MaxImageSize.Height
        Else
            iSize = MaxImageSize
        End If

        GetIconSize = iSize

    End Function

    Private Sub lblTitle_MouseDoubleClick(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub Icon_MouseDown(sender As Object, e As MouseEventArgs) Handles Icon.MouseDown
        RaiseEvent IconMouseDown(sender, e)
    End Sub

    Private Sub Icon_MouseMove(sender As Object, e As MouseEventArgs) Handles Icon.MouseMove
        RaiseEvent IconMouseMove(sender, e)
    End Sub

    Private Sub Icon_MouseUp(sender As Object, e As MouseEventArgs) Handles Icon.MouseUp
        RaiseEvent IconMouseUp(sender, e)

    End Sub

    ''' <summary>
    ''' Highlights the row. A collapsed item with any children shows its context menu instead of
    ''' expanding.
    ''' </summary>
    Public Sub MouseEnter(sender As Object, e As EventArgs)

        BackColor = Color.FromName("Highlight")
        ForeColor = Color.FromName("HighlightText")

        If Not Expand Then
            If _ToolItems.Count > 0 Then
                '格納状態ならメニュー表示
                Dim contextPos As Point = Me.PointToScreen(New Point(0, 0))
                ' Places the menu to the left, overlapping the item by 2 pixels. With the item at
                ' screen x 300 and a 150-pixel menu, the menu starts at 152 and ends at 302.
                contextPos.X = contextPos.X - (ContextMenuStrip1.Width - 2)
                ContextMenuStrip1.Show(contextPos)

            End If
        End If

        RaiseEvent ItemMouseEnter(Me, e)

    End Sub

    ''' <summary>
    ''' Converting the menu Location to screen and back to client returns it unchanged. The test
    ''' then compares the screen cursor position with that rectangle, edges included.
    ''' </summary>
    Public Sub MouseLeave(sender As Object, e As EventArgs)

        Dim MenuHomePosition As Point = Me.PointToClient(Me.PointToScreen(ContextMenuStrip1.Location))
        If (MousePosition.X >= MenuHomePosition.X) AndAlso
           (MousePosition.Y >= MenuHomePosition.Y) AndAlso
           (MousePosition.X <= MenuHomePosition.X + ContextMenuStrip1.Width) AndAlso
           (MousePosition.Y <= MenuHomePosition.Y + ContextMenuStrip1.Height) Then
        Else
            '座標外ならメニュー非表示
            ContextMenuStrip1.Hide()

            ' Items that can expand return to the control color. Leaf items get it at 95% per
            ' channel, so 200 becomes 190.
            If Not IsNothing(_ExpandImage) Then
                Me.BackColor = Color.FromKnownColor(KnownColor.Control)
                Me.ForeColor = Color.Black
            Else
                Dim BackColor As Color
                With Color.FromKnownColor(KnownColor.Control)
                    BackColor = Color.FromArgb(.A, .R * 0.95, .G * 0.95, .B * 0.95)
                End With
                Me.BackColor = BackColor
                Me.ForeColor = Color.Black
            End If

        End If

        RaiseEvent ItemMouseLeave(Me, e)

    End Sub
    Private Sub IconExpand_Click(sender As Object, e As EventArgs) Handles IconExpand.Click

    End Sub

    ''' <summary>
    ''' Handles presses on the icon, expand box, indent panel and title. A press on Icon therefore
    ''' raises both IconMouseDown and IconExpandMouseDown. Only items with an ExpandImage toggle.
    ''' </summary>
    Private Sub IconExpand_MouseDown(sender As Object, e As MouseEventArgs) Handles Icon.MouseDown, IconExpand.MouseDown, pnlNodeLevel.MouseDown, picCanvas.MouseDown
        RaiseEvent IconExpandMouseDown(sender, e)

        If Not IsNothing(_ExpandImage) Then

            _Expand = Not _Expand
            SetContents(_Expand)
            ' Runs after SetContents so the container is fitted to this item's new height.
            ParentSizeChange()

        End If
    End Sub
    Private Sub IconExpand_MouseMove(sender As Object, e As MouseEventArgs) Handles IconExpand.MouseMove
        RaiseEvent IconExpandMouseMove(sender, e)
    End Sub

    Private Sub IconExpand_MouseUp(sender As Object, e As MouseEventArgs) Handles IconExpand.MouseUp
        RaiseEvent IconExpandMouseUp(sender, e)
    End Sub

    Private Sub picCanvas_Click(sender As Object, e As EventArgs) Handles picCanvas.Click
        RaiseEvent ItemClick(Me, e)
    End Sub

    Private Sub picCanvas_Paint(sender As Object, e As PaintEventArgs) Handles picCanvas.Paint

        ' The title is drawn at x 8, centered vertically, in the current ForeColor, so it follows
        ' the hover highlight.
        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias


        '描画に必要なオブジェクトを作成する
        Dim sf As New StringFormat() '文字列の描画に使うオブジェクト
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center

        'ブラシ
        Dim myBrush As SolidBrush = New SolidBrush(Me.ForeColor)

        '文字列を描画する
        e.Graphics.DrawString(_Title, Me.Font, myBrush, New Point(8, picCanvas.Height / 2), sf)

        '後始末
        sf.Dispose()
        sf = Nothing
        myBrush.Dispose()
        myBrush = Nothing


    End Sub

    Private Sub ucToolGroupItem_Enter(sender As Object, e As EventArgs) Handles Me.Enter
    End Sub

    Private Sub ucToolGroupItem_Leave(sender As Object, e As EventArgs) Handles Me.Leave
    End Sub

    Private Sub ucToolGroupItem_Click(sender As Object, e As EventArgs) Handles Me.Click
        RaiseEvent ItemClick(Me, e)
    End Sub

    ''' <summary>
    ''' Fits the container to the lowest bottom edge among its visible controls. With bottoms at 44
    ''' and 176 it becomes 176. Parent must be set. Only this one container is resized; no
    ''' ucToolItem's ExpandHeight changes here.
    ''' </summary>
    Public Sub ParentSizeChange()

        '親のサイズ変更
        Dim Height As Integer
        For Each OutNode As Control In Me.Parent.Controls
            If OutNode.Visible Then
                If Height < OutNode.Top + OutNode.Height Then
                    Height = OutNode.Top + OutNode.Height
                End If
            End If
        Next
        Me.Parent.Height = Height

    End Sub

    Private Sub pnlNodeLevel_Paint(sender As Object, e As PaintEventArgs) Handles pnlNodeLevel.Paint

    End Sub

    Private Sub pnlNodeLevel_Click(sender As Object, e As EventArgs) Handles pnlNodeLevel.Click
        RaiseEvent ItemClick(Me, e)
    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

    End Sub

    Private Sub ContextMenuStrip1_VisibleChanged(sender As Object, e As EventArgs) Handles ContextMenuStrip1.VisibleChanged

        ' Closing the menu by any route resets the hover colors.
        If ContextMenuStrip1.Visible = False Then
            Me.BackColor = Color.FromName("Control")
            Me.ForeColor = Color.Black
        End If

    End Sub

    Private Sub ContextMenuStrip1_MouseLeave(sender As Object, e As EventArgs) Handles ContextMenuStrip1.MouseLeave

        Dim rect As Rectangle
        rect.Location = Me.PointToScreen(New Point(0, 0))
        rect.Size = Me.Size
        ' Keeps the menu open while the cursor is back over this item, edges included; otherwise
        ' hides it.
        If (rect.X <= MousePosition.X) AndAlso (rect.X + rect.Width >= MousePosition.X) AndAlso
           (rect.Y <= MousePosition.Y) AndAlso (rect.Y + rect.Height >= MousePosition.Y) Then
        Else
            ContextMenuStrip1.Visible = False
        End If

    End Sub

    Private Sub MenuItem_Click(sender As Object, e As System.EventArgs)

        ' The Tag is set to the child in AddToolItem. Calling its Icon_Click makes the child raise
        ' ItemClick as if its icon had been clicked.
        Dim ctrl As ucToolItem = DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, ucToolItem)
        Dim args As New System.EventArgs()
        If Not IsNothing(ctrl) Then
            ctrl.Icon_Click(ctrl, args)
        End If

    End Sub
    Private Sub IconExpand_Paint(sender As Object, e As PaintEventArgs) Handles IconExpand.Paint

    End Sub

    Private Sub ucToolItem_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        If Not IsNothing(_ExpandImage) Then
            ' Items that can expand get a silver separator along their bottom pixel row.
            e.Graphics.DrawLine(System.Drawing.Pens.Silver, 0, Me.Height - 1, Me.Width, Me.Height - 1)
        End If
    End Sub


End Class

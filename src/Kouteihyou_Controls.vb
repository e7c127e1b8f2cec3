''' <summary>
''' Holds a document view, a comment panel and a toolbox field, and docks a view into the panel it
''' is given, filling that panel and bringing the view to the front. The document view is built in
''' the constructor, so SetView_Document reuses it and ignores the layout it is passed. The comment
''' view is built on its first request.
''' </summary>
Public Class Kouteihyou_Controls

    Public ucDOC As ucKouteihyou_Document
    Public ucTBX As ucZumen_ToolBox
    Public ucCOM As ucZumen_Comment

    Public Sub New(ByRef KTH_Laout As KouteihyouLayout)
        ucDOC = New ucKouteihyou_Document(KTH_Laout)
    End Sub

    Public Sub SetView_List(ParentPanel As Panel)

    End Sub

    Public Sub SetView_Comment(ParentPanel As Panel)
        If IsNothing(ucCOM) = True Then
            ucCOM = New ucZumen_Comment()
        End If
        ucCOM.Parent = ParentPanel
        ucCOM.Dock = DockStyle.Fill
        ucCOM.BringToFront()

    End Sub

    Public Sub SetView_Document(ParentPanel As Panel, ByRef KTH_Layout As KouteihyouLayout)
        If IsNothing(ucDOC) = True Then
            ucDOC = New ucKouteihyou_Document(KTH_Layout)

        End If

        '表示
        ucDOC.Parent = ParentPanel

        ucDOC.Dock = DockStyle.Fill
        ucDOC.BringToFront()

    End Sub

End Class

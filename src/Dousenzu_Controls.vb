''' <summary>
''' Holds the view controls for a layout and docks the requested one to fill a given panel, on top
''' of its siblings. The constructor builds the document view; the comment view is built on first
''' request and reused after that.
''' </summary>
Public Class Dousenzu_Controls

    Public Sub New(ByRef DSZ_Laout As DousenzuLayout)
        ucDOC = New ucDousenzu_Document(DSZ_Laout)
    End Sub

    Public ucDOC As ucDousenzu_Document

    Public ucTBX As ucZumen_ToolBox

    Public ucCOM As ucZumen_Comment


    ''' <summary> リストビューを最前面に表示する </summary>
    Public Sub SetView_List(ParentPanel As Panel)
    End Sub

    ''' <summary> コメント一覧を最前面に表示する </summary>
    Public Sub SetView_Comment(ParentPanel As Panel)
        If IsNothing(ucCOM) Then ucCOM = New ucZumen_Comment()
        ucCOM.Parent = ParentPanel
        ucCOM.Dock = DockStyle.Fill
        ucCOM.BringToFront()
    End Sub

    ''' <summary> ドキュメントビューを最前面に表示する </summary>
    Public Sub SetView_Document(ParentPanel As Panel, ByRef DSZ_Layout As DousenzuLayout)
        ' Builds the view only when none exists, so this layout argument is ignored once one does.
        If IsNothing(ucDOC) Then ucDOC = New ucDousenzu_Document(DSZ_Layout)
        ucDOC.Parent = ParentPanel
        ucDOC.Dock = DockStyle.Fill
        ucDOC.BringToFront()
    End Sub

End Class

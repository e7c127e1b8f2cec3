''' <summary>
''' Gathers the parts of the flow diagram (lines and their points, shapes, text, menu and food-item
''' line definitions, legend, scale and floor image) and moves them to and from a folder. SaveFiles
''' writes the floor image as FloorImage plus its extension, each table as its TableName with .xml,
''' and the scale as BaseScale.xml. LoadFiles reads the same names back in the same order. HT holds,
''' by table name, the working tables that the undo history copies and restores. getImageSize and
''' getImageRect size the drawing so it covers the floor image, the legend and the lines.
''' </summary>
Public Class MSP_Dousenzu
    Inherits MSP_Base

    Public HT As New Hashtable 'データテーブル用ハッシュテーブル（Index=TableName,Value=DataTable）
    Public Dousen As New MSP_Dousen
    Public Shape As New MSP_Shape
    Public Text As New MSP_Text
    Public DousenDefine_Kondate As New MSP_DousenDefine_Kondate
    Public DousenDefine_Shokuzai As New MSP_DousenDefine_Shokuzai
    Public Legend As New MSP_Legend
    Public BaseScale As New BaseScale("Dousenzu")
    Public FloorImgSet As New clsImageSet
    Public Layout As DousenzuLayout
    Public Controls As Dousenzu_Controls
    Public ucContexetMenu As ucZumen_ContextMenu

    Public Function getImageSize() As Size
        ' Starts from the floor image size of the shared StartUp.MSP.DSZ instance and grows it to
        ' the largest legend and line coordinates. Single values are rounded to Integer on
        ' assignment, so a legend maximum of (900.4, 500) over an 800x600 image gives 900x600.
        Dim imgSize As Size = StartUp.MSP.DSZ.FloorImgSet.ImageSize
        Dim pt As PointF
        pt = Me.Legend.getMaxCoordinates
        If imgSize.Width < pt.X Then imgSize.Width = pt.X
        If imgSize.Height < pt.Y Then imgSize.Height = pt.Y
        pt = Me.Dousen.getMaxCoordinates
        If imgSize.Width < pt.X Then imgSize.Width = pt.X
        If imgSize.Height < pt.Y Then imgSize.Height = pt.Y
        Return imgSize
    End Function
    Public Function getImageRect() As Rectangle
        Dim imgSize As Size = StartUp.MSP.DSZ.FloorImgSet.ImageSize
        Dim ptMin, ptMax As PointF

        ptMin = Me.Legend.getMinCoordinates
        ptMax = Me.Legend.getMaxCoordinates
        Dim X As Single = 0
        Dim Y As Single = 0
        Dim W As Single = imgSize.Width
        Dim H As Single = imgSize.Height
        ' The origin goes below zero only when the legend's minimum does. Example: an 800x600
        ' image with a legend from (-50, 10) to (700, 650) gives X -50, Y 0, W 800 and H 650.
        If ptMin.X < 0 Then X = ptMin.X
        If ptMin.Y < 0 Then Y = ptMin.Y
        If W < ptMax.X Then W = ptMax.X
        If H < ptMax.Y Then H = ptMax.Y

        ptMin = Me.Dousen.getMinCoordinates
        ptMax = Me.Dousen.getMaxCoordinates
        If W < ptMax.X Then W = ptMax.X
        If H < ptMax.Y Then H = ptMax.Y

        ' Width and height are measured from the origin, which may be negative, so the example
        ' above yields the rectangle (-50, 0, 850, 650).
        Return New Rectangle(X, Y, W - X, H - Y)
    End Function

    Public Sub New()
        ' Layout is built first because Controls takes it in its constructor. Layout is handed
        ' this object's own FloorImgSet instance, so both see the same image set.
        Me.Layout = New DousenzuLayout
        Me.Layout.FloorImgSet = FloorImgSet
        Me.Controls = New Dousenzu_Controls(Me.Layout)
        Me.ucContexetMenu = New ucZumen_ContextMenu
    End Sub
    ''' <summary>
    ''' Layout, Controls and the context menu are kept as they are. HT is emptied without disposing
    ''' its tables, then holds the new tables that undo restores.
    ''' </summary>
    Public Sub Initialize()
        Me.HT.Clear()
        Me.Dousen.Initialize()
        Me.Shape.Initialize()
        Me.Text.Initialize()
        Me.DousenDefine_Kondate.Initialize()
        Me.DousenDefine_Shokuzai.Initialize()
        Me.Legend.Initialize()
        Me.BaseScale.Initialize()
        Me.FloorImgSet.Initialize()
        ' Only these four tables go into HT, so undo in this mode saves and restores lines,
        ' points, shapes and text, but not the definitions, legend, scale or image. The table
        ' names must differ, because Hashtable.Add throws on a repeated key.
        For Each DT As DataTable In {Me.Dousen.DT_Dousen, Me.Dousen.DT_Point, Me.Shape.DT_Shape, Me.Text.DT_Text}
            Me.HT.Add(DT.TableName, DT)
        Next
    End Sub

    Public Sub SaveFiles(DirectoryPath As String)
        ' The folder is created when absent. WriteXml overwrites any table file of the same name
        ' that is already there.
        If Not System.IO.Directory.Exists(DirectoryPath) Then
            System.IO.Directory.CreateDirectory(DirectoryPath)
        End If
        Dim filePath As String

        '平面図
        Dim extName As String = IO.Path.GetExtension(StartUp.MSP.DSZ.FloorImgSet.FilePath)
        ' Keeping the source extension lets LoadFiles find the image again with the FloorImage.*
        ' pattern.
        filePath = IO.Path.Combine(DirectoryPath, "FloorImage" & extName)
        StartUp.MSP.DSZ.FloorImgSet.SaveImage(filePath)

        '動線
        filePath = IO.Path.Combine(DirectoryPath, Me.Dousen.DT_Dousen.TableName & "." & "xml")
        Me.SaveTable_ToXML(Me.Dousen.DT_Dousen, filePath)
        filePath = IO.Path.Combine(DirectoryPath, Me.Dousen.DT_Point.TableName & "." & "xml")
        Me.SaveTable_ToXML(Me.Dousen.DT_Point, filePath)

        '作図
        filePath = IO.Path.Combine(DirectoryPath, Me.Shape.DT_Shape.TableName & "." & "xml")
        Me.SaveTable_ToXML(Me.Shape.DT_Shape, filePath)

        filePath = IO.Path.Combine(DirectoryPath, Me.Text.DT_Text.TableName & "." & "xml")
        Me.SaveTable_ToXML(Me.Text.DT_Text, filePath)


        '動線定義
        filePath = IO.Path.Combine(DirectoryPath, Me.DousenDefine_Kondate.DT_DsnKondate.TableName & "." & "xml")
        Me.SaveTable_ToXML(Me.DousenDefine_Kondate.DT_DsnKondate, filePath)
        filePath = IO.Path.Combine(DirectoryPath, Me.DousenDefine_Shokuzai.DT_DsnShokuzai.TableName & "." & "xml")
        Me.SaveTable_ToXML(Me.DousenDefine_Shokuzai.DT_DsnShokuzai, filePath)

        '凡例
        filePath = IO.Path.Combine(DirectoryPath, Me.Legend.DT_Legend.TableName & "." & "xml")
        Me.SaveTable_ToXML(Me.Legend.DT_Legend, filePath)

        '縮尺類
        filePath = IO.Path.Combine(DirectoryPath, "BaseScale" & "." & "xml")
        General_Object.SaveObject_ToXml(Me.BaseScale, filePath)
    End Sub

    Public Sub LoadFiles(DirectoryPath As String)
        ' When the folder is absent, the load does nothing. When a table file inside it is absent,
        ' LoadTable_FromXML throws, leaving the tables read before it replaced and the rest as
        ' they were.
        If System.IO.Directory.Exists(DirectoryPath) Then
            Dim filePath As String

            '平面図
            Dim picPath() As String = IO.Directory.GetFiles(DirectoryPath, "FloorImage.*")
            If picPath.Length > 0 Then
                ' If several files match, the first one GetFiles returns is used.
                StartUp.MSP.DSZ.FloorImgSet.FilePath = picPath(0)
                StartUp.MSP.DSZ.FloorImgSet.LoadImage()
            End If

            '動線
            filePath = IO.Path.Combine(DirectoryPath, Me.Dousen.DT_Dousen.TableName & "." & "xml")
            Me.LoadTable_FromXML(Me.Dousen.DT_Dousen, filePath)
            filePath = IO.Path.Combine(DirectoryPath, Me.Dousen.DT_Point.TableName & "." & "xml")
            Me.LoadTable_FromXML(Me.Dousen.DT_Point, filePath)

            '作図
            filePath = IO.Path.Combine(DirectoryPath, Me.Shape.DT_Shape.TableName & "." & "xml")
            Me.LoadTable_FromXML(Me.Shape.DT_Shape, filePath)

            filePath = IO.Path.Combine(DirectoryPath, Me.Text.DT_Text.TableName & "." & "xml")
            Me.LoadTable_FromXML(Me.Text.DT_Text, filePath)

            '動線定義
            filePath = IO.Path.Combine(DirectoryPath, Me.DousenDefine_Kondate.DT_DsnKondate.TableName & "." & "xml")
            Me.LoadTable_FromXML(Me.DousenDefine_Kondate.DT_DsnKondate, filePath)
            filePath = IO.Path.Combine(DirectoryPath, Me.DousenDefine_Shokuzai.DT_DsnShokuzai.TableName & "." & "xml")
            Me.LoadTable_FromXML(Me.DousenDefine_Shokuzai.DT_DsnShokuzai, filePath)

            '凡例
            filePath = IO.Path.Combine(DirectoryPath, Me.Legend.DT_Legend.TableName & "." & "xml")
            Me.LoadTable_FromXML(Me.Legend.DT_Legend, filePath)
            ' When the loaded legend has no rows, the layout is adjusted for a drawing without a
            ' legend.
            If Me.Legend.DT_Legend.Rows.Count = 0 Then
                StartUp.MSP.DSZ.Layout.FixWithoutLegend()
            End If

            '縮尺類
            filePath = IO.Path.Combine(DirectoryPath, "BaseScale" & "." & "xml")
            ' The field is replaced by a new object, so any reference to the old BaseScale held
            ' elsewhere no longer sees the current scale.
            Me.BaseScale = General_Object.LoadObject_FromXml(Me.BaseScale.GetType, filePath)

        End If
    End Sub
    Public Sub SaveTable_ToXML(DT As DataTable, filePath As String)
        Dim Filename As String = filePath
        ' WriteXml with a path writes the rows without a schema, so reading the file back relies
        ' on the target table already having its columns, which the Initialize methods create.
        DT.WriteXml(Filename)
    End Sub
    Public Sub LoadTable_FromXML(ByRef DT As DataTable, filePath As String)
        If System.IO.File.Exists(filePath) Then
            ' Clearing first makes the file's rows replace the current ones instead of being
            ' appended to them.
            DT.Clear()
            DT.ReadXml(filePath)
        Else
            Throw New System.IO.FileNotFoundException("指定されたファイルが見つかりません。")
        End If
    End Sub

End Class

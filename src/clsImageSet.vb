''' <summary>
''' Represents one image entry: its ID, file path, bitmap, placement and display flags. LoadImage
''' reads the bitmap from FilePath. When a copy directory has been set before loading, LoadImage
''' copies the file there and repoints FilePath to the copy. SaveImage copies the current file out
''' to another path.
''' </summary>
Public Class clsImageSet
    Public ID As String
    Public IMG As Drawing.Bitmap
    Public ImageSize As Drawing.Size
    Public TagID As String
    Public Title As String
    Public IsVisible As Boolean = True

    Public Scale As Drawing.PointF = New Drawing.PointF(1, 1)
    Public Location As Drawing.Point = New Drawing.Point(0, 0)

    Public Property FilePath As String
    Public CopyDirPath As String
    Public Sub SetCopyImageDirectory(DirectoryPath As String)
        CopyDirPath = DirectoryPath
    End Sub

    Public Sub New()
        Initialize()
    End Sub
    Public Sub Initialize()
        ' Each call gives a fresh ID, so re-initialising also changes the entry's identity.
        ID = "IST_" & General.GetID
        If IsNothing(IMG) = False Then
            IMG.Dispose()
            IMG = Nothing
        End If
        ImageSize = New Drawing.Size(0, 0)
        ' TagID is a String, so this stores "0".
        TagID = 0
        Title = ""
        IsVisible = True
        Scale = New Drawing.PointF(1, 1)
        Location = New Drawing.Point(0, 0)
        CopyDirPath = ""
        _FilePath = ""
    End Sub

    Public Sub LoadImage()
        ' The old bitmap is released first, so a missing file leaves IMG as Nothing.
        UnloadImage()
        If IO.File.Exists(FilePath) Then
            IMG = General_Graphics.CreateBitmap(FilePath)
            ImageSize = IMG.Size
            If CopyDirPath <> "" Then
                Dim CopyImageName As String = IO.Path.GetFileName(FilePath)
                If IO.Directory.Exists(CopyDirPath) = False Then
                    IO.Directory.CreateDirectory(CopyDirPath)
                End If
                Dim sPath As String = IO.Path.Combine(CopyDirPath, CopyImageName)
                ' A file already inside the copy directory is not copied again. Otherwise any
                ' existing copy is overwritten and later loads read the copy.
                If FilePath <> sPath Then
                    IO.File.Copy(FilePath, sPath, True)
                    FilePath = sPath
                End If
            End If
        End If
    End Sub
    Public Sub UnloadImage()
        If IsNothing(IMG) = False Then
            IMG.Dispose()
            IMG = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Does nothing when the current file is missing; an existing file at SaveFilePath is
    ''' overwritten.
    ''' </summary>
    Public Sub SaveImage(SaveFilePath)
        If IO.File.Exists(FilePath) Then
            IO.File.Copy(_FilePath, SaveFilePath, True)
        End If
    End Sub

End Class

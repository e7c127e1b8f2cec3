' Packs a folder into a zip file and unpacks it again in two styles: one pair defers to ZipFile,
' the other walks archive entries or directory files by hand. The hand-written extractor resolves
' each entry against a normalised destination root and refuses any entry that would land outside
' it. The ZipFile-based packer takes its entry-name encoding from
' General_TextEncoding.GetEncoding.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.IO.Compression

Public Module General_ZipArchive
    Public Sub Zip_ExtractToDirectory(FilePath As String, DirectoryPath As String)
        ZipFile.ExtractToDirectory(FilePath, DirectoryPath)
    End Sub
    Public Sub Zip_CreateFromDirectory(FilePath As String, DirectoryPath As String)
        ' ZipFile.CreateFromDirectory throws if the target file exists, so an old archive is
        ' removed first.
        If File.Exists(FilePath) = True Then
            File.Delete(FilePath)
        End If

        ' True includes the folder itself, so every entry starts with the source directory's name.
        ZipFile.CreateFromDirectory(DirectoryPath, FilePath, CompressionLevel.Fastest, True, General_TextEncoding.GetEncoding())
    End Sub
    Public Sub Zip_ExtractToDirectoryByContents(FilePath As String, DirectoryPath As String)
        Using fs As Stream = File.OpenRead(FilePath)
            Using da = New ZipArchive(fs, ZipArchiveMode.Read)
                Dim rootDir As String = Path.GetFullPath(If(String.IsNullOrEmpty(DirectoryPath), ".", DirectoryPath))
                ' The trailing separator keeps the prefix test below from accepting a sibling such
                ' as a folder named out2 when the root is out.
                If Not rootDir.EndsWith(Path.DirectorySeparatorChar) Then
                    rootDir &= Path.DirectorySeparatorChar
                End If

                For Each db In da.Entries
                    Dim ff = Path.GetFullPath(Path.Combine(rootDir, db.FullName))
                    If Not ff.StartsWith(rootDir, StringComparison.OrdinalIgnoreCase) Then
                        Throw New IOException("Extracting Zip entry would have resulted in a file outside the specified destination directory.")
                    End If
                    Dim fx = Path.GetDirectoryName(ff)

                    If Directory.Exists(fx) = False Then
                        Directory.CreateDirectory(fx)
                    End If

                    ' A directory entry has an empty name; its folder was created above.
                    If db.Name.Length = 0 Then
                        Continue For
                    End If

                    Using ds = db.Open()
                        ' File.Create replaces any existing file of the same name.
                        Using dss = File.Create(ff)
                            ds.CopyTo(dss)
                        End Using
                    End Using
                Next db
            End Using
        End Using
    End Sub
    Public Sub Zip_CreateFromDirectoryByContents(FilePath As String, DirectoryPath As String)
        Using fs As Stream = File.Create(FilePath)
            Using da = New ZipArchive(fs, ZipArchiveMode.Create)
                ' The root ends in exactly one separator whether or not DirectoryPath had one.
                Dim rootDir As String = Path.GetFullPath(DirectoryPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar

                For Each fb In Directory.EnumerateFiles(DirectoryPath, "*", SearchOption.AllDirectories)
                    ' For root C:\data\ and file C:\data\a\b.txt the entry becomes a/b.txt,
                    ' without the folder name.
                    Dim entryName As String = Path.GetFullPath(fb).Replace(rootDir, String.Empty).Replace(Path.DirectorySeparatorChar, "/"c)
                    Dim db = da.CreateEntry(entryName)

                    Using ds = File.OpenRead(fb)
                        Using dss = db.Open()
                            ds.CopyTo(dss)
                        End Using
                    End Using
                Next fb
            End Using
        End Using
    End Sub
End Module

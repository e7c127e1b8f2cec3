' Keeps display settings such as the date style, work time window, time interval and custom
' colors, and stores them as Config.xml in a chosen directory. SetFile must run before Save or
' Load, either directly or through the path constructor, because both of them use FilePath.
Imports System.IO
Imports System.Xml.Serialization

<Serializable()>
Public Class MSP_Config
	Public DirectoryPath As String
	Public FilePath As String
	Public Const FileName As String = "Config.xml"

	''' <summary>
	''' 和暦表示するかどうか
	''' </summary>
	Public Property IsJapaneseDate As Boolean = True
	''' <summary>
	''' 作業開始時間
	''' </summary>
	Public Property WorkStartTime As New DateTime(Today.Year, Today.Month, Today.Day, 7, 0, 0)
	''' <summary>
	''' 作業終了時間
	''' </summary>
	Public Property WorkEndTime As New DateTime(Today.Year, Today.Month, Today.Day, 12, 0, 0)

	''' <summary>
	''' 間隔
	''' </summary>
	Public Property TimeDisplayInterval As Integer = 15

	''' <summary>
	''' デフォルトの区域定義を使用するかどうか
	''' </summary>
	Public Property IsDefaultKuikiDefine As Boolean = False

	''' <summary>
	''' カスタム色 CustomColor
	''' </summary>
	Public Property CustomColors As Integer() = {14548991, 16711680}


	''' <summary>
	''' XML serialization needs this parameterless constructor to create instances.
	''' </summary>
	Public Sub New()
	End Sub

	Public Sub New(ByVal DirPath As String)
		SetFile(DirPath)
	End Sub

	Public Sub SetFile(ByVal DirPath As String)
		Me.DirectoryPath = DirPath
		If Not Directory.Exists(Me.DirectoryPath) Then Directory.CreateDirectory(Me.DirectoryPath)
		FilePath = Path.Combine(Me.DirectoryPath, FileName)
	End Sub

	Public Sub Save()
		Try
			General_Object.SaveObject_ToXml(Me, FilePath)
		Catch ex As Exception

		End Try
	End Sub

	Public Function Load() As MSP_Config
		Try
			' Callers should use the returned object, which is read from the file. On any
			' exception, Me is returned with its current values.
			Return General_Object.LoadObject_FromXml(Me.GetType(), FilePath)
		Catch ex As Exception
			Return Me
		End Try
	End Function

End Class

''' <summary>
''' Holds a category title and an expand flag for a tool-menu panel as plain stored properties;
''' setting either only stores the value and does not change layout or redraw.
''' </summary>
Public Class ucToolMenu_Base

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' カテゴリタイトル
    ''' </summary>
    Private _Title As String

    Private Sub ucToolMenu_Base_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property

    Private _IsExpand As Boolean

    Public Property IsExpand As Boolean
        Get
            Return _IsExpand
        End Get
        Set(value As Boolean)
            _IsExpand = value
        End Set
    End Property

End Class

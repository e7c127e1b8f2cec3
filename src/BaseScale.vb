''' <summary>
''' Stores two reference segments, one horizontal and one vertical, each with two endpoints, a
''' distance and a fix rate. The named constructor keeps the name and builds an ID from "WS_" plus
''' General.GetID. Initialize zeroes every value, so both endpoints of each segment are equal, and
''' LayerItem_BasePoint then skips drawing that segment.
''' </summary>
Public Class BaseScale
    Public Property ID As String
    Private _Name As String

    Public Property BaseHor1X As Double
    Public Property BaseHor1Y As Double
    Public Property BaseHor2X As Double
    Public Property BaseHor2Y As Double
    Public Property BaseHorDistance As Double
    Public Property BaseHorFixRate As Double
    Public Property BaseVer1X As Double
    Public Property BaseVer1Y As Double
    Public Property BaseVer2X As Double
    Public Property BaseVer2Y As Double
    Public Property BaseVerDistance As Double
    Public Property BaseVerFixRate As Double

    ''' <summary>
    ''' Starts at (Short.MinValue, Short.MinValue), a point far outside any real drawing position;
    ''' Initialize restores that value.
    ''' </summary>
    Public DefaultBasePoint As New Drawing.Point(Short.MinValue, Short.MinValue)

#Region "コンストラクタ"
    Public Sub New()

    End Sub
    Public Sub New(WorkspaceName As String)
        _Name = WorkspaceName
        _ID = "WS_" & General.GetID()
    End Sub
#End Region
    '初期化します。
    Public Sub Initialize()
        Me.BaseHor1X = 0
        Me.BaseHor1Y = 0
        Me.BaseHor2X = 0
        Me.BaseHor2Y = 0
        Me.BaseHorDistance = 0
        Me.BaseHorFixRate = 0

        Me.BaseVer1X = 0
        Me.BaseVer1Y = 0
        Me.BaseVer2X = 0
        Me.BaseVer2Y = 0
        Me.BaseVerDistance = 0
        Me.BaseVerFixRate = 0

        DefaultBasePoint = New Drawing.Point(Short.MinValue, Short.MinValue)
    End Sub
End Class

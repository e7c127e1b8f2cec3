''' <summary>
''' 図面のクラス
''' </summary>
Public Class MSP_Zumen
    Inherits MSP_Base


End Class

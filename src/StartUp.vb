''' <summary>
''' アプリケーションの開始と共有のインスタンス
''' </summary>
Public Module StartUp
    Public FrmMain As FrmMain
    Public MSP As MealServicePlanner
    Public ucKTH_DOC As ucKouteihyou_Document
    Public ucDSZ_DOC As ucDousenzu_Document
    Public ucToolBox As ucToolBox_Base

    <STAThread>
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(My.Forms.FrmMain)
    End Sub
End Module

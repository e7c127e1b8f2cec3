''' <summary>
''' アプリケーションの開始と共有のインスタンス
''' </summary>
Public Module StartUp
    ''' <summary>
    ''' These shared instances are read by other code through the module. They are declared here but
    ''' not assigned in this module.
    ''' </summary>
    Public FrmMain As FrmMain
    Public MSP As MealServicePlanner
    Public ucKTH_DOC As ucKouteihyou_Document
    Public ucDSZ_DOC As ucDousenzu_Document
    Public ucToolBox As ucToolBox_Base

    ''' <summary>
    ''' 引数にファイル（MSPF）があれば、画面の表示後に開く（RunApp はこの形で起動する）
    ''' </summary>
    <STAThread>
    Public Sub Main(args As String())
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' An argument that does not name an existing file is ignored, and the application starts
        ' without opening a document.
        If args.Length > 0 AndAlso IO.File.Exists(args(0)) Then
            ' Opening from the Shown handler delays MSP.OpenFile until the main window has been
            ' displayed.
            AddHandler My.Forms.FrmMain.Shown, Sub() MSP.OpenFile(args(0))
        End If
        ' The default form instance from My.Forms runs the message loop, and the Shown handler
        ' above is attached to that same instance.
        Application.Run(My.Forms.FrmMain)
    End Sub
End Module

''' <summary>
''' テストの実行：xunit.console をこのプロセスで動かす。プログラムはエントリアセンブリの名前と GUID を
''' 読む（Security）ので、テストのアセンブリがエントリになるよう、アプリケーションドメインを分けない。
''' </summary>
Public Module TestMain
    Public Function Main(args As String()) As Integer
        Dim runner As Reflection.Assembly = Reflection.Assembly.LoadFrom(args(0))
        ' The runner is given this assembly as its target, with app domains denied and parallel
        ' runs turned off.
        Return CInt(runner.EntryPoint.Invoke(Nothing, {New String() {GetType(TestMain).Assembly.Location, "-appdomains", "denied", "-parallel", "none"}}))
    End Function
End Module

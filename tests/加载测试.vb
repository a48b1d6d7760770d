Imports Microsoft.Win32

Public Class 加载测试

    Private Const 键 As String = "SOFTWARE\Autodesk\AutoCAD\R18.0\ACAD-8001:804\Applications\TC_注释标记"

    <Fact>
    Public Sub NETLOAD打印三行标语并登记按需加载()
        ' False suppresses the error when the key is missing, so the checks below see only what
        ' this load writes.
        Registry.LocalMachine.DeleteSubKeyTree(键, False)
        Dim 输出 = 运行()
        Assert.Contains(vbCrLf & "注释标记_ForAutoCAD2010加载成功。" & vbCrLf & "TcZhuShi,TcZhuShi1~TcZhuShi4" &
                        vbCrLf & "更多AutoCAD插件请访问www.cadplugins.example", 输出)
        Using k = Registry.LocalMachine.OpenSubKey(键)
            Assert.Equal(Mid(GetType(初始化设置).Assembly.CodeBase, 9), k.GetValue("loader"))
            Assert.Equal(4, k.GetValue("LoadCtrls"))
            Assert.Equal(1, k.GetValue("MANAGED"))
            Assert.Equal("TC_注释标记", k.GetValue("DESCRIPTION"))
            Using c = k.OpenSubKey("Commands")
                Assert.Equal({"TcZhuShi", "TcZhuShi1", "TcZhuShi2", "TcZhuShi3", "TcZhuShi4"}, c.GetValueNames().OrderBy(Function(n) n))
                ' Each command is stored as a value whose name and data are both the command name.
                Assert.All(c.GetValueNames(), Sub(n) Assert.Equal(n, c.GetValue(n)))
            End Using
        End Using
    End Sub

End Class

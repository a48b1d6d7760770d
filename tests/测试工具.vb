' 各测试共用控制台，也就共用 Console 与注册表，所以依次运行
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module 测试工具

    ''' <summary>像用户那样启动替身并加载插件（NETLOAD），逐行输入，返回全部输出。</summary>
    Function 运行(ByVal ParamArray 输入() As String) As String
        Dim 输出 As New StringWriter, 原输出 = Console.Out
        Console.SetIn(New StringReader(String.Join(vbLf, 输入)))
        Console.SetOut(输出)
        Try
            控制台.Main({GetType(初始化设置).Assembly.Location})
        Finally
            ' Output is restored even if Main throws; the input reader is left in place.
            Console.SetOut(原输出)
        End Try
        Return 输出.ToString()
    End Function

    ''' <summary>运行后替身列出的模型空间实体，每个一行。</summary>
    Function 模型空间(ByVal ParamArray 输入() As String) As String()
        Dim 输出 = 运行(输入)
        ' +5 skips the five characters of "模型空间:". Splitting on LF and CR with empties removed
        ' leaves one entry per entity.
        Return 输出.Substring(输出.IndexOf("模型空间:") + 5).Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
    End Function

End Module

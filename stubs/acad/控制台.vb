' AutoCAD 的替身（不是 AutoCAD）：控制台，代替用户的 NETLOAD 与命令行。
' 用法：mono acad.exe 插件.dll，之后每行输入一个命令名，或回答命令的提示。
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Module 控制台

    Public Function Main(ByVal args() As String) As Integer
        '安装 AutoCAD 2010 后就有的注册表项（Mono 把注册表存放在文件中）
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Autodesk\AutoCAD\R18.0\ACAD-8001:804\Applications").Close()
        Application.DocumentManager.MdiActiveDocument = New Document

        'NETLOAD：创建每个实现 IExtensionApplication 的类，调用其 Initialize
        Dim 程序集 = Assembly.LoadFrom(args(0))
        Dim 扩展 = 程序集.GetTypes().Where(Function(t) GetType(IExtensionApplication).IsAssignableFrom(t)) _
            .Select(Function(t) CType(Activator.CreateInstance(t), IExtensionApplication)).ToList()
        扩展.ForEach(Sub(e) e.Initialize())
        Dim 命令 = 程序集.GetTypes().SelectMany(Function(t) t.GetMethods()).Where(Function(m) m.IsDefined(GetType(CommandMethodAttribute))) _
            .ToDictionary(Function(m) m.GetCustomAttribute(Of CommandMethodAttribute)().GlobalName, StringComparer.OrdinalIgnoreCase)

        '命令行：每行一个命令名，不区分大小写
        Console.Write(vbLf & "命令: ")
        Dim 行 = Console.ReadLine()
        Do While 行 IsNot Nothing
            Dim 方法 As MethodInfo = Nothing
            ' A fresh instance is made for each command here, while AutoCAD keeps one instance of
            ' a command class per document.
            If 命令.TryGetValue(行.Trim(), 方法) Then
                方法.Invoke(If(方法.IsStatic, Nothing, Activator.CreateInstance(方法.DeclaringType)), Nothing)
            ElseIf 行.Trim() <> "" Then
                Console.Write(vbLf & "未知命令""" & 行.Trim() & """。")
            End If
            Console.Write(vbLf & "命令: ")
            行 = Console.ReadLine()
        Loop
        扩展.ForEach(Sub(e) e.Terminate())

        '列出模型空间中的全部实体
        Dim db = Application.DocumentManager.MdiActiveDocument.Database
        Console.WriteLine(vbLf & "模型空间:")
        Using tr = db.TransactionManager.StartTransaction()
            Dim 块表 As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            For Each id As ObjectId In CType(tr.GetObject(块表(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                Console.WriteLine(tr.GetObject(id, OpenMode.ForRead).ToString())
            Next
        End Using
        Return 0
    End Function

End Module

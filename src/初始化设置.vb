' Runs when the assembly is loaded into AutoCAD: it prints load messages to the active document's
' command line and registers the add-in for automatic loading. AutoLoad asks GetCADRegPath for the
' Applications registry path of the running AutoCAD release. It then writes, under
' HKEY_LOCAL_MACHINE, a key named after the application that holds the assembly path and the load
' mode, plus the command names when the mode is 4. Terminate does nothing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD
''' <summary>
''' Implementing IExtensionApplication makes AutoCAD call Initialize when the assembly is loaded and
''' Terminate when AutoCAD shuts down.
''' </summary>
Public Class 初始化设置
    Implements IExtensionApplication

    Private AppPath As String = My.Application.Info.DirectoryPath
    '当你的程序加载时(NETLOAD)，此函数被调用一次
    Public Sub Initialize() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Initialize
        ' Uses the active document, so a document must be open when the assembly is loaded.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        doc.Editor.WriteMessage(vbCrLf & "注释标记_ForAutoCAD2010加载成功。")
        doc.Editor.WriteMessage(vbCrLf & "TcZhuShi,TcZhuShi1~TcZhuShi4")
        doc.Editor.WriteMessage(vbCrLf & "更多AutoCAD插件请访问www.cadplugins.example")
        ' Registration is repeated on every load, and because the mode is 4 the five names passed
        ' here become values under the Commands subkey.
        AutoLoad("TC_注释标记", 4, "TcZhuShi", "TcZhuShi1", "TcZhuShi2", "TcZhuShi3", "TcZhuShi4")
    End Sub

    Public Sub Terminate() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Terminate
    End Sub

    ''' <summary>
    ''' Writes under HKEY_LOCAL_MACHINE, which needs write access there. If the key cannot be opened
    ''' for writing, or the version is not listed, nothing is written. An error does not escape: it
    ''' shows 添加失败.
    ''' </summary>
    Sub AutoLoad(ByVal AppName As String, ByVal LoadCtrls As Integer, ByVal ParamArray CMDs() As String)
        '加载程序是,写入启动信息
        '第一个参数,为你本程序的名称,即DESCRIPTION
        '第二个参数,为加载状态 3表示自动加载,4表示能自动加载，也能手动加载
        '第三个参数,表示命令中的命令,语法为 "CMD1","CMD2","CMD3" ...
        On Error Resume Next '出错时继续,最后由 Err.Number 提示添加失败

        '获取程序所在的路径名
        Dim StrPath As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
        '去除路径中的file:///
        If StrComp(LCase(Left(StrPath, 8)), "file:///") = 0 Then
            StrPath = Mid(StrPath, 9)
        End If
        ' Empty when the running release is not listed in GetCADRegPath.
        Dim RegPath As String = GetCADRegPath() '获取应用程序信息的位置
        Dim RegLocalKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        Dim RegKey1, RegKey2 As Microsoft.Win32.RegistryKey
        ' If opening for write fails, RegKey1 stays Nothing or Err is set, and the writing block
        ' below is skipped.
        RegKey1 = RegLocalKey.OpenSubKey(RegPath, True) '获取相应目录,Ture表示可写
        If RegKey1 IsNot Nothing AndAlso RegPath <> "" Then
            '信息项
            RegKey1.CreateSubKey(AppName).Close()
            '可写的信息项
            RegKey2 = RegLocalKey.OpenSubKey(RegPath & AppName, True)
            RegKey2.SetValue("loader", StrPath)             '文件路径
            RegKey2.SetValue("LoadCtrls", LoadCtrls)        '加载方式
            RegKey2.SetValue("MANAGED", 1)                  '托管程序标记,不能为空,值不重要
            RegKey2.SetValue("DESCRIPTION", AppName)        '程序在CAD显示的名称

            If LoadCtrls = 4 Then '如果加载状态为4,则也要写入所需的命令
                RegKey2.CreateSubKey("Commands").Close()
                Dim RegCMD As Microsoft.Win32.RegistryKey = RegLocalKey.OpenSubKey(RegPath & AppName & "\Commands", True)
                ' Each command name is stored both as the value name and as its data.
                For Each CMD In CMDs
                    RegCMD.SetValue(CMD, CMD)
                Next CMD
                RegCMD.Close()
            End If
            RegKey2.Close()
        End If
        If RegKey1 IsNot Nothing Then RegKey1.Close()
        If Err.Number > 0 Then MsgBox("添加失败")
    End Sub
    '获取不同CAD版本的注册表中信息的路径
    Public Function GetCADRegPath() As String
        Dim strCADVersion As String '用于获取CAD的版本信息
        ' Takes the first four characters of the version text, for example 18.0.x.x gives 18.0,
        ' which assumes a two-digit major number.
        strCADVersion = Application.Version.ToString.Substring(0, 4)
        Dim strVRegKey As String = "" '用于获取注册表中的路径
        ' Each listed release maps to its own Applications key ending in a backslash; any other
        ' release gives an empty string, and AutoLoad then writes nothing.
        Select Case strCADVersion
            Case "16.2"                                                             'ACAD-2006
                strVRegKey = "SOFTWARE\Autodesk\AutoCAD\R16.2\ACAD-4001:804\Applications\"
            Case "17.0"                                                             'ACAD-2007
                strVRegKey = "SOFTWARE\Autodesk\AutoCAD\R17.0\ACAD-5001:804\Applications\"
            Case "17.1"                                                             'ACAD-2008
                strVRegKey = "SOFTWARE\Autodesk\AutoCAD\R17.1\ACAD-6001:804\Applications\"
            Case "17.2"                                                             'ACAD-2009
                strVRegKey = "SOFTWARE\Autodesk\AutoCAD\R17.2\ACAD-7001:804\Applications\"

            Case "18.0"                                                      'ACAD-2010
                strVRegKey = "SOFTWARE\Autodesk\AutoCAD\R18.0\ACAD-8001:804\Applications\"
            Case "18.1"                                                      'ACAD-2011
                strVRegKey = "SOFTWARE\Autodesk\AutoCAD\R18.1\ACAD-9001:804\Applications\"
            Case "18.2"                                                      'ACAD-2012
                strVRegKey = "SOFTWARE\Autodesk\AutoCAD\R18.2\ACAD-A001:804\Applications\"

            Case "19.0"                                                      'ACAD-2013
                strVRegKey = "SOFTWARE\Autodesk\AutoCAD\R19.0\ACAD-B001:804\Applications\"
            Case "19.1"                                                      'ACAD-2014
                strVRegKey = "SOFTWARE\Autodesk\AutoCAD\R19.1\ACAD-D001:804\Applications\"

            Case "20.0"                                                      'ACAD-2015
                strVRegKey = "SOFTWARE\Autodesk\AutoCAD\R20.0\ACAD-E001:804\Applications\"
            Case "20.1"                                                      'ACAD-2016
                strVRegKey = "SOFTWARE\Autodesk\AutoCAD\R20.1\ACAD-F001:804\Applications\"

            Case Else
                strVRegKey = ""
        End Select
        '返回字符串
        GetCADRegPath = strVRegKey

    End Function

End Class

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' 注释标记的命令：选取矩形的两个对角点，拖动指定引线点，确定后把标记加入模型空间。
''' </summary>
Public Class 注释标记命令

    ''' <summary>
    ''' TcZhuShi, TcZhuShi1 and TcZhuShi2 differ only in the jig each one builds. Each hands the
    ''' jig's Ent array to 绘制 as the entities to add.
    ''' </summary>
    <CommandMethod("TcZhuShi")> _
    Public Sub TcZhuShi() '圆角矩形框
        绘制(Function(PT1, PT2) New 绘制注释标记(PT1, PT2), Function(Jig) Jig.Ent)
    End Sub

    <CommandMethod("TcZhuShi1")> _
    Public Sub TcZhuShi1() '带引线的椭圆
        绘制(Function(PT1, PT2) New 绘制注释标记1(PT1, PT2), Function(Jig) Jig.Ent)
    End Sub

    <CommandMethod("TcZhuShi2")> _
    Public Sub TcZhuShi2() '直角矩形框
        绘制(Function(PT1, PT2) New 绘制注释标记2(PT1, PT2), Function(Jig) Jig.Ent)
    End Sub

    '由矩形的两个对角点求其中心、宽和高
    Friend Shared Sub 矩形(ByVal PT1 As Point3d, ByVal PT2 As Point3d, ByRef StartPt As Point3d, ByRef L As Double, ByRef H As Double)
        ' The centre is the midpoint of the two corners. For example, corners (0,0) and (50,20)
        ' give (25,10), L=50 and H=20; Abs makes the corner order irrelevant.
        StartPt = New Point3d((PT1.X + PT2.X) / 2, (PT1.Y + PT2.Y) / 2, (PT1.Z + PT2.Z) / 2)
        L = Math.Abs(PT2.X - PT1.X)
        H = Math.Abs(PT2.Y - PT1.Y)
    End Sub

    '任一提示取消或回车，都不添加实体
    Private Sub 绘制(Of T As DrawJig)(ByVal 新建 As Func(Of Point3d, Point3d, T), ByVal 实体 As Func(Of T, Entity()))
        Dim PT1, PT2 As Point3d
        ' GetPointByCorner returns False if either corner prompt is cancelled or answered with
        ' Enter, and then no jig is built.
        If Not GetPointByCorner(PT1, PT2) Then Return
        ' The jig is built only after both corners are known, because its constructor fixes the
        ' centre and size.
        Dim Jig As T = 新建(PT1, PT2)
        ' Up to this point the entities exist only as preview graphics.
        If Application.DocumentManager.MdiActiveDocument.Editor.Drag(Jig).Status <> PromptStatus.OK Then Return
        For Each E As Entity In 实体(Jig)
            AddEnt(E)
        Next
    End Sub

End Class

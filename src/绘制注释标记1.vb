' Previews an elliptical arc inscribed in a rectangle, with a 60-degree opening facing the cursor
' and a two-segment leader from the arc's ends to the cursor. The constructor gets the centre and
' sizes via 注释标记命令.矩形. Sampler rebuilds both entities into Ent on each cursor move, and WorldDraw
' draws every element of Ent.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Public Class 绘制注释标记1
    Inherits DrawJig

    ''' <summary>
    ''' Has two slots: index 0 holds the leader polyline and index 1 the ellipse arc.
    ''' </summary>
    Friend Ent(1) As Entity     'Entity数组，
    Private EL As Ellipse ' 新建椭圆
    Private PL As Polyline '新建 PL
    Private DBT As DBText
    Private StartPt As Point3d   ' 开始点
    Private EndPt As Point3d     ' 最后一点
    Private L As Double
    Private H As Double '椭圆的长和短轴
    ''' <summary>
    ''' IY and IX keep the side chosen in the previous sample so the base point follows it.
    ''' </summary>
    Private IY As Int16 = 1
    Private IX As Int16 = 1

    Public Sub New(ByVal PT1 As Point3d, ByVal PT2 As Point3d)
        注释标记命令.矩形(PT1, PT2, StartPt, L, H)
    End Sub

    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        '请求鼠标在绘图区域内指点
        Dim opts As New JigPromptPointOptions(vbCrLf & "请指定下一点:")
        Dim ppr As PromptPointResult
        Dim Pt1 As Point3d ' 椭圆的第二点
        Dim V1 As Vector3d
        opts.Cursor = CursorType.RectangleCursor
        ' The major axis lies along the longer side; when the sides are equal it falls to the Y
        ' branch.
        If L > H Then
            opts.BasePoint = GetPointXY(StartPt, 0, H / 2 * IY)
        Else
            opts.BasePoint = GetPointXY(StartPt, L / 2 * IX, 0)
        End If
        opts.UseBasePoint = True
        ppr = prompts.AcquirePoint(opts)
        Pt1 = ppr.Value
        ' 取出拖动时，鼠标点击的坐标值
        If Pt1 <> EndPt Then
            If L > H Then
                ' The major axis is half the width along X, with radius ratio H/L; for example, L
                ' = 100 and H = 40 give semi-axes 50 and 20. The arc runs from 120 to 60 degrees,
                ' leaving out the top, or from 300 to 240 degrees, leaving out the bottom,
                ' depending on whether the cursor is above the centre.
                V1 = New Vector3d(L / 2, 0, 0)
                If Pt1.Y > StartPt.Y Then
                    IY = 1
                    EL = New Ellipse(StartPt, Vector3d.ZAxis, V1, H / L, Math.PI / 180 * 120, Math.PI / 180 * 60)
                Else
                    IY = -1
                    EL = New Ellipse(StartPt, Vector3d.ZAxis, V1, H / L, Math.PI / 180 * 300, Math.PI / 180 * 240)
                End If
            Else
                ' Here the major axis points along +Y, so angles count from +Y. The 60–120 gap
                ' then sits on the -X side and the 240–300 gap on the +X side, which matches the
                ' cursor test on X.
                V1 = New Vector3d(0, H / 2, 0)
                If Pt1.X > StartPt.X Then
                    IX = 1
                    EL = New Ellipse(StartPt, Vector3d.ZAxis, V1, L / H, Math.PI / 180 * 300, Math.PI / 180 * 240)
                Else
                    IX = -1
                    EL = New Ellipse(StartPt, Vector3d.ZAxis, V1, L / H, Math.PI / 180 * 120, Math.PI / 180 * 60)
                End If
            End If
            ' The arc's end points anchor the leader, so the line from Pt01 to the cursor to Pt02
            ' closes the opening.
            Dim Pt01 As Point3d = EL.StartPoint
            Dim Pt02 As Point3d = EL.EndPoint
            PL = New Polyline()
            PL.AddVertexAt(0, New Point2d(Pt01.X, Pt01.Y), 0, 0, 0)
            PL.AddVertexAt(1, New Point2d(Pt1.X, Pt1.Y), 0, 0, 0)
            PL.AddVertexAt(2, New Point2d(Pt02.X, Pt02.Y), 0, 0, 0)
            Ent(0) = PL
            Ent(1) = EL

            EndPt = Pt1

            Return SamplerStatus.OK
        Else
            Return SamplerStatus.NoChange
        End If
    End Function

    ''' <summary>
    ''' Draws every element of Ent, so both slots must be filled by Sampler first.
    ''' </summary>
    Protected Overrides Function WorldDraw(ByVal Draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
        ' 定制Drawable，并使用了WorldDraw方法，用来生成图形

        For Each En As Entity In Ent
            Draw.Geometry.Draw(En)
            ' 使用Draw.Geometry.Draw()将图形绘制在视窗中（这种方法显示的对象不存在数据
            ' 库中，仅是在视觉上的显示，无法被修改）。
        Next

        Return True
    End Function
End Class

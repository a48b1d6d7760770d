' Previews a closed rectangular polyline frame with a centred gap, one fifth of the width, in its
' bottom or top edge, from which two lines run to the cursor to form a pointer. The constructor
' gets centre, width and height via 注释标记命令.矩形. Sampler rebuilds the polyline into Ent(0) on each
' move, and WorldDraw draws only that entity.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class 绘制注释标记2
    Inherits DrawJig 'DrawJig

    Friend Ent(0) As Entity     'Entity数组
    Private PL As Polyline '新建 PL
    Private DBT As DBText
    Private StartPt As Point3d   ' 开始点
    Private EndPt As Point3d     ' 最后一点
    Private L As Double
    Private H As Double
    ''' <summary>
    ''' 1 puts the gap on the edge below the centre and -1 on the edge above. It is kept so the next
    ''' base point follows it.
    ''' </summary>
    Private I As Int16 = 1

    Public Sub New(ByVal PT1 As Point3d, ByVal PT2 As Point3d)
        注释标记命令.矩形(PT1, PT2, StartPt, L, H)
    End Sub

    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        '请求鼠标在绘图区域内指点
        Dim opts As New JigPromptPointOptions(vbCrLf & "请指定下一点:")
        Dim ppr As PromptPointResult
        Dim Pt1 As Point3d ' 多段线的下一点点

        opts.Cursor = CursorType.RectangleCursor
        opts.BasePoint = GetPointAR(StartPt, H / 2, -90 * I)
        opts.UseBasePoint = True
        ppr = prompts.AcquirePoint(opts)
        Pt1 = ppr.Value

        ' An unchanged point returns NoChange and keeps the previous frame.
        If Pt1 <> EndPt Then
            I = 1
            ' A cursor strictly above the centre moves the gap to the top edge; at or below it,
            ' the gap stays on the bottom.
            If Pt1.Y > StartPt.Y Then I = -1
            Dim Pt0 As New Point2d(Pt1.X, Pt1.Y)
            ' With centre (0,0), L = 100, H = 40 and I = 1, the gap runs from (-10,-20) to
            ' (10,-20) and the corners are at (±50,±20). The vertex order runs tip, left end of
            ' the gap, the four corners, then the right end of the gap.
            Dim Pt2 As New Point2d(StartPt.X - L / 10, StartPt.Y - I * H / 2)
            Dim Pt3 As New Point2d(StartPt.X - L / 2, StartPt.Y - I * H / 2)
            Dim Pt4 As New Point2d(StartPt.X - L / 2, StartPt.Y + I * H / 2)
            Dim Pt5 As New Point2d(StartPt.X + L / 2, StartPt.Y + I * H / 2)
            Dim Pt6 As New Point2d(StartPt.X + L / 2, StartPt.Y - I * H / 2)
            Dim Pt7 As New Point2d(StartPt.X + L / 10, StartPt.Y - I * H / 2)
            PL = New Polyline()
            PL.AddVertexAt(0, Pt0, 0, 0, 0)
            PL.AddVertexAt(1, Pt2, 0, 0, 0)
            PL.AddVertexAt(2, Pt3, 0, 0, 0)
            PL.AddVertexAt(3, Pt4, 0, 0, 0)
            PL.AddVertexAt(4, Pt5, 0, 0, 0)
            PL.AddVertexAt(5, Pt6, 0, 0, 0)
            PL.AddVertexAt(6, Pt7, 0, 0, 0)
            ' Closing adds the segment from Pt7 back to the tip, which forms the pointer's second
            ' side.
            PL.Closed = True
            Ent(0) = PL

            EndPt = Pt1
            Return SamplerStatus.OK
        Else
            Return SamplerStatus.NoChange
        End If
    End Function

    Protected Overrides Function WorldDraw(ByVal Draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
        Draw.Geometry.Draw(Ent(0))
        '　使用Draw.Geometry.Draw()将图形绘制在视窗中（这种方法显示的对象不存在数据
        ' 库中，仅是在视觉上的显示，无法被修改）。
        Return True
    End Function


End Class

' Previews, while the cursor moves, a closed polyline frame around a rectangle, with
' quarter-circle notches cut into its four corners and a pointer running from a gap in one
' horizontal edge out to the cursor. The constructor gets the rectangle through 注释标记命令.矩形. Sampler
' rebuilds the whole polyline into Ent(0) on each cursor move, and WorldDraw draws only that
' stored entity.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Public Class 绘制注释标记
    Inherits DrawJig

    ''' <summary>
    ''' Friend, so other code in the assembly can take the last shape built by Sampler.
    ''' </summary>
    Friend Ent(0) As Entity     'Entity数组
    Private PL As Polyline '新建 PL
    Private DBT As DBText
    Private StartPt As Point3d   ' 开始点
    Private EndPt As Point3d     ' 最后一点
    Private L As Double
    Private H As Double
    ''' <summary>
    ''' Sets which side gets the pointer: 1 puts the gap on the edge below the centre and -1 on the
    ''' edge above. It is kept between samples so the next base point follows the last choice.
    ''' </summary>
    Private I As Int16 = 1

    ''' <summary>
    ''' StartPt, L and H get their values only through this call. Sampler treats them as the
    ''' rectangle's centre, full width and full height.
    ''' </summary>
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

        ' An unchanged point returns NoChange, so the preview is not rebuilt.
        If Pt1 <> EndPt Then
            I = 1
            Dim A As Double = -Math.Tan(Math.PI / 8)
            If Pt1.Y > StartPt.Y Then
                I = -1
                A = -1 * A
            End If

            ' Notch radius. Assigning to Long rounds it: with L = 100 and H = 40 it is 8, and a
            ' smaller side of 42 gives 8.4, rounded to 8.
            Dim J As Long = Math.Min(L, H) / 5
            Dim Pt0 As New Point2d(Pt1.X, Pt1.Y)
            ' Each corner PtN gets one point moved J along its horizontal edge and one moved J
            ' along its vertical edge, and only these moved points become vertices. With centre
            ' (0,0), L = 100, H = 40 and I = 1, the gap runs from (-10,-20) to (10,-20), Pt2N is
            ' (-42,-20) and Pt3 is (-50,-12).
            Dim Pt1N As New Point2d(StartPt.X - L / 10, StartPt.Y - I * H / 2)
            Dim Pt2 As New Point2d(StartPt.X - L / 2, StartPt.Y - I * H / 2)
            Dim Pt2N As New Point2d(Pt2.X + J, Pt2.Y)
            Dim Pt3 As New Point2d(Pt2.X, Pt2.Y + J * I)
            Dim Pt4 As New Point2d(StartPt.X - L / 2, StartPt.Y + I * H / 2)
            Dim Pt4N As New Point2d(Pt4.X + J, Pt4.Y)
            Dim Pt5 As New Point2d(Pt4.X, Pt4.Y - J * I)
            Dim Pt6 As New Point2d(StartPt.X + L / 2, StartPt.Y + I * H / 2)
            Dim Pt6N As New Point2d(Pt6.X - J, Pt6.Y)
            Dim Pt7 As New Point2d(Pt6.X, Pt6.Y - J * I)
            Dim Pt8 As New Point2d(StartPt.X + L / 2, StartPt.Y - I * H / 2)
            Dim Pt8N As New Point2d(Pt8.X - J, Pt8.Y)
            Dim Pt9 As New Point2d(Pt8.X, Pt8.Y + J * I)
            Dim Pt10 As New Point2d(StartPt.X + L / 10, StartPt.Y - I * H / 2)
            PL = New Polyline()
            ' Vertex order is tip, gap end, then each corner as a line end plus an arc of radius
            ' J. Closing adds the segment from Pt10 back to the tip, which forms the pointer's
            ' second side.
            PL.AddVertexAt(0, Pt0, 0, 0, 0)
            PL.AddVertexAt(1, Pt1N, 0, 0, 0)
            PL.AddVertexAt(2, Pt2N, A, 0, 0)
            PL.AddVertexAt(3, Pt3, 0, 0, 0)
            PL.AddVertexAt(4, Pt5, A, 0, 0)
            PL.AddVertexAt(5, Pt4N, 0, 0, 0)
            PL.AddVertexAt(6, Pt6N, A, 0, 0)
            PL.AddVertexAt(7, Pt7, 0, 0, 0)
            PL.AddVertexAt(8, Pt9, A, 0, 0)
            PL.AddVertexAt(9, Pt8N, 0, 0, 0)
            PL.AddVertexAt(10, Pt10, 0, 0, 0)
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
        Return True
    End Function

End Class

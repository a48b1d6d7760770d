' AutoCAD .NET API 的替身（不是 AutoCAD）：命令行提示与拖动（jig）。
' 每个提示写出提示语并读入一行：x,y 或 x,y,z 为拾取的点，空行为回车，其他为取消。
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        OK
        None
        Cancel
    End Enum

    Public Enum SamplerStatus
        OK
        NoChange
        Cancel
    End Enum

    Public Enum CursorType
        RectangleCursor
    End Enum

    Public Class PromptResult
        Public ReadOnly Status As PromptStatus
        Friend Sub New(ByVal status As PromptStatus)
            Me.Status = status
        End Sub
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Public ReadOnly Value As Point3d
        Friend Sub New(ByVal status As PromptStatus, ByVal value As Point3d)
            MyBase.New(status)
            Me.Value = value
        End Sub
    End Class

    Public Class PromptPointOptions
        Public Message As String
        Public AllowNone As Boolean
        Public Sub New(ByVal message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class PromptCornerOptions
        Inherits PromptPointOptions
        Public BasePoint As Point3d
        Public Sub New(ByVal message As String, ByVal basePoint As Point3d)
            MyBase.New(message)
            Me.BasePoint = basePoint
        End Sub
    End Class

    Public Class JigPromptPointOptions
        Inherits PromptCornerOptions
        Public Cursor As CursorType
        Public UseBasePoint As Boolean
        Public Sub New(ByVal message As String)
            MyBase.New(message, Nothing)
        End Sub
    End Class

    Public Class Editor
        Public Sub WriteMessage(ByVal message As String)
            Console.Write(message)
        End Sub

        Public Function GetPoint(ByVal options As PromptPointOptions) As PromptPointResult
            WriteMessage(options.Message)
            Dim 行 = Console.ReadLine()
            ' An empty line gives None even when AllowNone is False, while AutoCAD rejects Enter
            ' unless AllowNone is set.
            If 行 = "" Then Return New PromptPointResult(If(行 Is Nothing, PromptStatus.Cancel, PromptStatus.None), Nothing)
            Dim 数 = 行.Split(","c), x, y, z As Double
            Dim c = Globalization.CultureInfo.InvariantCulture, f = Globalization.NumberStyles.Float
            If 数.Length <= 3 AndAlso 数.Length >= 2 AndAlso Double.TryParse(数(0), f, c, x) AndAlso Double.TryParse(数(1), f, c, y) _
                AndAlso (数.Length = 2 OrElse Double.TryParse(数(2), f, c, z)) Then
                Return New PromptPointResult(PromptStatus.OK, New Point3d(x, y, z))
            End If
            Return New PromptPointResult(PromptStatus.Cancel, Nothing)
        End Function

        Public Function GetCorner(ByVal options As PromptCornerOptions) As PromptPointResult
            ' No rubber-band rectangle is shown from BasePoint; this is plain GetPoint here.
            Return GetPoint(options)
        End Function

        '替身以命令行代替鼠标：取样一次，取样有变化时预览
        Public Function Drag(ByVal jig As DrawJig) As PromptResult
            ' AutoCAD keeps calling Sampler and WorldDraw as the cursor moves until a point is
            ' accepted.
            Dim 提示 As New JigPrompts(Me)
            If jig.取样(提示) = SamplerStatus.OK Then jig.预览()
            Return New PromptResult(提示.状态)
        End Function
    End Class

    Public Class JigPrompts
        Private ReadOnly 编辑器 As Editor
        Friend 状态 As PromptStatus
        Friend Sub New(ByVal ed As Editor)
            编辑器 = ed
        End Sub
        ''' <summary>
        ''' Cursor, BasePoint and UseBasePoint are ignored here, so no rubber-band line is drawn
        ''' from the base point.
        ''' </summary>
        Public Function AcquirePoint(ByVal options As JigPromptPointOptions) As PromptPointResult
            AcquirePoint = 编辑器.GetPoint(options)
            状态 = AcquirePoint.Status
        End Function
    End Class

    Public MustInherit Class DrawJig
        Protected MustOverride Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Protected MustOverride Function WorldDraw(ByVal draw As GraphicsInterface.WorldDraw) As Boolean
        Friend Function 取样(ByVal prompts As JigPrompts) As SamplerStatus
            Return Sampler(prompts)
        End Function
        Friend Sub 预览()
            WorldDraw(New GraphicsInterface.WorldDraw)
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.GraphicsInterface

    Public Class WorldDraw
        Public ReadOnly Geometry As New WorldGeometry
    End Class

    Public Class WorldGeometry
        Public Function Draw(ByVal value As DatabaseServices.Entity) As Boolean
            Console.WriteLine(vbLf & "预览: " & value.ToString())
            Return True
        End Function
    End Class

End Namespace

' AutoCAD .NET API 的替身（不是 AutoCAD）：图形数据库、事务、符号表、实体与颜色。
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.Colors

    Public Enum ColorMethod
        ByAci
    End Enum

    Public Class Color
        Public ReadOnly ColorIndex As Short
        Private Sub New(ByVal index As Short)
            ColorIndex = index
        End Sub
        Public Shared Function FromColorIndex(ByVal method As ColorMethod, ByVal index As Short) As Color
            Return New Color(index)
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead
        ForWrite
    End Enum

    Public Enum LineWeight
        ByLayer = -1
    End Enum

    '对象的句柄：直接指向数据库中的对象
    Public Structure ObjectId
        Friend 对象 As DBObject
    End Structure

    Public Class DBObject
        Public Property ObjectId As ObjectId
        ''' <summary>
        ''' Empty in this stub, whereas AutoCAD's UpgradeOpen switches an object opened for read to
        ''' write mode.
        ''' </summary>
        Public Sub UpgradeOpen()
        End Sub
        Friend Function 加入() As ObjectId
            ObjectId = New ObjectId With {.对象 = Me}
            Return ObjectId
        End Function
    End Class

    Public Class Entity
        Inherits DBObject
    End Class

    Public Class DBText
        Inherits Entity
    End Class

    Public Class Polyline
        Inherits Entity
        Public Property Closed As Boolean
        Private ReadOnly 顶点 As New List(Of Point2d), 凸度 As New List(Of Double)
        ''' <summary>
        ''' Start and end widths are ignored here, while AutoCAD stores them on each vertex.
        ''' </summary>
        Public Sub AddVertexAt(ByVal index As Integer, ByVal pt As Point2d, ByVal bulge As Double, ByVal startWidth As Double, ByVal endWidth As Double)
            顶点.Insert(index, pt)
            凸度.Insert(index, bulge)
        End Sub
        Public Overrides Function ToString() As String
            Dim s = "多段线 闭合=" & Closed
            For k = 0 To 顶点.Count - 1
                s &= " " & 顶点(k).ToString() & "凸度" & Point2d.数(凸度(k))
            Next
            Return s
        End Function
    End Class

    Public Class Ellipse
        Inherits Entity
        Private ReadOnly 圆心 As Point3d, 长轴, 短轴 As Vector3d, 比率, 起始, 终止 As Double
        '参数 t 处的点 = 圆心 + 长轴·cos t + 短轴·sin t，短轴 = 法向 × 长轴 × 比率
        Public Sub New(ByVal center As Point3d, ByVal unitNormal As Vector3d, ByVal majorAxis As Vector3d, ByVal radiusRatio As Double, ByVal startAngle As Double, ByVal endAngle As Double)
            圆心 = center : 长轴 = majorAxis : 比率 = radiusRatio : 起始 = startAngle : 终止 = endAngle
            ' No check on radiusRatio here; AutoCAD's Ellipse rejects a ratio that is not above
            ' zero and at most one.
            Dim v = unitNormal.叉积(majorAxis)
            短轴 = New Vector3d(v.X * radiusRatio, v.Y * radiusRatio, v.Z * radiusRatio)
        End Sub
        Private Function 点(ByVal t As Double) As Point3d
            Dim c = Math.Cos(t), s = Math.Sin(t)
            Return New Point3d(圆心.X + 长轴.X * c + 短轴.X * s, 圆心.Y + 长轴.Y * c + 短轴.Y * s, 圆心.Z + 长轴.Z * c + 短轴.Z * s)
        End Function
        Public ReadOnly Property StartPoint As Point3d
            Get
                Return 点(起始)
            End Get
        End Property
        Public ReadOnly Property EndPoint As Point3d
            Get
                Return 点(终止)
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return "椭圆 圆心" & 圆心.ToString() & " 长轴" & 长轴.ToString() & " 比率" & Point2d.数(比率) & " 参数" & Point2d.数(起始) & "~" & Point2d.数(终止) & " 起点" & StartPoint.ToString() & " 终点" & EndPoint.ToString()
        End Function
    End Class

    Public Class SymbolTableRecord
        Inherits DBObject
        Public Name As String
    End Class

    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable
        Public Const ModelSpace As String = "*Model_Space"
        Friend 实体 As New List(Of ObjectId)
        Public Function AppendEntity(ByVal entity As Entity) As ObjectId
            实体.Add(entity.加入())
            Return entity.ObjectId
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return 实体.GetEnumerator()
        End Function
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Public Color As Colors.Color
        Public LineWeight As LineWeight
        Public IsPlottable As Boolean
        Public LinetypeObjectId As ObjectId
    End Class

    Public Class LinetypeTableRecord
        Inherits SymbolTableRecord
    End Class

    '符号表：名称不区分大小写
    Public Class SymbolTable
        Inherits DBObject
        Friend 记录 As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        Public Function Has(ByVal name As String) As Boolean
            Return 记录.ContainsKey(name)
        End Function
        Default Public ReadOnly Property Item(ByVal name As String) As ObjectId
            Get
                Return 记录(name)
            End Get
        End Property
        Public Function Add(ByVal record As SymbolTableRecord) As ObjectId
            记录.Add(record.Name, record.加入())
            Return record.ObjectId
        End Function
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class

    Public Class LayerTable
        Inherits SymbolTable
    End Class

    Public Class LinetypeTable
        Inherits SymbolTable
    End Class

    Public Class Database
        Public ReadOnly Property TransactionManager As New TransactionManager(Me)
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property LinetypeTableId As ObjectId
        Public Property Clayer As ObjectId
        Private ReadOnly 表() As SymbolTable = {New BlockTable, New LayerTable, New LinetypeTable}

        Public Sub New()
            BlockTableId = 表(0).加入() : LayerTableId = 表(1).加入() : LinetypeTableId = 表(2).加入()
            表(0).Add(New BlockTableRecord With {.Name = BlockTableRecord.ModelSpace})
            Clayer = 表(1).Add(New LayerTableRecord With {.Name = "0", .IsPlottable = True})
            表(2).Add(New LinetypeTableRecord With {.Name = "Continuous"})
        End Sub

        '从替身旁的线型文件（.lin 文本格式）中读出一个线型，加入线型表
        Public Sub LoadLineTypeFile(ByVal name As String, ByVal fileName As String)
            ' Looks only beside the stub's executable, while AutoCAD searches its support file
            ' paths.
            Dim 文件 = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName)
            For Each 行 In IO.File.ReadAllLines(文件)
                Dim 名 = 行.TrimStart("*"c).Split(","c)(0).Trim()
                If 行.StartsWith("*") AndAlso String.Equals(名, name, StringComparison.OrdinalIgnoreCase) Then
                    If Not 表(2).Has(名) Then 表(2).Add(New LinetypeTableRecord With {.Name = 名})
                    Return
                End If
            Next
            Throw New ArgumentException("eUndefinedLineType: " & name)
        End Sub

        '记下各表与当前图层；返回的过程把它们还原
        Friend Function 快照() As Action
            Dim 记录 = 表.Select(Function(t) New Dictionary(Of String, ObjectId)(t.记录, StringComparer.OrdinalIgnoreCase)).ToArray()
            Dim 模型空间 As BlockTableRecord = 表(0)(BlockTableRecord.ModelSpace).对象
            Dim 实体 = New List(Of ObjectId)(模型空间.实体), 当前层 = Clayer
            Return Sub()
                       For k = 0 To 表.Length - 1
                           表(k).记录 = 记录(k)
                       Next
                       模型空间.实体 = 实体
                       Clayer = 当前层
                   End Sub
        End Function
    End Class

    Public Class TransactionManager
        Private ReadOnly 数据库 As Database
        Friend Sub New(ByVal db As Database)
            数据库 = db
        End Sub
        Public Function StartTransaction() As Transaction
            Return New Transaction(数据库.快照())
        End Function
    End Class

    '未提交就释放的事务撤销其中所做的一切
    Public Class Transaction
        Implements IDisposable
        Private 还原 As Action
        Friend Sub New(ByVal 还原 As Action)
            Me.还原 = 还原
        End Sub
        ''' <summary>
        ''' The open mode is ignored and the object itself is handed back. AutoCAD opens it in the
        ''' requested mode and refuses writes to an object opened for read.
        ''' </summary>
        Public Function GetObject(ByVal id As ObjectId, ByVal mode As OpenMode) As DBObject
            Return id.对象
        End Function
        ''' <summary>
        ''' Empty in this stub; AutoCAD uses this call to tie a new object to the transaction.
        ''' </summary>
        Public Sub AddNewlyCreatedDBObject(ByVal obj As DBObject, ByVal add As Boolean)
        End Sub
        Public Sub Commit()
            还原 = Nothing
        End Sub
        ''' <summary>
        ''' This rollback restores only table entries, the model-space list and the current layer.
        ''' AutoCAD's abort also undoes property changes on opened objects.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If 还原 IsNot Nothing Then 还原()
            还原 = Nothing
        End Sub
    End Class

End Namespace

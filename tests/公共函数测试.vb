Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

'直接调用 Module1；每个测试用一个新图形，提示从 Console 读入回答
Public Class 公共函数测试

    ''' <summary>
    ''' This database is taken from the document installed by the constructor, and every helper
    ''' check reads it.
    ''' </summary>
    Private ReadOnly db As Database

    Public Sub New()
        ' Each test gets a new Document and so a new Database, so layers and entities from other
        ' tests never show up here.
        Application.DocumentManager.MdiActiveDocument = New Document
        db = Application.DocumentManager.MdiActiveDocument.Database
    End Sub

    Private Shared Sub 回答(ByVal ParamArray 行() As String)
        ' Each answer becomes one ReadLine. Once they run out, ReadLine gives Nothing, which the
        ' stub treats as cancel, and all prompt text is discarded.
        Console.SetIn(New StringReader(String.Join(vbLf, 行)))
        Console.SetOut(TextWriter.Null)
    End Sub

    Private Function 图层(ByVal 名称 As String) As LayerTableRecord
        Using tr = db.TransactionManager.StartTransaction()
            Dim 层表 As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
            ' The transaction is never committed, but it is only read, so the stub's rollback on
            ' dispose leaves the tables as they were.
            Return If(层表.Has(名称), tr.GetObject(层表(名称), OpenMode.ForRead), Nothing)
        End Using
    End Function

    <Fact>
    Public Sub 按距离角度或偏移求点_Z不变()
        Dim P = GetPointAR(New Point3d(1, 2, 3), 10, 90)
        ' Angle 90 is in degrees, and cos 90° in floating point is not exactly zero. X is
        ' therefore only close to 1, which is why the checks below use nine-digit precision.
        Assert.NotEqual(1.0, P.X)
        Assert.Equal(1.0, P.X, 9)
        Assert.Equal(12.0, P.Y, 9)
        Assert.Equal(3.0, P.Z)
        Dim Q = GetPointAR(New Point2d(0, 0), 2, 180)
        Assert.Equal(-2.0, Q.X, 9)
        Assert.Equal(0.0, Q.Y, 9)
        ' GetPointXY adds the offsets and keeps Z: (1+4, 2-5, 3) = (5,-3,3).
        Assert.True(GetPointXY(New Point3d(1, 2, 3), 4, -5) = New Point3d(5, -3, 3))
    End Sub

    <Fact>
    Public Sub GetPointByCorner_两点都选到才为True()
        Dim PT1, PT2 As Point3d
        回答("1,2", "3,4,5")
        Assert.True(GetPointByCorner(PT1, PT2))
        Assert.True(PT1 = New Point3d(1, 2, 0) AndAlso PT2 = New Point3d(3, 4, 5))
        Dim 原PT2 = New Point3d(9, 9, 9)
        PT2 = 原PT2
        回答("6,7", "x")
        Assert.False(GetPointByCorner(PT1, PT2))
        Assert.True(PT1 = New Point3d(6, 7, 0) AndAlso PT2 = 原PT2)
        回答("")
        Assert.False(GetPointByCorner(PT1, PT2))
    End Sub

    <Fact>
    Public Sub GetPoint_取消时返回原点或保留原值()
        回答("x", "4,5")
        Assert.True(GetPoint() = New Point3d)
        Assert.True(GetPoint() = New Point3d(4, 5, 0))
        Dim PT1 = New Point3d(1, 1, 1)
        回答("", "7,8")
        Assert.False(GetPoint(PT1, "提示: "))
        Assert.True(PT1 = New Point3d(1, 1, 1))
        Assert.True(GetPoint(PT1))
        Assert.True(PT1 = New Point3d(7, 8, 0))
    End Sub

    <Fact>
    Public Sub AddEnt把实体加入模型空间()
        Dim E As New Polyline
        Dim id = AddEnt(E)
        ' The returned id is the same one stored on the entity when it is appended.
        Assert.Equal(id, E.ObjectId)
        Using tr = db.TransactionManager.StartTransaction()
            Dim 块表 As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim 模型空间 As BlockTableRecord = tr.GetObject(块表(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Assert.Equal({id}, 模型空间.Cast(Of ObjectId)())
        End Using
    End Sub

    <Fact>
    Public Sub CreateLayer新建图层_已有图层不变_线型不存在则不留痕迹并返回负一()
        ' Zero means success. The name stored in the linetype table comes from the .lin file,
        ' hence "DASHED" rather than the requested "dashed".
        Assert.Equal(0S, CreateLayer("标注", 1, "dashed", 30, True, False))
        Dim 标注 = 图层("标注")
        Assert.Equal(1S, 标注.Color.ColorIndex)
        Assert.Equal(30, CInt(标注.LineWeight))
        Assert.False(标注.IsPlottable)
        Assert.Equal(db.Clayer, 标注.ObjectId)
        Using tr = db.TransactionManager.StartTransaction()
            Assert.Equal("DASHED", CType(tr.GetObject(标注.LinetypeObjectId, OpenMode.ForRead), LinetypeTableRecord).Name)
        End Using

        ' The layer already exists, so the same record is returned and its colour stays 1 rather
        ' than 5.
        CreateLayer("标注", 5, IsPrint:=False)
        Assert.Same(标注, 图层("标注"))
        Assert.Equal(1S, 标注.Color.ColorIndex)

        Dim 当前层 = db.Clayer
        ' An unknown linetype gives -1, and the test expects no 临时 layer and no change of current
        ' layer.
        Assert.Equal(-1S, CreateLayer("临时", 2, "没有的线型", CurrentLayer:=True))
        Assert.Null(图层("临时"))
        Assert.Equal(当前层, db.Clayer)
    End Sub

End Class

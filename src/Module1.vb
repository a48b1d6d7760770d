' Shared helpers for an AutoCAD .NET add-in: computing a point from a base point by a polar or XY
' offset, prompting for a point or a pair of rectangle corners on the active document's editor,
' appending a new entity to model space, and creating a layer. AddEnt and CreateLayer each open
' their own transaction on the active document's database and commit it before returning, so
' callers need no transaction of their own. The prompt helpers report a cancel through a False
' return, or in the parameterless GetPoint through a default point.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Module Module1

    ''' <summary>
    ''' A is in degrees, measured counterclockwise from the X axis, and is turned into radians as
    ''' A/180*π; Z is carried over unchanged. For P=(1,2,3), L=10, A=90 the result is about
    ''' (1,12,3), where X differs from 1 only by the rounding of cos(π/2).
    ''' </summary>
    Public Function GetPointAR(ByVal P As Point3d, ByVal L As Double, ByVal A As Double) As Point3d
        '按给出的距离和角度，计算点
        '第一个参数为：Point3d类型的一个点
        '第二个参数为：Double类型，即这个点到另外一个点的距离
        '第三个参数为：Double类型，即这个点到另外一个点的角度

        Return New Point3d(P.X + Math.Cos(A / 180 * Math.PI) * L, P.Y + Math.Sin(A / 180 * Math.PI) * L, P.Z)
    End Function
    ''' <summary>
    ''' Same polar offset in 2D: for P=(0,0), L=2, A=180 the result is about (-2,0).
    ''' </summary>
    Public Function GetPointAR(ByVal P As Point2d, ByVal L As Double, ByVal A As Double) As Point2d
        '按给出的距离和角度，计算点
        '第一个参数为：Point2d类型的一个点
        '第二个参数为：Double类型，即这个点到另外一个点的距离
        '第三个参数为：Double类型，即这个点到另外一个点的角度

        Return New Point2d(P.X + Math.Cos(A / 180 * Math.PI) * L, P.Y + Math.Sin(A / 180 * Math.PI) * L)
    End Function

    ''' <summary>
    ''' Plain offset, not polar: X and Y are added as given and Z is kept.
    ''' </summary>
    Public Function GetPointXY(ByVal P As Point3d, ByVal X As Double, ByVal Y As Double) As Point3d
        '计算参考点的偏移量得到新点

        Return New Point3d(P.X + X, P.Y + Y, P.Z)
    End Function

    ''' <summary>
    ''' Both points come back through ByRef, and PT1 is already overwritten when the second prompt
    ''' is cancelled, so after a False return callers must go by the Boolean and not by the
    ''' arguments.
    ''' </summary>
    Public Function GetPointByCorner(ByRef PT1 As Point3d, ByRef PT2 As Point3d) As Boolean
        '矩形两个对角点的获取
        Dim doc As Document
        Dim res As PromptPointResult
        Dim pco As PromptCornerOptions
        Dim ppo As PromptPointOptions
        doc = Application.DocumentManager.MdiActiveDocument
        ppo = New PromptPointOptions("")
        ppo.AllowNone = True  '允许直接响应而不选点
        ppo.Message = vbLf & "请选择其中一个角点: "
        res = doc.Editor.GetPoint(ppo)
        ' With AllowNone, pressing Enter gives Status None rather than OK, so it ends the call
        ' with False just as Esc does.
        If res.Status <> PromptStatus.OK Then Return False
        PT1 = res.Value
        ' The corner prompt stretches a rectangle from PT1, which must be set before this line.
        pco = New PromptCornerOptions(vbLf & "请选择一个对角点:", PT1)
        res = doc.Editor.GetCorner(pco)
        If res.Status <> PromptStatus.OK Then Return False
        PT2 = res.Value
        Return True
    End Function

    ''' <summary>
    ''' E must be a new entity that is not yet in any database. It is appended to the model space
    ''' block of the active drawing and handed to the transaction, and its ObjectId is read only
    ''' after AppendEntity has assigned it.
    ''' </summary>
    Public Function AddEnt(ByVal E As Entity) As ObjectId
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using Ta As Transaction = db.TransactionManager.StartTransaction()
            Dim Ba As BlockTable = Ta.GetObject(db.BlockTableId, OpenMode.ForWrite)
            Dim Bt As BlockTableRecord
            Bt = Ta.GetObject(Ba(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Bt.AppendEntity(E)
            Ta.AddNewlyCreatedDBObject(E, True)
            AddEnt = E.ObjectId
            ' If any step above throws, Commit is skipped and disposing the transaction rolls back
            ' the append.
            Ta.Commit()
        End Using
    End Function

    ''' <summary>
    ''' On cancel or Enter this returns Nothing, which for the Point3d structure is the default
    ''' point (0,0,0); use the overload below when a cancel must be detected.
    ''' </summary>
    Public Function GetPoint() As Point3d
        '拾取一个点
        Dim ppo As PromptPointOptions
        Dim ppr As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        ppo = New PromptPointOptions("")
        ppo.Message = ControlChars.Lf + "选择插入点: "
        ppr = doc.Editor.GetPoint(ppo)
        If ppr.Status <> PromptStatus.OK Then
            Return Nothing
        Else
            Return ppr.Value
        End If
    End Function

    ''' <summary>
    ''' PT1 is written only when the pick succeeds, so after a False return it keeps the caller's
    ''' value.
    ''' </summary>
    Public Function GetPoint(ByRef PT1 As Point3d, Optional ByVal Prompt As String = "选择插入点: ") As Boolean
        '拾取一个点
        Dim ppo As PromptPointOptions
        Dim ppr As PromptPointResult
        Dim doc = Application.DocumentManager.MdiActiveDocument

        ppo = New PromptPointOptions("")
        ppo.Message = ControlChars.Lf + Prompt
        ppr = doc.Editor.GetPoint(ppo)
        If ppr.Status <> PromptStatus.OK Then
            Return False
        Else
            PT1 = ppr.Value
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns 0 on success. Any exception is caught and -1 is returned. The transaction is then
    ''' disposed without Commit, so no change from this call stays.
    ''' </summary>
    Public Function CreateLayer(ByVal sLayerName As String, Optional ByVal ColorIndex As Short = 0 _
                             , Optional ByVal LineType As String = "continuous", Optional ByVal LineW As LineWeight = LineWeight.ByLayer _
                             , Optional ByVal CurrentLayer As Boolean = False, Optional ByVal IsPrint As Boolean = True) As Short
        '新建图层
        '第一个参数,字符串型,为需要创建的图层名称
        '第二个参数,整型,为该图层的颜色,缺省为0,即图层随块
        '第三个参数,字符串,为该图层的线型名称,缺省为 continuous
        '第四个参数,线宽,如果已加载相应的线型库,则可直接使用,如果出错请确保系统已加载该线型
        '第五个参数,布尔型,默认为False,为True时,将新建的图层设置为当前图层
        '第六个参数,布尔型,默认为True,即该图层可打印,设置为False则该图层将不显示和打印
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using TR As Transaction = db.TransactionManager.StartTransaction()
                '获取图层表
                Dim laytab As LayerTable
                ' Opened for write because a new record may be added to it.
                laytab = TR.GetObject(db.LayerTableId, OpenMode.ForWrite)

                Dim newlay As LayerTableRecord = New LayerTableRecord
                ' An existing layer is left as it is, with its color, lineweight and plot flag
                ' unchanged, but it can still become current below.
                If Not laytab.Has(sLayerName) Then
                    ' The color is taken from the AutoCAD Color Index, so ColorIndex is an ACI
                    ' number.
                    newlay.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, ColorIndex)
                    newlay.Name = sLayerName
                    newlay.LineWeight = LineW
                    newlay.IsPlottable = IsPrint '图层是否可被打印
                    laytab.UpgradeOpen()
                    laytab.Add(newlay)
                    '创建图层
                    TR.AddNewlyCreatedDBObject(newlay, True)
                End If
                If CurrentLayer Then
                    ' By this point the name is in the table, either found or just added, so the
                    ' indexer resolves it.
                    db.Clayer = laytab(sLayerName)
                End If
                Dim ltt As LinetypeTable = TR.GetObject(db.LinetypeTableId, OpenMode.ForRead)
                ' The comparison is case-insensitive, so Continuous or CONTINUOUS skip loading.
                If UCase(LineType) <> UCase("continuous") Then
                    db.LoadLineTypeFile(LineType, "acad.lin") '加载线型库
                    ' Has is checked after LoadLineTypeFile, so a linetype just read from acad.lin
                    ' can be found.
                    If ltt.Has(LineType) Then
                        Dim LTR As LinetypeTableRecord = TR.GetObject(ltt(LineType), OpenMode.ForRead) '检查是否包括需要的线型
                        newlay.LinetypeObjectId = ltt(LineType) '将线型复制到图层中去
                    End If
                End If
                TR.Commit()
            End Using
        Catch
            Return -1
        End Try
    End Function

End Module

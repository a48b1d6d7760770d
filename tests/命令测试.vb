'矩形的对角点为 0,0 与 50,20（或反过来），中心 (25,10)，宽 50，高 20
Public Class 命令测试

    <Theory>
    <InlineData("0,0", "50,20", "25,-30", "多段线 闭合=True (25,-30)凸度0 (20,0)凸度0 (0,0)凸度0 (0,20)凸度0 (50,20)凸度0 (50,0)凸度0 (30,0)凸度0")>
    <InlineData("50,20", "0,0", "25,40", "多段线 闭合=True (25,40)凸度0 (20,20)凸度0 (0,20)凸度0 (0,0)凸度0 (50,0)凸度0 (50,20)凸度0 (30,20)凸度0")>
    Public Sub TcZhuShi2画直角框_缺口朝向引线点(ByVal 角点 As String, ByVal 对角点 As String, ByVal 引线点 As String, ByVal 期望 As String)
        ' With corners 0,0 and 50,20 the centre is (25,10). A leader point below (y=-30) gives
        ' I=1, so the gap side is y=0 with ends at 25∓5; a point above (y=40) gives I=-1 and moves
        ' the gap to y=20.
        Assert.Equal({期望}, 模型空间("TcZhuShi2", 角点, 对角点, 引线点))
    End Sub

    '圆角大小 J = 20/5 = 4，凸度 ±tan(π/8) 使圆弧弯向角点
    <Theory>
    <InlineData("25,-30", "多段线 闭合=True (25,-30)凸度0 (20,0)凸度0 (4,0)凸度-0.414 (0,4)凸度0 (0,16)凸度-0.414 (4,20)凸度0 (46,20)凸度-0.414 (50,16)凸度0 (50,4)凸度-0.414 (46,0)凸度0 (30,0)凸度0")>
    <InlineData("25,40", "多段线 闭合=True (25,40)凸度0 (20,20)凸度0 (4,20)凸度0.414 (0,16)凸度0 (0,4)凸度0.414 (4,0)凸度0 (46,0)凸度0.414 (50,4)凸度0 (50,16)凸度0.414 (46,20)凸度0 (30,20)凸度0")>
    Public Sub TcZhuShi画圆角框_缺口朝向引线点(ByVal 引线点 As String, ByVal 期望 As String)
        Assert.Equal({期望}, 模型空间("TcZhuShi", "0,0", "50,20", 引线点))
    End Sub

    '长轴沿矩形较长的一边；椭圆在参数 240~300 之间留缺口，引线从缺口两端连到引线点
    <Theory>
    <InlineData("50,20", "25,-30", "多段线 闭合=False (37.5,1.34)凸度0 (25,-30)凸度0 (12.5,1.34)凸度0",
                "椭圆 圆心(25,10,0) 长轴(25,0,0) 比率0.4 参数5.236~4.189 起点(37.5,1.34,0) 终点(12.5,1.34,0)")>
    <InlineData("20,50", "40,25", "多段线 闭合=False (18.66,37.5)凸度0 (40,25)凸度0 (18.66,12.5)凸度0",
                "椭圆 圆心(10,25,0) 长轴(0,25,0) 比率0.4 参数5.236~4.189 起点(18.66,37.5,0) 终点(18.66,12.5,0)")>
    Public Sub TcZhuShi1画椭圆与引线_缺口朝向引线点(ByVal 对角点 As String, ByVal 引线点 As String, ByVal 引线 As String, ByVal 椭圆 As String)
        ' Corner 20,50 is taller than wide, so the major axis turns to (0,25,0). 5.236 and 4.189
        ' are 300° and 240° in radians.
        Assert.Equal({引线, 椭圆}, 模型空间("TcZhuShi1", "0,0", 对角点, 引线点))
    End Sub

    <Theory>
    <InlineData("x")>
    <InlineData("0,0", "")>
    <InlineData("0,0", "50,20", "x")>
    Public Sub 任一提示取消或回车都不添加实体(ByVal ParamArray 回答() As String)
        ' The three cases stop at the first corner (cancel), the second corner (Enter) and the
        ' leader point (cancel).
        Assert.Empty(模型空间({"TcZhuShi"}.Concat(回答).ToArray()))
    End Sub

End Class

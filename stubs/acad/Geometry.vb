' AutoCAD .NET API 的替身（不是 AutoCAD）：插件用到的几何类型。
Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point2d
        Public ReadOnly X, Y As Double
        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & 数(X) & "," & 数(Y) & ")"
        End Function
        '四舍五入到千分位，去掉 -0
        Friend Shared Function 数(ByVal v As Double) As String
            Return (Math.Round(v, 3) + 0.0).ToString(Globalization.CultureInfo.InvariantCulture)
        End Function
    End Structure

    Public Structure Point3d
        Public ReadOnly X, Y, Z As Double
        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        ''' <summary>
        ''' Exact comparison in this stub, whereas AutoCAD's Point3d equality allows for the global
        ''' tolerance.
        ''' </summary>
        Public Shared Operator =(ByVal a As Point3d, ByVal b As Point3d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Shared Operator <>(ByVal a As Point3d, ByVal b As Point3d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Return "(" & Point2d.数(X) & "," & Point2d.数(Y) & "," & Point2d.数(Z) & ")"
        End Function
    End Structure

    Public Structure Vector3d
        Public ReadOnly X, Y, Z As Double
        Public Shared ReadOnly ZAxis As New Vector3d(0, 0, 1)
        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Friend Function 叉积(ByVal v As Vector3d) As Vector3d
            Return New Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
        End Function
        Public Overrides Function ToString() As String
            Return New Point3d(X, Y, Z).ToString()
        End Function
    End Structure

End Namespace

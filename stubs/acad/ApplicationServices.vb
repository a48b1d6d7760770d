' AutoCAD .NET API 的替身（不是 AutoCAD）：应用程序、文档与插件接口。
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Autodesk.AutoCAD.Runtime

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    <AttributeUsage(AttributeTargets.Method)>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly GlobalName As String
        Public Sub New(ByVal globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices

    ''' <summary>
    ''' Version is fixed at 18.0 in this stub, while AutoCAD reports the running release.
    ''' </summary>
    Public NotInheritable Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection
        '替身扮演 AutoCAD 2010
        Public Shared ReadOnly Property Version As New Version(18, 0)
    End Class

    Public Class DocumentCollection
        Public Property MdiActiveDocument As New Document
    End Class

    Public Class Document
        Public ReadOnly Property Editor As New Editor
        Public ReadOnly Property Database As New Database
    End Class

End Namespace

''' <summary>
''' Application object for the ASP.NET site: its constructor calls the designer routine, which only
''' creates an empty component container. ASP.NET binds each Application_ and Session_ handler below
''' by its name, but every body is empty, so no startup, per-request, authentication, error or
''' session logic runs here.
''' </summary>
Public Class [Global]
    Inherits System.Web.HttpApplication

#Region " Component Designer Generated Code "

    'System.ComponentModel.Container 对象的必要组件设计器变量。
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        '此调用是组件设计器所必需的。
        InitializeComponent()

    End Sub

    'Global.asax 的 Overload 方法需要组件设计器
    '可以使用组件设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    Sub Application_Start( ByVal sender As Object, ByVal e As EventArgs )
        ' 在应用程序启动时引发
    End Sub

    Sub Session_Start( ByVal sender As Object, ByVal e As EventArgs )
        ' 在会话开始时引发
    End Sub

    Sub Application_BeginRequest( ByVal sender As Object, ByVal e As EventArgs )
        ' 在请求开始时引发
    End Sub

    Sub Application_AuthenticateRequest( ByVal sender As Object, ByVal e As EventArgs )
        ' 在进行尝试的安全使用时引发
    End Sub

    Sub Application_Error( ByVal sender As Object, ByVal e As EventArgs )
        ' 在错误发生时引发
    End Sub

    Sub Session_End( ByVal sender As Object, ByVal e As EventArgs )
        ' 在会话结束时引发
    End Sub

    Sub Application_End( ByVal sender As Object, ByVal e As EventArgs )
        ' 在应用程序结束时引发
    End Sub

End Class

Public Class WebForm1
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any Type not starting with "IE", including an empty or one-letter one, gets the table
        ' version.
        If Left(Request.Browser.Type, 2) = "IE" Then
            ' Redirect ends the response, so no later page code runs.
            Response.Redirect("http://calcserver.example/WebCalculator/WebCalculator.aspx")
        Else
            Response.Redirect("http://calcserver.example/WebCalculator/WebCalculatorInTable.aspx")
        End If
    End Sub

End Class

Imports System.Collections.Specialized

Public Class WebForm1
    Inherits System.Web.UI.Page
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents UserID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Password As System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' A new page instance serves each request, so these fields hold values only for that request;
    ''' they are refilled from the query string on every load.
    ''' </summary>
    Dim struserid As String
    Dim strpassword As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init( sender As System.Object, e As System.EventArgs ) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Copies the UserID and Password query string values into the two fields; ASP.NET raises Load
    ''' before control events, so Button1_Click on the same request sees them.
    ''' </summary>
    Private Sub Page_Load( sender As System.Object, e As System.EventArgs ) Handles MyBase.Load
        Dim collection As NameValueCollection
        collection = Request.QueryString
        Dim index As Integer

        Dim arrKeys As String()
        arrKeys = collection.AllKeys

        ' With no query string AllKeys is empty, GetUpperBound(0) returns -1, and the loop body
        ' never runs.
        For index = 0 To arrKeys.GetUpperBound(0)
            If arrKeys( index ) = "UserID" Or arrKeys( index ) = "Password" Then
                Dim arrValues As String()
                ' GetValues by position returns every value for that key, so ?UserID=a&UserID=b
                ' gives {"a", "b"} and only "a" is kept below.
                arrValues = collection.GetValues( index )

                Select Case arrKeys( index )
                    Case "UserID"
                        struserid = arrValues( 0 )
                    Case "Password"
                        strpassword = arrValues( 0 )
                End Select
            End If
        Next

    End Sub

    Private Sub Button1_Click( sender As System.Object, e As System.EventArgs ) Handles Button1.Click
        ' An absent key leaves its field Nothing, which & joins as empty text, so ?UserID=bob
        ' shows "bob, ".
        TextBox1.Text = struserid & ", " & strpassword

    End Sub

End Class

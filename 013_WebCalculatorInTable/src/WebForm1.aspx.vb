Imports System.Drawing

Public Class WebForm1
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    Protected WithEvents Button4 As System.Web.UI.WebControls.Button
    Protected WithEvents Textbox2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textbox3 As System.Web.UI.WebControls.TextBox
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Holds the last result for ColorTextInTextBox3. A new page object serves each request, so
    ''' this value does not survive postbacks.
    ''' </summary>
    Private sng1 As Single

    ''' <summary>
    ''' CSng throws an InvalidCastException when either box is empty or not a number, and it parses
    ''' using the server's current culture. Each button then shows the exception's message.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Toplama islemi
        Try
            sng1 = CSng(TextBox1.Text) + CSng(Textbox2.Text)
            Textbox3.Text = sng1.ToString
        Catch ex As InvalidCastException
            ' sng1 stays 0, so the message shows black.
            Textbox3.Text = ex.Message
        End Try
        ' Must run after sng1 is assigned, because the color is taken from that field.
        ColorTextInTextBox3()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            sng1 = CSng(TextBox1.Text) - CSng(Textbox2.Text)
            Textbox3.Text = sng1.ToString
        Catch ex As InvalidCastException
            Textbox3.Text = ex.Message
        End Try
        ColorTextInTextBox3()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            sng1 = CSng(TextBox1.Text) * CSng(Textbox2.Text)
            Textbox3.Text = sng1.ToString
        Catch ex As InvalidCastException
            Textbox3.Text = ex.Message
        End Try
        ColorTextInTextBox3()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Single division does not throw on a zero divisor: 5 / 0 gives Infinity, shown green, and
        ' 0 / 0 gives NaN, which fails both comparisons and shows black.
        Try
            sng1 = CSng(TextBox1.Text) / CSng(Textbox2.Text)
            Textbox3.Text = sng1.ToString
        Catch ex As InvalidCastException
            Textbox3.Text = ex.Message
        End Try
        ColorTextInTextBox3()
    End Sub

    Public Sub ColorTextInTextBox3()
        If sng1 > 0 Then
            Textbox3.ForeColor = Color.Green
        ElseIf sng1 < 0 Then
            Textbox3.ForeColor = Color.Red
        Else
            Textbox3.ForeColor = Color.Black
        End If
        Textbox3.Font.Bold = True
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
    End Sub

End Class

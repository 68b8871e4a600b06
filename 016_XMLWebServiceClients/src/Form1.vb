Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Dim xws1 As New localhost1.Service1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Text converts to Double implicitly, so non-numeric text throws here, before the service
        ' is called, and a message box tells why.
        Try
            Dim anumber As Double = TextBox1.Text
            Dim aroot As Double = TextBox2.Text
            Dim answer As Double = xws1.NthRoot(anumber, aroot)
            TextBox3.Text = answer.ToString
        Catch ex As InvalidCastException
            MsgBox(ex.Message)
        End Try
    End Sub
End Class

Partial Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ValueReferenceTypeTest()
    End Sub

    ''' <summary>
    ''' Runs three tests and shows a message box after each one.
    ''' </summary>
    Public Sub ValueReferenceTypeTest()
        Dim val1, val2 As Integer
        Dim ref1 As TypeRef
        Dim ref2 As TypeRef
        Dim ref3 As TypeRef
        Dim ref4 As TypeRef

        ' val1 is never assigned, so it keeps the Integer default of 0 and the box shows 0 and
        ' 123.
        val2 = 123
        MsgBox("val1 = " & val1 & Chr(13) & Chr(10) & "val2 = " & val2, , "Type Assignments Test")

        '***************************

        ref1 = New TypeRef(0)

        ' Copies the reference, not the object, so setting ref2.Value to 123 also shows 123
        ' through ref1.
        ref2 = ref1
        ref2.Value = 123

        MsgBox("ref1 = " & ref1.Value & Chr(13) & Chr(10) & "ref2 = " & ref2.Value, , "Reference Assignments Test1")

        '******************************

        ref3 = New TypeRef(0)

        ' A separate instance, so changing ref4 leaves ref3 unchanged.
        ref4 = New TypeRef(0)
        ref4.Value = 123

        MsgBox("ref3 = " & ref3.Value & Chr(13) & Chr(10) & "ref4 = " & ref4.Value, , "Reference Assignments Test2")

    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Button2.Text = "Add 1"
        ' Starts with a number so the first Add 1 click has something to parse.
        TextBox1.Text = "1"
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Non-numeric text, or text at Integer.MaxValue, raises an exception here, and a message
        ' box shows it.
        Try
            TextBox1.Text = (CInt(TextBox1.Text) + 1).ToString
        Catch ex As InvalidCastException
            MsgBox(ex.Message)
        Catch ex As OverflowException
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ConvertLngToHex()
    End Sub

    Public Sub ConvertLngToHex()
        'Next IF statement identifies the limits for hex conversions.
        'Test with each of these variables Int32.MinValue, Int32.MaxValue, Int64.MinValue, 
        'Int64.MaxValue, Decimal.MinValue, Decimal.MaxValue
        'FYI - Bit conversions - Int32 = 4 bytes Int64 = 8 bytes Dec = 16 bytes
        Try
            If CDec(TextBox1.Text) > Long.MaxValue Then
                MsgBox("Number too large for Hex function.")
            ElseIf CDec(TextBox1.Text) < Long.MinValue Then
                MsgBox("Number too small for Hex function.")
            Else
                ' CLng rounds fractions to even, so 2.5 gives 2. Negative numbers show as 64-bit two's
                ' complement, so -1 gives FFFFFFFFFFFFFFFF.
                MsgBox("Hex value of text box equals:" & Chr(13) & Chr(10) & Hex(CLng(TextBox1.Text)))
            End If
        Catch ex As InvalidCastException
            ' Text that is not a number, such as the hex digits Button4 reads.
            MsgBox(ex.Message)
        Catch ex As OverflowException
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ConvertHexToLng()
    End Sub

    Public Sub ConvertHexToLng()
        'Example of very large Hex number: 7194F73652DA2814
        Dim MyHex As String 'Hex value to be tested
        Dim HexLen As Integer 'Length of Hex value to be tested
        Dim x As Integer 'counter
        Dim Y As String 'Part of Hex value for multiplication
        Dim MyLong As Long 'Long value of Hex value tested

        MyHex = TextBox1.Text 'insert text box value in MyHex
        HexLen = Len(MyHex) 'calculate length of string in which MyHex is stored

        ' Sixteen digits led by 8 or higher means above 7FFFFFFFFFFFFFFF, which is Long.MaxValue.
        If (HexLen = 16 AndAlso MyHex.Chars(0) > "7") Or HexLen > 16 Then
            MsgBox("Hex values beyond 7FFFFFFFFFFFFFFF generate an exception. Enter a " & _
            "smaller hex value.")
            Exit Sub 'Test for longest value for Long data type. 7FFFFFFFFFFFFFFF is outside range
        Else

            ' Empty text skips the loop and reports 0.
            For x = 0 To HexLen - 1 'Loop thru length of string to process each number
                ' Reads from the right, so x is the digit's power of 16. For example, 1F gives
                ' 15*1 + 1*16 = 31.
                Y = Mid(UCase(MyHex), HexLen - x, 1) 'start with last number & loop thru
                'all numbers until the first number is tested.

                If Y = "0" Then
                    ' Characters other than 0-9 and A-F match no branch and add nothing.
                    MyLong = MyLong + CLng(0 * (16 ^ x))
                ElseIf Y = "1" Then
                    MyLong = MyLong + CLng(1 * (16 ^ x))
                ElseIf Y = "2" Then
                    MyLong = MyLong + CLng(2 * (16 ^ x))
                ElseIf Y = "3" Then
                    MyLong = MyLong + CLng(3 * (16 ^ x))
                ElseIf Y = "4" Then
                    MyLong = MyLong + CLng(4 * (16 ^ x))
                ElseIf Y = "5" Then
                    MyLong = MyLong + CLng(5 * (16 ^ x))
                ElseIf Y = "6" Then
                    MyLong = MyLong + CLng(6 * (16 ^ x))
                ElseIf Y = "7" Then
                    MyLong = MyLong + CLng(7 * (16 ^ x))
                ElseIf Y = "8" Then
                    MyLong = MyLong + CLng(8 * (16 ^ x))
                ElseIf Y = "9" Then
                    MyLong = MyLong + CLng(9 * (16 ^ x))
                ElseIf Y = "A" Then
                    MyLong = MyLong + CLng(10 * (16 ^ x))
                ElseIf Y = "B" Then
                    MyLong = MyLong + CLng(11 * (16 ^ x))
                ElseIf Y = "C" Then
                    MyLong = MyLong + CLng(12 * (16 ^ x))
                ElseIf Y = "D" Then
                    MyLong = MyLong + CLng(13 * (16 ^ x))
                ElseIf Y = "E" Then
                    MyLong = MyLong + CLng(14 * (16 ^ x))
                ElseIf Y = "F" Then
                    MyLong = MyLong + CLng(15 * (16 ^ x))
                End If

            Next 'End of Loop
            MsgBox("Long value for text box equals:" & Chr(13) & Chr(10) & MyLong.ToString)
        End If
    End Sub
End Class

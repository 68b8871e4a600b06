''' <summary>
''' Drives two desktop programs the way a user would. TypeTests.Form1 is shown in this process and
''' its buttons are clicked, with Answering collecting the text of each message box in order.
''' MyNameIsFromConsole.exe runs as a separate mono process that is fed names on standard input.
''' </summary>
Public Class TypeTestsTests

    <Fact>
    Public Sub ButtonsShowTypesAndHexConversions()
        Using form As New TypeTests.Form1()
            form.Show()
            ' TextBox1 is both the input for Button3 and Button4 and the output of Button2.
            Dim box = form.Controls("TextBox1")
            ' Button1 opens three message boxes in turn; Answering returns their texts in that
            ' order.
            Dim boxes = Answering(AddressOf CType(form.Controls("Button1"), Button).PerformClick)
            Assert.Equal({"val1 = 0" & vbCrLf & "val2 = 123", "ref1 = 123" & vbCrLf & "ref2 = 123", "ref3 = 0" & vbCrLf & "ref4 = 123"}, boxes)

            CType(form.Controls("Button2"), Button).PerformClick()
            Assert.Equal("2", box.Text)

            Dim hex = CType(form.Controls("Button3"), Button)
            box.Text = "255"
            Assert.Equal({"Hex value of text box equals:" & vbCrLf & "FF"}, Answering(AddressOf hex.PerformClick))
            ' 9223372036854775808 is one above Long.MaxValue, and the next value is one below
            ' Long.MinValue.
            box.Text = "9223372036854775808"
            Assert.Equal({"Number too large for Hex function."}, Answering(AddressOf hex.PerformClick))
            box.Text = "-9223372036854775809"
            Assert.Equal({"Number too small for Hex function."}, Answering(AddressOf hex.PerformClick))

            Dim number = CType(form.Controls("Button4"), Button)
            box.Text = "1F"
            Assert.Equal({"Long value for text box equals:" & vbCrLf & "31"}, Answering(AddressOf number.PerformClick))
            ' Hex 8000000000000000 lies just above 7FFFFFFFFFFFFFFF, the largest positive Long.
            box.Text = "8000000000000000"
            Assert.StartsWith("Hex values beyond 7FFFFFFFFFFFFFFF", Answering(AddressOf number.PerformClick).Single())

            box.Text = "1F"
            ' Text that is not decimal makes both Button3 and Button2 show one box quoting the
            ' input.
            Assert.Contains("""1F""", Answering(AddressOf hex.PerformClick).Single())
            Assert.Contains("""1F""", Answering(AddressOf CType(form.Controls("Button2"), Button).PerformClick).Single())
        End Using
    End Sub

End Class

Public Class MyNameIsFromConsoleTests

    <Fact>
    Public Sub PrintsTheFullNameSentence()
        Dim start As New ProcessStartInfo("mono", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MyNameIsFromConsole.exe")) With {
            .RedirectStandardInput = True, .RedirectStandardOutput = True, .UseShellExecute = False}
        Using program = Process.Start(start)
            ' Two names followed by an empty line answer the program's prompts.
            program.StandardInput.Write("Ada" & vbLf & "Lovelace" & vbLf & vbLf)
            ' Output is read to the end before WaitForExit, so a full output pipe cannot stall the
            ' child process.
            Dim output = program.StandardOutput.ReadToEnd()
            program.WaitForExit()
            Assert.Contains("The full name for a first name of Ada and a second name of Lovelace" & vbCrLf & "is Ada Lovelace.", output)
        End Using
    End Sub

End Class

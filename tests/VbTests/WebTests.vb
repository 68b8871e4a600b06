Imports System.Reflection

Public Class WebCalculatorInTableTests

    <Fact>
    Public Sub CalculatesAndColorsTheResult()
        Dim browser = New Browser().Get("http://localhost/WebCalculatorInTable/WebForm1.aspx")
        ' Field names are spelled as the page spells them ("Textbox2"), because the override must
        ' match the page's name exactly.
        browser.Click("Button1", "TextBox1", "3", "Textbox2", "4")
        ' Button1 adds 3 + 4 = 7, and a positive result is shown green and bold. Button2 gives 3 -
        ' 4 = -1 in red, Button3 gives 0 × 5 = 0 in black, and Button4 gives 3 / 4 = 0.75.
        Assert.Equal("7", browser.Value("Textbox3"))
        Assert.Contains("color:Green;font-weight:bold;", browser.Html)
        browser.Click("Button2", "TextBox1", "3", "Textbox2", "4")
        Assert.Equal("-1", browser.Value("Textbox3"))
        Assert.Contains("color:Red;", browser.Html)
        browser.Click("Button3", "TextBox1", "0", "Textbox2", "5")
        Assert.Equal("0", browser.Value("Textbox3"))
        Assert.Contains("color:Black;", browser.Html)
        browser.Click("Button4", "TextBox1", "3", "Textbox2", "4")
        Assert.Equal("0.75", browser.Value("Textbox3"))
        ' Non-numeric input puts a message quoting "abc" into the result box and leaves the colour
        ' black.
        browser.Click("Button4", "TextBox1", "abc", "Textbox2", "4")
        Assert.Contains("""abc""", browser.Value("Textbox3"))
        Assert.Contains("color:Black;", browser.Html)
    End Sub

End Class

Public Class QueryStringSampleTests

    <Fact>
    Public Sub Button1ShowsTheQueryStringValues()
        ' In the query string "+" decodes to a space and "%26" to "&", so the page receives "ann
        ' lee" and "a&b".
        Dim browser = New Browser().Get("http://localhost/Page2/WebForm1.aspx?UserID=ann+lee&Password=a%26b")
        browser.Click("Button1")
        Assert.Equal("ann lee, a&b", browser.Value("TextBox1"))
    End Sub

End Class

Public Class SniffBrowserTests

    <Fact>
    Public Sub RedirectsInternetExplorerToTheCalculatorAndOthersToTheTable()
        ' The page chooses its redirect by user agent. Because Browser does not follow redirects,
        ' the target is read from Location.
        Dim browser As New Browser With {.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1)"}
        browser.Get("http://localhost/SniffBrowser/WebForm1.aspx")
        Assert.Equal("http://calcserver.example/WebCalculator/WebCalculator.aspx", browser.Location)
        ' Fetching the Location shows that the target page has a TextBox3.
        Assert.NotNull(browser.Get(browser.Location).Value("TextBox3"))
        browser.UserAgent = "Mozilla/5.0 (X11; Linux x86_64; rv:115.0) Gecko/20100101 Firefox/115.0"
        browser.Get("http://localhost/SniffBrowser/WebForm1.aspx")
        Assert.Equal("http://calcserver.example/WebCalculator/WebCalculatorInTable.aspx", browser.Location)
        Assert.NotNull(browser.Get(browser.Location).Value("TextBox3"))
    End Sub

End Class

Public Class NthRootServiceTests

    <Fact>
    Public Sub BothClientsComputeTheCubeRootOfEight()
        ' The third argument compares the doubles to 9 decimal places.
        Assert.Equal(2, New XMLWebServiceClients.localhost.Service1().NthRoot(8, 3), 9)
        Assert.Equal(2, New XMLWebServiceClients.localhost1.Service1().NthRoot(8, 3), 9)
    End Sub

    <Fact>
    Public Sub ComputeRootOnTheDesktopForm()
        ' The path is relative to the test's base directory.
        Dim program = Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory,
            "../../../016_XMLWebServiceClients/src/bin/XMLWebServiceClients.exe"))
        Using form = CType(program.CreateInstance("XMLWebServiceClients.Form1"), Form)
            form.Show()
            form.Controls("TextBox1").Text = "8"
            form.Controls("TextBox2").Text = "3"
            CType(form.Controls("Button1"), Button).PerformClick()
            Assert.Equal(2, Double.Parse(form.Controls("TextBox3").Text), 9)
            form.Controls("TextBox1").Text = "abc"
            ' Non-numeric input produces a single message box that quotes it.
            Assert.Contains("""abc""", Answering(AddressOf CType(form.Controls("Button1"), Button).PerformClick).Single())
        End Using
    End Sub

End Class

/*
 * Tests that load the web calculator and postback sample pages through Browser, post their forms
 * back and read the values the server renders. The theory runs the same checks on both calculator
 * pages.
 */
using Xunit;

namespace CsTests
{
    public class WebCalculatorTests
    {
        [Theory]
        [InlineData("WebCalculator.aspx")]
        [InlineData("WebCalculatorInTable.aspx")]
        public void CalculatesAndColorsTheResult(string page)
        {
            var browser = new Browser().Get("http://localhost/WebCalculator/" + page);
            // Button1 to Button4 add, subtract, multiply and divide. Each result colors TextBox3:
            // green and bold for positive, red for negative and black for zero or an error.
            browser.Click("Button1", "TextBox1", "3", "TextBox2", "4");
            Assert.Equal("7", browser.Value("TextBox3"));
            Assert.Contains("color:Green;font-weight:bold;", browser.Tag("TextBox3"));
            browser.Click("Button2", "TextBox1", "3", "TextBox2", "4");
            Assert.Equal("-1", browser.Value("TextBox3"));
            Assert.Contains("color:Red;", browser.Tag("TextBox3"));
            browser.Click("Button3", "TextBox1", "0", "TextBox2", "5");
            Assert.Equal("0", browser.Value("TextBox3"));
            Assert.Contains("color:Black;", browser.Tag("TextBox3"));
            browser.Click("Button4", "TextBox1", "3", "TextBox2", "4");
            Assert.Equal("0.75", browser.Value("TextBox3"));
            browser.Click("Button4", "TextBox1", "abc", "TextBox2", "4");
            // Non-numeric input gives a message in TextBox3 that quotes it.
            Assert.Contains("\"abc\"", browser.Value("TextBox3"));
            Assert.Contains("color:Black;", browser.Tag("TextBox3"));
        }
    }

    public class Page1QSPage2Tests
    {
        [Fact]
        public void PostingRedirectsWithTheQueryString()
        {
            var browser = new Browser().Get("http://localhost/Page1QSPage2/WebForm1.aspx");
            browser.Click("Button1", "UserID", "ann lee", "Password", "a&b");
            // Browser does not follow redirects, so Location shows the target itself, with the
            // fields form-encoded: the space as + and the ampersand as %26.
            Assert.Equal("http://localhost/Page2/WebForm1.aspx?UserID=ann+lee&Password=a%26b", browser.Location);
        }
    }

    public class PostbackSampleTests
    {
        [Fact]
        public void Button1ShowsHelloThenButton2GivesAdvice()
        {
            var browser = new Browser().Get("http://localhost/PostbackSample/WebForm1.aspx");
            // Button2 is not in the first page at all. After the Button1 postback, Button2 appears
            // and Button1 is gone.
            Assert.Null(browser.Value("Button2"));
            Assert.Equal("", browser.Text("Label1"));
            browser.Click("Button1");
            Assert.Equal("Hello World", browser.Text("Label1"));
            Assert.Equal("Hello Showed", browser.Value("Button2"));
            Assert.Null(browser.Value("Button1"));
            browser.Click("Button2");
            Assert.Equal("Click for advice", browser.Value("Button2"));
            Assert.Equal("Get busy.", browser.Text("Label1"));
        }
    }
}

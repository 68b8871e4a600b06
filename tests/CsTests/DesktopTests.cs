/*
 * Tests that create the WinForms sample forms in the test process and press their buttons with
 * PerformClick. Clicks that open message boxes run inside MessageBoxes.Answering, which reads each
 * box's text, answers it and returns the texts in order. Forms that a click opens modally are
 * handed to a callback, which reads them and closes them so that the click can return. The
 * calculator test calls its class directly, with no form.
 */
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace CsTests
{
    public class ExceptionsSamplesTests
    {
        [Fact]
        public void ConvertToHexCatchesOverflowAndInvalidCast()
        {
            using (var form = new ExceptionsSamples.Form1())
            {
                form.Show();
                var convert = (Button)form.Controls["Button1"];
                // With the first radio button selected, the conversion succeeds without any box
                // and shows Long.MaxValue in hex.
                Assert.Empty(MessageBoxes.Answering(convert.PerformClick));
                Assert.Equal("7FFFFFFFFFFFFFFF", form.Controls["TextBox2"].Text);

                ((RadioButton)form.Controls["RadioButton2"]).Checked = true;
                // The overflow is caught: the first box shows the exception text and the second
                // shows the custom message. On .NET the exception comes from Conversion.Hex
                // receiving a number past Long.MaxValue.
                var boxes = MessageBoxes.Answering(convert.PerformClick);
                Assert.Contains("System.OverflowException", boxes[0]);
                Assert.Equal("Custom message for number too large.", boxes[1]);

                ((RadioButton)form.Controls["RadioButton3"]).Checked = true;
                boxes = MessageBoxes.Answering(convert.PerformClick);
                Assert.Contains("System.InvalidCastException", boxes[0]);
                Assert.Equal("Custom message for string representing number in wrong format.", boxes[1]);
            }
        }

        [Fact]
        public void ConvertNoTryLeavesTheExceptionUnhandled()
        {
            using (var form = new ExceptionsSamples.Form1())
            {
                form.Show();
                var noTry = (Button)form.Controls["Button2"];
                // Button2 has no handler, so the OverflowException leaves PerformClick and reaches
                // the test. After the throw, RadioButton2 is checked.
                Assert.Throws<System.OverflowException>(() => MessageBoxes.Answering(noTry.PerformClick));
                Assert.True(((RadioButton)form.Controls["RadioButton2"]).Checked);

                ((RadioButton)form.Controls["RadioButton3"]).Checked = true;
                Assert.Throws<System.InvalidCastException>(() => noTry.PerformClick());
            }
        }

        [Fact]
        public void Form2MultipliesTwoBytes()
        {
            string product = null, overflow = null, truncated = null, rounded = null;
            // Main runs Form2 in its own message loop. The callback gets that form from the loop,
            // drives it and closes it, so Main returns and the asserts below can run.
            var boxes = MessageBoxes.Answering(() => ExceptionsSamples.Form1.Main(new[] { "Form2" }), form =>
            {
                var multiply = (Button)form.Controls["Button1"];
                form.Controls["TextBox1"].Text = "12";
                form.Controls["TextBox2"].Text = "10";
                multiply.PerformClick();
                product = form.Controls["TextBox3"].Text;
                form.Controls["TextBox1"].Text = "20";
                form.Controls["TextBox2"].Text = "20";
                // 20 times 20 is 400, which does not fit in a byte, so the form shows a message in
                // TextBox3 instead.
                multiply.PerformClick();
                overflow = form.Controls["TextBox3"].Text;
                form.Controls["TextBox1"].Text = "2.6";
                form.Controls["TextBox2"].Text = "3";
                // The form turns 2.6 into 3 in TextBox1 and multiplies 3 by 3, giving 9. Its
                // single box appears only on this click.
                multiply.PerformClick();
                truncated = form.Controls["TextBox3"].Text;
                rounded = form.Controls["TextBox1"].Text;
                form.Close();
            });
            Assert.Equal("120", product);
            Assert.Equal("value too large", overflow);
            Assert.Equal("9", truncated);
            Assert.Equal("3", rounded);
            Assert.Equal(new[] { "Truncated any values after decimal points to provide whole number inputs." }, boxes);

            using (var form = new ExceptionsSamples.Form2())
            {
                form.Show();
                var multiply = (Button)form.Controls["Button1"];
                form.Controls["TextBox1"].Text = "abc";
                form.Controls["TextBox2"].Text = "3";
                // Text that is not a number gives one box that quotes the input.
                Assert.Contains("\"abc\"", MessageBoxes.Answering(multiply.PerformClick).Single());
                form.Controls["TextBox1"].Text = "300";
                // 300 is past the byte range, so one box mentioning overflow appears before any
                // multiplication.
                Assert.Contains("overflow", MessageBoxes.Answering(multiply.PerformClick).Single());
            }
        }
    }

    public class CallOneFormFromAnotherTests
    {
        [Fact]
        public void Form1OpensForm2ModalOrModeless()
        {
            using (var form1 = new CallOneFormFromAnother.Form1())
            {
                form1.Show();
                var open = (Button)form1.Controls["Button1"];
                string modal = null;
                // The answer Yes makes Form1 show Form2 modally. The callback reads Form2's text
                // and clicks its Button1, which closes it and lets PerformClick return.
                var boxes = MessageBoxes.Answering(open.PerformClick, form2 =>
                {
                    modal = form2.Controls["TextBox1"].Text;
                    ((Button)form2.Controls["Button1"]).PerformClick();
                }, DialogResult.Yes);
                Assert.Equal("I am modal.", modal);
                Assert.Equal(new[] { "Open Form2 as Modal" }, boxes);

                // With No and then OK, two boxes appear and Form2 opens modeless. It stays open
                // after the click returns, until its own Button1 closes it.
                boxes = MessageBoxes.Answering(open.PerformClick, DialogResult.No, DialogResult.OK);
                Assert.Equal(2, boxes.Count);
                var modeless = Application.OpenForms.OfType<CallOneFormFromAnother.Form2>().Single();
                Assert.Equal("I am modeless.", modeless.Controls["TextBox1"].Text);
                ((Button)modeless.Controls["Button1"]).PerformClick();
                Assert.Empty(Application.OpenForms.OfType<CallOneFormFromAnother.Form2>());
            }
        }
    }

    public class CalculatorTests
    {
        [Fact]
        public void CalculatesWithTwoDoubles()
        {
            // With 6 and 4 the four results are 10, 2, 24 and 1.5; the last shows that division is
            // not integer division.
            var calculator = new ArithmeticClass.Calculator { dblFirst = 6, dblSecond = 4 };
            Assert.Equal(10, calculator.Add2dbls());
            Assert.Equal(2, calculator.Diff2dbls());
            Assert.Equal(24, calculator.Mult2dbls());
            Assert.Equal(1.5, calculator.Div2dbls());
        }
    }
}

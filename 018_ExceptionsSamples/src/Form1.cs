/*
 * Builds a window with three radio-button choices and two buttons that turn the chosen value into
 * hexadecimal with Conversion.Hex, showing the input in TextBox1 and the result in TextBox2.
 * Button1 sends the choice to the ConvertDecToHexTryCatch overloads, which each catch one
 * exception type and show its details. Button2 sends it to ConvertDecToHexNoTryCatch, which lets
 * any exception leave the click handler. Form1_Load replaces the designer captions, so the radio
 * texts only label values that the click handlers hard-code. Main is also the entry point for
 * Form2, which it picks from the first command-line argument.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ExceptionsSamples
{
    public class Form1 : Form
    {
        public Form1()
        {
            // The Load handler is attached before InitializeComponent, and Form1_Load runs later,
            // when the form first loads and every control already exists.
            Load += Form1_Load;
            InitializeComponent();
        }

        internal virtual RadioButton RadioButton2 { get; set; }

        internal virtual Label Label2 { get; set; }

        internal virtual TextBox TextBox2 { get; set; }

        internal virtual RadioButton RadioButton3 { get; set; }

        internal virtual Label Label1 { get; set; }

        internal virtual RadioButton RadioButton1 { get; set; }

        private Button _Button1;

        /// <summary>
        /// Assigning this property moves the Click handler: it is detached from the old button and
        /// attached to the new one. The assignment in InitializeComponent is what hooks up
        /// Button1_Click, and reassigning the button never subscribes the handler twice.
        /// </summary>
        internal virtual Button Button1
        {
            get { return _Button1; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Button1 != null)
                    _Button1.Click -= Button1_Click;
                _Button1 = value;
                if (_Button1 != null)
                    _Button1.Click += Button1_Click;
            }
        }

        internal virtual TextBox TextBox1 { get; set; }

        private Button _Button2;

        internal virtual Button Button2
        {
            get { return _Button2; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Button2 != null)
                    _Button2.Click -= Button2_Click;
                _Button2 = value;
                if (_Button2 != null)
                    _Button2.Click += Button2_Click;
            }
        }
        [STAThread()]
        public static void Main(string[] args)
        {
            // Only an exact, case-sensitive first argument of Form2 opens Form2; no arguments, or
            // any other value, opens Form1.
            Application.Run(args.Length > 0 && args[0] == "Form2" ? (Form)new Form2() : new Form1());
        }

        /// <summary>
        /// Required by the Windows Form Designer
        /// </summary>
        private System.ComponentModel.IContainer components;

        protected override void Dispose(bool disposing)
        {
            // The designer container is disposed only on an explicit Dispose, not from the
            // finalizer path; the base form then releases its own resources.
            if (disposing)
            {
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            TextBox1 = new TextBox();
            TextBox2 = new TextBox();
            Button1 = new Button();
            RadioButton1 = new RadioButton();
            RadioButton2 = new RadioButton();
            RadioButton3 = new RadioButton();
            Label1 = new Label();
            Label2 = new Label();
            Button2 = new Button();
            SuspendLayout();
            // 
            // TextBox1
            // 
            TextBox1.Location = new Point(0, 199);
            TextBox1.Name = "TextBox1";
            TextBox1.Size = new Size(128, 20);
            TextBox1.TabIndex = 0;
            TextBox1.Text = "TextBox1";
            // 
            // TextBox2
            // 
            TextBox2.Location = new Point(162, 199);
            TextBox2.Name = "TextBox2";
            TextBox2.Size = new Size(128, 20);
            TextBox2.TabIndex = 1;
            TextBox2.Text = "TextBox2";
            // 
            // Button1
            // 
            Button1.Location = new Point(38, 136);
            Button1.Name = "Button1";
            Button1.TabIndex = 2;
            Button1.Text = "Button1";
            // 
            // RadioButton1
            // 
            RadioButton1.Location = new Point(16, 32);
            RadioButton1.Name = "RadioButton1";
            RadioButton1.TabIndex = 3;
            RadioButton1.Text = "RadioButton1";
            // 
            // RadioButton2
            // 
            RadioButton2.Location = new Point(16, 64);
            RadioButton2.Name = "RadioButton2";
            RadioButton2.TabIndex = 4;
            RadioButton2.Text = "RadioButton2";
            // 
            // RadioButton3
            // 
            RadioButton3.Location = new Point(16, 98);
            RadioButton3.Name = "RadioButton3";
            RadioButton3.TabIndex = 5;
            RadioButton3.Text = "RadioButton3";
            // 
            // Label1
            // 
            Label1.Location = new Point(0, 176);
            Label1.Name = "Label1";
            Label1.TabIndex = 6;
            Label1.Text = "Label1";
            // 
            // Label2
            // 
            Label2.Location = new Point(162, 176);
            Label2.Name = "Label2";
            Label2.TabIndex = 7;
            Label2.Text = "Label2";
            // 
            // Button2
            // 
            Button2.Location = new Point(176, 136);
            Button2.Name = "Button2";
            Button2.TabIndex = 8;
            Button2.Text = "Button2";
            // 
            // Form1
            // 
            AutoScaleBaseSize = new Size(5, 13);
            ClientSize = new Size(292, 273);
            Controls.Add(Button2);
            Controls.Add(Label2);
            Controls.Add(Label1);
            Controls.Add(RadioButton3);
            Controls.Add(RadioButton2);
            Controls.Add(RadioButton1);
            Controls.Add(Button1);
            Controls.Add(TextBox2);
            Controls.Add(TextBox1);
            Name = "Form1";
            Text = "Form1";
            ResumeLayout(false);
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            RadioButton1.Text = "9223372036854775807D";
            RadioButton2.Text = "9223372036854775808D";
            RadioButton3.Text = "\"1.2.3\"";
            RadioButton1.Width = 200;
            RadioButton2.Width = 200;
            RadioButton3.Width = 200;
            // RadioButton1 starts checked, so both click handlers always find a selection. The
            // widths of 200 keep the long numeric captions from being cut off.
            RadioButton1.Checked = true;
            Button1.Text = "Convert to Hex";
            Button1.Width = 100;
            Button2.Text = "Convert/No Try";
            Button2.Width = 100;
            Label1.Text = "Input value";
            Label2.Text = "Converted value";
        }

        private void Button1_Click(System.Object sender, System.EventArgs e)
        {
            if (RadioButton1.Checked == true)
            {
                // Decimal literals go to the decimal overload, which writes dec.ToString() into
                // TextBox1, so Conversion.Hex still receives a string read back from the box.
                decimal dec = 9223372036854775807M;
                // dec now equals 9,223,372,036,854,775,807 the max value of the Long type.
                ConvertDecToHexTryCatch(dec);
            }
            else if (RadioButton2.Checked == true)
            {
                decimal dec = 9223372036854775808M;
                // dec now equals 9,223,372,036,854,775,808 one more than the max value of the Long type.
                ConvertDecToHexTryCatch(dec);
            }
            else
            {
                // This branch picks the string overload, and text with two dots cannot be read as
                // a single number.
                string str = "1.2.3";
                ConvertDecToHexTryCatch(str);
            }
        }

        // This method handles exceptions as it should.
        public void ConvertDecToHexTryCatch(decimal dec1)
        {
            // The value converted is TextBox1.Text rather than dec1 itself, so the text the user
            // sees is exactly what Hex receives.
            TextBox1.Text = dec1.ToString();
            try
            {
                TextBox2.Text = Conversion.Hex(TextBox1.Text);
            }
            // In this case the overflow exception provides useful information.
            catch (OverflowException exc)
            {
                // SetProjectError and ClearProjectError bracket the two messages, so the Visual
                // Basic Err object holds this exception only while it is being reported.
                ProjectData.SetProjectError(exc);
                Interaction.MsgBox(exc.Message + "\r\n" + exc.ToString());
                Interaction.MsgBox("Custom message for number too large.");
                ProjectData.ClearProjectError();
            }
        }

        // This method handles exceptions as it should.
        public void ConvertDecToHexTryCatch(string str1)
        {
            TextBox1.Text = str1;
            try
            {
                TextBox2.Text = Conversion.Hex(TextBox1.Text);
            }
            // In this case the invalid cast exception provides useful information.
            catch (InvalidCastException exc)
            {
                ProjectData.SetProjectError(exc);
                Interaction.MsgBox(exc.Message + "\r\n" + exc.ToString());
                Interaction.MsgBox("Custom message for string representing number in wrong format.");
                ProjectData.ClearProjectError();
            }
        }

        private void Button2_Click(System.Object sender, System.EventArgs e)
        {
            if (RadioButton1.Checked == true)
            {
                // With the first choice checked, this button refuses the value that fits in a
                // Long. It moves the selection to the second radio button and converts that
                // over-range value instead, so Button2 never converts the in-range value.
                Interaction.MsgBox("Invalid selection.  Selecting second radio button instead.");
                RadioButton2.Checked = true;
                decimal dec = 9223372036854775808M;
                // dec now equals 9,223,372,036,854,775,808 one more than the max value of the Long type.
                ConvertDecToHexNoTryCatch(StringType.FromDecimal(dec));
            }
            else if (RadioButton2.Checked == true)
            {
                decimal dec = 9223372036854775808M;
                // dec now equals 9,223,372,036,854,775,808 one more than the max value of the Long type.
                ConvertDecToHexNoTryCatch(StringType.FromDecimal(dec));
            }
            else
            {
                string str = "1.2.3";
                ConvertDecToHexNoTryCatch(str);
            }
        }

        // This method does not have exception handling code.
        // So an exception is given to the environment, and is not handled.
        // This yields a non user-friendly message box with an OK and Debug button.
        public void ConvertDecToHexTryNoCatch(decimal dec1)
        {
            // TextBox1 is filled before the conversion. If Hex throws, the new input is already
            // shown while TextBox2 keeps its earlier text.
            TextBox1.Text = dec1.ToString();
            TextBox2.Text = Conversion.Hex(TextBox1.Text);
        }

        // This method does not have exception handling code.
        // So an exception is given to the environment, and is not handled.
        // This yields a non user-friendly message box with an OK and Debug button.
        public void ConvertDecToHexNoTryCatch(string str1)
        {
            TextBox1.Text = str1;
            // There is no try block, so whatever Conversion.Hex throws goes straight up through
            // Button2_Click.
            TextBox2.Text = Conversion.Hex(TextBox1.Text);
        }
    }
}

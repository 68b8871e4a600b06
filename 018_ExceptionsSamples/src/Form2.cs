/*
 * Multiplies two byte values typed into TextBox1 and TextBox2 and writes the product to TextBox3
 * when Button1 is clicked. InvokeByteProduct parses both boxes and reports bad or out-of-range
 * input with a message. It rewrites any fractional text in the boxes as a whole number, then calls
 * ByteProduct. ByteProduct multiplies with overflow checking and reports an overflow through the
 * bolByteOverflow field rather than its return value. InvokeByteProduct reads that field after
 * each call and resets it.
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
    public class Form2 : Form
    {
        public Form2()
        {
            // The Load handler is wired before InitializeComponent, and Form2_Load then overwrites
            // the designer texts once every control exists.
            Load += Form2_Load;
            InitializeComponent();
        }

        internal virtual Label Label1 { get; set; }

        internal virtual Label Label2 { get; set; }

        internal virtual Label Label3 { get; set; }

        internal virtual TextBox TextBox1 { get; set; }

        internal virtual TextBox TextBox2 { get; set; }

        internal virtual TextBox TextBox3 { get; set; }

        private Button _Button1;

        /// <summary>
        /// The setter detaches Button1_Click from the old button and attaches it to the new one, so
        /// the assignment in InitializeComponent is what wires the Multiply click.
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
        /// <summary>
        /// Required by the Windows Form Designer
        /// </summary>
        private System.ComponentModel.IContainer components;

        protected override void Dispose(bool disposing)
        {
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
            TextBox3 = new TextBox();
            Label1 = new Label();
            Label2 = new Label();
            Label3 = new Label();
            Button1 = new Button();
            SuspendLayout();
            // 
            // TextBox1
            // 
            TextBox1.Location = new Point(113, 96);
            TextBox1.Name = "TextBox1";
            TextBox1.TabIndex = 0;
            TextBox1.Text = "TextBox1";
            // 
            // TextBox2
            // 
            TextBox2.Location = new Point(113, 123);
            TextBox2.Name = "TextBox2";
            TextBox2.TabIndex = 1;
            TextBox2.Text = "TextBox2";
            // 
            // TextBox3
            // 
            TextBox3.Location = new Point(113, 151);
            TextBox3.Name = "TextBox3";
            TextBox3.TabIndex = 2;
            TextBox3.Text = "TextBox3";
            // 
            // Label1
            // 
            Label1.Location = new Point(9, 96);
            Label1.Name = "Label1";
            Label1.Size = new Size(100, 20);
            Label1.TabIndex = 3;
            Label1.Text = "Label1";
            // 
            // Label2
            // 
            Label2.Location = new Point(9, 123);
            Label2.Name = "Label2";
            Label2.Size = new Size(100, 20);
            Label2.TabIndex = 4;
            Label2.Text = "Label2";
            // 
            // Label3
            // 
            Label3.Location = new Point(9, 151);
            Label3.Name = "Label3";
            Label3.Size = new Size(100, 20);
            Label3.TabIndex = 5;
            Label3.Text = "Label3";
            // 
            // Button1
            // 
            Button1.Location = new Point(120, 48);
            Button1.Name = "Button1";
            Button1.TabIndex = 6;
            Button1.Text = "Button1";
            // 
            // Form2
            // 
            AutoScaleBaseSize = new Size(5, 13);
            ClientSize = new Size(292, 273);
            Controls.Add(Button1);
            Controls.Add(Label3);
            Controls.Add(Label2);
            Controls.Add(Label1);
            Controls.Add(TextBox3);
            Controls.Add(TextBox2);
            Controls.Add(TextBox1);
            Name = "Form2";
            Text = "Form2";
            ResumeLayout(false);
        }

        private void Button1_Click(System.Object sender, System.EventArgs e)
        {
            InvokeByteProduct();
        }

        public void InvokeByteProduct()
        {
            // This flag records whether either box was rewritten, so a single message can cover
            // both inputs.
            bool bolTruncationOccurred = false;
            byte byteVal1;
            byte byteVal2;
            byte byteProduct;
            try
            {
                byteVal1 = Conversions.ToByte(TextBox1.Text);
                byteVal2 = Conversions.ToByte(TextBox2.Text);
            }
            // An empty box, text that is not a number, or a number outside 0 to 255.
            catch (Exception ex) when (ex is InvalidCastException || ex is OverflowException)
            {
                Interaction.MsgBox(ex.Message);
                return;
            }
            // Math.Round on a decimal rounds halves to even: "2.5" becomes 2 and "3.5" becomes 4.
            // The box is rewritten only when the rounded value differs from the typed one.
            if (decimal.Compare(Math.Round(Conversions.ToDecimal(TextBox1.Text), 0), Conversions.ToDecimal(TextBox1.Text)) != 0)
            {
                TextBox1.Text = Math.Round(Conversions.ToDecimal(TextBox1.Text), 0).ToString();
                bolTruncationOccurred = true;
            }

            if (decimal.Compare(Math.Round(Conversions.ToDecimal(TextBox2.Text), 0), Conversions.ToDecimal(TextBox2.Text)) != 0)
            {
                TextBox2.Text = Math.Round(Conversions.ToDecimal(TextBox2.Text), 0).ToString();
                bolTruncationOccurred = true;
            }

            if (bolTruncationOccurred == true)
                Interaction.MsgBox("Truncated any values after decimal points to provide whole number inputs.");
            // byteVal1 and byteVal2 come from the parse above, not from the rewritten box text.
            byteProduct = ByteProduct(byteVal1, byteVal2);
            if (bolByteOverflow == false)
            {
                TextBox3.Text = byteProduct.ToString();
            }
            else
            {
                TextBox3.Text = "value too large";
                // ByteProduct only ever sets the flag, so it must be cleared here; otherwise every
                // later product would show the overflow text.
                bolByteOverflow = false;
            }
        }

        /// <summary>
        /// Set by ByteProduct when the product exceeds 255 and cleared by InvokeByteProduct after
        /// it reads the flag; this field is the only way an overflow is reported.
        /// </summary>
        private bool bolByteOverflow;
        public byte ByteProduct(byte byte1, byte byte2)
        {
            byte products = default;
            try
            {
                // byte1 * byte2 is computed as an int, so the checked cast is what throws. For
                // example, 15 * 17 = 255 fits, while 16 * 16 = 256 throws and leaves products at
                // 0.
                products = checked((byte)(byte1 * byte2));
            }
            catch (OverflowException ex)
            {
                ProjectData.SetProjectError(ex);
                bolByteOverflow = true;
                ProjectData.ClearProjectError();
            }
            catch (Exception ex)
            {
                // Any other exception shows its message and asks the application to exit, and the
                // method still returns products.
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.Message);
                Application.Exit();
                ProjectData.ClearProjectError();
            }

            return products;
        }

        private void Form2_Load(object sender, EventArgs e)
        {
            Button1.Text = "Multiply";
            Label1.Text = "Byte1";
            Label2.Text = "Byte2";
            Label3.Text = "Product";
            Label1.TextAlign = ContentAlignment.MiddleRight;
            Label2.TextAlign = ContentAlignment.MiddleRight;
            Label3.TextAlign = ContentAlignment.MiddleRight;
            // The boxes start empty, so clicking Multiply before typing goes through the
            // parse-failure message in InvokeByteProduct.
            TextBox1.Text = "";
            TextBox2.Text = "";
            TextBox3.Text = "";
            TextBox1.TextAlign = HorizontalAlignment.Center;
            TextBox2.TextAlign = HorizontalAlignment.Center;
            TextBox3.TextAlign = HorizontalAlignment.Center;
        }
    }
}

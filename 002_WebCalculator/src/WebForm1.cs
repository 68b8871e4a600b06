/*
 * A web page that does one arithmetic step on two typed numbers: Button1 adds, Button2 subtracts,
 * Button3 multiplies and Button4 divides TextBox1 by TextBox2, each converting the texts to Single
 * with Conversions.ToSingle. The result goes into the shared field sng1 and, as text, into
 * TextBox3; if conversion fails, the exception message goes there instead. Every handler then
 * calls ColorTextInTextBox3, which styles TextBox3 from the sign of sng1, so the assignment to
 * sng1 must come before that call. Clicks reach the handlers only because the button property
 * setters subscribe them when the controls are assigned.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace WebCalculator
{
    public class WebForm1 : System.Web.UI.Page
    {

        /// <summary>
        /// Subscribing Page_Init here makes InitializeComponent run in the Init stage, which
        /// ASP.NET raises before it dispatches postback clicks to Button1_Click through
        /// Button4_Click.
        /// </summary>
        public WebForm1()
        {
            Init += new EventHandler(Page_Init);
        }

        protected virtual TextBox TextBox1
        {
            get
            {
                return _TextBox1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_TextBox1 != null)
                {
                }
                _TextBox1 = value;
                if (_TextBox1 != null)
                {
                }
            }
        }
        [AccessedThroughProperty("TextBox1")]
        private TextBox _TextBox1;

        protected virtual TextBox TextBox3
        {
            get
            {
                return _TextBox3;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_TextBox3 != null)
                {
                }
                _TextBox3 = value;
                if (_TextBox3 != null)
                {
                }
            }
        }
        [AccessedThroughProperty("TextBox3")]
        private TextBox _TextBox3;

        /// <summary>
        /// Setting this property moves the Button4_Click subscription from the old button to the
        /// new one. The handler is removed before it is added, so assigning the same button twice
        /// still leaves exactly one subscription. Synchronized locks the page instance during the
        /// swap.
        /// </summary>
        protected virtual Button Button4
        {
            get
            {
                return _Button4;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Button4 != null)
                {
                    _Button4.Click -= new EventHandler(Button4_Click);
                }
                _Button4 = value;
                if (_Button4 != null)
                {
                    _Button4.Click += new EventHandler(Button4_Click);
                }
            }
        }
        [AccessedThroughProperty("Button4")]
        private Button _Button4;

        protected virtual Button Button3
        {
            get
            {
                return _Button3;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Button3 != null)
                {
                    _Button3.Click -= new EventHandler(Button3_Click);
                }
                _Button3 = value;
                if (_Button3 != null)
                {
                    _Button3.Click += new EventHandler(Button3_Click);
                }
            }
        }
        [AccessedThroughProperty("Button3")]
        private Button _Button3;

        /// <summary>
        /// Button1_Click is detached from the old instance and attached to the new one. Assigning
        /// null only removes the subscription, because the second check skips the add.
        /// </summary>
        protected virtual Button Button1
        {
            get
            {
                return _Button1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Button1 != null)
                {
                    _Button1.Click -= new EventHandler(Button1_Click);
                }
                _Button1 = value;
                if (_Button1 != null)
                {
                    _Button1.Click += new EventHandler(Button1_Click);
                }
            }
        }
        [AccessedThroughProperty("Button1")]
        private Button _Button1;

        protected virtual Button Button2
        {
            get
            {
                return _Button2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Button2 != null)
                {
                    _Button2.Click -= new EventHandler(Button2_Click);
                }
                _Button2 = value;
                if (_Button2 != null)
                {
                    _Button2.Click += new EventHandler(Button2_Click);
                }
            }
        }
        [AccessedThroughProperty("Button2")]
        private Button _Button2;

        protected virtual TextBox TextBox2
        {
            get
            {
                return _TextBox2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_TextBox2 != null)
                {
                }
                _TextBox2 = value;
                if (_TextBox2 != null)
                {
                }
            }
        }
        [AccessedThroughProperty("TextBox2")]
        private TextBox _TextBox2;

        protected virtual Label Label2
        {
            get
            {
                return _Label2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Label2 != null)
                {
                }
                _Label2 = value;
                if (_Label2 != null)
                {
                }
            }
        }
        [AccessedThroughProperty("Label2")]
        private Label _Label2;

        protected virtual Label Label1
        {
            get
            {
                return _Label1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Label1 != null)
                {
                }
                _Label1 = value;
                if (_Label1 != null)
                {
                }
            }
        }
        [AccessedThroughProperty("Label1")]
        private Label _Label1;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
        }

        private void Page_Init(System.Object sender, System.EventArgs e)
        {
            //CODEGEN: This method call is required by the Web Form Designer
            //Do not modify it using the code editor.
            InitializeComponent();
        }

        #region "Variables"

        /// <summary>
        /// A single-precision result held in a page field, so it lasts only for the current request
        /// and starts at 0 on each postback. ColorTextInTextBox3 reads it to choose the color.
        /// </summary>
        private System.Single sng1;

        #endregion

        #region "Events"

        private void Button1_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // Example, under a culture that uses a dot as the decimal separator: "1.5" and
                // "2.25" convert to 1.5 and 2.25, sng1 becomes 3.75, and TextBox3 shows 3.75 in
                // green.
                sng1 = Conversions.ToSingle(TextBox1.Text) + Conversions.ToSingle(TextBox2.Text);
                TextBox3.Text = sng1.ToString();
            }
            catch (InvalidCastException ex)
            {
                // An empty box or text that is not a number: sng1 stays 0, so the message shows black.
                TextBox3.Text = ex.Message;
            }

            ColorTextInTextBox3();
        }

        private void Button2_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // Operand order matters: the second box is subtracted from the first, so 3 and 10
                // give -7, which is shown red.
                sng1 = Conversions.ToSingle(TextBox1.Text) - Conversions.ToSingle(TextBox2.Text);
                TextBox3.Text = sng1.ToString();
            }
            catch (InvalidCastException ex)
            {
                TextBox3.Text = ex.Message;
            }

            ColorTextInTextBox3();
        }

        private void Button3_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // A product beyond the Single range becomes infinity instead of throwing; for
                // example, 1E30 times 1E30 gives positive infinity, colored green.
                sng1 = Conversions.ToSingle(TextBox1.Text) * Conversions.ToSingle(TextBox2.Text);
                TextBox3.Text = sng1.ToString();
            }
            catch (InvalidCastException ex)
            {
                TextBox3.Text = ex.Message;
            }

            ColorTextInTextBox3();
        }

        private void Button4_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // Dividing by zero raises no exception for Single: 5 / 0 gives positive infinity
                // (green), -5 / 0 gives negative infinity (red), and 0 / 0 gives NaN, which
                // ColorTextInTextBox3 colors black.
                sng1 = Conversions.ToSingle(TextBox1.Text) / Conversions.ToSingle(TextBox2.Text);
                TextBox3.Text = sng1.ToString();
            }
            catch (InvalidCastException ex)
            {
                TextBox3.Text = ex.Message;
            }

            ColorTextInTextBox3();
        }

        #endregion

        /// <summary>
        /// A three-way sign test on sng1: positive values are green, negative values red, and
        /// everything else black. NaN and negative zero both reach the black branch, because each
        /// fails both the greater-than and less-than comparisons with 0.
        /// </summary>
        public void ColorTextInTextBox3()
        {
            if (sng1 > 0)
            {
                TextBox3.ForeColor = Color.Green;
            }
            else if (sng1 < 0)
            {
                TextBox3.ForeColor = Color.Red;
            }
            else
            {
                TextBox3.ForeColor = Color.Black;
            }
            // Bold is applied after whichever branch ran, so results and error messages alike
            // appear bold.
            TextBox3.Font.Bold = true;
        }
    }
}

/*
 * Provides a second window that places itself from a value its caller supplies and closes itself
 * from its own button. It does not refer to any calling form. A caller can set Downpix and write
 * to TextBox1 or Button1 before showing it. When the form first loads, Form2_Load moves it to x =
 * 450, y = Downpix and relabels the button. The Button1 setter attaches Button1_Click to the
 * current button, and that handler closes the form.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace CallOneFormFromAnother
{
	/// <summary>
	/// Form2: GENERIC, no mention of form1 name. Works with changed form1 name, too.
	/// </summary>
	public class Form2 : System.Windows.Forms.Form
	{
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Gives the top edge, in pixels, of the window's desktop position. It is read only in
        /// Form2_Load, so it must be set before the first Show or ShowDialog; left unset it stays 0
        /// and the window sits at the top of the screen.
        /// </summary>
        public int Downpix;

        internal TextBox _TextBox1;

        internal virtual TextBox TextBox1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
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

            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _TextBox1;
            }
        }

        internal Label _Label1;

        internal virtual Label Label1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _Label1;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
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

        internal Button _Button1;

        internal virtual Button Button1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Moving the Click handler from the old button to the new one keeps exactly one
                // subscription, on the current button.
                if (_Button1 != null)
                {
                    _Button1.Click -= Button1_Click;
                }

                _Button1 = value;
                if (_Button1 != null)
                {
                    _Button1.Click += Button1_Click;
                }
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _Button1;
            }
        }

        public Form2()
		{
            Load += Form2_Load;

			//This call is required by the Windows Form Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
				if (components != null)
					components.Dispose();
			base.Dispose(disposing);
		}
 
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            Label1 = new System.Windows.Forms.Label();
            TextBox1 = new System.Windows.Forms.TextBox();
            Button1 = new System.Windows.Forms.Button();
            SuspendLayout();
            // 
            // Label1
            // 
            Label1.Location = new System.Drawing.Point(40, 32);
            Label1.Name = "Label1";
            Label1.TabIndex = 0;
            Label1.Text = "I am Form2";
            // 
            // TextBox1
            // 
            TextBox1.Location = new System.Drawing.Point(40, 63);
            TextBox1.Name = "TextBox1";
            TextBox1.TabIndex = 1;
            TextBox1.Text = "TextBox1";
            // 
            // Button1
            // 
            Button1.Location = new System.Drawing.Point(40, 95);
            Button1.Name = "Button1";
            Button1.TabIndex = 2;
            Button1.Text = "Button1";
            // 
            // Form2
            // 
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            ClientSize = new System.Drawing.Size(292, 273);
            Controls.AddRange(new System.Windows.Forms.Control[] { Button1, TextBox1, Label1 });
            Name = "Form2";
            Text = "Form2";
            ResumeLayout(false);
        }

        private void Form2_Load(object sender, EventArgs e)
        {
            // For example, Downpix = 200 places the window at (450, 200).
            DesktopLocation = new Point(450, Downpix);
            // This runs at load time, so it replaces any button text a caller set before showing
            // the form.
            Button1.Text = "Close";
        }

        private void Button1_Click(object sender, EventArgs e)
        {
            // For a modal form, Close ends ShowDialog and hides the form; for a modeless form, it
            // closes and disposes it.
            Close();
        }
    }
}

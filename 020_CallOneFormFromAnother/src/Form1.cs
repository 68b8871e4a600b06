/*
 * Starts a Windows Forms application whose main window has a button that opens a second,
 * independent window. The Button1 property setter attaches Button1_Click to whichever button it is
 * given, so the designer's assignment in InitializeComponent is what wires the click. A click
 * calls OpenForm2, which builds a Form2 and uses message boxes to choose between a modal and a
 * modeless display. Before showing the form it sets Form2's Downpix field, because Form2 reads
 * that field in its own Load handler to place itself.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace CallOneFormFromAnother
{
	/// <summary>
	/// Summary description for Form1.
	/// </summary>
	public class Form1 : System.Windows.Forms.Form
	{
        private System.ComponentModel.Container components = null;

        internal Button _Button1;

        internal virtual Button Button1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _Button1;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // The handler is removed from the old button before the new one is stored, so a
                // replaced button stops calling Button1_Click and no button gets the handler
                // twice.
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

        [STAThread()]
        public static void Main()
        {
            Application.Run(new Form1());
        }

		public Form1()
		{
            // Load fires when the form is first shown, which is after InitializeComponent has
            // created Button1, so Form1_Load can safely adjust it.
            Load += Form1_Load;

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
            Button1 = new System.Windows.Forms.Button();
            Label1 = new System.Windows.Forms.Label();
            SuspendLayout();
            // 
            // Button1
            // 
            Button1.Location = new System.Drawing.Point(48, 64);
            Button1.Name = "Button1";
            Button1.TabIndex = 0;
            Button1.Text = "Button1";
            // 
            // Label1
            // 
            Label1.Location = new System.Drawing.Point(48, 32);
            Label1.Name = "Label1";
            Label1.TabIndex = 1;
            Label1.Text = "I am Form1";
            // 
            // Form1
            // 
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            ClientSize = new System.Drawing.Size(292, 273);
            Controls.AddRange(new System.Windows.Forms.Control[] { Label1, Button1 });
            Name = "Form1";
            Text = "Form1";
            ResumeLayout(false);
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            DesktopLocation = new Point(100, 100);
            // The width is widened from the designer default so the longer caption fits.
            Button1.Width = 85;
            Button1.Text = "Open Form 2";
        }

        private void Button1_Click(object sender, EventArgs e)
        {
            OpenForm2();
        }

        public void OpenForm2()
        {
            // A new Form2 is created on every click, so repeated modeless opens give separate
            // windows.
            var form2 = new Form2();
            form2.Button1.Text = "Close";

            // Yes opens Form2 modally; No leads to a second prompt, where OK opens it modelessly
            // and Cancel leaves it unshown.
            if (Interaction.MsgBox("Open Form2 as Modal", MsgBoxStyle.YesNo) == MsgBoxResult.Yes)
            {
                form2.TextBox1.Text = "I am modal.";
                // Downpix must be set before ShowDialog, since Form2 reads it only in its Load
                // handler; 400 places the window's top edge at y = 400.
                form2.Downpix = 400;
                form2.ShowDialog();
                // A closed modal form is only hidden, so it is disposed here.
                form2.Dispose();
            }
            else if (Interaction.MsgBox("OK, I am opening Form2 as a Modeless form.", MsgBoxStyle.OkCancel) == MsgBoxResult.Ok)
            {
                form2.Downpix = 200;
                // Show returns at once, so the text below is written after the form is already on
                // screen and Load has run.
                form2.Show();
                form2.TextBox1.Text = "I am modeless.";
            }
        }
    }
}

/*
 * Runs a two-step button page: the first request shows only Button1, clicking it reveals Button2
 * as "Hello Showed", and later postbacks set Label1 from Button2's text. Page_Load runs before the
 * posted Click handler, so Button2_Click sees the label Page_Load just set.
 */
namespace PostbackSample{
	using System;
	using System.ComponentModel;
	using System.Web;
	using System.Web.SessionState;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Web.UI.HtmlControls;
	
	/// <summary>
	///		Summary description for WebForm1.
	/// </summary>
	public class WebForm1 : System.Web.UI.Page
	{
		private Button _Button1;
		private Button _Button2;

		public WebForm1()
		{
			this.Load += new System.EventHandler(Page_Load);
			this.Init += new System.EventHandler(Page_Init);
		}

		protected virtual Button Button2
		{
			get { return _Button2; }
			set
			{
				// Unhooking from the old button first means reassigning the control leaves one
				// subscription, not two.
				if (_Button2 != null)
					_Button2.Click -= new System.EventHandler(Button2_Click);
				_Button2 = value;
				if (_Button2 != null)
					_Button2.Click += new System.EventHandler(Button2_Click);
			}
		}

		protected virtual Label Label1 { get; set; }

		protected virtual Button Button1
		{
			get { return _Button1; }
			set
			{
				if (_Button1 != null)
					_Button1.Click -= new System.EventHandler(Button1_Click);
				_Button1 = value;
				if (_Button1 != null)
					_Button1.Click += new System.EventHandler(Button1_Click);
			}
		}

		private void Page_Load(object sender, System.EventArgs e)
		{
			if(!IsPostBack)
			{
				Button1.Text  = "Click me" ;
				Button2.Visible = false;
				this.Label1.Text = "";
			}
			else
			{
				// Button2's text survives postbacks, so its first click gives "Get busy." and,
				// once the text reads "Click for advice", later ones give "Stay busy.".
				if(IsPostBack == true && this.Button2.Text == "Hello Showed")
					this.Label1.Text = "Get busy.";
				else
					this.Label1.Text = "Stay busy.";
			}
		}

		#region Web Form Designer generated code
		private void InitializeComponent()
		{    
		}
		private void Page_Init(object sender, EventArgs e)
		{
			InitializeComponent();
		}
		#endregion

		private void Button1_Click(object sender, System.EventArgs e)
		{
			Label1.Text = "Hello World" ;
			Button2.Text = "Hello Showed";
			Button2.Visible = true;
			Button1.Visible = false;
		}

		private void Button2_Click(object sender, System.EventArgs e)
		{
			// Second postback renames Button2, and the third, now seeing "Stay busy.", hides it.
			if(this.Label1.Text == "Get busy.")
				Button2.Text = "Click for advice";
			else if(this.Label1.Text == "Stay busy.")
				this.Button2.Visible = false;
		}
	}
}

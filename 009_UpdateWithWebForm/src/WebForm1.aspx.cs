/*
 * Lets a user browse, edit, add and delete shipper rows of the ASPNETShippers table one record at
 * a time through three text boxes. On every request Page_Load reloads the whole table into a new
 * DataSet and rebuilds the adapter's update, insert and delete commands. ASP.NET runs Page_Load
 * before any button's click handler, so each handler works on freshly loaded rows. The handlers
 * change rows in das1 and call dap1.Update to send those changes to the database. Only the current
 * row position survives between requests, in Session["MyRowID"], and MoveToRow shows that row in
 * the boxes.
 */
using System.Data;
using System.Data.SqlClient;
namespace UpdateWithWebForm
{

	///		<summary>
	///		Summary description for WebForm1.
	///		</summary>
	public class WebForm1 : System.Web.UI.Page
	{
		private System.Web.UI.WebControls.TextBox _TextBox1;
		/// <summary>
		/// The control is only stored here. Unlike the button properties, setting a text box or
		/// label wires no event.
		/// </summary>
		protected virtual System.Web.UI.WebControls.TextBox TextBox1
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _TextBox1;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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
		private System.Web.UI.WebControls.Button _cmdDelete;
		/// <summary>
		/// Moving the Click subscription from the old button to the new one keeps cmdDelete_Click
		/// attached only to the button currently held. The Synchronized attribute makes the setter
		/// lock on the page instance. The other button properties follow the same pattern with
		/// their own handler.
		/// </summary>
		protected virtual System.Web.UI.WebControls.Button cmdDelete
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _cmdDelete;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_cmdDelete != null)
					_cmdDelete.Click -= new System.EventHandler(cmdDelete_Click);
				_cmdDelete = value;
				if (_cmdDelete != null)
					_cmdDelete.Click += new System.EventHandler(cmdDelete_Click);
			}
		}

		private System.Web.UI.WebControls.Label _Label3;
		protected virtual System.Web.UI.WebControls.Label Label3
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _Label3;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_Label3 != null)
				{
				}
				_Label3 = value;
				if (_Label3 != null)
				{
				}
			}
		}
		private System.Web.UI.WebControls.Button _cmdInsert;
		protected virtual System.Web.UI.WebControls.Button cmdInsert
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _cmdInsert;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_cmdInsert != null)
					_cmdInsert.Click -= new System.EventHandler(cmdInsert_Click);
				_cmdInsert = value;
				if (_cmdInsert != null)
					_cmdInsert.Click += new System.EventHandler(cmdInsert_Click);
			}
		}

		private System.Web.UI.WebControls.Label _Label2;
		protected virtual System.Web.UI.WebControls.Label Label2
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _Label2;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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
		private System.Web.UI.WebControls.Button _cmdClear;
		protected virtual System.Web.UI.WebControls.Button cmdClear
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _cmdClear;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_cmdClear != null)
					_cmdClear.Click -= new System.EventHandler(cmdClear_Click);
				_cmdClear = value;
				if (_cmdClear != null)
					_cmdClear.Click += new System.EventHandler(cmdClear_Click);
			}
		}
		private System.Web.UI.WebControls.Button _cmdModify;
		protected virtual System.Web.UI.WebControls.Button cmdModify
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _cmdModify;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_cmdModify != null)
					_cmdModify.Click -= new System.EventHandler(cmdModify_Click);
				_cmdModify = value;
				if (_cmdModify != null)
					_cmdModify.Click += new System.EventHandler(cmdModify_Click);
			}
		}

		private System.Web.UI.WebControls.Label _Label1;
		protected virtual System.Web.UI.WebControls.Label Label1
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _Label1;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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
		private System.Web.UI.WebControls.Button _cmdLast;
		protected virtual System.Web.UI.WebControls.Button cmdLast
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _cmdLast;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_cmdLast != null)
					_cmdLast.Click -= new System.EventHandler(cmdLast_Click);
				_cmdLast = value;
				if (_cmdLast != null)
					_cmdLast.Click += new System.EventHandler(cmdLast_Click);
			}
		}
		private System.Web.UI.WebControls.Button _cmdPrevious;
		protected virtual System.Web.UI.WebControls.Button cmdPrevious
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _cmdPrevious;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_cmdPrevious != null)
					_cmdPrevious.Click -= new System.EventHandler(cmdPrevious_Click);
				_cmdPrevious = value;
				if (_cmdPrevious != null)
					_cmdPrevious.Click += new System.EventHandler(cmdPrevious_Click);
			}
		}
		private System.Web.UI.WebControls.TextBox _TextBox2;
		protected virtual System.Web.UI.WebControls.TextBox TextBox2
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _TextBox2;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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
		private System.Web.UI.WebControls.Button _cmdFirst;
		protected virtual System.Web.UI.WebControls.Button cmdFirst
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _cmdFirst;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_cmdFirst != null)
					_cmdFirst.Click -= new System.EventHandler(cmdFirst_Click);
				_cmdFirst = value;
				if (_cmdFirst != null)
					_cmdFirst.Click += new System.EventHandler(cmdFirst_Click);
			}
		}
		private System.Web.UI.WebControls.Button _cmdNext;
		protected virtual System.Web.UI.WebControls.Button cmdNext
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _cmdNext;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_cmdNext != null)
					_cmdNext.Click -= new System.EventHandler(cmdNext_Click);
				_cmdNext = value;
				if (_cmdNext != null)
					_cmdNext.Click += new System.EventHandler(cmdNext_Click);
			}
		}
		private System.Web.UI.WebControls.TextBox _TextBox3;
		protected virtual System.Web.UI.WebControls.TextBox TextBox3
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				return _TextBox3;
			}
			[System.Diagnostics.DebuggerStepThrough()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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





		#region Web Form Designer generated code
		/// <summary>
		/// Has no body, so the call from Page_Init sets nothing up.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
		}

		private void Page_Init(object sender, System.EventArgs e)
		{
			//CODEGEN: This method call is required by the Web Form Designer
			//Do not modify it using the code editor.
			InitializeComponent();
		}
		#endregion

		/// <summary>
		/// cnn1 is the one connection that every adapter command below uses. dap1 and das1 are
		/// replaced in Page_Load on each request, so these first instances are not the ones the
		/// handlers work with.
		/// </summary>
		System.Data.SqlClient.SqlConnection cnn1 = new System.Data.SqlClient.SqlConnection();
		System.Data.SqlClient.SqlCommand cmd1 = new System.Data.SqlClient.SqlCommand();
		System.Data.SqlClient.SqlDataAdapter dap1 = new System.Data.SqlClient.SqlDataAdapter();
		System.Data.DataSet das1 = new System.Data.DataSet();

		/// <summary>
		/// Subscribing in the constructor attaches Page_Init and Page_Load before the page
		/// lifecycle raises Init and Load.
		/// </summary>
		public WebForm1()
		{
			base.Init += new System.EventHandler(Page_Init);
			base.Load += new System.EventHandler(Page_Load);
		}

		private void Page_Load(object sender, System.EventArgs e)
		{
			cnn1.ConnectionString = 
				"Data Source=(local);Initial Catalog=northwind;Integrated Security=SSPI";
			// MoveToRow reads columns 0, 1 and 2 of this SELECT by position, so the table's column
			// order decides what each box shows.
			dap1=new System.Data.SqlClient.SqlDataAdapter(
				"SELECT * FROM ASPNETShippers",cnn1);

			// Each parameter's SourceColumn lets dap1.Update fill it from the changed row, so one
			// command serves every modified row.
			dap1.UpdateCommand=new SqlCommand(
				"UPDATE ASPNETShippers SET CompanyName = @CompanyName, Phone = @Phone WHERE ShipperID = @ShipperID",cnn1);

			// Syntax for the SqlDbType enumeration is SqlDbType.<type>, 
			//such as SqlDbType.Int. 
			//The value of 40 sets the maximum size of CompanyName column.
			dap1.UpdateCommand.Parameters.Add("@CompanyName", SqlDbType.NVarChar, 40, 
				"CompanyName");
			//The value of 24 sets the maximum size of Phone column.
			dap1.UpdateCommand.Parameters.Add("@Phone", SqlDbType.NVarChar, 24, "Phone");

			SqlParameter parameter = dap1.UpdateCommand.Parameters.Add("@ShipperID", 
				SqlDbType.Int);
			parameter.SourceColumn = "ShipperID";
			// The key comes from the row's Original version, so the WHERE clause finds the
			// database row by the ShipperID it was loaded with, even if the key column was edited
			// in memory.
			parameter.SourceVersion = DataRowVersion.Original;
			
			dap1.InsertCommand=new SqlCommand("updInsertANewASPNETShipper",cnn1);
			dap1.InsertCommand.CommandType = CommandType.StoredProcedure;

			//You do not need to provide parameter lengths for data types of fixed sizes.
			dap1.InsertCommand.Parameters.Add("@CompanyName", SqlDbType.NVarChar, 40, 
				"CompanyName");
			dap1.InsertCommand.Parameters.Add("@Phone", SqlDbType.NVarChar, 24, "Phone");
			
			// With the command's default UpdatedRowSource, the adapter copies this output value
			// into the new row's ShipperID after the stored procedure runs. That is how MoveToRow
			// can show the new key.
			parameter = dap1.InsertCommand.Parameters.Add("@Identity", SqlDbType.Int, 0, 
				"ShipperID");
			parameter.Direction = ParameterDirection.Output;

			dap1.DeleteCommand = new SqlCommand("DELETE FROM ASPNETShippers WHERE ShipperID = @ShipperID",cnn1);
			parameter = dap1.DeleteCommand.Parameters.Add("@ShipperID", SqlDbType.Int);
			parameter.SourceColumn = "ShipperID";
			// Original is required here, because a row marked Deleted has no Current version to
			// read the key from.
			parameter.SourceVersion = DataRowVersion.Original;
			
			das1 = new DataSet();

			// Fill opens and closes cnn1 itself when the connection is closed, and it loads rows
			// in the order the query returns them. MyRowID indexes that order, not the sorted view
			// the handlers build.
			dap1.Fill(das1, "ASPNETShippers");

			// Only a first visit resets the position. On a postback, the index from the session
			// and the boxes' posted text are kept.
			if (!IsPostBack)
			{
				Session["MyRowID"] = 0;
				MoveToRow();
			}
		}



		private void cmdModify_Click(object sender, System.EventArgs e)
		{
			DataView dvdas1 = new DataView(das1.Tables["ASPNETShippers"]);
			// The sort on ShipperID is what lets Find search by key. Find returns the row's
			// position within the sorted view, so the row is taken from the view. A key box that
			// holds no shipper's ID changes nothing.
			dvdas1.Sort = "ShipperID";

			DataRow rng1;
			int id;
			// A box that isn't a whole number gives -1 without a search. For "3", Find returns the
			// position, in the ShipperID-sorted view, of the row whose key is 3, or -1 if no row
			// has it.
			int i = int.TryParse(TextBox1.Text, out id) ? dvdas1.Find(id) : -1;
			if (i < 0)
				return;
			rng1 = dvdas1[i].Row;
			rng1["CompanyName"] = TextBox2.Text;
			rng1["Phone"] = TextBox3.Text;

			// Update sends only the rows whose state changed, here the one modified row through
			// UpdateCommand. The boxes keep the typed text, since MoveToRow isn't called.
			dap1.Update(das1, "ASPNETShippers");

		}

		/// <summary>
		/// Empties the three boxes only. Neither the data nor the session position changes.
		/// </summary>
		private void cmdClear_Click(object sender, System.EventArgs e)
		{
			TextBox1.Text = "";
			TextBox2.Text = "";
			TextBox3.Text = "";
		}

		private void cmdInsert_Click(object sender, System.EventArgs e)
		{
			DataRow rng1;


			// ShipperID is left unset here, and the database supplies the key through @Identity.
			rng1 = das1.Tables["ASPNETShippers"].NewRow();
			rng1["CompanyName"] = TextBox2.Text;
			rng1["Phone"] = TextBox3.Text;
			das1.Tables["ASPNETShippers"].Rows.Add(rng1);

			// Rows.Add marks the row Added, so Update sends it through the stored-procedure
			// InsertCommand.
			dap1.Update(das1, "ASPNETShippers");
			// The appended row is last in the table. With 6 rows after the add, the position
			// becomes 5 and MoveToRow shows the new shipper.
			Session["MyRowID"] = das1.Tables["ASPNETShippers"].Rows.Count - 1;
			MoveToRow();
		}

		private void cmdDelete_Click(object sender, System.EventArgs e)
		{
			DataView dvdas1 = new DataView(das1.Tables["ASPNETShippers"]);
			dvdas1.Sort = "ShipperID";
			int id;
			int i = int.TryParse(TextBox1.Text, out id) ? dvdas1.Find(id) : -1;
			if (i < 0)
				return;
			// Delete only marks the row. After Update runs DeleteCommand successfully, the adapter
			// accepts the change and the row leaves the table, so Rows.Count drops by one.
			dvdas1[i].Row.Delete();
			dap1.Update(das1, "ASPNETShippers");
			// Stepping back one row keeps the index valid after the count shrinks: deleting the
			// last of 5 rows at index 4 leaves index 3. If the table is now empty, MoveToRow
			// clears the boxes.
			if ((int)Session["MyRowID"] > 0)
			{
				Session["MyRowID"] = (int)Session["MyRowID"] - 1;
			}
			MoveToRow();
		}

		/// <summary>
		/// Shows the row at the session position in the three boxes. Each value goes through
		/// Convert.ToString, which turns a database null into an empty string.
		/// </summary>
		public void MoveToRow()
		{

			// the MyRowID session variable contains
			//the current row index
			if (das1.Tables["ASPNETShippers"].Rows.Count == 0)
			{
				// No shipper is left to show.
				cmdClear_Click(this, System.EventArgs.Empty);
				return;
			}
			TextBox1.Text = System.Convert.ToString(das1.Tables["ASPNETShippers"].Rows[(int)Session["MyRowID"]][0]);
			TextBox2.Text = System.Convert.ToString(das1.Tables["ASPNETShippers"].Rows[(int)Session["MyRowID"]][1]);
			TextBox3.Text = System.Convert.ToString(das1.Tables["ASPNETShippers"].Rows[(int)Session["MyRowID"]][2]);


		}


		private void cmdFirst_Click(object sender, System.EventArgs e)
		{
			// Position 0 is the first row in load order.
			Session["MyRowID"] = 0;
			MoveToRow();
		}


		private void cmdPrevious_Click(object sender, System.EventArgs e)
		{
			// The guard stops at 0, so Previous on the first row redisplays that row.
			if ((int)Session["MyRowID"] > 0)
			{
				Session["MyRowID"] = (int)Session["MyRowID"] - 1;
			}
			MoveToRow();
		}



		private void cmdNext_Click(object sender, System.EventArgs e)
		{
			// The guard stops at the last index. With 5 rows, Next at position 4 stays at 4.
			if ((int)Session["MyRowID"] < das1.Tables["ASPNETShippers"].Rows.Count - 1)
			{
				Session["MyRowID"] = (int)Session["MyRowID"] + 1;
			}
			MoveToRow();
		}

		private void cmdLast_Click(object sender, System.EventArgs e)
		{
			// For an empty table this stores -1, but MoveToRow then clears the boxes before any
			// row is read.
			Session["MyRowID"] = das1.Tables["ASPNETShippers"].Rows.Count - 1;
			MoveToRow();
		}
	}
}

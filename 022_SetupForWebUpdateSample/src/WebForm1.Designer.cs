namespace SetupForWebUpdateSample
{
	using System.Web.UI.WebControls;

	public partial class WebForm1
	{
		private System.Data.SqlClient.SqlConnection cnn1;
		private System.Data.SqlClient.SqlCommand cmd1;
		private HyperLink _HyperLink1;
		private Button _Button1;
		private Button _Button2;
	}
}

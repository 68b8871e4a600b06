/*
 * ASP.NET application class for the sample; every lifecycle handler below has an empty body, so
 * the class adds no behavior beyond what HttpApplication does by default.
 */
namespace SetupForWebUpdateSample
{
	using System;
	using System.ComponentModel;
	using System.Web;
	using System.Web.SessionState;

	public partial class Global : HttpApplication
	{

		#region " Component Designer generated code "

		public Global() : base()
		{

			//This call is required by the Component Designer.
			InitializeComponent();

		}
		#endregion

		public void Application_Start(object sender, EventArgs e)
		{
		}

		public void Session_Start(object sender, EventArgs e)
		{
		}

		public void Application_BeginRequest(object sender, EventArgs e)
		{
		}

		public void Application_AuthenticateRequest(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// Since nothing here clears the error, unhandled request exceptions go on to ASP.NET's
		/// default error handling.
		/// </summary>
		public void Application_Error(object sender, EventArgs e)
		{
		}

		public void Session_End(object sender, EventArgs e)
		{
		}

		public void Application_End(object sender, EventArgs e)
		{
		}

	}

}

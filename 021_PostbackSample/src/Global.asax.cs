/*
 * Hooks the ASP.NET application and session lifecycle events, whose handlers all have empty
 * bodies, so application start, each request, authentication, errors and session or application
 * end run no code here.
 */
namespace PostbackSample{
	using System;
	using System.Web;
	using System.Web.SessionState;
	
	/// <summary>
	/// Summary description for Global.
	/// </summary>
	public partial class Global : System.Web.HttpApplication
	{
		/// <summary>
		/// Runs InitializeComponent whenever the runtime creates an application instance.
		/// </summary>
		public Global()
		{
			InitializeComponent();
		}	
		
		public void Application_Start(Object sender, EventArgs e)
		{
			
		}
 
		public void Session_Start(Object sender, EventArgs e)
		{
			
		}
  
		public void Application_BeginRequest(Object sender, EventArgs e)
		{

		}
 
		public void Application_AuthenticateRequest(Object sender, EventArgs e)
		{

		}
  
		public void Application_Error(Object sender, EventArgs e)
		{

		}

		public void Session_End(Object sender, EventArgs e)
		{

		}	

		public void Application_End(Object sender, EventArgs e)
		{

		}
	}
}

/*
 * Hooks the ASP.NET application and session lifecycle events, but every handler here is empty, so
 * the class only calls InitializeComponent when constructed.
 */
using System;
using System.Web;
using System.Web.SessionState;
namespace TestNthRootService
{
	public partial class Global : System.Web.HttpApplication
	{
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
		/// <summary>
		/// With this handler empty, unhandled request errors go to ASP.NET's default error
		/// handling.
		/// </summary>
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

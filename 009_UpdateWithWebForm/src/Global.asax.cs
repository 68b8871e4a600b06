/*
 * Handles the ASP.NET application and session lifecycle events. Every handler here has an empty
 * body, so none of them changes how requests or sessions are processed. The constructor only runs
 * InitializeComponent, which creates the components container.
 */
using System;
using System.Web;
using System.Web.SessionState;

namespace UpdateWithWebForm
{
	/// <summary>
	/// Summary description for Global.
	/// </summary>
	public class Global : System.Web.HttpApplication
	{
		/// <summary>
		/// Stays null until the constructor's InitializeComponent call assigns a new Container.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
	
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
			
		#region Web Form Designer generated code
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{    
			this.components = new System.ComponentModel.Container();
		}
		#endregion
	}
}

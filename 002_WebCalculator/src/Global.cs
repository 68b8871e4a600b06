using System;
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;

namespace WebCalculator
{
    public class Global : System.Web.HttpApplication
    {
    #region "Component Designer Generated Code"
    private System.ComponentModel.IContainer components;
    #endregion 

	 public Global()
	{
		InitializeComponent();
	}

	[System.Diagnostics.DebuggerStepThrough()]
	private void InitializeComponent()
	{
		components = new System.ComponentModel.Container();
	}
	
	public void Application_Start(System.Object sender, System.EventArgs e)
	{
		
		//Fires when the application is started
		
	}

	public void Session_Start(System.Object sender, System.EventArgs e)
	{
		
		//Fires when the session is started
		
	}
	
	public void Application_BeginRequest(System.Object sender, System.EventArgs e)
	{
	}

	 public void Application_AuthenticateRequest(System.Object sender, System.EventArgs e)
	{
	}

	public void Application_Error(System.Object sender, System.EventArgs e)
	{
		
		// Fires when an error occurs
	}

	public void Session_End(System.Object sender, System.EventArgs e)
	{
		
		// Fires when the session ends
		
	}

	public void Application_End(System.Object sender, System.EventArgs e)
	{
		
		// Fires when the application ends
		
	}
	
    }
}

/*
 * Defines the web application class, whose constructor creates an empty component container
 * through InitializeComponent. The application and session event handlers below all have empty
 * bodies, so the application adds no startup, per-request, error or shutdown behavior of its own.
 */
namespace Page1QSPage2 {
    using System;
    using System.ComponentModel;
    using System.Web;
    using System.Web.SessionState;
    
    
    public class Global : System.Web.HttpApplication {
        
        /// <summary> 
        ///Required designer variable.
        ///</summary>
        private System.ComponentModel.IContainer components;
        
        /// <summary>
        /// Runs InitializeComponent so the components container exists once the application object
        /// is built.
        /// </summary>
        public Global() {
            this.InitializeComponent();
        }
        
        /// <summary> 
        ///Required method for Designer support - do not modify 
        ///the contents of this method with the code editor.
        ///</summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
        }
        
        
        /// <summary>
        /// ASP.NET binds handlers with these names to application and session events by naming
        /// convention; each body is empty, so nothing runs.
        /// </summary>
        public void Application_Start(object sender, System.EventArgs e) {
        }
        
        public void Session_Start(object sender, System.EventArgs e) {
        }
        
        public void Application_BeginRequest(object sender, System.EventArgs e) {
        }
        
        public void Application_AuthenticateRequest(object sender, System.EventArgs e) {
        }
        
        public void Application_Error(object sender, System.EventArgs e) {
        }
        
        public void Session_End(object sender, System.EventArgs e) {
        }
        
        public void Application_End(object sender, System.EventArgs e) {
        }
    }
}

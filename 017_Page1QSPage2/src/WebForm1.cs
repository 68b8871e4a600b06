/*
 * Page that collects a user ID and password in two text boxes and, on any postback, forwards both
 * values to a fixed address as URL-encoded query-string parameters. The constructor subscribes
 * Page_Init and Page_Load to the page lifecycle. Page_Init calls an empty InitializeComponent. The
 * Button1 property setter subscribes the button's Click event to Button1_Click, which is empty. As
 * a result, Page_Load alone decides what a submit does. A first, non-postback request only renders
 * the form.
 */
namespace Page1QSPage2 {
    using System;
    using System.Diagnostics;
    using System.Web;
    using System.Web.SessionState;
    
    
    public class WebForm1 : System.Web.UI.Page {
        
        /// <summary>
        /// The attribute links each underscore field to the property of the same name; the page
        /// reaches every control through those properties.
        /// </summary>
        [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("Button1")]
        private System.Web.UI.WebControls.Button _Button1;
        
        [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("Label2")]
        private System.Web.UI.WebControls.Label _Label2;
        
        [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("Password")]
        private System.Web.UI.WebControls.TextBox _Password;
        
        [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("Label1")]
        private System.Web.UI.WebControls.Label _Label1;
        
        [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("UserID")]
        private System.Web.UI.WebControls.TextBox _UserID;
        
        [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("Label3")]
        private System.Web.UI.WebControls.Label _Label3;
        
        #region Controls
        
        #region Button1
        
        /// <summary>
        /// Synchronized locks on the page instance during assignment.
        /// </summary>
        virtual protected System.Web.UI.WebControls.Button Button1 {
            [System.Diagnostics.DebuggerStepThrough()]
            get {
                return this._Button1;
            }
            // Detaching from the old button before storing the new one keeps a replaced button
            // from still calling Button1_Click; a null value leaves no handler attached.
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if ((this._Button1 != null)) {
                    this._Button1.Click -= new System.EventHandler(this.Button1_Click);
                }
                this._Button1 = value;
                if ((this._Button1 != null)) {
                    this._Button1.Click += new System.EventHandler(this.Button1_Click);
                }
            }
        }
        
        #endregion
        
        #region Label1
        
        /// <summary>
        /// The label and text box setters only store the value; their empty null checks attach no
        /// handlers.
        /// </summary>
        virtual protected System.Web.UI.WebControls.Label Label1 {
            [System.Diagnostics.DebuggerStepThrough()]
            get {
                return this._Label1;
            }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if ((this._Label1 != null)) {
                }
                this._Label1 = value;
                if ((this._Label1 != null)) {
                }
            }
        }
        
        #endregion
        
        #region Label2
        
        virtual protected System.Web.UI.WebControls.Label Label2 {
            [System.Diagnostics.DebuggerStepThrough()]
            get {
                return this._Label2;
            }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if ((this._Label2 != null)) {
                }
                this._Label2 = value;
                if ((this._Label2 != null)) {
                }
            }
        }
        
        #endregion
        
        #region Password
        
        virtual protected System.Web.UI.WebControls.TextBox Password {
            [System.Diagnostics.DebuggerStepThrough()]
            get {
                return this._Password;
            }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if ((this._Password != null)) {
                }
                this._Password = value;
                if ((this._Password != null)) {
                }
            }
        }
        
        #endregion
        
        #region UserID
        
        virtual protected System.Web.UI.WebControls.TextBox UserID {
            [System.Diagnostics.DebuggerStepThrough()]
            get {
                return this._UserID;
            }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if ((this._UserID != null)) {
                }
                this._UserID = value;
                if ((this._UserID != null)) {
                }
            }
        }
        
        #endregion
        
        #region Label3
        
        virtual protected System.Web.UI.WebControls.Label Label3 {
            [System.Diagnostics.DebuggerStepThrough()]
            get {
                return this._Label3;
            }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if ((this._Label3 != null)) {
                }
                this._Label3 = value;
                if ((this._Label3 != null)) {
                }
            }
        }
        
        #endregion
        #endregion
        
        /// <summary>
        /// Subscribing here, before the lifecycle starts, ensures Page_Init runs in the Init phase
        /// and Page_Load in the Load phase of every request.
        /// </summary>
        public WebForm1() {
            this.Init += new System.EventHandler(this.Page_Init);
            this.Load += new System.EventHandler(this.Page_Load);
        }
        
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent() {
        }
        
        /// <summary>
        /// Init precedes Load, so anything InitializeComponent sets up would be ready before
        /// Page_Load reads the text boxes.
        /// </summary>
        private void Page_Init(object sender, System.EventArgs e) {
            this.InitializeComponent();
        }
        
        private void Page_Load(object sender, System.EventArgs e) {
            // Any postback takes this branch, whatever control caused it, not only Button1.
            if (this.IsPostBack) {
                string loginURL;
                // Each value is URL-encoded so reserved characters stay inside their parameter: a
                // user ID of "a b" becomes "a+b", and a password of "x&y" becomes "x%26y" instead
                // of starting a new parameter.
                loginURL = "http://localhost/Page2/WebForm1.aspx?UserID=" 
                            + HttpUtility.UrlEncode(this.UserID.Text) + "&Password=" + HttpUtility.UrlEncode(this.Password.Text);
                // The one-argument Redirect ends the response, and postback events such as Click
                // are raised after Load, so Button1_Click is not reached when the redirect runs
                // here.
                this.Response.Redirect(loginURL);
            }
        }
        
        /// <summary>
        /// Kept empty because Page_Load already performs the redirect for the postback the click
        /// causes.
        /// </summary>
        private void Button1_Click(object sender, System.EventArgs e) {
        }
    }
}

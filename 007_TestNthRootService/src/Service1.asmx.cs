using System;
using System.ComponentModel;
using System.Web;
using System.Web.Services;

namespace TestNthRootService
{
	[WebService(Namespace="http://MyService/XmlWebServices/")]
	public partial class Service1 : System.Web.Services.WebService
	{
		public Service1()
		{
			//CODEGEN: This call is required by the ASP.NET Web Services Designer
			InitializeComponent();
		}

		#region Component Designer generated code
		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if(disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);		
		}
		#endregion		
		
		[WebMethod]
		public double NthRoot(double anumber, double aroot)
		{
			double myLReal;
			// Zero gives negative infinity, so a positive root then returns 0. A negative number
			// gives NaN.
			myLReal = Math.Log10(anumber);
			// A root of zero divides to infinity or NaN. Example: 8, 3 gives log 0.903, then
			// 0.301, then about 2, with floating-point rounding.
			return Math.Pow(10,myLReal / aroot);
		}
	}
}

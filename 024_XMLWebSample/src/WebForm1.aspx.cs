/*
 * Reads employee rows as XML into a DataSet through an XPath query over a mapping schema, renames
 * the first Emp row's first column, writes the DataSet as a DiffGram file and then sends the
 * change back to the database through the same adapter, all on each page load.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Web;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Xml;
using System.IO;
using Microsoft.Data.SqlXml;

namespace XMLWebSample
{
	/// <summary>
	/// Summary description for WebForm1.
	/// </summary>
	public class WebForm1 : System.Web.UI.Page
	{
	   public WebForm1()
      {
         // Wiring both handlers here makes Init run InitializeComponent before Load does the data
         // work.
         this.Load += new EventHandler(Page_Load);
         this.Init += new EventHandler(Page_Init);
      }

      #region Web Form Designer generated code

      private void InitializeComponent()
      {  }
      private void Page_Init(object sender, EventArgs e)
      {
         InitializeComponent();
      }
      #endregion

        private void Page_Load(object sender, System.EventArgs e)
        {
            SqlXmlCommand cmd = new SqlXmlCommand("Provider=sqloledb;Data Source=(local);" +
                "Initial Catalog=northwind;Integrated Security=SSPI");
            cmd.RootTag = "ROOT";

            cmd.CommandText = "Emp";
            // The XPath is evaluated against the mapping schema, so Emp names a schema element and
            // becomes the table name used below.
            cmd.CommandType = SqlXmlCommandType.XPath;
            cmd.SchemaPath = MapPath("EmployeesFirstLastNames.xsd");

            //Create the XmlAdapter
            SqlXmlAdapter adap = new SqlXmlAdapter(cmd);

            //Fill the data set
            DataSet ds = new DataSet();
            adap.Fill(ds);

            //Make an update to the data
            ds.Tables["Emp"].Rows[0][0] = "Nancie";

            //Write out the DiffGram
            FileStream fs;
            fs = new FileStream
                ("c:\\SQL Server Development with VBDotNet\\Chapter12\\myDiffGram.xml", FileMode.Create);
            XmlTextWriter xmlwriter = new XmlTextWriter(fs, System.Text.Encoding.Unicode);
            try
            {
                // DiffGram mode keeps original and current values, so the rename shows as a row
                // change.
                ds.WriteXml(xmlwriter, XmlWriteMode.DiffGram);
            }
            finally
            {
                // Closing the writer also closes the file stream.
                xmlwriter.Close();
            }

            //Update the Database 
            adap.Update(ds);
        }
	}
}

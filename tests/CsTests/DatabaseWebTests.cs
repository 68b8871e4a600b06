using System.Data.SqlClient;
using Xunit;

namespace CsTests
{
    public class SetupForWebUpdateSampleTests
    {
        /// <summary>Asks the SQL Server stand-in directly, as the sa login.</summary>
        public static object Scalar(string sql)
        {
            // Each call opens and closes its own connection. ExecuteScalar gives the first column
            // of the first row, so a COUNT(*) compared with an int literal must come back as an
            // int.
            using (var connection = new SqlConnection("Data Source=localhost;Initial Catalog=northwind;User ID=sa"))
            {
                connection.Open();
                return new SqlCommand(sql, connection).ExecuteScalar();
            }
        }

        /// <summary>Button1 and Button2 of the setup page: a fresh ASPNETShippers and its procedure.</summary>
        public static void SetUp()
        {
            new Browser().Get("http://localhost/SetupForWebUpdateSample/WebForm1.aspx").Click("Button1").Click("Button2");
        }

        [Fact]
        public void ButtonsBuildTheTableAndProcedure()
        {
            var page = new Browser().Get("http://localhost/SetupForWebUpdateSample/WebForm1.aspx");
            // The setup page links on to the update sample, which the next class drives.
            Assert.Contains("href=\"/UpdateWithWebForm/WebForm1.aspx\"", page.Tag("HyperLink1"));
            page.Click("Button1");
            Scalar("DELETE FROM ASPNETShippers WHERE ShipperID = 1");
            // Deleting a row between the two Button1 clicks shows that Button1 rebuilds the table,
            // not just appends to it. Clicking Button2 twice checks that a second create still
            // leaves one routine.
            page.Click("Button1").Click("Button2").Click("Button2");
            // An equal count means the deleted row is back, so the copy restarts from Shippers.
            Assert.Equal(Scalar("SELECT COUNT(*) FROM Shippers"), Scalar("SELECT COUNT(*) FROM ASPNETShippers"));
            Assert.Equal(Scalar("SELECT CompanyName FROM Shippers WHERE ShipperID = 1"),
                Scalar("SELECT CompanyName FROM ASPNETShippers WHERE ShipperID = 1"));
            Assert.Equal(1, Scalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.ROUTINES WHERE ROUTINE_NAME = 'updInsertANewASPNETShipper'"));
        }
    }

    public class UpdateWithWebFormTests
    {
        [Fact]
        public void BrowsesModifiesInsertsDeletesAndClears()
        {
            SetupForWebUpdateSampleTests.SetUp();
            var page = new Browser().Get("http://localhost/UpdateWithWebForm/WebForm1.aspx");
            Assert.Equal("1", page.Value("TextBox1"));
            // Navigation stops at the ends without wrapping: cmdNext on row 3 stays on 3.
            Assert.Equal("2", page.Click("cmdNext").Value("TextBox1"));
            Assert.Equal("3", page.Click("cmdLast").Value("TextBox1"));
            Assert.Equal("3", page.Click("cmdNext").Value("TextBox1"));
            Assert.Equal("2", page.Click("cmdPrevious").Value("TextBox1"));
            Assert.Equal("1", page.Click("cmdFirst").Value("TextBox1"));

            // cmdModify writes the posted text boxes into the row shown, here ShipperID 1.
            page.Click("cmdModify", "TextBox2", "Swift Parcel Co", "TextBox3", "(503) 555-0199");
            Assert.Equal("(503) 555-0199", SetupForWebUpdateSampleTests.Scalar("SELECT Phone FROM ASPNETShippers WHERE ShipperID = 1"));

            page.Click("cmdInsert", "TextBox2", "Night Owl Express", "TextBox3", "(503) 555-0177");
            // The inserted row gets ID 4, the next after the three copied rows, and the page moves
            // to it.
            Assert.Equal("4", page.Value("TextBox1"));
            Assert.Equal("Night Owl Express", page.Value("TextBox2"));
            Assert.Equal("Night Owl Express", SetupForWebUpdateSampleTests.Scalar("SELECT CompanyName FROM ASPNETShippers WHERE ShipperID = 4"));

            page.Click("cmdDelete");
            Assert.Equal(0, SetupForWebUpdateSampleTests.Scalar("SELECT COUNT(*) FROM ASPNETShippers WHERE ShipperID = 4"));
            // After a delete the page shows the previous row, here 3.
            Assert.Equal("3", page.Value("TextBox1"));

            page.Click("cmdClear");
            Assert.Equal(new[] { "", "", "" }, new[] { page.Value("TextBox1"), page.Value("TextBox2"), page.Value("TextBox3") });

            // Neither call changes a row: cmdModify posts the cleared boxes, and cmdDelete names
            // ID 99, which is absent. The count therefore stays at 3.
            page.Click("cmdModify").Click("cmdDelete", "TextBox1", "99");
            Assert.Equal(3, SetupForWebUpdateSampleTests.Scalar("SELECT COUNT(*) FROM ASPNETShippers"));
            Assert.Equal("2", page.Click("cmdFirst").Click("cmdDelete").Value("TextBox1"));
            Assert.Equal("3", page.Click("cmdDelete").Value("TextBox1"));
            // Deleting the last remaining row leaves the ID box empty.
            Assert.Equal("", page.Click("cmdDelete").Value("TextBox1"));
        }
    }
}

namespace CsTests
{
    public class XMLWebSampleTests
    {
        [Fact]
        public void RequestRenamesTheFirstEmployeeAndWritesTheDiffGram()
        {
            // Sets a known first name directly in the database, so the page's request has
            // something to change back.
            SetupForWebUpdateSampleTests.Scalar("UPDATE Employees SET FirstName = 'Nadia' WHERE EmployeeID = 1");
            new Browser().Get("http://localhost/XMLWebSample/WebForm1.aspx");
            // The sample writes its DiffGram to a path that begins with c:/. The test reads that
            // path relative to its own base directory, three folders up.
            var diffGram = System.Xml.Linq.XDocument.Load(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory,
                "../../../c:/SQL Server Development with VBDotNet/Chapter12/myDiffGram.xml")).Root;
            System.Xml.Linq.XNamespace diffgr = "urn:schemas-microsoft-com:xml-diffgram-v1";
            Assert.Equal("Nancie", diffGram.Element("ROOT").Element("Emp").Attribute("FName").Value);
            Assert.Equal("Nadia", diffGram.Element(diffgr + "before").Element("Emp").Attribute("FName").Value);
            Assert.Equal("Nancie", SetupForWebUpdateSampleTests.Scalar("SELECT FirstName FROM Employees WHERE EmployeeID = 1"));
        }
    }
}

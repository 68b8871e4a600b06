Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Web.Services.Protocols

''' <summary>
''' These tests drive the page through Browser, then check the ASPNETShippers table directly with
''' Scalar.
''' </summary>
Public Class ValidatorCollectionSampleTests

    Private Const Page = "http://localhost/ValidatorCollectionSample/default.aspx"

    ''' <summary>Asks the SQL Server stand-in directly, as the sa login.</summary>
    Friend Shared Function Scalar(ByVal sql As String) As Object
        ' Every call opens and disposes its own connection to northwind on localhost.
        Using connection As New SqlConnection("Data Source=localhost;Initial Catalog=northwind;User ID=sa")
            connection.Open()
            ' ExecuteScalar returns the first column of the first row. For DROP or CREATE batches
            ' the callers ignore the result.
            Return New SqlCommand(sql, connection).ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Clicking Button1 and then Button2 on the setup page resets the data; each click posts the
    ''' page the previous step returned. After the reset the tests expect three shippers with IDs 1,
    ''' 2 and 3.
    ''' </summary>
    Private Shared Function Fresh() As Browser
        Call New Browser().Get("http://localhost/SetupForWebUpdateSample/WebForm1.aspx").Click("Button1").Click("Button2")
        Return New Browser().Get(Page)
    End Function

    <Fact>
    Public Sub BrowsesInsertsValidRowsAndDeletes()
        Dim browser = Fresh()
        ' TextBox1 shows the current ShipperID, so navigation from 1 goes Next to 2, Last to 3,
        ' Previous to 2 and First to 1.
        Assert.Equal("1", browser.Value("TextBox1"))
        Assert.Equal("2", browser.Click("cmdNext").Value("TextBox1"))
        Assert.Equal("3", browser.Click("cmdLast").Value("TextBox1"))
        Assert.Equal("2", browser.Click("cmdPrevious").Value("TextBox1"))
        Assert.Equal("1", browser.Click("cmdFirst").Value("TextBox1"))

        ' After the three seeded rows, the new shipper receives ID 4.
        browser.Click("cmdInsert", "TextBox2", "Night Owl Express", "TextBox3", "(503) 555-0177")
        Assert.Equal("4", browser.Value("TextBox1"))
        Assert.Equal("Night Owl Express", Scalar("SELECT CompanyName FROM ASPNETShippers WHERE ShipperID = 4"))

        ' Deleting row 4 leaves the page showing row 1.
        browser.Click("cmdDelete")
        Assert.Equal(0, Scalar("SELECT COUNT(*) FROM ASPNETShippers WHERE ShipperID = 4"))
        Assert.Equal("1", browser.Value("TextBox1"))
        Assert.Equal("", browser.Click("cmdClear").Value("TextBox2"))

        ' TextBox1 is overridden with 99, an ID that does not exist, so nothing is deleted and the
        ' count stays at 3.
        browser.Click("cmdDelete", "TextBox1", "99")
        Assert.Equal(3, Scalar("SELECT COUNT(*) FROM ASPNETShippers"))
        ' Deleting rows 1 and 2 moves the page to the next ID each time. Deleting the last row
        ' leaves TextBox1 empty.
        Assert.Equal("2", browser.Click("cmdFirst").Click("cmdDelete").Value("TextBox1"))
        Assert.Equal("3", browser.Click("cmdDelete").Value("TextBox1"))
        Assert.Equal("", browser.Click("cmdDelete").Value("TextBox1"))
    End Sub

    <Fact>
    Public Sub InvalidRowsStayOutUnlessOnlyThePhoneIsMissing()
        Dim browser = Fresh()
        ' An empty name fails validation. A bare "555" fails the phone format.
        browser.Click("cmdInsert", "TextBox2", "", "TextBox3", "(503) 555-0188")
        Assert.Contains("CompanyName is required.", browser.Html)
        browser.Click("cmdInsert", "TextBox2", "Acme Haulage", "TextBox3", "555")
        Assert.Contains("Phone reads (999) 999-9999.", browser.Html)
        ' cmdInsertAnyway still refuses a bad phone number or an empty name, so the count stays at
        ' 3.
        browser.Click("cmdInsertAnyway", "TextBox2", "Acme Haulage", "TextBox3", "555")
        browser.Click("cmdInsertAnyway", "TextBox2", "", "TextBox3", "")
        Assert.Equal(3, Scalar("SELECT COUNT(*) FROM ASPNETShippers"))

        ' A missing phone is the one gap cmdInsertAnyway lets through, and the row becomes ID 4.
        browser.Click("cmdInsertAnyway", "TextBox2", "Acme Haulage", "TextBox3", "")
        Assert.Equal("4", browser.Value("TextBox1"))
        Assert.Equal("Acme Haulage", Scalar("SELECT CompanyName FROM ASPNETShippers WHERE ShipperID = 4"))
    End Sub

End Class

Public Class TableProcessorTests

    <Fact>
    Public Sub CountsRowsAndListsTheFirstColumn()
        Dim service As New XMLWebServiceClients.localhost2.Service1()
        ' "Shippers" and "dbo.Shippers" both work, so the table name evidently reaches SQL as
        ' written.
        Assert.Equal(3, service.RowCount("northwind", "Shippers"))
        ' Each value is followed by ", ", including the last one.
        Assert.Equal("Values in column 1 are: 1, 2, 3, ", service.ColumnValues("northwind", "dbo.Shippers"))
        ' A SQL error on the server reaches the client as a SoapException that carries SQL
        ' Server's message.
        Assert.Contains("Invalid object name 'NoSuchTable'.", Assert.Throws(Of SoapException)(
            Function() service.RowCount("northwind", "NoSuchTable")).Message)

        ValidatorCollectionSampleTests.Scalar("IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'Notes') DROP TABLE Notes")
        ' A NULL cell is listed as empty text, between the prefix and its separator.
        ValidatorCollectionSampleTests.Scalar("CREATE TABLE Notes (Note nvarchar(40) NULL) INSERT INTO Notes VALUES (NULL)")
        Assert.Equal("Values in column 1 are: , ", service.ColumnValues("northwind", "Notes"))
    End Sub

End Class

Public Class MyADODOTNETSamplesTests

    <Fact>
    Public Sub MainShowsTheLoginFailure()
        ' The assembly is loaded by name from the test's bin folder. Its Main then runs under
        ' Answering, which collects the one message box it shows.
        Dim program = Assembly.Load("MyADODOTNETSamples")
        ' Mono's SqlException repeats its errors' text in Message, so the box starts with it.
        Assert.StartsWith("Login failed for user 'sampleuser1'.",
            Answering(Sub() program.EntryPoint.Invoke(Nothing, Nothing)).Single())
    End Sub

End Class

Public Class SoapFor13Tests

    <Fact>
    Public Sub ClientCallsTheThreeOperations()
        Dim endpoint As New XMLWebServiceClients.localhost3.SoapFor13()
        Dim results = endpoint.Ten_Most_Expensive_Products()
        Dim products = CType(results(0), DataSet).Tables(0)
        Assert.Equal(10, products.Rows.Count)
        Assert.Equal("Saffron Threads", products.Rows(0)("TenMostExpensiveProducts"))
        Assert.Equal(64.9D, CDec(products.Rows(0)("UnitPrice")))
        ' The second element of the returned array is expected to be 0.
        Assert.Equal(0, results(1))

        ' Seeding -1 proves that the call itself writes 0.
        Dim returnValue = -1
        Dim categories = endpoint.udpListOfCategoryNamesAsDataset(returnValue).Tables(0)
        Assert.Equal(0, returnValue)
        Assert.Equal({"Drinks", "Pantry", "Bakery"}, categories.Rows.Cast(Of DataRow)().Select(Function(r) r("CategoryName")))

        ' Category 3 yields its four products in this order.
        Dim bakery = endpoint.udfProductsInACategoryAsDataset(3).Tables(0)
        Assert.Equal({"Rye Crackers", "Almond Cake", "Oat Biscuits", "Walnut Loaf"}, bakery.Rows.Cast(Of DataRow)().Select(Function(r) r("ProductName")))
    End Sub

End Class

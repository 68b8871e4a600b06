' Runs SQL and XPath queries against a local database through the SQLXML managed classes and
' ADO.NET, and writes the results to files, the debug output or message boxes. Most methods follow
' one pattern: build a SqlXmlCommand, set a root tag and a command type, then run it into a
' stream, an XmlReader or a DataSet. CreateThreeTierDataSet builds nested Customers, Orders and
' OrderDetails tables. ThreeTierExample saves them to a file, and
' TraverseAnExistingRelationalDataViaMSXML reads that file back, so the save must run first. The
' update methods fill a DataSet through a mapping schema and push edits back with
' SqlXmlAdapter.Update.
Imports System.Data.SqlClient 'Imports for Chapter 12 Exercise 5
Imports Microsoft.Data.SqlXml 'Imports for Chapter 12 Exercise 5
Imports System.Xml

Friend NotInheritable Class XmlSampleRunner

    Public Shared Sub RunSQLThroughXMLToHTMLForShippers()
        Module1.SQLThroughXMLToHTMLForShippers()
    End Sub

    Public Shared Sub ShippersThroughForXmlToFile()
        Dim xcmd As SqlXmlCommand
        ' RootTag wraps the row elements that FOR XML AUTO returns in one Shippers element, so the
        ' stream holds a well-formed document rather than a fragment.
        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        xcmd = New SqlXmlCommand(strConn)
        xcmd.RootTag = "Shippers"
        xcmd.CommandType = SqlXmlCommandType.Sql
        xcmd.CommandText = "SELECT * FROM Shippers FOR XML AUTO"

        ' FileMode.Create replaces any earlier output file on each run.
        Dim fsShippers As New _
        System.IO.FileStream _
        ("c:\SQL Server Development with VBDotNet\Chapter12\myShippersFromFORXML.xml", _
        IO.FileMode.Create)
        ' The Finally block closes the file handle even when the query throws, so a failed run
        ' does not leave the file locked.
        Try
            xcmd.ExecuteToStream(fsShippers)
        Finally
            fsShippers.Close()
        End Try
    End Sub

    Public Shared Sub ShippersThroughAnnotatedSchemaToFile()
        Dim xcmd As SqlXmlCommand
        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        xcmd = New SqlXmlCommand(strConn)
        xcmd.RootTag = "Shippers"
        ' With the XPath command type, CommandText is an XPath query run against the annotated
        ' mapping schema, not SQL. The schema path is resolved relative to the working directory.
        xcmd.SchemaPath = "..\Shippers1.xsd"
        xcmd.CommandType = SqlXmlCommandType.XPath
        xcmd.CommandText = "Shipper"

        Dim fsShippers As New _
        System.IO.FileStream _
        ("c:\SQL Server Development with VBDotNet\Chapter12\myShippersFROMANNOTATEDSCHEMA.xml", _
        IO.FileMode.Create)
        Try
            xcmd.ExecuteToStream(fsShippers)
        Finally
            fsShippers.Close()
        End Try
    End Sub

    Public Shared Sub ShippersThroughXmlSchemaToFile()
        Dim xcmd As SqlXmlCommand
        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        xcmd = New SqlXmlCommand(strConn)
        xcmd.RootTag = "Shippers"
        xcmd.CommandType = SqlXmlCommandType.XPath
        xcmd.SchemaPath = "..\XMLSchema1.xsd"
        ' Same flow as the method above, but it uses a different mapping schema and selects its
        ' Shippers element instead of Shipper.
        xcmd.CommandText = "Shippers"

        Dim fsShippers As New _
        System.IO.FileStream _
        ("c:\SQL Server Development with VBDotNet\Chapter12\myShippers.xml", _
        IO.FileMode.Create)
        Try
            xcmd.ExecuteToStream(fsShippers)
        Finally
            fsShippers.Close()
        End Try
    End Sub

    Public Shared Sub DiscontinuedProductsThroughXPath()
        Dim xcmd As SqlXmlCommand
        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        xcmd = New SqlXmlCommand(strConn)
        xcmd.RootTag = "Products"
        xcmd.CommandType = SqlXmlCommandType.Sql
        xcmd.CommandText = "SELECT * FROM Products FOR XML AUTO"

        Dim myString As String
        Dim myXmlDoc As XmlDocument
        Dim myXmlNode As XmlNode
        Dim myXmlNodeList As XmlNodeList
        Dim myXmlReader As XmlReader = xcmd.ExecuteXmlReader()

        myXmlDoc = New XmlDocument
        ' Loading the reader into an XmlDocument gives a DOM that XPath can query. The reader is
        ' closed right after loading because the document no longer needs it.
        myXmlDoc.Load(myXmlReader)
        myXmlReader.Close()

        ' FOR XML AUTO emits one Products element per row, with the columns as attributes, so this
        ' predicate keeps only the rows whose Discontinued attribute equals 1.
        myXmlNodeList = myXmlDoc.DocumentElement.SelectNodes("//Products[@Discontinued=1]")

        Debug.WriteLine("The record count for the result set is " & myXmlNodeList.Count.ToString & ".")

        For Each myXmlNode In myXmlNodeList
            myString = myXmlNode.OuterXml
            Debug.WriteLine(myString)
        Next
    End Sub

    ''' <summary>
    ''' A general form of the method above that takes any SQL text and any XPath. The XPath is
    ''' evaluated relative to the MyRoot document element, so for useful results strSQL should end
    ''' with FOR XML.
    ''' </summary>
    Public Shared Sub SqlResultThroughXPath(ByVal strSQL As String, ByVal strXPath As String)
        Dim xcmd As SqlXmlCommand
        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        xcmd = New SqlXmlCommand(strConn)
        xcmd.RootTag = "MyRoot"
        xcmd.CommandType = SqlXmlCommandType.Sql
        xcmd.CommandText = strSQL

        Dim myString As String
        Dim myXmlDoc As XmlDocument
        Dim myXmlNode As XmlNode
        Dim myXmlNodeList As XmlNodeList
        Dim myXmlReader As XmlReader = xcmd.ExecuteXmlReader()

        myXmlDoc = New XmlDocument
        myXmlDoc.Load(myXmlReader)
        myXmlReader.Close()

        myXmlNodeList = myXmlDoc.DocumentElement.SelectNodes(strXPath)

        Debug.WriteLine("The record count for the result set is " & myXmlNodeList.Count.ToString & ".")

        For Each myXmlNode In myXmlNodeList
            myString = myXmlNode.OuterXml
            Debug.WriteLine(myString)
        Next
    End Sub

    Public Shared Sub BrazilCustomersThroughParameter()
        Dim xcmd As SqlXmlCommand
        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        xcmd = New SqlXmlCommand(strConn)
        xcmd.RootTag = "Customers"
        xcmd.CommandType = SqlXmlCommandType.Sql
        ' The question mark is a positional placeholder. The single parameter created below
        ' supplies its value, so only Brazilian customers are returned.
        xcmd.CommandText = "SELECT ContactName, CompanyName, City FROM Customers WHERE Country = ? For XML Auto"

        Dim myParameter As SqlXmlParameter = xcmd.CreateParameter()
        myParameter.Value = "Brazil"

        Dim myReader As IO.StreamReader
        Dim myMemoryStream As New IO.MemoryStream
        ' The query result arrives as a stream, which is then read to its end as text and shown in
        ' a message box.
        myMemoryStream = CType(xcmd.ExecuteStream(), IO.MemoryStream)
        myReader = New IO.StreamReader(myMemoryStream)
        MsgBox(myReader.ReadToEnd())
        myReader.Close()
    End Sub

    ''' <summary>
    ''' Like the Brazil method, but both the SQL text and the value for its one question-mark
    ''' placeholder come from the caller.
    ''' </summary>
    Public Shared Sub SqlResultWithParameter(ByVal strSQL As String, ByVal strPrm1Value As String)
        Dim xcmd As SqlXmlCommand
        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        xcmd = New SqlXmlCommand(strConn)
        xcmd.RootTag = "MyRoot"
        xcmd.CommandType = SqlXmlCommandType.Sql
        xcmd.CommandText = strSQL

        Dim myParameter As SqlXmlParameter = xcmd.CreateParameter()
        myParameter.Value = strPrm1Value

        Dim myReader As IO.StreamReader
        Dim myMemoryStream As New IO.MemoryStream
        myMemoryStream = CType(xcmd.ExecuteStream(), IO.MemoryStream)
        myReader = New IO.StreamReader(myMemoryStream)
        MsgBox(myReader.ReadToEnd())
        myReader.Close()
    End Sub

    Public Shared Sub ThreeTierExample() 'Chapter 12 - Exercise 4
        Dim ds As New DataSet
        ds = Module1.CreateThreeTierDataSet()

        Dim fsmyCustomers1 As New _
        System.IO.FileStream _
        ("c:\SQL Server Development with VBDotNet\Chapter12\myCustomersSchema.xml", _
        IO.FileMode.Create)
        ' The writer uses UTF-16 encoding. TraverseAnExistingRelationalDataViaMSXML later reads
        ' this file back.
        Dim myXTW As New XmlTextWriter(fsmyCustomers1, System.Text.Encoding.Unicode)

        ' WriteSchema puts an inline XSD ahead of the data, so a reader can rebuild the table
        ' structure. Because the relations are nested, each Orders element is written inside its
        ' Customers element, and each OrderDetails element inside its Orders element.
        ds.WriteXml(myXTW, XmlWriteMode.WriteSchema)
        myXTW.Close()
        fsmyCustomers1.Close()


    End Sub

    ''' <summary>
    ''' Builds a three-table DataSet and links the tables with nested relations. The connection is
    ''' opened once, and all three fills share it through one adapter whose SelectCommand text is
    ''' swapped between fills.
    ''' </summary>
    Public Shared Function CreateThreeTierDataSet() 'Chapter 12 - Exercise 4
        Dim ds As DataSet
        Dim CustomerAdapter As SqlDataAdapter
        Dim cn As SqlConnection

        cn = New SqlConnection("Data Source=localhost;Initial Catalog=northwind;Integrated Security=SSPI")
        cn.Open()
        ds = New DataSet("CustomerOrders")

        Try
            'Fill a Customers table
            CustomerAdapter = New SqlDataAdapter("SELECT CustomerID, CompanyName, ContactName, " & _
                                                 "Phone FROM Customers", cn)
            ' Each Fill creates the named table from the current SELECT, so the table names given
            ' here are the ones the relations and XPath queries use later.
            CustomerAdapter.Fill(ds, "Customers")

            'Fill an Orders table
            CustomerAdapter.SelectCommand.CommandText = "SELECT OrderID, OrderDate, CustomerID FROM " & _
                                                        "Orders"
            CustomerAdapter.Fill(ds, "Orders")

            'Fill an Order Details table
            CustomerAdapter.SelectCommand.CommandText = "SELECT * FROM [Order Details]"
            CustomerAdapter.Fill(ds, "OrderDetails")
        Finally
            ' The connection is closed in Finally so it is released even if one of the fills
            ' fails. The relations below need only the tables already in memory.
            cn.Close()
        End Try

        'Define the relationships
        Dim r1 As DataRelation
        Dim r2 As DataRelation

        ' This overload creates constraints as well, so CustomerID must be unique in Customers,
        ' and every order's CustomerID must match a customer.
        r1 = ds.Relations.Add("CustOrders", ds.Tables("Customers").Columns("CustomerID"), _
                              ds.Tables("Orders").Columns("CustomerID"))
        ' Passing False skips constraint creation for the order details relation, so it only links
        ' the rows.
        r2 = ds.Relations.Add("OrderDetail", ds.Tables("Orders").Columns("OrderID"), _
                              ds.Tables("OrderDetails").Columns("OrderID"), False)
        ' Nested relations make the DataSet's XML put child rows inside their parent rows. The
        ' descendant XPath queries in the traversal methods depend on that nesting.
        r1.Nested = True
        r2.Nested = True

        Return ds

    End Function

    Public Shared Sub TraverseAnExistingRelationalDataCollection() 'Chapter 12 - Exercise 4
        Dim ds As New DataSet
        ds = Module1.CreateThreeTierDataSet()

        Dim cRow As DataRow
        Dim myString As String

        ' XmlDataDocument stays synchronized with the DataSet, so XPath can run over the
        ' relational data, and each matched element can be mapped back to its DataRow.
        Dim myXmlDataDocument As New XmlDataDocument(ds)
        Dim myXmlNodeOnDataDocument As XmlNode
        Dim myXmlNodeList As XmlNodeList

        ' Selects each customer that has at least one order line with a UnitPrice above 100. The
        ' customer is returned, not the order lines.
        myXmlNodeList = myXmlDataDocument.DocumentElement.SelectNodes("descendant::Customers[Orders/OrderDetails/UnitPrice>100]")

        Debug.WriteLine("There are " & myXmlNodeList.Count.ToString & _
                        " in the result set.")

        For Each myXmlNodeOnDataDocument In myXmlNodeList
            cRow = myXmlDataDocument.GetRowFromElement(myXmlNodeOnDataDocument)
            ' Columns 0 to 3 follow the order of the Customers SELECT: CustomerID, CompanyName,
            ' ContactName and Phone.
            myString = cRow.Item(0) & _
                              ", " & cRow.Item(1) & _
                              ", " & cRow.Item(2) & _
                              ", " & cRow.Item(3)
            Debug.WriteLine(myString)

        Next

    End Sub


    Public Shared Sub TraverseAnExistingRelationalDataViaMSXML() 'Chapter 12 - Exercise 4


        Dim myOuterXml As String
        Dim myString As String


        Dim myXmlDoc As New XmlDocument
        Dim myXmlNode As XmlNode
        Dim myXmlNodeList As XmlNodeList

        Dim myXmlTextReader As New _
            XmlTextReader("c:\SQL Server Development with VBDotNet\Chapter12\myCustomersSchema.xml")

        ' MoveToContent skips the XML declaration and positions the reader on the root element
        ' before the document is loaded.
        myXmlTextReader.MoveToContent()

        myXmlDoc.Load(myXmlTextReader)
        myXmlTextReader.Close()

        ' This runs the same XPath as the DataSet version, but over plain XML read from the file
        ' written by ThreeTierExample. It works because that file keeps the nested element layout.
        myXmlNodeList = myXmlDoc.DocumentElement.SelectNodes("descendant::Customers[Orders/OrderDetails/UnitPrice>100]")

        Debug.WriteLine("There are " & myXmlNodeList.Count.ToString & _
                        " in the result set.")


        For Each myXmlNode In myXmlNodeList
            myOuterXml = myXmlNode.OuterXml
            ' No DataRow is available here, so the field values are cut out of each customer's
            ' outer XML by tag name.
            myString = Module1.MyTagValue("CustomerID", myOuterXml)
            myString = myString & ", " & Module1.MyTagValue("CompanyName", myOuterXml)
            myString = myString & ", " & Module1.MyTagValue("ContactName", myOuterXml)
            myString = myString & ", " & Module1.MyTagValue("Phone", myOuterXml)
            Debug.WriteLine(myString)
        Next

    End Sub

    ''' <summary>
    ''' Returns the text between the first opening and closing tag of the given name, using 1-based
    ''' string positions. For example, with strXML
    ''' "&lt;Customers&gt;&lt;CustomerID&gt;ABC&lt;/CustomerID&gt;", "&lt;CustomerID&gt;" starts at
    ''' 12 and is 12 characters long, so part1 = 24; the closing tag starts at 27, and Mid(strXML,
    ''' 24, 3) returns "ABC".
    ''' </summary>
    Public Shared Function MyTagValue(ByVal TagName As String, ByVal strXML As String)
        Dim part1 As Integer
        Dim part2 As Integer
        Dim first As Object
        Dim last As Object
        first = "<" & TagName & ">"
        last = "</" & TagName & ">"
        part1 = InStr(strXML, first) + Len(first)
        part2 = InStr(strXML, last)
        MyTagValue = Mid(strXML, part1, part2 - part1)
    End Function

    Public Shared Sub UpdatingWithDiffGrams() 'Chapter 12 Exercise 5
        Dim xcmd As SqlXmlCommand
        xcmd = New SqlXmlCommand("Provider=sqloledb;Data Source=(local);" & _
                                 "Initial Catalog=northwind;Integrated Security=SSPI")

        xcmd.RootTag = "ROOT"
        xcmd.CommandText = "Emp"
        xcmd.CommandType = SqlXmlCommandType.XPath
        ' The mapping schema decides which columns land in the Emp table. Column 0 of that table
        ' is the one overwritten below.
        xcmd.SchemaPath = ("..\EmployeesFirstLastNames.xsd")

        Dim oAdpt As SqlXmlAdapter
        oAdpt = New SqlXmlAdapter(xcmd)

        Dim oDS As DataSet
        oDS = New DataSet()

        oAdpt.Fill(oDS)
        ' Changing a value marks the row as Modified and keeps its original value, which the
        ' DiffGram and the update both depend on.
        oDS.Tables("Emp").Rows(0).Item(0) = "Nancie"

        Dim fsDiffGram1 As New _
        System.IO.FileStream _
        ("c:\SQL Server Development with VBDotNet\Chapter12\myDiffGram.xml", _
        IO.FileMode.Create)

        Dim myXTW As New XmlTextWriter(fsDiffGram1, System.Text.Encoding.Unicode)

        ' DiffGram mode writes both the current value and the before-image of the changed row.
        ' WriteXml does not accept the changes, so the Update call that follows still sees the
        ' edit.
        oDS.WriteXml(myXTW, XmlWriteMode.DiffGram)
        myXTW.Close()
        fsDiffGram1.Close()

        ' The adapter turns the DataSet's pending changes into a database update through the same
        ' mapping schema.
        oAdpt.Update(oDS)


    End Sub

    Public Shared Sub UpdatingThroughFill() 'Chapter 12 Exercise 5
        Dim xcmd As SqlXmlCommand
        xcmd = New SqlXmlCommand("Provider=sqloledb;Data Source=(local);" & _
                                 "Initial Catalog=northwind;Integrated Security=SSPI")

        xcmd.RootTag = "ROOT"
        xcmd.CommandText = "Emp"
        xcmd.CommandType = SqlXmlCommandType.XPath
        xcmd.SchemaPath = ("..\EmployeesFirstLastNames.xsd")

        Dim adpter As SqlXmlAdapter
        adpter = New SqlXmlAdapter(xcmd)

        Dim ds As DataSet
        ds = New DataSet()

        adpter.Fill(ds)

        Dim myRow As DataRow
        Dim myStr As String
        Dim myNewLastName As String
        Dim myOldLastName As String
        Dim cntr As Integer
        Dim myFirstNames() As String
        Dim myOldLastNames() As String

        Dim myCount As Integer
        myCount = ds.Tables(0).Rows.Count
        ' The original last names are saved by row position before any edit, so the restore loop
        ' can put them back in the same order.
        ReDim myFirstNames(myCount)
        ReDim myOldLastNames(myCount)


        cntr = 0

        For Each myRow In ds.Tables("Emp").Rows()
            myStr = myStr & myRow(0) & " " & myRow(1) & vbCr
            myFirstNames(cntr) = myRow(0)
            myOldLastNames(cntr) = myRow(1)
            cntr = cntr + 1
        Next

        myStr = myStr & "Do you want to edit a last name?" & vbCr

        ' Answering No leaves the method at once, without touching the database.
        If MsgBox(myStr, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            myOldLastName = InputBox("Old last Name")
            myNewLastName = InputBox("New last Name")

            cntr = 0


            For Each myRow In ds.Tables(0).Rows
                ' Every row whose last name equals the entered value is renamed, so duplicate last
                ' names all change together.
                If myRow(1) = myOldLastName Then
                    myRow(1) = myNewLastName
                End If
            Next

            ' This Update writes the rename. The second Update below writes the restore from the
            ' saved array.
            adpter.Update(ds)
        Else
            Exit Sub
        End If

        cntr = 0

        myStr = "Here's the new Employee Names:" & vbCr
        For Each myRow In ds.Tables("Emp").Rows()
            myStr = myStr & myRow(0) & " " & myRow(1) & vbCr
            cntr = cntr + 1
        Next

        myStr = myStr & "Restore old names?" & vbCr

        If MsgBox(myStr, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cntr = 0

            For Each myRow In ds.Tables(0).Rows
                ' Rows are matched to the saved names by position, which relies on the table
                ' keeping the order it had when the names were saved.
                myRow(1) = myOldLastNames(cntr)
                cntr = cntr + 1
            Next

            adpter.Update(ds)

            myStr = ""
            For Each myRow In ds.Tables("Emp").Rows()
                myStr = myStr & myRow(0) & " " & myRow(1) & vbCr
                cntr = cntr + 1
            Next
            MsgBox(myStr)
        End If

    End Sub

    Public Shared Sub SQLThroughXMLToHTMLForEmployees() 'Chapter 12 - Exercise 6
        Dim xcmd As SqlXmlCommand
        xcmd = New SqlXmlCommand("Provider=sqloledb;Data Source=(local);" & _
                                 "Initial Catalog=northwind;Integrated Security=SSPI")
        xcmd.CommandText = "SELECT EmployeeID, FirstName, LastName FROM " & _
                          "Employees FOR XML AUTO"
        xcmd.CommandType = SqlXmlCommandType.Sql
        xcmd.RootTag = "MyRoot"

        Dim fsUnFormatted As _
          New System.IO.FileStream _
          ("c:\SQL Server Development with VBDotNet\Chapter12\UnFormattedEmployees.xml", _
          System.IO.FileMode.Create)
        Try
            ' The first run has no XslPath set, so the file receives the raw XML. XslPath must
            ' stay unset until after this call.
            xcmd.ExecuteToStream(fsUnFormatted)
        Finally
            fsUnFormatted.Close()
        End Try

        ' Once XslPath is set, the next execution passes the query result through the XSLT file,
        ' so the stream holds the transformed output, which is saved as HTML.
        xcmd.XslPath = "..\MyXSL.xslt"
        Dim myStream As IO.Stream = xcmd.ExecuteStream()
        Dim myReader As New IO.StreamReader(myStream)
        Dim myHTML As String
        Dim fsFormatted As New IO.FileStream _
            ("c:\SQL Server Development with VBDotNet\Chapter12\FormattedEmployees.html", _
             IO.FileMode.Create)

        Dim myStreamWriter As New IO.StreamWriter(fsFormatted)
        ' The whole transformed result is read into memory as one string, then written to the HTML
        ' file.
        myHTML = myReader.ReadToEnd
        myReader.Close()
        myStreamWriter.Write(myHTML)
        myStreamWriter.Close()

    End Sub


End Class

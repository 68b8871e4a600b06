Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Diagnostics
Imports System.Data.SqlClient
Imports System.Data.Sql

Imports Microsoft.Data.SqlXml

Module SqlXmlSamples2
    Sub RunShippersSample()
        Module1.SQLThroughXMLToHTMLForShippers()
    End Sub
    Sub SQLThroughXMLToHTMLForShippers()
        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        Dim cmd As SqlXmlCommand = New SqlXmlCommand(strConn)
        cmd.RootTag = "Shippers"
        cmd.CommandType = SqlXmlCommandType.Sql
        cmd.CommandText = "SELECT * FROM Shippers FOR XML AUTO"

        Dim oStream As FileStream = _
           New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myShippersFromFORXML.xml", FileMode.Create)

        Try
            cmd.ExecuteToStream(oStream)
        Finally
            oStream.Close()
        End Try
    End Sub
    Sub SQLThroughXSLTToSavedHTML()
        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        Dim cmd As SqlXmlCommand = New SqlXmlCommand(strConn)
        cmd.RootTag = "Shippers"
        cmd.SchemaPath = "..\Shippers1.xsd"
        cmd.CommandType = SqlXmlCommandType.XPath
        cmd.CommandText = "Shipper"

        Dim oStream As FileStream = _
            New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myShippersFROMANNOTATEDSCHEMA.xml", FileMode.Create)

        Try
            cmd.ExecuteToStream(oStream)
        Finally
            oStream.Close()
        End Try
    End Sub

    Sub SavingXMLToFile()
        ' XML Node or Node List to File
        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"

        Dim cmd As SqlXmlCommand = New SqlXmlCommand(strConn)
        cmd.RootTag = "Shippers"
        cmd.CommandType = SqlXmlCommandType.XPath
        cmd.SchemaPath = "..\XMLSchema1.xsd"
        cmd.CommandText = "Shippers"
        ' Remember,RootTag,Root Element...if using Schema=RootElement, 
        ' if not using Schema=<MyRootTag>...
        Dim oStream As FileStream = _
            New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myShippers.xml", FileMode.Create)
        Try
            cmd.ExecuteToStream(oStream)
        Finally
            oStream.Close()
        End Try

    End Sub
    Sub SelectNodesInXML()
        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"

        Dim cmd As SqlXmlCommand = New SqlXmlCommand(strConn)
        ' FOR XML AUTO returns a fragment of sibling elements. RootTag wraps them in one root
        ' element so XmlDocument can load the result as a document.
        cmd.RootTag = "Products"
        cmd.CommandType = SqlXmlCommandType.Sql
        cmd.CommandText = "SELECT * FROM Products FOR XML AUTO"

        Dim strXML As String

        Dim oXML As XmlReader
        oXML = cmd.ExecuteXmlReader()

        Dim oDOM As XmlDocument = New XmlDocument()
        oDOM.Load(oXML)
        oXML.Close()

        ' FOR XML AUTO returns columns as attributes, which is why Discontinued is tested as
        ' @Discontinued.
        Dim oNodeList As XmlNodeList = oDOM.DocumentElement.SelectNodes("//Products[@Discontinued=1]")
        Debug.WriteLine("The record count for the result set is " & oNodeList.Count.ToString() & ".")

        Dim oNode As XmlNode
        For Each oNode In oNodeList
            strXML = oNode.OuterXml
            Debug.WriteLine(strXML)
        Next

    End Sub
    Sub SelectNodesSQLAndXPath(ByVal strSQL As String, ByVal strXPath As String)
        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"

        Dim cmd As SqlXmlCommand = New SqlXmlCommand(strConn)
        cmd.RootTag = "MyRoot"
        cmd.CommandType = SqlXmlCommandType.Sql
        cmd.CommandText = strSQL

        Dim strXML As String

        Dim oXML As XmlReader
        ' strSQL must return XML, for example by using FOR XML, for the reader to load.
        oXML = cmd.ExecuteXmlReader()

        Dim oDOM As XmlDocument = New XmlDocument()
        oDOM.Load(oXML)
        oXML.Close()

        ' strXPath is evaluated with the MyRoot element as the context node. With no matches
        ' the count is 0 and the loop does not run.
        Dim oNodeList As XmlNodeList = oDOM.DocumentElement.SelectNodes(strXPath)
        Debug.WriteLine("The record count for the result set is " & oNodeList.Count.ToString() & ".")

        Dim oNode As XmlNode
        For Each oNode In oNodeList
            strXML = oNode.OuterXml
            Debug.WriteLine(strXML)
        Next

    End Sub
    Sub ExecuteResultsToScreen()

        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"

        Dim cmd As SqlXmlCommand = New SqlXmlCommand(strConn)
        cmd.RootTag = "Customers"
        cmd.CommandType = SqlXmlCommandType.Sql
        cmd.CommandText = _
            "SELECT ContactName, CompanyName, City FROM Customers" & _
            " WHERE Country = ? For XML Auto"

        ' The parameter fills the ? in the query by position.
        Dim Parameter1 As SqlXmlParameter = cmd.CreateParameter()
        Parameter1.Value = "Brazil"
        Dim oStrmRdr As StreamReader
        Dim myStream As MemoryStream = New MemoryStream()
        myStream = cmd.ExecuteStream()
        oStrmRdr = New StreamReader(myStream)
        MsgBox(oStrmRdr.ReadToEnd())
        oStrmRdr.Close()

    End Sub
    Sub PassParameterToSQLNote(ByVal strSQL As String, ByVal strPrm1Value As String)

        Dim strConn As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"

        Dim cmd As SqlXmlCommand = New SqlXmlCommand(strConn)
        cmd.RootTag = "MyRoot"
        cmd.CommandType = SqlXmlCommandType.Sql
        cmd.CommandText = strSQL

        ' strSQL must contain exactly one ? placeholder, which strPrm1Value fills.
        Dim Parameter1 As SqlXmlParameter = cmd.CreateParameter()
        Parameter1.Value = strPrm1Value
        Dim oStrmRdr As StreamReader
        Dim myStream As MemoryStream = New MemoryStream()
        myStream = cmd.ExecuteStream()
        oStrmRdr = New StreamReader(myStream)
        MsgBox(oStrmRdr.ReadToEnd())
        oStrmRdr.Close()
    End Sub
    Sub SavingTableToXMLWithoutSchema()
        Dim myDataSet As DataSet = New DataSet()
        myDataSet = Module1.CreateThreeTierDataSet()
        Dim myFileStream As FileStream = _
           New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myCustomersSchema.xml", FileMode.Create)

        ' Start writing the data to the text writer in XML format.
        Dim myTextWriter As XmlTextWriter = New XmlTextWriter(myFileStream, System.Text.Encoding.Unicode)

        ' WriteSchema writes an inline XSD ahead of the data.
        ' SQLThroughXPathOnXMLToFileDataSet later reads this file.
        myDataSet.WriteXml(myTextWriter, XmlWriteMode.WriteSchema)
        ' Closing the writer flushes its buffered text before the underlying stream is closed.
        myTextWriter.Close()
        myFileStream.Close()


    End Sub
    Function CreateThreeTierDataSet()
        Dim myDS As DataSet = New DataSet("CustomerOrders")

        ' Create a new SQL Server database connection in
        ' this application domain.
        Dim myConnection As SQLConnection = _
           New SQLConnection("Data Source=localhost;Initial " & _
                             "Catalog=northwind;Integrated" & _
                             " Security=SSPI")

        ' Open the connection.
        myConnection.Open()

        ' Create an ADO.NET Data Adapter that contains
        ' the Connection object and a Command object
        ' which first selects the rows from the Customers table.
        Dim myCustomersDA As SQLDataAdapter = _
                 New SqlDataAdapter( _
                      "SELECT CustomerID, CompanyName, ContactName, Phone FROM " & _
                      "Customers", myConnection)

        Try
            ' Use the Data Adapter object to add the Customers
            ' table to the DataSet object.  This is also the
            ' place that the data is transferred into the
            ' DataSet Object.
            myCustomersDA.Fill(myDS, "Customers")

            ' Now fill the Orders table.  Notice that you must 
            ' change the SelectCommand.CommandText property
            ' to reflect the SQL command you want to perform.
            ' Then you tell the FILL method to perform it.
            myCustomersDA.SelectCommand.CommandText = _
                     "SELECT OrderID, OrderDate, CustomerID FROM " & _
                     "Orders"
            ' The same adapter and open connection are reused; only CommandText changes, and each
            ' Fill creates the table under the given name.
            myCustomersDA.Fill(myDS, "Orders")

            ' Fill the OrderDetails table with data from the
            ' "Order Details" table in the Northwind database.
            myCustomersDA.SelectCommand.CommandText = _
                    "SELECT * FROM [Order Details]"
            ' All three tables must be filled before the relations are added, because each
            ' relation looks up its columns by table name.
            myCustomersDA.Fill(myDS, "OrderDetails")
        Finally
            ' Now that all the data's been added to the DataSet
            ' object, close the connection.
            ' Close the database connection.
            myConnection.Close()
        End Try

        ' Now set up the relations which will add the 
        ' links between the tables using the Primary and
        ' Foreign Keys from the SQL tables.
        ' Note that you define Nested = TRUE.  This is necessary
        ' to get the result we're looking for.
        myDS.Relations.Add( _
              "CustOrders", myDS.Tables("Customers").Columns( _
                              "CustomerID"), myDS.Tables( _
                              "Orders").Columns("CustomerID")) _
                              .Nested = True

        ' Nested relations make WriteXml and XmlDataDocument put Orders inside their Customers
        ' element and OrderDetails inside their Orders element. The XPath
        ' Customers[Orders/OrderDetails/UnitPrice>100] used elsewhere depends on that nesting.
        ' The first relation creates constraints by default, so adding it throws if an order's
        ' CustomerID has no Customers row. The trailing False here skips constraints, so order
        ' details without a loaded order do not block this relation.
        myDS.Relations.Add( _
             "OrderDetail", myDS.Tables("Orders").Columns( _
                             "OrderID"), myDS.Tables("OrderDetails"). _
                             Columns("OrderID"), False) _
                             .Nested = True
        Return myDS
        ' That's all there is to it.  You're ready to save
        ' the DataSet from memory to an XML File.

    End Function
    Sub SQLThroughXPathOnADODataSet()
        Dim myDS As DataSet = New DataSet()
        myDS = Module1.CreateThreeTierDataSet()
        ' XmlDataDocument stays synchronized with myDS, so a matched node can be mapped back
        ' to its DataRow.
        Dim oDOM As XmlDataDocument = New XmlDataDocument(myDS)

        Dim strRowData As String
        Dim oRow As DataRow
        Dim oNodeList As XmlNodeList = _
            oDOM.DocumentElement.SelectNodes("descendant::Customers[Orders/OrderDetails/UnitPrice>100]")

        ' Spin through the node list.  The row behind each node
        ' is retrieved for display in the debug output.
        ' Because the source of this document is a DataSet,
        ' I can use the DOM or ADO.NET to retrieve my data!
        Debug.WriteLine("There are " & oNodeList.Count.ToString() & " in the result set.")
        Dim oNode As XmlNode
        For Each oNode In oNodeList
            ' Items 0 to 3 are CustomerID, CompanyName, ContactName and Phone, in the order of
            ' the Customers SELECT.
            oRow = oDOM.GetRowFromElement(oNode)
            strRowData = (oRow.Item(0) & ", " & oRow.Item(1) & ", " & oRow.Item(2) & ", " & oRow.Item(3))
            Debug.WriteLine(strRowData)
        Next

    End Sub
    Sub SQLThroughXPathOnXMLToFileDataSet()
        ' Load the XML file that was saved earlier and select
        ' just the customers with high priced orders.
        Dim strNodeXML As String
        Dim strData As String
        Dim oDOM As XmlDocument = New XmlDocument()
        Dim oReader As XmlTextReader = _
            New XmlTextReader("c:\SQL Server Development with VBDotNet\Chapter12\myCustomersSchema.xml")

        ' Load starts at the reader's current position. MoveToContent skips the declaration
        ' and whitespace so loading begins at the root element.
        oReader.MoveToContent()
        oDOM.Load(oReader)
        oReader.Close()
        Dim oNodeList As XmlNodeList = _
            oDOM.DocumentElement.SelectNodes("descendant::Customers[Orders/OrderDetails/UnitPrice>100]")
        Debug.WriteLine("There are " & oNodeList.Count.ToString() & " in the result set.")

        ' Because this document was loaded from a file and not
        ' from a DataSet, the values are taken from the XML
        ' text of each node.
        Dim oNode As XmlNode
        For Each oNode In oNodeList
            strNodeXML = oNode.OuterXml
            strData = Module1.MyTagValue("CustomerID", strNodeXML)
            strData = strData & ", " & Module1.MyTagValue("CompanyName", strNodeXML)
            strData = strData & ", " & Module1.MyTagValue("ContactName", strNodeXML)
            strData = strData & ", " & Module1.MyTagValue("Phone", strNodeXML)
            Debug.WriteLine(strData)
        Next

    End Sub
    Public Function MyTagValue(ByVal TagName As String, ByVal strXML As String)
        Dim b, e As Integer
        Dim sTag, eTag As Object
        sTag = "<" & TagName & ">"
        eTag = "</" & TagName & ">"
        b = InStr(strXML, sTag) + Len(sTag)
        e = InStr(strXML, eTag)
        ' Example: "<Phone>555</Phone>" with TagName "Phone" gives b = 8, e = 11 and length 3,
        ' which returns "555". If either tag is missing, InStr returns 0, the length goes
        ' negative and Mid throws. Only the first occurrence of the tag is read, and a start
        ' tag that carries attributes does not match.
        Dim strReturnValue As String = Mid(strXML, b, (e - b))
        Return strReturnValue
    End Function
    Sub UpdateDataGramXML()
        ' Get the xml template in a DiffGram with original values
        Dim cmd As SqlXmlCommand = New SqlXmlCommand("Provider=sqloledb;Data Source=(local);" + _
                                                     "Initial Catalog=northwind;Integrated Security=SSPI")

        cmd.RootTag = "ROOT"
        cmd.CommandText = "Emp"
        cmd.CommandType = SqlXmlCommandType.XPath
        cmd.SchemaPath = "..\EmployeesFirstLastNames.xsd"
        Dim xmlDA As SqlXmlAdapter = New SqlXmlAdapter(cmd)
        Dim ds As DataSet = New DataSet()
        ' The change below needs at least one Emp row; with none, Rows(0) throws.
        xmlDA.Fill(ds)
        ' Do an update 
        ds.Tables("Emp").Rows(0)(0) = "Nancie"  ' Change the first name
        ' Save the result into a DiffGram
        Dim strmDiffGram = New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myDiffGram.xml", FileMode.Create)
        Dim xmlWriter = New XmlTextWriter(strmDiffGram, System.Text.Encoding.Unicode)
        ' DiffGram mode writes both the original and the current value of the changed row.
        ds.WriteXml(xmlWriter, XmlWriteMode.DiffGram)
        xmlWriter.Close()

        ' Save back to the database
        xmlDA.Update(ds)

    End Sub
    Sub UpdateEmployeeNamesXML()
        'Update employee names in Employee Table
        Dim dr As DataRow
        Dim strFirstNames(), strLastNames() As String
        Dim strNames As String
        ' Get the xml template in a DiffGram with original values
        Dim cmd As SqlXmlCommand = New SqlXmlCommand("Provider=sqloledb;Data Source=(local);" + _
                                                     "Initial Catalog=northwind;Integrated Security=SSPI")

        cmd.RootTag = "ROOT"
        cmd.CommandText = "Emp"
        cmd.CommandType = SqlXmlCommandType.XPath
        cmd.SchemaPath = "..\EmployeesFirstLastNames.xsd"

        Dim xmlDA As SqlXmlAdapter = New SqlXmlAdapter(cmd)
        Dim ds As DataSet = New DataSet()
        xmlDA.Fill(ds)

        ' Update the active rows
        Dim i As Integer = ds.Tables(0).Rows.Count
        ' ReDim takes an upper bound, not a count, so 9 rows give indices 0 to 9: one slot
        ' more than there are rows.
        ReDim strFirstNames(i)
        ReDim strLastNames(i)
        i = 0
        For Each dr In ds.Tables("Emp").Rows
            strNames = strNames & dr(0) & " " & dr(1) & vbCr
            ' Column 0 is the first name and column 1 the last name, stored in the order the
            ' Emp rows were loaded.
            strFirstNames(i) = dr(0)
            strLastNames(i) = dr(1)
            i = i + 1
        Next
        strNames = strNames & "Do you want to edit a last name?" & vbCr
        If MsgBox(strNames, MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            Dim strOldName As String
            Dim strNewName As String
            strOldName = InputBox("Old last Name")
            strNewName = InputBox("New last Name")
            i = 0
            For Each dr In ds.Tables(0).Rows
                ' Every row whose last name equals the entered text is changed, so duplicate
                ' last names all change together. If nothing matches, no row changes.
                If dr(1) = strOldName Then
                    dr(1) = strNewName
                End If
            Next
            ' The edited last names are sent to the database before the new list is shown.
            xmlDA.Update(ds)
        Else
            ' Answering No returns with the data unchanged and skips the remaining dialogs.
            Exit Sub
        End If
        'Show Results
        i = 0
        strNames = "Here's the new Employee Names:" & vbCr
        For Each dr In ds.Tables("Emp").Rows
            strNames = strNames & dr(0) & " " & dr(1) & vbCr
            i = i + 1
        Next
        ' Ask if they want to restore old
        strNames = strNames & "Restore old names?" & vbCr
        If MsgBox(strNames, MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then    ' Restore from Original array
            i = 0
            For Each dr In ds.Tables(0).Rows
                ' strLastNames holds the last names (column 1) as loaded, so this loop puts
                ' each row back to its loaded last name. It relies on the rows keeping the
                ' order they had in the first loop.
                dr(1) = strLastNames(i)
                i = i + 1
            Next
            ' This second Update writes the restored last names back to the database.
            xmlDA.Update(ds)
            'Show the updated table
            strNames = ""
            For Each dr In ds.Tables("Emp").Rows
                strNames = strNames & dr(0) & " " & dr(1) & vbCr
                i = i + 1
            Next
            MsgBox(strNames)
        End If
    End Sub
    Sub FromEmployeeToXML()
        ' Save the employees as XML, then as HTML through an XSL transform
        Dim cmd As SqlXmlCommand = New SqlXmlCommand("Provider=sqloledb;Data Source=(local);" & _
                                                        "Initial Catalog=northwind;Integrated Security=SSPI")
        cmd.CommandText = "SELECT EmployeeID, FirstName, LastName FROM Employees FOR XML AUTO"
        cmd.CommandType = SqlXmlCommandType.Sql
        cmd.RootTag = "MyRoot"
        Dim oStream As FileStream = New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\UnFormattedEmployees.xml", FileMode.Create)
        Try
            cmd.ExecuteToStream(oStream)
        Finally
            oStream.Close()
        End Try
        ' The command runs a second time after XslPath is set. The earlier file holds the raw
        ' XML, and this stream holds the transformed output.
        cmd.XslPath = "..\MyXSL.xslt"
        Dim stream As Stream
        Dim oStrmRdr As StreamReader
        stream = cmd.ExecuteStream()
        oStrmRdr = New StreamReader(stream)
        Dim oStrmWriter = New StreamWriter(New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\FormattedEmployees.html", FileMode.Create))
        Dim strXml As String
        strXml = oStrmRdr.ReadToEnd()
        oStrmRdr.Close()
        oStrmWriter.Write(strXml)
        oStrmWriter.Close()
    End Sub
End Module

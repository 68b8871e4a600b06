' Runs SQL queries against the Northwind sample database and turns the results into XML, using
' ADO.NET DataSets and the SQLXML managed classes. Most routines build a SqlXmlCommand from an OLE
' DB connection string, set a root tag and a command type, and then either stream the result to a
' file or load it into an XmlDocument to query it with XPath. The DataSet routines build a
' three-table DataSet with nested relations. The listings that come later rely on files that
' earlier ones write, such as the schema-plus-data file. The two adapter listings read rows
' through a mapping schema, edit them, and write the changes back.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.IO
Imports Microsoft.Data.SqlXml

Friend NotInheritable Class SqlXmlSamples3


#Region " From Chapter 11 code helper subroutines"
    ''' <summary>
    ''' Fills three tables through one SqlDataAdapter by swapping its CommandText between Fill
    ''' calls, then links them so that orders nest under customers and order details nest under
    ''' orders. Returns the DataSet typed as Object.
    ''' </summary>
    Public Shared Function CreateThreeTierDataSet() As Object

        Dim strSQLConnectionString As String = _
                "Data Source=localhost;Initial Catalog=northwind;Integrated Security=SSPI"
        Dim cnNW As New SqlConnection(strSQLConnectionString)
        ' The connection is opened before the Try, so if Open throws, the Finally that closes it
        ' never runs.
        cnNW.Open()

        Dim DAT As SqlDataAdapter
        Dim dst As New DataSet("CustomerOrders")

        Try
            DAT = New SqlDataAdapter("SELECT CustomerID, CompanyName, " _
                    & "ContactName, Phone FROM Customers", cnNW)
            ' Each Fill creates its table under the given name, and the relations below look the
            ' tables up by those names.
            DAT.Fill(dst, "Customers")
            DAT.SelectCommand.CommandText = "SELECT OrderID, OrderDate, CustomerID FROM " _
                        & "Orders"
            DAT.Fill(dst, "Orders")
            DAT.SelectCommand.CommandText = "SELECT * FROM [Order Details]"
            DAT.Fill(dst, "OrderDetails")

        Finally
            cnNW.Close()
        End Try

        ' CUSTOMERS/ORDERS relation
        dst.Relations.Add("CustOrders", _
            dst.Tables("Customers").Columns("CustomerID"), _
            dst.Tables("Orders").Columns("CustomerID"))
        ' With Nested set, WriteXml and XmlDataDocument place each Orders element inside its
        ' Customers element instead of listing the tables side by side.
        dst.Relations("CustOrders").Nested = True

        ' ORDERS/ORDER DETAILS relation
        dst.Relations.Add("OrderDetail", _
            dst.Tables("Orders").Columns("OrderID"), _
            dst.Tables("OrderDetails").Columns("OrderID"), False)
        dst.Relations("OrderDetail").Nested = True


        Return dst
    End Function

#End Region


#Region " Chapter 12 code "
    'Listing 1
    Public Shared Sub SQLThroughXMLToHTMLForShippers()
        ' Hands the work to Module1's routine of the same name.
        Module1.SQLThroughXMLToHTMLForShippers()
    End Sub
    'Listing 2

    Public Shared Sub SQLToXML_FOR_XML()
        Dim cmdForXML As Microsoft.Data.SqlXml.SqlXmlCommand
        Dim strConnForXML As String = "Provider=SQLOLEDB;Server=(local);database=Northwind" & _
            ";Integrated Security=SSPI"
        cmdForXML = New Microsoft.Data.SqlXml.SqlXmlCommand(strConnForXML)
        ' FOR XML AUTO returns one element per row with no single top element, and RootTag wraps
        ' them into a well-formed document.
        cmdForXML.RootTag = "Shippers"
        cmdForXML.CommandType = Microsoft.Data.SqlXml.SqlXmlCommandType.Sql
        cmdForXML.CommandText = "SELECT * FROM Shippers FOR XML AUTO"
        Dim strmXML As FileStream
        ' FileMode.Create replaces any existing file of that name.
        strmXML = New FileStream("c:\SQL Server Development with VBDotNet" & _
            "\Chapter12\myShippersFromFORXML.xml", FileMode.Create)
        Try
            cmdForXML.ExecuteToStream(strmXML)
        Finally
            strmXML.Close()
        End Try

    End Sub

    'Listing 3
    Public Shared Sub SQLToXML_AnnotatedSchema()
        Dim cmdSchemaMapping As Microsoft.Data.SqlXml.SqlXmlCommand
        Dim strConnSchemaMapping As String = "Provider=SQLOLEDB;Server=(local);database=Northwind" &
            ";Integrated Security=SSPI"
        cmdSchemaMapping = New Microsoft.Data.SqlXml.SqlXmlCommand(strConnSchemaMapping)
        cmdSchemaMapping.RootTag = "Shippers"
        ' The relative schema path and the XPath "Shipper" decide which rows and element names
        ' come back, through the annotations in that schema.
        cmdSchemaMapping.SchemaPath = "..\Shippers1.xsd"
        cmdSchemaMapping.CommandType = Microsoft.Data.SqlXml.SqlXmlCommandType.XPath
        cmdSchemaMapping.CommandText = "Shipper"
        Dim strmSchemaMapping As FileStream
        strmSchemaMapping = New FileStream("c:\SQL Server Development with VBDotNet" &
            "\Chapter12\myShippersFROMANNOTATEDSCHEMA.xml", FileMode.Create)
        Try
            cmdSchemaMapping.ExecuteToStream(strmSchemaMapping)
        Finally
            strmSchemaMapping.Close()
        End Try
    End Sub

    'Listing 4
    Public Shared Sub SiplestSQLToXML_SchemaPath_Template()

        Dim cmdSchemaMapping As Microsoft.Data.SqlXml.SqlXmlCommand
        Dim strConnSchemaPath As String = "Provider=SQLOLEDB;Server=(local);database=Northwind" &
            ";Integrated Security=SSPI"
        cmdSchemaMapping = New Microsoft.Data.SqlXml.SqlXmlCommand(strConnSchemaPath)
        cmdSchemaMapping.RootTag = "Shippers"
        cmdSchemaMapping.CommandType = Microsoft.Data.SqlXml.SqlXmlCommandType.XPath
        cmdSchemaMapping.SchemaPath = "..\XMLSchema1.xsd"
        ' Same pattern as the annotated-schema listing, but with a different schema whose top
        ' mapped element is queried as "Shippers".
        cmdSchemaMapping.CommandText = "Shippers"
        Dim strmSchemaMapping As FileStream
        strmSchemaMapping = New FileStream("c:\SQL Server Development with VBDotNet" &
            "\Chapter12\myShippers.xml", FileMode.Create)
        Try
            cmdSchemaMapping.ExecuteToStream(strmSchemaMapping)
        Finally
            strmSchemaMapping.Close()
        End Try
    End Sub

    'Listing 5
    Public Shared Sub UsingXPathWithSqlXmlCommand()
        Dim cmdSchemaMapping As Microsoft.Data.SqlXml.SqlXmlCommand
        Dim strConnWithXPATH As String = "Provider=SQLOLEDB;Server=(local);database=Northwind" &
            ";Integrated Security=SSPI"
        cmdSchemaMapping = New Microsoft.Data.SqlXml.SqlXmlCommand(strConnWithXPATH)
        ' The root tag has the same name as the row elements.
        cmdSchemaMapping.RootTag = "Products"
        cmdSchemaMapping.CommandType = Microsoft.Data.SqlXml.SqlXmlCommandType.Sql

        cmdSchemaMapping.CommandText = "SELECT * FROM Products FOR XML AUTO"
        Dim xrdrQuery As XmlReader = cmdSchemaMapping.ExecuteXmlReader()
        Dim xDoc As XmlDocument = New XmlDocument()

        xDoc.Load(xrdrQuery)
        xrdrQuery.Close()
        Dim strProduct As String
        Dim nodProduct As XmlNode
        Dim nodeList As XmlNodeList

        ' The "//Products" pattern also matches the root, because it shares the name, but the root
        ' has no Discontinued attribute, so the filter leaves only discontinued product rows.
        nodeList = xDoc.DocumentElement.SelectNodes("//Products[@Discontinued=1]")
        Debug.WriteLine("The record count for the result set is " &
            nodeList.Count.ToString & ".")
        For Each nodProduct In nodeList
            strProduct = nodProduct.OuterXml
            Debug.WriteLine(strProduct)
        Next

    End Sub
    ''' <summary>
    ''' Generalizes the listing above: the caller supplies the FOR XML statement and an XPath, which
    ''' is evaluated with the "MyRoot" document element as its context node.
    ''' </summary>
    Public Shared Sub UsingXPathWithSqlXmlCommand(ByVal strSQL As String,
    ByVal strXPath As String)
        Dim cmdSchemaMapping As Microsoft.Data.SqlXml.SqlXmlCommand
        Dim strConnWithXPATH As String = "Provider=SQLOLEDB;Server=(local);database=Northwind" &
            ";Integrated Security=SSPI"
        cmdSchemaMapping = New Microsoft.Data.SqlXml.SqlXmlCommand(strConnWithXPATH)
        cmdSchemaMapping.RootTag = "MyRoot"
        cmdSchemaMapping.CommandType = Microsoft.Data.SqlXml.SqlXmlCommandType.Sql

        cmdSchemaMapping.CommandText = strSQL
        Dim xrdrQuery As XmlReader = cmdSchemaMapping.ExecuteXmlReader()
        Dim xDoc As XmlDocument = New XmlDocument()

        xDoc.Load(xrdrQuery)
        xrdrQuery.Close()
        Dim strRecord As String
        Dim xnRecord As XmlNode
        Dim xnlRecords As XmlNodeList

        xnlRecords = xDoc.DocumentElement.SelectNodes(strXPath)
        Debug.WriteLine("The record count for the result set is " &
            xnlRecords.Count.ToString & ".")
        For Each xnRecord In xnlRecords
            strRecord = xnRecord.OuterXml
            Debug.WriteLine(strRecord)
        Next
    End Sub
    'Listing 7
    Public Shared Sub UsingParameterWithSQLXmlCommand()

        Dim cmdSqlXml As Microsoft.Data.SqlXml.SqlXmlCommand
        Dim strConnWithParams As String =
            "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        cmdSqlXml = New Microsoft.Data.SqlXml.SqlXmlCommand(strConnWithParams)
        cmdSqlXml.RootTag = "Customers"
        cmdSqlXml.CommandType = Microsoft.Data.SqlXml.SqlXmlCommandType.Sql

        ' The "?" marker is bound by position to the single parameter created below.
        cmdSqlXml.CommandText = "SELECT ContactName, CompanyName, City FROM Customers " &
            "WHERE Country = ? For XML Auto"
        Dim prmCountry As SqlXmlParameter

        prmCountry = cmdSqlXml.CreateParameter()
        prmCountry.Value = "Brazil"
        Dim srXML As StreamReader
        Dim memStream As New MemoryStream()
        ' ExecuteStream returns its own stream, so the MemoryStream created on the line above is
        ' replaced.
        memStream = cmdSqlXml.ExecuteStream()
        srXML = New StreamReader(memStream)
        MsgBox(srXML.ReadToEnd)
        srXML.Close()

    End Sub
    ''' <summary>
    ''' Takes a statement with one "?" marker and its value, because only one parameter is created.
    ''' </summary>
    Public Shared Sub UsingParameterWithSQLXmlCommand(ByVal strSQL As String,
    ByVal strPrm1Value As String)

        Dim cmdSqlXml As Microsoft.Data.SqlXml.SqlXmlCommand
        Dim strConnWithParams As String =
            "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        cmdSqlXml = New Microsoft.Data.SqlXml.SqlXmlCommand(strConnWithParams)
        cmdSqlXml.RootTag = "MyRoot"
        cmdSqlXml.CommandType = Microsoft.Data.SqlXml.SqlXmlCommandType.Sql

        cmdSqlXml.CommandText = strSQL
        Dim prmwith1 As SqlXmlParameter

        prmwith1 = cmdSqlXml.CreateParameter()
        prmwith1.Value = strPrm1Value
        Dim srXML As StreamReader
        Dim memStream As New MemoryStream
        memStream = cmdSqlXml.ExecuteStream()
        srXML = New StreamReader(memStream)
        MsgBox(srXML.ReadToEnd)
        srXML.Close()

    End Sub
    'Listing 8
    Public Shared Sub SimpleDataSetSchema_3TierApp()
        Dim dstNW As New DataSet
        ' Builds the DataSet with Module1's version of CreateThreeTierDataSet, not the one in this
        ' class.
        dstNW = Module1.CreateThreeTierDataSet()

        Dim fs As FileStream
        fs = New FileStream("c:\SQL Server Development with VBDotNet" &
            "\Chapter12\myCustomersSchema.xml", FileMode.Create)
        Dim xw As New XmlTextWriter(fs, System.Text.Encoding.Unicode)
        ' WriteSchema puts the inline XSD ahead of the data. The later listing reads this same
        ' file back.
        dstNW.WriteXml(xw, XmlWriteMode.WriteSchema)
        xw.Close()
        fs.Close()

    End Sub
    'Listing 9
    Public Shared Sub QueryDataSetSchemaWithXPath()
        Dim dstNW As New DataSet
        dstNW = Module1.CreateThreeTierDataSet()
        ' The XmlDataDocument stays in step with the DataSet, so the nested relations expose
        ' Orders and OrderDetails as child elements that the XPath can walk.
        Dim xdoc As New XmlDataDocument(dstNW)
        Dim strFilter As String
        Dim nodeCustomer As XmlNode
        Dim nodeList As XmlNodeList
        Dim rowCustomer As DataRow
        Dim intI As Integer

        nodeList = xdoc.DocumentElement.SelectNodes(
            "descendant::Customers[Orders/OrderDetails/UnitPrice>100]")
        Debug.WriteLine("There are " & nodeList.Count.ToString &
                        " in the result set.")
        For Each nodeCustomer In nodeList
            rowCustomer = xdoc.GetRowFromElement(CType(nodeCustomer, XmlElement))
            ' Indexes 0 to 3 follow the column order of the Customers SELECT: CustomerID,
            ' CompanyName, ContactName, Phone.
            strFilter = rowCustomer(0) & ", " & rowCustomer(1) & ", " & rowCustomer(2) & ", " & rowCustomer(3)
            Debug.WriteLine(strFilter)

        Next
    End Sub
    'Listing 10
    Public Shared Sub QueryDataSetSchemaWithXPath_1()

        Dim xdoc As New XmlDocument
        Dim stmXmlFile As New XmlTextReader(
            "c:\SQL Server Development with VBDotNet\Chapter12\myCustomersSchema.xml")
        Dim strFilter As String
        Dim strValue As String
        Dim nodeCustomer As XmlNode
        Dim nodeList As XmlNodeList
        Dim intI As Integer
        ' Setting the XmlResolver to Nothing keeps external references in the file from being
        ' resolved while it loads.
        stmXmlFile.XmlResolver = Nothing
        stmXmlFile.MoveToContent()
        xdoc.Load(stmXmlFile)
        stmXmlFile.Close()
        ' The inline schema elements are in the XSD namespace, so this unprefixed name test
        ' matches only the data elements.
        nodeList = xdoc.DocumentElement.SelectNodes(
            "descendant::Customers[Orders/OrderDetails/UnitPrice>100]")
        Debug.WriteLine("There are " & nodeList.Count.ToString & " in the result set.")
        For Each nodeCustomer In nodeList
            strFilter = nodeCustomer.OuterXml
            ' Without a DataSet to map elements back to rows, each field is cut out of the
            ' element's markup text by tag name.
            strValue = Module1.MyTagValue("CustomerID", strFilter)
            strValue &= ", " & Module1.MyTagValue("CompanyName", strFilter)
            strValue &= ", " & Module1.MyTagValue("ContactName", strFilter)
            strValue &= ", " & Module1.MyTagValue("Phone", strFilter)
            Debug.WriteLine(strValue)

        Next
    End Sub
    ''' <summary>
    ''' Returns the text between the first "&lt;TagName&gt;" and the first "&lt;/TagName&gt;" in the
    ''' string. For example, with "&lt;Phone&gt;12&lt;/Phone&gt;" the start is 1+7=8 and the end
    ''' mark is at 10, so Mid(…,8,2) gives "12".
    ''' </summary>
    Public Shared Function MyTagValue(ByVal TagName As String, ByVal strXML As String)
        Dim intEndIndex, intBeginIndex As Integer
        Dim strStartMark As Object = "<" & TagName & ">"
        Dim strEndMark As Object = "</" & TagName & ">"
        Dim strTAGValue As String
        intBeginIndex = InStr(strXML, strStartMark) + Len(strStartMark)
        ' If the end tag is missing, InStr returns 0, the length becomes negative, and Mid throws
        ' an ArgumentException.
        intEndIndex = InStr(strXML, strEndMark)
        strTAGValue = Mid(strXML, intBeginIndex, intEndIndex - intBeginIndex)
        Return strTAGValue
    End Function
    'Listing 12
    Public Shared Sub UpdateDiffgramsThroughSQLXMLAdapter1()

        Dim cmdXMLSchema As New SqlXmlCommand(
            "Provider=sqloledb;Data Source=(local);Initial Catalog=northwind" &
            ";Integrated Security=SSPI")
        cmdXMLSchema.RootTag = "ROOT"
        cmdXMLSchema.CommandText = "Emp"
        cmdXMLSchema.CommandType = SqlXmlCommandType.XPath
        cmdXMLSchema.SchemaPath = "..\EmployeesFirstLastNames.xsd"
        ' The adapter fills the DataSet through the XPath and mapping schema. Update later sends
        ' the DataSet's changes back through the same schema.
        Dim adaptEmps As New SqlXmlAdapter(cmdXMLSchema)
        Dim dstEmps As New DataSet
        adaptEmps.Fill(dstEmps)
        ' Throws if the mapped query returns no rows.
        dstEmps.Tables("Emp").Rows(0).Item(0) = "Nancie"
        Dim fsDiffGram As FileStream
        fsDiffGram = New FileStream("c:\SQL Server Development with VBDotNet" &
            "\Chapter12\myDiffGram.xml", FileMode.Create)
        Dim xw1 As New XmlTextWriter(fsDiffGram, System.Text.Encoding.Unicode)
        ' Written before Update, while the edited row still holds both its original and current
        ' values, so the diffgram shows the change.
        dstEmps.WriteXml(xw1, XmlWriteMode.DiffGram)
        xw1.Close()
        adaptEmps.Update(dstEmps)
    End Sub
    'Listing 13
    Public Shared Sub UpdateDiffgramsThroughSQLXMLAdapter2()
        Dim cmdXMLSchema As New SqlXmlCommand(
            "Provider=sqloledb;Data Source=(local);Initial Catalog=northwind" &
            ";Integrated Security=SSPI")
        cmdXMLSchema.RootTag = "ROOT"
        cmdXMLSchema.CommandText = "Emp"
        cmdXMLSchema.CommandType = SqlXmlCommandType.XPath
        cmdXMLSchema.SchemaPath = "..\EmployeesFirstLastNames.xsd"
        Dim adaptEmps As New SqlXmlAdapter(cmdXMLSchema)
        Dim dstEmps As New DataSet
        Dim strNamesMsg As String
        Dim datrIterator As DataRow
        Dim intI As Integer
        adaptEmps.Fill(dstEmps)
        Dim intNumberOFRows As Integer = dstEmps.Tables(0).Rows.Count
        ' VB array bounds are upper indexes, so for 9 rows this allocates 10 slots, 0 to 9, one
        ' more than the loops fill.
        Dim strFirstNames() As String = New String(intNumberOFRows) {}
        Dim strLastNames() As String = New String(intNumberOFRows) {}
        intI = 0
        For Each datrIterator In dstEmps.Tables("Emp").Rows
            strNamesMsg &= datrIterator(0) & " " & datrIterator(1) & vbCr
            strFirstNames(intI) = datrIterator(0)
            ' strLastNames holds column 1, the last names as loaded. The
            ' restore loop writes them back from here.
            strLastNames(intI) = datrIterator(1)
            intI = intI + 1

        Next
        strNamesMsg &= "Do you want to edit a last name?" & vbCr
        Dim strOldName, strNewName As String
        Dim intAnswer As Integer

        intAnswer = MsgBox(strNamesMsg, MsgBoxStyle.YesNo)
        If intAnswer = MsgBoxResult.Yes Then
            strOldName = InputBox("Old last Name")
            strNewName = InputBox("New last Name")
            intI = 0
            For Each datrIterator In dstEmps.Tables(0).Rows
                ' Renames every employee whose last name equals the typed old name, not just the
                ' first one found.
                If datrIterator(1) = strOldName Then
                    datrIterator(1) = strNewName
                End If
            Next
            adaptEmps.Update(dstEmps)
        Else
            ' Answering No leaves without any update or restore.
            Exit Sub
        End If
        intI = 0
        strNamesMsg = "Here's the new Employee Names:" & vbCr
        For Each datrIterator In dstEmps.Tables("Emp").Rows
            strNamesMsg &= datrIterator(0) & " " & datrIterator(1) & vbCr
            intI = intI + 1

        Next
        strNamesMsg &= "Restore old names?" & vbCr
        intAnswer = MsgBox(strNamesMsg, MsgBoxStyle.YesNo)

        If intAnswer = MsgBoxResult.Yes Then
            intI = 0
            For Each datrIterator In dstEmps.Tables(0).Rows
                ' Restores by position, which assumes the rows are still in the same order as when
                ' they were saved. No rows were added or removed in between.
                datrIterator(1) = strLastNames(intI)

                intI = intI + 1
            Next
            adaptEmps.Update(dstEmps)
            strNamesMsg = ""
            For Each datrIterator In dstEmps.Tables("Emp").Rows
                strNamesMsg &= datrIterator(0) & " " & datrIterator(1) & vbCr
                intI = intI + 1

            Next
            MsgBox(strNamesMsg)
        End If


    End Sub
    'The Listings from page 342 are omitted, as they are code fragments included with other
    'listings.
    'Seventeenth numbered listing
    Public Shared Sub UsingXMLResultsWithXSLT()

        Dim cmdxml As New SqlXmlCommand("Provider=sqloledb;Data Source=(local);Initial Catalog=northwind;Integrated Security=SSPI")
        cmdxml.CommandText = "SELECT EmployeeID, FirstName, LastName FROM Employees FOR XML AUTO"
        cmdxml.CommandType = SqlXmlCommandType.Sql
        cmdxml.RootTag = "MyRoot"
        Dim fsXML As FileStream
        fsXML = New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\UnFormattedEmployees." &
            "xml", FileMode.Create)
        Try
            cmdxml.ExecuteToStream(fsXML)
        Finally
            fsXML.Close()
        End Try
        ' With XslPath set, the next execution runs the same query again and returns the
        ' stylesheet's output instead of the raw XML written above.
        cmdxml.XslPath = "..\MyXSL.xslt"
        Dim srXML As StreamReader
        Dim strmXML As Stream = cmdxml.ExecuteStream()
        srXML = New StreamReader(strmXML)
        Dim fsHTML As FileStream
        fsHTML = New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\FormattedEmployees.html", FileMode.Create)
        ' The StreamWriter writes the transformed text to the HTML file. Closing the writer
        ' flushes it and closes the file stream beneath it.
        Dim swHTML As New StreamWriter(fsHTML)
        Dim strHTML As String
        strHTML = srXML.ReadToEnd
        srXML.Close()
        swHTML.Write(strHTML)
        swHTML.Close()
    End Sub

#End Region

End Class

Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports Microsoft.Data.SqlXml

Module Module1
    Sub Main()
        SQLThroughXMLToHTMLForShippers()
        Application.Run(New Form1())
    End Sub

    Sub SQLToXML()
        Dim strCmd, strSchemaPath, strFileName As String
        Dim myFileStream As FileStream

        strCmd = "Provider=SQLOLEDB;Server=(local);database=Northwind;" & _
        "Integrated Security=SSPI"
        Dim mySQLXMLCmd As SqlXmlCommand
        mySQLXMLCmd = New SqlXmlCommand(strCmd)
        ' remove the RootTag to see the invalid XML output
        mySQLXMLCmd.RootTag = "Shippers"
        mySQLXMLCmd.CommandType = SqlXmlCommandType.Sql
        mySQLXMLCmd.CommandText = "SELECT * FROM Shippers FOR XML AUTO"

        strFileName = "c:\SQL Server Development with VBDotNet\Chapter12\myShippersFromFORXML.xml"
        ' FileMode.Create overwrites any existing file. The folder must already exist.
        myFileStream = New FileStream(strFileName, FileMode.Create)
        Try
            mySQLXMLCmd.ExecuteToStream(myFileStream)
        Finally
            myFileStream.Close()
        End Try
    End Sub

    Sub SQLThroughXMLToHTMLForShippers()
        Dim strCmd, strSchemaPath, strFileName As String
        Dim myFileStream As FileStream

        strCmd = "Provider=SQLOLEDB;Server=(local);database=Northwind;" & _
        "Integrated Security=SSPI"
        Dim mySQLXMLCmd As SqlXmlCommand
        mySQLXMLCmd = New SqlXmlCommand(strCmd)
        mySQLXMLCmd.RootTag = "Shippers"
        ' use the shipper schema to control the tag output
        mySQLXMLCmd.SchemaPath = "..\Shippers1.xsd"
        mySQLXMLCmd.CommandType = SqlXmlCommandType.Template
        mySQLXMLCmd.CommandText = "Shipper"
        ' returns XML formatted through the schema
        strFileName = "c:\SQL Server Development with VBDotNet\Chapter12\myShippersFROMANNOTATEDSCHEMA.xml"
        myFileStream = New FileStream(strFileName, FileMode.Create)
        Try
            mySQLXMLCmd.ExecuteToStream(myFileStream)
        Finally
            myFileStream.Close()
        End Try

    End Sub

    Sub SQLToXMLSchemaAndData()
        Dim strCmd, strSchemaPath, strFileName As String
        Dim myFileStream As FileStream

        strCmd = "Provider=SQLOLEDB;Server=(local);database=Northwind;" & _
        "Integrated Security=SSPI"
        Dim mySQLXMLCmd As SqlXmlCommand
        mySQLXMLCmd = New SqlXmlCommand(strCmd)
        mySQLXMLCmd.RootTag = "Shippers"
        mySQLXMLCmd.CommandType = SqlXmlCommandType.Template
        mySQLXMLCmd.SchemaPath = "..\XMLSchema1.xsd"
        mySQLXMLCmd.CommandText = "Shippers"

        strFileName = "c:\SQL Server Development with VBDotNet\Chapter12\myShippers.xml"
        myFileStream = New FileStream(strFileName, FileMode.Create)
        Try
            mySQLXMLCmd.ExecuteToStream(myFileStream)
        Finally
            myFileStream.Close()
        End Try
    End Sub

    Sub InspectObjectModel()
        Dim strCmd As String
        Dim xNode As XmlNode
        Dim xNodeList As XmlNodeList
        Dim xDoc As XmlDocument
        Dim myXmlReader As XmlReader

        strCmd = "Provider=SQLOLEDB;Server=(local);database=Northwind;" & _
        "Integrated Security=SSPI"
        Dim mySQLXMLCmd As SqlXmlCommand
        mySQLXMLCmd = New SqlXmlCommand(strCmd)
        ' FOR XML AUTO returns one top-level element per row. RootTag wraps them in a single root,
        ' which XmlDocument.Load requires.
        mySQLXMLCmd.RootTag = "Products"
        mySQLXMLCmd.CommandType = SqlXmlCommandType.Sql
        mySQLXMLCmd.CommandText = "SELECT * FROM Products FOR XML AUTO"

        myXmlReader = mySQLXMLCmd.ExecuteXmlReader

        xDoc = New XmlDocument()
        xDoc.Load(myXmlReader)
        myXmlReader.Close()

        ' return nodes that match the XPath expression
        xNodeList = xDoc.DocumentElement.SelectNodes("//Products[@Discontinued=1]")
        ' some debugging help
        ' This number should match the record count of the result set
        Debug.WriteLine("The record count for the result set is " & _
            xNodeList.Count.ToString & ".")
        For Each xNode In xNodeList
            Debug.WriteLine(xNode.OuterXml)
        Next
    End Sub

    ''' <summary>
    ''' strSQL must be a FOR XML query. strXPath is evaluated from the MyRoot element, and AUTO
    ''' element names are the table names.
    ''' </summary>
    Sub InspectObjectModel(ByVal strSQL As String, ByVal strXPath As String)
        Dim strCmd As String
        Dim xNode As XmlNode
        Dim xNodeList As XmlNodeList
        Dim xDoc As XmlDocument
        Dim myXmlReader As XmlReader

        strCmd = "Provider=SQLOLEDB;Server=(local);database=Northwind;" & _
        "Integrated Security=SSPI"
        Dim mySQLXMLCmd As SqlXmlCommand
        mySQLXMLCmd = New SqlXmlCommand(strCmd)
        mySQLXMLCmd.RootTag = "MyRoot"
        mySQLXMLCmd.CommandType = SqlXmlCommandType.Sql
        mySQLXMLCmd.CommandText = strSQL

        myXmlReader = mySQLXMLCmd.ExecuteXmlReader

        xDoc = New XmlDocument()
        xDoc.Load(myXmlReader)
        myXmlReader.Close()

        ' return nodes that match the XPath expression
        xNodeList = xDoc.DocumentElement.SelectNodes(strXPath)
        ' some debugging help
        ' This number should match the record count of the result set
        Debug.WriteLine("The record count for the result set is " & _
            xNodeList.Count.ToString & ".")
        For Each xNode In xNodeList
            Debug.WriteLine(xNode.OuterXml)
        Next
    End Sub

    Sub WriteDataDefaultSchemaParams()
        ' create the FOR XML query. This time, you use parameters
        ' but the XML output does not have a schema. Use SQLXML Mapping
        ' or an XSD schema to provide the schema definition!
        ' IOW - the presence of the root tag name in the SQLXML Command
        ' object does not affect which XSD schema is used.
        Dim strSQL As String = "SELECT ContactName, CompanyName, City FROM Customers " & _
            "WHERE Country = ? For XML Auto"

        Dim myXmlCommand As New SqlXmlCommand("Provider=SQLOLEDB;Server=(local);database=" & _
        "Northwind;Integrated Security=SSPI")
        myXmlCommand.RootTag = "Customers"

        myXmlCommand.CommandText = strSQL
        myXmlCommand.CommandType = SqlXmlCommandType.Sql

        ' create the parameter
        ' parameters are always passed in order. 
        ' you must end up with one parameter in the collection for each
        '  parameter in the stored procedure,
        ' view, or SQL Statement in the XMLCommand
        Dim myXmlParam As SqlXmlParameter
        ' The parameter is never added separately. Its value is matched to the single ? by
        ' position.
        myXmlParam = myXmlCommand.CreateParameter
        ' SQL data types are inferred and mapped to XML schema types
        myXmlParam.Value = "Brazil"

        ' When the number of parameters in the collection is equal to or greater 
        ' than the number of ? 
        ' in the template batch or query, all of the parameters are matched in sequential
        ' order, after which ExecuteStream or ExecuteToStream is called.
        Dim myReader As StreamReader
        Dim myMemoryStream As New MemoryStream
        myMemoryStream = CType(myXmlCommand.ExecuteStream, MemoryStream)
        myReader = New StreamReader(myMemoryStream)

        MsgBox(myReader.ReadToEnd())
        myReader.Close()

        ' THIS has only DATA and no SCHEMA! 
        ' Your schema is defined in the SQLXML mapping file
        ' See the "Generating XML Views of Data" 
        ' topic of the SQLXML documentation for more information
    End Sub

    ''' <summary>
    ''' strSQL must contain exactly one ?, because only one parameter is created.
    ''' </summary>
    Sub WriteDataDefaultSchemaNamedParams(ByVal strSQL As String, ByVal strPrm1Value As String)
        ' run the FOR XML query with a parameter,
        ' but the XML output does not have a schema!
        ' Use SQLXML mapping or an XSD schema to provide the schema
        ' definition
        Dim myXmlCommand As New SqlXmlCommand("Provider=SQLOLEDB;Server=(local);database=" & _
        "Northwind;Integrated Security=SSPI")
        myXmlCommand.RootTag = "MyRoot"

        myXmlCommand.CommandText = strSQL
        myXmlCommand.CommandType = SqlXmlCommandType.Sql

        ' at this point, if you hadn't set the XML schema 
        ' and if you hadn't set the root node
        ' and if you hadn't set the root node and specified an XSD schema that defined a root node
        ' you would receive a run-time error telling you that no
        ' root tag was defined.
        Dim myXmlParam As SqlXmlParameter
        myXmlParam = myXmlCommand.CreateParameter
        ' SQL data types are inferred and mapped to XML schema types
        myXmlParam.Value = strPrm1Value

        ' When the number of parameters in the collection is equal or greater than the number of ?'s 
        ' in the template batch or query, all of the parameters are matched in order sequentially, after 
        ' which ExecuteStream or ExecuteToStream is called. Note the 1-to-1 match does not include nulls, 
        ' misordered named parameters, or optional parameters as input.
        Dim myReader As StreamReader
        Dim myMemoryStream As New MemoryStream
        myMemoryStream = CType(myXmlCommand.ExecuteStream, MemoryStream)
        myReader = New StreamReader(myMemoryStream)

        MsgBox(myReader.ReadToEnd())
        myReader.Close()

        ' THIS has only DATA and no SCHEMA! Your schema is defined in the SQLXML mapping file
        ' See the "Generating XML Views of Data " topic of the SQLXML documentation for more 
        ' information
    End Sub

    Sub WriteSchemasAndDataDataSet()

        ' create three tier dataset defined in the code below for CreateThreeTierDataSet
        ' This version writes out a schema and data
        Dim ds As New DataSet()
        ds = CreateThreeTierDataSet()

        ' Write out data and schema to an XML file
        Dim myFileStream As New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myCustomersSchema.xml", FileMode.Create)
        Dim myXmlTextWriter As New XmlTextWriter(myFileStream, System.Text.Encoding.Unicode)
        ' Writes both the schema and data to file stream
        ds.WriteXml(myXmlTextWriter, XmlWriteMode.WriteSchema)
        myXmlTextWriter.Close()
        myFileStream.Close()
    End Sub

    Function CreateThreeTierDataSet() As Object
        Dim myConnection As New SqlConnection("Data Source=localhost;Initial Catalog=northwind;Integrated Security=SSPI")
        ' The connection is opened once, so all three Fill calls share it rather than each opening
        ' and closing it.
        myConnection.Open()
        Dim myAdapter As SqlDataAdapter
        Dim ds As New DataSet("CustomerOrders")

        Try
            ' fill the three tables, one query at a time
            myAdapter = New SqlDataAdapter("SELECT CustomerID, CompanyName, ContactName, Phone FROM Customers", myConnection)
            myAdapter.Fill(ds, "Customers")
            ' Reusing the same SelectCommand with new text adds one more table per Fill, named by the
            ' second argument.
            myAdapter.SelectCommand.CommandText = "SELECT OrderID, OrderDate, CustomerID FROM Orders"
            myAdapter.Fill(ds, "Orders")
            myAdapter.SelectCommand.CommandText = "SELECT * FROM [Order Details]"
            myAdapter.Fill(ds, "OrderDetails")
        Finally
            myConnection.Close()
        End Try

        ' nest the tables so the XML comes out as Customers/Orders/OrderDetails
        ds.Relations.Add("CustOrders", ds.Tables("Customers").Columns("CustomerID"), _
            ds.Tables("Orders").Columns("CustomerID")).Nested = True
        ' The False argument creates no unique or foreign key constraints for this relation.
        ' CustOrders uses the default and adds both. Nested = True writes each child row inside
        ' its parent element, which the XPath queries below depend on.
        ds.Relations.Add("OrderDetail", ds.Tables("Orders").Columns("OrderID"), _
            ds.Tables("OrderDetails").Columns("OrderID"), False).Nested = True
        Return ds
    End Function

    Sub CreateXmlDataDocument()
        Dim ds As New DataSet()
        ds = CreateThreeTierDataSet()
        Dim row As DataRow
        Dim strCustInfo As String

        ' synchronize an XML view with the DataSet
        Dim xmlDataDoc As XmlDataDocument = New XmlDataDocument(ds)
        Dim custNode As XmlNode
        ' The predicate matches a customer if any nested OrderDetails row has UnitPrice over 100,
        ' and each customer is returned once however many details match. It works only because
        ' CreateThreeTierDataSet nests Orders and OrderDetails inside Customers.
        Dim custNodeList As XmlNodeList = xmlDataDoc.DocumentElement.SelectNodes("descendant::Customers[Orders/OrderDetails/UnitPrice>100]")
        Debug.WriteLine("There are " & custNodeList.Count.ToString & " in the result set.")
        For Each custNode In custNodeList
            ' get the DataRow behind the element and print its values
            row = xmlDataDoc.GetRowFromElement(CType(custNode, XmlElement))
            ' The indexes follow the Customers SELECT order: CustomerID, CompanyName, ContactName,
            ' Phone.
            strCustInfo = row(0) & ", " & row(1) & ", " & row(2) & ", " & row(3)
            Debug.WriteLine(strCustInfo)
        Next
    End Sub

    Sub CreateDOM()

        Dim strXml As String
        Dim strCustID As String

        Dim xpathdoc As XmlDocument = New XmlDocument()
        Dim custNode As XmlNode
        ' Create a new XmlTextReader to the Customers.XML File
        Dim myXmlTextReader As XmlTextReader = New XmlTextReader("c:\SQL Server Development with VBDotNet\Chapter12\myCustomersSchema.xml")

        ' Perform a MoveToContent() to move the reader
        ' to the first content node in the file.
        myXmlTextReader.MoveToContent()
        ' Load the XML document using the Load() method
        ' and passing it the XmlTextReader object
        xpathdoc.Load(myXmlTextReader)
        ' Close the reader
        myXmlTextReader.Close()
        ' return nodes that match the XPath expression 
        Dim custNodeList As XmlNodeList = xpathdoc.DocumentElement.SelectNodes("descendant::Customers[Orders/OrderDetails/UnitPrice>100]")
        Debug.WriteLine("There are " & custNodeList.Count.ToString & " in the result set.")
        For Each custNode In custNodeList
            ' Build a single string of the relevant attributes and
            ' print out the string
            ' Get the XML text into a string
            strXml = custNode.OuterXml
            ' Pull the CustomerID value out of the XML text string
            strCustID = MyTagValue("CustomerID", strXml)
            ' Pull the CompanyName value out of the XML text string
            strCustID = strCustID & ", " & MyTagValue("CompanyName", strXml)
            ' Pull the ContactName value out of the XML text string
            strCustID = strCustID & ", " & MyTagValue("ContactName", strXml)
            strCustID = strCustID & ", " & MyTagValue("Phone", strXml)
            Debug.WriteLine(strCustID)
        Next
    End Sub

    Function MyTagValue(ByVal TagName As String, ByVal strXML As String)

        ' Routine to get values out of the XML string 
        ' Create the start and end tags
        Dim strStartTag As Object
        strStartTag = "<" & TagName & ">"
        Dim strEndTag As Object
        strEndTag = "</" & TagName & ">"
        ' Get the start of the record
        Dim intStartPos As Integer
        ' Both tags must be present in strXML, written as plain elements without attributes. Only
        ' the first occurrence of each tag is used.
        intStartPos = InStr(strXML, strStartTag) + Len(strStartTag)
        ' Get the end of the record
        Dim intEndPos As Integer
        intEndPos = InStr(strXML, strEndTag)
        ' Get the record itself
        Dim strText As String
        ' InStr and Mid are both 1-based. For example, with "<Phone>555</Phone>" the start tag is
        ' 7 characters long, so intStartPos is 1 + 7 = 8 and intEndPos is 11. Mid(strXML, 8, 3)
        ' then gives "555".
        strText = Mid(strXML, intStartPos, intEndPos - intStartPos)
        ' Return the value
        Return strText
    End Function

    Sub UpdateEmployeesEXPLICITSchema()
        Dim strCmd As String
        Dim mySQLXMLCmd As SqlXmlCommand
        Dim myAdapter As SqlXmlAdapter
        Dim ds As DataSet

        strCmd = "Provider=sqloledb;Data Source=(local);Initial Catalog=northwind;" & _
            "Integrated Security=SSPI"

        mySQLXMLCmd = New SqlXmlCommand(strCmd)
        mySQLXMLCmd.RootTag = "ROOT"
        mySQLXMLCmd.CommandText = "Emp"
        ' set the command type to template - note that this is a mapping
        ' schema - not the same as an XSD schema
        mySQLXMLCmd.CommandType = SqlXmlCommandType.Template
        ' specify the mapping schema used
        mySQLXMLCmd.SchemaPath = "..\EmployeesFirstLastNames.xsd"

        ' create the Adapter from the command
        myAdapter = New SqlXmlAdapter(mySQLXMLCmd)
        ds = New DataSet()

        ' create the dataset
        myAdapter.Fill(ds)

        ' change the first value of the first row to "Nancie"
        ds.Tables("Emp").Rows(0).Item(0) = "Nancie"
        ' At this point, you have a DataSet with a FirstName and LastName in it!
        Dim FileStrm As FileStream
        FileStrm = New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myDiffGram.xml", FileMode.Create)
        Dim xWriter As XmlTextWriter
        xWriter = New XmlTextWriter(FileStrm, System.Text.Encoding.Unicode)
        ' The DiffGram is written before Update, so the file holds both the original and the
        ' changed value of the edited row.
        ds.WriteXml(xWriter, XmlWriteMode.DiffGram)
        xWriter.Close()
        myAdapter.Update(ds)
    End Sub

    Sub EditFirstLastNames()
        Dim strCmd As String
        Dim mySQLXMLCmd As SqlXmlCommand
        Dim myAdapter As SqlXmlAdapter
        Dim ds As DataSet
        Dim row As DataRow
        Dim FirstNames() As String
        Dim LastNames() As String
        Dim FirstNamesString As String
        Dim OldLastName, NewLastName As String


        strCmd = "Provider=sqloledb;Data Source=(local);Initial Catalog=northwind;" & _
            "Integrated Security=SSPI"

        mySQLXMLCmd = New SqlXmlCommand(strCmd)
        mySQLXMLCmd.RootTag = "ROOT"
        mySQLXMLCmd.CommandText = "Emp"
        ' set the command type to template - note that this is a mapping
        ' schema - not the same as an XSD schema
        mySQLXMLCmd.CommandType = SqlXmlCommandType.Template
        ' specify the mapping schema used
        mySQLXMLCmd.SchemaPath = "..\EmployeesFirstLastNames.xsd"

        ' create the Adapter from the command
        myAdapter = New SqlXmlAdapter(mySQLXMLCmd)
        ds = New DataSet()

        ' create the dataset
        myAdapter.Fill(ds)
        ' create and populate our array variables
        Dim LastNamesString As String
        Dim intNames As Integer
        With ds.Tables(0).Rows
            ' get the names into the arrays
            ReDim FirstNames(.Count)
            ReDim LastNames(.Count)
            intNames = 0
            For Each row In ds.Tables("Emp").Rows
                ' Column 0 is treated as the first name and column 1 as the last name, in the
                ' order the mapping schema returns them.
                LastNamesString = LastNamesString & row.Item(0) & " " & row.Item(1) & ControlChars.Cr
                FirstNames(intNames) = row.Item(0)
                LastNames(intNames) = row.Item(1)
                intNames += 1
            Next

        End With
        ' Edit the last names of the Emp table and update
        LastNamesString += "Do you want to edit a last name?" & ControlChars.Cr
        If MsgBox(LastNamesString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            OldLastName = InputBox("Old last Name")
            NewLastName = InputBox("New last Name")
            intNames = 0
            For Each row In ds.Tables(0).Rows
                ' Every row whose last name exactly equals OldLastName is changed, so duplicate
                ' last names are all renamed together.
                If row.Item(1) = OldLastName Then
                    row.Item(1) = NewLastName
                End If

            Next
            ' Nothing is sent to the server when the user answers No, because the routine exits
            ' first.
            myAdapter.Update(ds)
        Else
            Exit Sub
        End If
        intNames = 0
        FirstNamesString = "Here's the new Employee Names:" & ControlChars.Cr
        For Each row In ds.Tables("Emp").Rows
            FirstNamesString = FirstNamesString & row.Item(0) & " " & row.Item(1) & ControlChars.Cr
            intNames += 1
        Next
        ' restore original LastNames?
        FirstNamesString += "Restore old names?" & ControlChars.Cr
        If MsgBox(FirstNamesString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            intNames = 0
            For Each row In ds.Tables(0).Rows
                ' This restores every row, not only the edited ones. It relies on the rows being
                ' in the same order as when the LastNames array was filled.
                row.Item(1) = LastNames(intNames)
                intNames += 1
            Next
            myAdapter.Update(ds)
            ' resubmit names
            FirstNamesString = ""
            For Each row In ds.Tables("Emp").Rows
                FirstNamesString = FirstNamesString & row.Item(0) & " " & row.Item(1) & ControlChars.Cr
                intNames += 1
            Next
            MsgBox(FirstNamesString)
        End If


    End Sub

    Sub WriteUnformattedXMLFile()

        Dim strCmd, strFileName As String
        Dim fs, myFileStream As FileStream
        Dim mySQLXMLCmd As SqlXmlCommand

        strCmd = "Provider=sqloledb;Data Source=(local);Initial Catalog=northwind;" & _
            "Integrated Security=SSPI"

        mySQLXMLCmd = New SqlXmlCommand(strCmd)
        mySQLXMLCmd.CommandText = "SELECT EmployeeID, FirstName, LastName FROM " & _
            "Employees FOR XML AUTO"
        mySQLXMLCmd.CommandType = SqlXmlCommandType.Sql
        mySQLXMLCmd.RootTag = "MyRoot"

        strFileName = "c:\SQL Server Development with VBDotNet\Chapter12\UnFormattedEmployees.xml"
        myFileStream = New FileStream(strFileName, FileMode.Create)
        Try
            mySQLXMLCmd.ExecuteToStream(myFileStream)
        Finally
            myFileStream.Close()
        End Try

        ' specify the XSLT. XslPath property can be any valid relative or full path&file name
        ' to an XSLT file.
        mySQLXMLCmd.XslPath = "..\MyXSL.xslt"

        Dim xmlStream As Stream
        Dim sr As StreamReader

        Dim xmlText As String

        xmlStream = mySQLXMLCmd.ExecuteStream()
        sr = New StreamReader(xmlStream)

        strFileName = "c:\SQL Server Development with VBDotNet\Chapter12\FormattedEmployees.html"
        fs = New FileStream(strFileName, FileMode.Create)
        ' StreamWriter writes UTF-8 by default, and closing it at the end also closes fs.
        Dim sw2 As StreamWriter = New StreamWriter(fs)
        xmlText = sr.ReadToEnd()
        sr.Close()
        sw2.Write(xmlText)
        sw2.Close()
    End Sub

End Module

' Runs sample queries against the Northwind database and turns the results into XML files, debug
' output, message boxes or an HTML page. Most methods build a SqlXmlCommand from an OLE DB
' connection string. They pick either a SQL FOR XML query or an XPath query over an annotated
' schema, then stream, load or adapt the result. The data-set methods fill tables through ADO.NET
' or SqlXmlAdapter and write them out as XML or DiffGrams. SelectOrdersForHighPricedItemsNoDataset
' reads the file that SaveDataSetAsXMLWithSchema writes, so that method has to run first.
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Data.SqlClient
Imports Microsoft.Data.SqlXml
Friend NotInheritable Class SqlXmlSamples
Public Shared Sub SQLThroughXMLToHTMLForShippers()
    Module1.SQLThroughXMLToHTMLForShippers()
End Sub
Public Shared Sub SaveSQLXMLOutputToDiskAsFORXML()
    Dim config As String
    ' SqlXmlCommand takes an OLE DB style string with a Provider entry, unlike the SqlConnection
    ' string used in CreateThreeTierDataSet.
    config = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"

    Dim cmd As SqlXmlCommand
    cmd = New SqlXmlCommand(config)
    ' FOR XML AUTO returns a fragment with one top-level element per row; RootTag wraps those rows
    ' in a single root so the saved file is a well-formed document.
    cmd.RootTag = "Shippers"

    cmd.CommandType = SqlXmlCommandType.Sql
    cmd.CommandText = "SELECT * FROM Shippers FOR XML AUTO"

    Dim fs As FileStream
    ' FileMode.Create overwrites any earlier output at this path.
    fs = New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myShippersFromFORXML.xml", FileMode.Create)
    ' The Finally block releases the file handle even when the query throws, which leaves a
    ' partial or empty file behind.
    Try
        cmd.ExecuteToStream(fs)
    Finally
        fs.Close()
    End Try
End Sub
Public Shared Sub SaveSQLXMLOutputToDiskTemplate()
    Dim config As String
    config = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"

    Dim cmd As SqlXmlCommand
    cmd = New SqlXmlCommand(config)
    cmd.RootTag = "Shippers"
    ' With an XPath command type, CommandText is resolved against the element names declared in
    ' this mapping schema, not against table names.
    cmd.SchemaPath = "..\Shippers1.xsd"
    cmd.CommandType = SqlXmlCommandType.XPath
    cmd.CommandText = "Shipper"

    Dim fs As FileStream
    fs = New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myShippersFROMANNOTATEDSCHEMA.xml", FileMode.Create)
    Try
        cmd.ExecuteToStream(fs)
    Finally
        fs.Close()
    End Try
End Sub
Public Shared Sub SaveSQLXMLOutputToDisk()
    Dim config As String
    config = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"

    Dim cmd As SqlXmlCommand
    cmd = New SqlXmlCommand(config)
    cmd.RootTag = "Shippers"
    cmd.CommandType = SqlXmlCommandType.XPath
    ' The schema path is relative, so where it resolves depends on the process's current
    ' directory.
    cmd.SchemaPath = "..\XMLSchema1.xsd"
    cmd.CommandText = "Shippers"

    Dim fs As FileStream
    fs = New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myShippers.xml", FileMode.Create)
    Try
        cmd.ExecuteToStream(fs)
    Finally
        fs.Close()
    End Try
End Sub
Public Shared Sub SQLXMLAttributeOutput()
    Dim config As String
    config = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"

    Dim cmd As SqlXmlCommand
    cmd = New SqlXmlCommand(config)
    cmd.RootTag = "Products"

    cmd.CommandType = SqlXmlCommandType.Sql
    ' AUTO mode maps each column to an attribute of a Products element, which is why the filter
    ' below tests @Discontinued.
    cmd.CommandText = "SELECT * FROM Products FOR XML AUTO"
    Dim xmlDoc As XmlDocument
    Dim xmlNode As XmlNode
    Dim xmlNodeList As XmlNodeList
    Dim strXML As String
    Dim xmlReader As XmlReader
    xmlReader = cmd.ExecuteXmlReader()

    xmlDoc = New XmlDocument()
    ' XmlDocument.Load needs a single root element, which RootTag supplies; the reader is closed
    ' only after the whole result has been loaded.
    xmlDoc.Load(xmlReader)
    xmlReader.Close()

    ' The count is the number of discontinued products; if none match, the count is 0 and the loop
    ' prints nothing.
    xmlNodeList = xmlDoc.DocumentElement.SelectNodes("//Products[@Discontinued=1]")
    Debug.WriteLine("The record count for the result set is " & xmlNodeList.Count.ToString() & ".")

    For Each xmlNode In xmlNodeList
        strXML = xmlNode.OuterXml
        Debug.WriteLine(strXML)
    Next

End Sub
''' <summary>
''' The caller's SQL should end in FOR XML so the command yields XML, and strXPath is evaluated with
''' the MyRoot element as context.
''' </summary>
Public Shared Sub SQLXMLParameters(ByVal strSQL As String, ByVal strXPath As String)
    Dim config As String
    config = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"

    Dim cmd As SqlXmlCommand
    cmd = New SqlXmlCommand(config)
    cmd.RootTag = "MyRoot"

    cmd.CommandType = SqlXmlCommandType.Sql
    cmd.CommandText = strSQL
    Dim xmlDoc As XmlDocument
    Dim xmlNode As XmlNode
    Dim xmlNodeList As XmlNodeList
    Dim strXML As String
    Dim xmlReader As XmlReader
    xmlReader = cmd.ExecuteXmlReader()

    xmlDoc = New XmlDocument()
    xmlDoc.Load(xmlReader)
    xmlReader.Close()

    xmlNodeList = xmlDoc.DocumentElement.SelectNodes(strXPath)
    Debug.WriteLine("The record count for the result set is " & xmlNodeList.Count.ToString() & ".")

    For Each xmlNode In xmlNodeList
        strXML = xmlNode.OuterXml
        Debug.WriteLine(strXML)
    Next

End Sub
Public Shared Sub SQLXMLParameters2()
    Dim config As String
    config = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"

    Dim cmd As SqlXmlCommand
    cmd = New SqlXmlCommand(config)
    cmd.RootTag = "Customers"

    cmd.CommandType = SqlXmlCommandType.Sql
    ' The ? placeholder is bound positionally to the parameter created below, so here only
    ' customers in Brazil are returned.
    cmd.CommandText = "SELECT ContactName, CompanyName, City FROM Customers WHERE Country = ? For XML Auto"

    Dim Prm1 As SqlXmlParameter
    Prm1 = cmd.CreateParameter()
    Prm1.Value = "Brazil"

    Dim s As StreamReader
    Dim strmXML As New MemoryStream
    strmXML = cmd.ExecuteStream()
    s = New StreamReader(strmXML)
    ' The whole XML result is read into one string and shown in a single message box.
    MsgBox(s.ReadToEnd(), MsgBoxStyle.OkOnly)
    s.Close()
End Sub
Public Shared Sub SQLXMLParameters3(ByVal strSQL As String, ByVal strPrm1Value As String)
    Dim config As String
    config = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"

    Dim cmd As SqlXmlCommand
    cmd = New SqlXmlCommand(config)
    cmd.RootTag = "MyRoot"

    cmd.CommandType = SqlXmlCommandType.Sql
    cmd.CommandText = strSQL

    Dim Prm1 As SqlXmlParameter
    ' Each CreateParameter call adds the next positional parameter, so strSQL should contain
    ' exactly one ? for this value.
    Prm1 = cmd.CreateParameter()
    Prm1.Value = strPrm1Value

    Dim s As StreamReader
    Dim strmXML As New MemoryStream
    strmXML = cmd.ExecuteStream()
    s = New StreamReader(strmXML)
    MsgBox(s.ReadToEnd(), MsgBoxStyle.OkOnly)
    s.Close()
End Sub
Public Shared Sub SaveDataSetAsXMLWithSchema()
Dim customerData As DataSet = New DataSet()
' Here I call a user-defined function to create the data set.
customerData = Module1.CreateThreeTierDataSet()
Dim fs As New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myCustomersSchema.xml", FileMode.Create)
Dim writer As New XmlTextWriter(fs, System.Text.Encoding.Unicode)
' WriteSchema puts an inline XSD ahead of the data, so the file can be reloaded with its table
' structure and relations intact.
customerData.WriteXml(writer, XmlWriteMode.WriteSchema)
writer.Close()
fs.Close()
End Sub
''' <summary>
''' Three SELECTs go through one adapter, each time with new CommandText, and the connection is
''' closed before any relations are added.
''' </summary>
Public Shared Function CreateThreeTierDataSet()
' Gather data for three tables into a DataSet.
Dim nwindConn As SqlConnection
nwindConn = New SqlConnection("Data Source=localhost;" & _
"Initial Catalog=northwind;Integrated Security=SSPI")
 
' The connection is opened explicitly, so the Finally block below must close it even if a Fill
' fails.
nwindConn.Open()
Dim custDA As SqlDataAdapter
Dim customerOrdersDS As DataSet
customerOrdersDS = New DataSet("CustomerOrders")
Try
    ' Add Customers table to the DataSet.
    custDA = New SqlDataAdapter("SELECT CustomerID, CompanyName, " & _
        "ContactName, Phone FROM Customers", nwindConn)
    custDA.Fill(customerOrdersDS, "Customers")
 
    ' Add the Orders table to the DataSet.
    custDA.SelectCommand.CommandText = "SELECT OrderID, OrderDate, " & _
        "CustomerID FROM Orders"
    custDA.Fill(customerOrdersDS, "Orders")
 
    ' Add the Order Details table to the DataSet.
    custDA.SelectCommand.CommandText = "SELECT * FROM [Order Details]"
    custDA.Fill(customerOrdersDS, "OrderDetails")
Finally
    ' We can now close the Connection object.
    nwindConn.Close()
End Try
 
'So the Orders don't look flat, add a relation to cause nesting
customerOrdersDS.Relations.Add("CustOrders", customerOrdersDS.Tables("Customers").Columns("CustomerID"), customerOrdersDS.Tables("Orders").Columns("CustomerID")).Nested = True
'So the OrderDetails don't look flat, add a relation to cause nesting
customerOrdersDS.Relations.Add("OrderDetail", customerOrdersDS.Tables("Orders").Columns("OrderID"), customerOrdersDS.Tables("OrderDetails").Columns("OrderID"), False).Nested = True
' Return the filled DataSet.
Return customerOrdersDS
End Function
Public Shared Sub SelectOrdersForHighPricedItems()
Dim thrdTierDS As DataSet = New DataSet()
thrdTierDS = Module1.CreateThreeTierDataSet()

Dim r As DataRow
Dim msg As String
Dim xmlDoc As XmlDataDocument
' XmlDataDocument stays synchronized with the data set, so matched elements can be mapped back to
' their DataRows.
xmlDoc = New XmlDataDocument(thrdTierDS)

Dim xmlNode As XmlNode
Dim nodeList As XmlNodeList
' The predicate holds when any nested OrderDetails UnitPrice exceeds 100, so each qualifying
' customer appears once however many pricey items it ordered; it only matches if the data set
' nests OrderDetails inside Orders inside Customers.
nodeList = xmlDoc.DocumentElement.SelectNodes("descendant::Customers[Orders/OrderDetails/UnitPrice>100]")
Debug.WriteLine("There are " + nodeList.Count.ToString() + " in the result set.")

For Each xmlNode In nodeList
r = xmlDoc.GetRowFromElement(xmlNode)
' Items 0 to 3 are the first four columns of the customer row the element maps to.
msg = r.Item(0) & ", " & r.Item(1) & ", " & r.Item(2) & ", " & r.Item(3)
Debug.WriteLine(msg)
Next xmlNode

End Sub
Public Shared Sub SelectOrdersForHighPricedItemsNoDataset()
Dim strXNode, strFinal As String
Dim xmlDoc As XmlDocument = New XmlDocument()
Dim xmlNode As XmlNode
Dim nodeList As XmlNodeList
Dim txtRdr As XmlTextReader = New XmlTextReader("c:\SQL Server Development with VBDotNet\Chapter12\myCustomersSchema.xml")
' MoveToContent skips the XML declaration and any leading whitespace, so Load starts at the root
' element.
txtRdr.MoveToContent()
xmlDoc.Load(txtRdr)
txtRdr.Close()
' The inline schema written with the data uses xs:element nodes, so only the data elements named
' Customers match here.
nodeList = xmlDoc.DocumentElement.SelectNodes("descendant::Customers[Orders/OrderDetails/UnitPrice>100]")
Debug.WriteLine("There are " + nodeList.Count.ToString() + " in the result set.")

For Each xmlNode In nodeList
strXNode = xmlNode.OuterXml
' Fields are pulled from the element's text by string search rather than by XML navigation.
strFinal = Module1.MyTagValue("CustomerID", strXNode)
strFinal = strFinal & ", " & Module1.MyTagValue("CompanyName", strXNode)
strFinal = strFinal & ", " & Module1.MyTagValue("ContactName", strXNode)
strFinal = strFinal & ", " & Module1.MyTagValue("Phone", strXNode)
Debug.WriteLine(strFinal)
Next xmlNode
End Sub
''' <summary>
''' Returns the text between the first opening and the first closing tag. For example, "Phone" in
''' "&lt;a&gt;&lt;Phone&gt;555&lt;/Phone&gt;&lt;/a&gt;" gives a start of 4 + 7 = 11 and an end of
''' 14, so Mid returns the 3 characters "555".
''' </summary>
Public Shared Function MyTagValue(ByVal TagName As String, ByVal strXML As String)
Dim tagposFirstChar As Integer
Dim tagposlastChar As Integer
Dim beginStr As Object
Dim endStr As Object
beginStr = "<" + TagName + ">"
endStr = "</" + TagName + ">"
tagposFirstChar = (InStr(strXML, beginStr) + Len(beginStr))
tagposlastChar = InStr(strXML, endStr)
Dim retStr As String
retStr = Mid(strXML, tagposFirstChar, tagposlastChar - tagposFirstChar)
Return retStr
End Function
Public Shared Sub XMLSchemaEmployeesFirstLastNames()
Dim config As String
config = _
    "Provider=sqloledb;Data Source=(local);" & _
    "Initial Catalog=northwind;Integrated Security=SSPI"

Dim sqlCmd As New Microsoft.Data.SqlXml.SqlXmlCommand(config)
sqlCmd.RootTag = "ROOT"
sqlCmd.CommandText = "Emp"
sqlCmd.CommandType = SqlXmlCommandType.XPath
sqlCmd.SchemaPath = "..\EmployeesFirstLastNames.xsd"
' The adapter fills the data set through the XPath command and later uses the same schema mapping
' to turn changed rows into updates.
Dim sqlAdptr As New SqlXmlAdapter(sqlCmd)
Dim DS As New DataSet()
sqlAdptr.Fill(DS)
' Changing the first column of the first row leaves it marked as modified, with both its original
' and its current value kept.
DS.Tables("Emp").Rows(0).Item(0) = "Nancie"
Dim fs As New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myDiffGram.xml", FileMode.Create)
Dim writer As New XmlTextWriter(fs, System.Text.Encoding.Unicode)
' The DiffGram is written before Update, so it records the edit as a pair of before and after
' values.
DS.WriteXml(writer, XmlWriteMode.DiffGram)
writer.Close()
sqlAdptr.Update(DS)
End Sub
Public Shared Sub EditEmpLastNameAndUpdate()
Dim row As DataRow
Dim config As String
config = "Provider=sqloledb;Data Source=(local);" & _
        "Initial Catalog=northwind;Integrated Security=SSPI"
Dim sqlCmd As New Microsoft.Data.SqlXml.SqlXmlCommand(config)
sqlCmd.RootTag = "ROOT"
sqlCmd.CommandText = "Emp"
sqlCmd.CommandType = SqlXmlCommandType.XPath
sqlCmd.SchemaPath = "..\EmployeesFirstLastNames.xsd"
Dim sqlXmlAdp As New SqlXmlAdapter(sqlCmd)
Dim DS1 As New DataSet()
sqlXmlAdp.Fill(DS1)
Dim rc As Integer = DS1.Tables(0).Rows.Count()
' Dim firstNames(rc) gives rc + 1 slots, one more than the row count.
Dim firstNames(rc) As String
Dim lastNames(rc) As String
' rc is reused as the array index, so firstNames and lastNames record the names in table row
' order.
rc = 0
Dim msg, lstName, newLst As String
For Each row In DS1.Tables("Emp").Rows()
msg = msg & row(0) & " " & row(1) & vbCr
firstNames(rc) = row(0)
lastNames(rc) = row(1)
rc = rc + 1
Next
msg = msg & "Do you want to edit a last name?" & vbCr
If MsgBox(msg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
lstName = InputBox("Old last Name")
newLst = InputBox("New last Name")
rc = 0
For Each row In DS1.Tables(0).Rows()
' Every row whose last name equals the entered text is changed, so duplicate last names are all
' replaced.
If row(1) = lstName Then
row(1) = newLst
End If
Next
sqlXmlAdp.Update(DS1)
Else
' Answering No ends the method without any update or restore step.
Exit Sub
End If

rc = 0
msg = "Here's the new Employee Names:" & vbCr
For Each row In DS1.Tables("Emp").Rows()
msg = msg & row(0) & " " & row(1) & vbCr
rc = rc + 1
Next

msg = msg & "Restore old names?" & vbCr
If MsgBox(msg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
rc = 0
For Each row In DS1.Tables(0).Rows()
' Restoring by index relies on the rows still being in the order in which lastNames was captured.
row(1) = lastNames(rc)
rc = rc + 1
Next
' This second Update writes the original last names back to the database.
sqlXmlAdp.Update(DS1)
msg = ""
For Each row In DS1.Tables("Emp").Rows()
msg = msg & row(0) & " " & row(1) & vbCr
rc = rc + 1
Next
MsgBox(msg)
End If

End Sub
Public Shared Sub XPathFormattedSQLToXML()
Dim cmd As New SqlXmlCommand("Provider=sqloledb;" & _
        "Data Source=(local);Initial Catalog=northwind;" & _
        "Integrated Security=SSPI")
cmd.CommandText = "SELECT EmployeeID, FirstName, LastName FROM Employees FOR XML AUTO"
cmd.CommandType = SqlXmlCommandType.Sql
cmd.RootTag = "MyRoot"

Dim fsOut As FileStream
Dim fs As FileStream
fs = New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\UnFormattedEmployees.xml", FileMode.Create)
Try
    cmd.ExecuteToStream(fs)
Finally
    fs.Close()
End Try
' Setting XslPath only after the first execution keeps the first file untransformed, while the
' second execution returns the stylesheet's output.
cmd.XslPath = "..\MyXSL.xslt"
Dim s As StreamReader
Dim stmXml As Stream
stmXml = cmd.ExecuteStream()
s = New StreamReader(stmXml)
fsOut = New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\FormattedEmployees.html", FileMode.Create)
Dim fromxslt As String
Dim writer As StreamWriter
writer = New StreamWriter(fsOut)
fromxslt = s.ReadToEnd()
s.Close()
' The transformed text is written to an .html file through a StreamWriter, and closing that writer
' also closes fsOut.
writer.Write(fromxslt)
writer.Close()
End Sub
End Class

Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml

Imports Microsoft.Data.SqlXml

''' <summary>
''' Shared sample routines. Each opens its own command or connection;
''' ListExpensiveOrderCustomersFromFile needs the file WriteCustomersSchema writes.
''' </summary>
Friend NotInheritable Class XmlSqlSamples

	' Transforming the shippers into an HTML page
	Public Shared Sub RunShippersToHtml()
		Module1.SQLThroughXMLToHTMLForShippers()
	End Sub

#Region " Querying the Database Using Sql "

	' Querying the database using an SQL SqlXmlCommand
	Public Shared Sub QueryShippersForXml()


		' Create a new SqlXmlCommand Object
		Dim objSqlCmd As New SqlXmlCommand( _
			"Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI")

		' Set the root tag
		objSqlCmd.RootTag = "Shippers"

		'Execute a Sql Command against the database
		objSqlCmd.CommandType = SqlXmlCommandType.Sql
		' FOR XML AUTO returns row elements with no single root; RootTag wraps them in
		' Shippers so the file is well-formed.
		objSqlCmd.CommandText = "SELECT * FROM Shippers FOR XML AUTO"

		' Create a FileStream to hold the retrieved data
		Dim fsShippers As New FileStream( _
			"c:\SQL Server Development with VBDotNet\Chapter12\myShippersFromFORXML.xml", _
			FileMode.Create)

		' Issue the command and save the data to a file
		Try
			objSqlCmd.ExecuteToStream(fsShippers)
		Finally
			' Close the stream
			fsShippers.Close()
		End Try

	End Sub
#End Region

#Region " Querying the Database Using an Annotated Schema "

	' Querying the database using an XPath query against an annotated schema
	Public Shared Sub QueryShippersWithAnnotatedSchema()


		'Create a new SqlXmlCommand object
		Dim objSqlCmd As New SqlXmlCommand("Provider=SQLOLEDB;Server=(local);" & _
		 "database=Northwind;Integrated Security=SSPI")

		' Set the root tag
		objSqlCmd.RootTag = "Shippers"

		' Set the schema file
		objSqlCmd.SchemaPath = "..\Shippers1.xsd"

		' Set the command type to be XPath
		objSqlCmd.CommandType = SqlXmlCommandType.XPath
		' The XPath runs against the mapping schema in SchemaPath, so Shipper must be an
		' element that schema declares.
		objSqlCmd.CommandText = "Shipper"

		' Create a FileStream to hold the retrieved data
		Dim fsShippers As New FileStream( _
			"c:\SQL Server Development with VBDotNet\Chapter12\myShippersFROMANNOTATEDSCHEMA.xml", _
			FileMode.Create)

		' Issue the command and save the data to a file
		Try
			objSqlCmd.ExecuteToStream(fsShippers)
		Finally
			' Close the stream
			fsShippers.Close()
		End Try
	End Sub
#End Region

#Region " Getting an XML stream from the database "

	' Getting an XML stream from the database.
	Public Shared Sub QueryShippersWithXmlSchema()

		'create a new SqlXmlCommand object
		Dim objSqlCmd As New SqlXmlCommand("Provider=SQLOLEDB;Server=(local);" & _
		 "database=Northwind;Integrated Security=SSPI")

		' Set the root tag
		objSqlCmd.RootTag = "Shippers"

		' Set the command type to be XPath
		objSqlCmd.CommandType = SqlXmlCommandType.XPath

		' Set the path to the schema file
		objSqlCmd.SchemaPath = "..\XMLSchema1.xsd"

		' Specify the command text
		objSqlCmd.CommandText = "Shippers"

		' Create a FileStream to hold the retrieved data
		Dim fsShippers As New FileStream( _
			"c:\SQL Server Development with VBDotNet\Chapter12\myShippers.xml", _
			FileMode.Create)

		' Issue the command and save the data to a file
		Try
			objSqlCmd.ExecuteToStream(fsShippers)
		Finally
			' Close the stream
			fsShippers.Close()
		End Try
	End Sub
#End Region

#Region " Using an XmlReader with a SqlXmlCommand "

	' Using an XmlReader with a SqlXmlCommand.
	Public Shared Sub ListDiscontinuedProducts()

		' Create a new SqlXmlCommand object
		Dim objSqlCmd As New SqlXmlCommand("Provider=SQLOLEDB;Server=(local);" & _
		 "database=Northwind;Integrated Security=SSPI")

		' Set the root tag
		objSqlCmd.RootTag = "Products"

		'' Set the command type to be sql
		objSqlCmd.CommandType = SqlXmlCommandType.Sql

		'' Set the command sql query
		objSqlCmd.CommandText = "SELECT * FROM Products FOR XML AUTO"

		Dim xrTemp As XmlReader
		xrTemp = objSqlCmd.ExecuteXmlReader

		' Load the XmlReader into an XmlDocument
		Dim xmlDoc As New XmlDocument
		' The whole result is read into memory here, so the reader can be closed next.
		xmlDoc.Load(xrTemp)

		' Close the XmlReader
		xrTemp.Close()

		' Set the first selection node
		Dim xmlRoot As XmlNode = xmlDoc.DocumentElement
		' FOR XML AUTO writes columns as attributes of elements named after the table, hence
		' the attribute test on Products.
		Dim xmlSelection As XmlNodeList

		' Select the nodes
		xmlSelection = xmlRoot.SelectNodes("//Products[@Discontinued=1]")

		' Output the number of records in the result set to the console
		Debug.WriteLine("The record count for the result set is " & _
		  xmlSelection.Count.ToString & ".")

		Dim strOutput As String
		Dim objXmlNode As XmlNode
		For Each objXmlNode In xmlSelection
			strOutput = objXmlNode.OuterXml
			Debug.WriteLine(strOutput)
		Next
	End Sub
#End Region

#Region " Generalized code to run a selection "

	' Generalized code to run a selection
	Public Shared Sub RunSelection( _
	   ByVal strSQL As String, _
	   ByVal strXPath As String)

		' Create a new SqlXmlCommand object
		Dim objSqlCmd As New SqlXmlCommand("Provider=SQLOLEDB;Server=(local);" & _
		 "database=Northwind;Integrated Security=SSPI")

		' Set the root tag
		objSqlCmd.RootTag = "MyRoot"

		' Set the command type to be sql
		objSqlCmd.CommandType = SqlXmlCommandType.Sql

		' Set the command sql query
		objSqlCmd.CommandText = strSQL

		' Process the data stream
		Dim xrTemp As XmlReader
		xrTemp = objSqlCmd.ExecuteXmlReader

		' Load the XmlReader into an XmlDocument
		Dim xmlDoc As New XmlDocument
		xmlDoc.Load(xrTemp)

		' Close the XmlReader
		xrTemp.Close()

		' Set the first selection node
		Dim xmlRoot As XmlNode = xmlDoc.DocumentElement
		' strXPath runs with MyRoot as context; a malformed expression makes SelectNodes raise
		' an XPathException.
		Dim xmlSelection As XmlNodeList

		' Select the nodes
		xmlSelection = xmlRoot.SelectNodes(strXPath)

		' Output the number of records in the result set to the console
		Debug.WriteLine("The record count for the result set is " & _
		  xmlSelection.Count.ToString & ".")

		Dim strOutput As String
		Dim objXmlNode As XmlNode
		For Each objXmlNode In xmlSelection
			strOutput = objXmlNode.OuterXml
			Debug.WriteLine(strOutput)
		Next
	End Sub
#End Region

#Region " Running a parameterized query "

	' Running a parameterized query
	Public Shared Sub RunBrazilCustomersQuery()

		'create a new SqlXmlCommand object
		Dim objSqlCmd As New SqlXmlCommand("Provider=SQLOLEDB;Server=(local);" & _
		 "database=Northwind;Integrated Security=SSPI")

		'set the root tag
		objSqlCmd.RootTag = "Customers"

		'set the command type to be sql
		objSqlCmd.CommandType = SqlXmlCommandType.Sql

		'set the command sql query
		objSqlCmd.CommandText = "SELECT ContactName, CompanyName, City FROM " & _
		 "Customers WHERE Country = ? For XML Auto"

		'create a new Parameter object
		Dim prmType As SqlXmlParameter
		' Parameters bind by position: the first one created fills the first ? in CommandText,
		' and its value is not parsed as SQL.
		prmType = objSqlCmd.CreateParameter

		'assign parameter value
		prmType.Value = "Brazil"

		'retrieve a data stream
		Dim sr As StreamReader
		Dim ms As New MemoryStream
		' The cast assumes ExecuteStream returns a MemoryStream; any other stream type raises
		' an InvalidCastException.
		ms = CType(objSqlCmd.ExecuteStream, MemoryStream)

		sr = New StreamReader(ms)

		'display the returned stream in a message box
		MsgBox(sr.ReadToEnd)

		sr.Close()
	End Sub
#End Region

#Region " Generalized procedure for parameterized query "

	' Generalized procedure for parameterized query
	Public Shared Sub RunParameterizedSelection(ByVal strSQL As String, ByVal strPrm1Value As String)

		'create a new SqlXmlCommand object
		Dim objSqlCmd As New SqlXmlCommand("Provider=SQLOLEDB;Server=(local);" & _
		 "database=Northwind;Integrated Security=SSPI")

		'set the root tag
		objSqlCmd.RootTag = "MyRoot"

		'set the command type to be sql
		objSqlCmd.CommandType = SqlXmlCommandType.Sql

		'set the command sql query
		objSqlCmd.CommandText = strSQL

		'create a new Parameter object
		Dim prmType As SqlXmlParameter
		' This single parameter fills the first ? in strSQL; a query with more placeholders
		' has nothing to fill the rest.
		prmType = objSqlCmd.CreateParameter

		'assign parameter value
		prmType.Value = strPrm1Value

		'retrieve a data stream
		Dim sr As StreamReader
		Dim ms As New MemoryStream
		ms = CType(objSqlCmd.ExecuteStream, MemoryStream)

		sr = New StreamReader(ms)

		'display the returned stream in a message box
		MsgBox(sr.ReadToEnd)

		sr.Close()
	End Sub
#End Region

#Region " Creating an XML Schema from the DataSet "

	' Creating an XML Schema from the DataSet
	Public Shared Sub WriteCustomersSchema()
		' WriteSchema writes the inline XSD followed by the data, so this file also holds
		' every customer, order and detail row.
		Dim objCustsOrders As New DataSet

		objCustsOrders = Module1.CreateThreeTierDataSet()

		' Create a file stream for the XML schema file.
		Dim fsW As New FileStream( _
			"c:\SQL Server Development with VBDotNet\Chapter12\myCustomersSchema.xml", _
			FileMode.Create)

		' Using an XmlTextWriter
		Dim xmlW As New XmlTextWriter(fsW, System.Text.Encoding.Unicode)

		' Write the schema file to the stream.
		objCustsOrders.WriteXml( _
			xmlW, _
			XmlWriteMode.WriteSchema)

		' Close the XmlTextWriter and the FileStream.
		xmlW.Close()
		fsW.Close()
	End Sub
#End Region

#Region " Creating the three tier DataSet "

	' Filling the DataSet with customers, orders, and order detail records
	Public Shared Function CreateThreeTierDataSet() As Object
		Dim cnnNorthwind As New SqlConnection( _
			"Data Source=localhost;Initial Catalog=northwind;Integrated Security=SSPI")
		' Opened once so the three Fill calls share it; Fill leaves an already open connection
		' open.
		cnnNorthwind.Open()

		Dim daCustOrders As SqlDataAdapter
		Dim dsCustOrders As New DataSet("CustomerOrders")

		Try
			' Fill the customers, orders and order details tables
			daCustOrders = New SqlDataAdapter( _
				"SELECT CustomerID, CompanyName, ContactName, Phone FROM Customers", cnnNorthwind)
			' Table names given to Fill become element names; the XPath queries below rely on
			' Customers, Orders and OrderDetails.
			daCustOrders.Fill(dsCustOrders, "Customers")

			daCustOrders.SelectCommand.CommandText = "SELECT OrderID, OrderDate, CustomerID FROM Orders"
			daCustOrders.Fill(dsCustOrders, "Orders")

			daCustOrders.SelectCommand.CommandText = "SELECT * FROM [Order Details]"
			' Brackets are needed for the space in the source name; the DataSet table drops it so
			' it is a valid element name.
			daCustOrders.Fill(dsCustOrders, "OrderDetails")
		Finally
			cnnNorthwind.Close()
		End Try

		' Relate the tables and nest the child rows
		dsCustOrders.Relations.Add("CustOrders", _
			dsCustOrders.Tables("Customers").Columns("CustomerID"), _
			dsCustOrders.Tables("Orders").Columns("CustomerID")).Nested = True

		' Nested makes child rows appear inside their parent elements, which the
		' Customers[Orders/OrderDetails/...] paths need. False skips constraints here;
		' CustOrders creates them, so Add fails if an order names a customer not loaded.
		dsCustOrders.Relations.Add("OrderDetail", _
			dsCustOrders.Tables("Orders").Columns("OrderID"), _
			dsCustOrders.Tables("OrderDetails").Columns("OrderID"), _
			False).Nested = True

		Return dsCustOrders
	End Function
#End Region

#Region " Filling Data Columns from XML Elements "

	' Selecting customers from the DataSet through an XmlDataDocument
	Public Shared Sub ListExpensiveOrderCustomers()
		Dim objCustsOrders As New DataSet
		Dim objDR As DataRow
		Dim strOutput As String
		Dim objxmlDoc As XmlDataDocument
		Dim objxmlNode As XmlNode
		Dim objxmlnodelist As XmlNodeList

		objCustsOrders = Module1.CreateThreeTierDataSet()

		objxmlDoc = New XmlDataDocument(objCustsOrders)
		' Matches each customer with at least one detail row priced over 100, compared as a
		' number; several such details still list the customer once.
		objxmlnodelist = objxmlDoc.DocumentElement.SelectNodes( _
			"descendant::Customers[Orders/OrderDetails/UnitPrice>100]")

		Debug.WriteLine( _
			"There are " & objxmlnodelist.Count.ToString & " " & _
			"in the result set.")

		For Each objxmlNode In objxmlnodelist
			objDR = objxmlDoc.GetRowFromElement( _
				CType(objxmlNode, XmlElement))
			' Indexes 0 to 3 follow the Customers query: CustomerID, CompanyName, ContactName,
			' Phone.
			strOutput = objDR(0) & ", " & _
				objDR(1) & ", " & _
				objDR(2) & ", " & _
				objDR(3)
			Debug.WriteLine(strOutput)
		Next

	End Sub
#End Region

	' Selecting customers from the saved XML file
	Public Shared Sub ListExpensiveOrderCustomersFromFile()
		Dim strOutput As String
		Dim strTemp As String

		' Create an XmlDocument
		Dim objxmlDoc As New XmlDocument
		Dim objxmlNode As XmlNode
		Dim objxmlnodelist As XmlNodeList
		Dim xmlTR As New XmlTextReader( _
			"c:\SQL Server Development with VBDotNet\Chapter12\myCustomersSchema.xml")
		xmlTR.XmlResolver = Nothing

		xmlTR.MoveToContent()

		objxmlDoc.Load(xmlTR)

		xmlTR.Close()

		' The inline schema holds xs:element nodes, not Customers elements, so only data rows
		' match.
		objxmlnodelist = objxmlDoc.DocumentElement.SelectNodes( _
		 "descendant::Customers[Orders/OrderDetails/UnitPrice>100]")

		Debug.WriteLine( _
		 "There are " & objxmlnodelist.Count.ToString & " " & _
		 "in the result set.")

		For Each objxmlNode In objxmlnodelist
			strOutput = objxmlNode.OuterXml
			strTemp = CType(Module1.MyTagValue("CustomerID", strOutput), String)
			strTemp = strTemp & ", " & Module1.MyTagValue("CompanyName", strOutput)
			strTemp = strTemp & ", " & Module1.MyTagValue("ContactName", strOutput)
			strTemp = strTemp & ", " & Module1.MyTagValue("Phone", strOutput)
			Debug.WriteLine(strTemp)
		Next
	End Sub

#Region " Creating a concatenated tag value "

	' Creating a concatenated tag value
	Public Shared Function MyTagValue(ByVal TagName As String, ByVal strXML As String) As Object
		' Returns the text between the first <TagName> and the first </TagName>. Example: for
		' "<a><Phone>123</Phone></a>", the start is 4 + 7 = 11, the end tag is at 14, and Mid
		' takes 3 characters, "123". Tags carrying attributes are not matched.
		Dim iStartPos As Integer
		Dim iEndPos As Integer

		Dim objBeginTag As Object
		Dim objEndTag As Object

		objBeginTag = "<" & TagName & ">"
		objEndTag = "</" & TagName & ">"

		iStartPos = InStr(strXML, CType(objBeginTag, String)) + _
		  Len(objBeginTag)

		' If the end tag is missing, InStr returns 0, the length passed to Mid is negative,
		' and Mid raises an ArgumentException.
		iEndPos = InStr(strXML, CType(objEndTag, String))

		Dim strTemp As String

		strTemp = Mid(strXML, iStartPos, iEndPos - iStartPos)

		Return strTemp

	End Function

#End Region

#Region " Updating a record through a DiffGram "

	' Changing an employee's first name and writing the DiffGram
	Public Shared Sub UpdateFirstNameWithDiffGram()


		' Create new SqlXmlCommand object
		Dim objsqlcmd As New SqlXmlCommand( _
			"Provider=sqloledb;Data Source=(local);Initial Catalog=northwind;" & _
			"Integrated Security=SSPI")


		' Set the root tag to be: <ROOT>
		objsqlcmd.RootTag = "ROOT"

		' Set the command text to be the XPath query: Emp
		objsqlcmd.CommandText = "Emp"

		' Set the command type as XPath
		objsqlcmd.CommandType = SqlXmlCommandType.XPath

		' Set the schema path so that the query can use the schema
		objsqlcmd.SchemaPath = "..\EmployeesFirstLastNames.xsd"

		' Create a new Xml Adapter
		Dim objAdapter As New SqlXmlAdapter(objsqlcmd)

		' Fill the adapter with the data from our command
		Dim objDataSet As New DataSet
		' Rows(0) needs at least one Emp row; an empty result raises an
		' IndexOutOfRangeException. The DiffGram below is written before Update, so it records
		' both the original and the changed name.
		objAdapter.Fill(objDataSet)

		' Change first name
		objDataSet.Tables("Emp").Rows(0).Item(0) = "Nancie"

		' Create a FileStream to hold the retrieved data
		Dim fsDiffGram As New FileStream( _
			"c:\SQL Server Development with VBDotNet\Chapter12\myDiffGram.xml", _
			FileMode.Create)

		' Using an XmlTextWriter
		Dim xmlW As New XmlTextWriter(fsDiffGram, System.Text.Encoding.Unicode)

		' Write the DiffGram to the stream.
		objDataSet.WriteXml(xmlW, XmlWriteMode.DiffGram)

		' Close the XmlTextWriter and the FileStream.
		xmlW.Close()

		' Update the database
		objAdapter.Update(objDataSet)

	End Sub
#End Region

#Region " Editing employee last names "

	' Editing employee last names and restoring them on request
	Public Shared Sub EditEmployeeLastNames()
		Dim objDR As DataRow
		Dim strFirstNames() As String
		Dim strLastNames() As String

		' Create new SqlXmlCommand object
		Dim objSqlCmd As New SqlXmlCommand( _
			"Provider=sqloledb;Data Source=(local);Initial Catalog=northwind;" & _
			"Integrated Security=SSPI")

		objSqlCmd.RootTag = "ROOT"
		objSqlCmd.CommandText = "Emp"
		objSqlCmd.CommandType = SqlXmlCommandType.XPath
		objSqlCmd.SchemaPath = "..\EmployeesFirstLastNames.xsd"

		' Fill a DataSet through the Xml Adapter
		Dim objAdapter As New SqlXmlAdapter(objSqlCmd)
		Dim objDataSet As New DataSet
		objAdapter.Fill(objDataSet)

		' Keep the old names
		Dim i As Integer = objDataSet.Tables(0).Rows.Count
		' ReDim takes an upper bound, so 9 rows give indexes 0 to 9, one spare slot.
		ReDim strFirstNames(i)
		ReDim strLastNames(i)
		i = 0

		Dim strMessage As String
		Dim strNewLastName As String
		Dim strOldLastName As String

		' Tables("Emp") and Tables(0) must name the same table for this method's reads and
		' writes to agree.
		For Each objDR In objDataSet.Tables("Emp").Rows
			strMessage = strMessage & objDR(0) & " " & objDR(1) & vbCr
			strFirstNames(i) = CStr(objDR(0))
			strLastNames(i) = CStr(objDR(1))
			i = i + 1
		Next

		strMessage = strMessage & "Do you want to edit a last name?" & vbCr
		If MsgBox(strMessage, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			' InputBox returns an empty string on Cancel, which then matches only an empty
			' last name.
			strOldLastName = InputBox("Old last Name")
			strNewLastName = InputBox("New last Name")
			i = 0
			For Each objDR In objDataSet.Tables(0).Rows
				' Every row with that last name changes, not only the first.
				If objDR(1) = strOldLastName Then
					objDR(1) = strNewLastName
				End If
			Next
			objAdapter.Update(objDataSet)
		Else
			Return
		End If

		' Show the new names
		i = 0
		strMessage = "Here's the new Employee Names:" & vbCr
		For Each objDR In objDataSet.Tables("Emp").Rows
			strMessage = strMessage & objDR(0) & " " & objDR(1) & vbCr
			i = i + 1
		Next

		strMessage = strMessage & "Restore old names?" & vbCr
		' Restoring by index relies on the rows keeping their fill order; every last name is
		' set back, changed or not.
		If MsgBox(strMessage, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			i = 0
			For Each objDR In objDataSet.Tables(0).Rows
				objDR(1) = strLastNames(i)
				i = i + 1
			Next
			objAdapter.Update(objDataSet)

			strMessage = ""
			For Each objDR In objDataSet.Tables("Emp").Rows
				strMessage = strMessage & objDR(0) & " " & objDR(1) & vbCr
				i = i + 1
			Next
			MsgBox(strMessage)
		End If
	End Sub
#End Region

#Region " Formatting employees with an XSL style sheet "

	' Saving the employees as XML and as HTML formatted by a style sheet
	Public Shared Sub WriteFormattedEmployees()
		Dim objSqlCmd As New SqlXmlCommand( _
			"Provider=sqloledb;Data Source=(local);Initial Catalog=northwind;" & _
			"Integrated Security=SSPI")

		objSqlCmd.CommandText = "SELECT EmployeeID, FirstName, LastName FROM Employees FOR XML AUTO"
		objSqlCmd.CommandType = SqlXmlCommandType.Sql
		objSqlCmd.RootTag = "MyRoot"

		' Save the unformatted XML
		Dim fsHtml As FileStream
		Dim fsXml As FileStream
		fsXml = New FileStream( _
			"c:\SQL Server Development with VBDotNet\Chapter12\UnFormattedEmployees.xml", _
			FileMode.Create)
		Try
			objSqlCmd.ExecuteToStream(fsXml)
			' XslPath is still unset, so this file gets the untransformed result; the style sheet
			' applies only to the next execution.
		Finally
			fsXml.Close()
		End Try

		' Apply the style sheet
		objSqlCmd.XslPath = "..\MyXSL.xslt"

		Dim srEmployees As StreamReader
		' This second execution queries the database again and returns the result already
		' transformed.
		Dim stmResult As Stream = objSqlCmd.ExecuteStream
		srEmployees = New StreamReader(stmResult)

		' Save the formatted HTML
		fsHtml = New FileStream( _
			"c:\SQL Server Development with VBDotNet\Chapter12\FormattedEmployees.html", _
			FileMode.Create)

		Dim strHtml As String
		Dim swEmployees As New StreamWriter(fsHtml)
		strHtml = srEmployees.ReadToEnd
		srEmployees.Close()
		swEmployees.Write(strHtml)
		swEmployees.Close()
	End Sub
#End Region

End Class

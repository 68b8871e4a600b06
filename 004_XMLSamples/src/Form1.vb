' Each button reads rows from a SQL Server database and saves or inspects them as XML. Two
' handlers fill a DataSet through a SqlDataAdapter and save it with its inline schema. One writes
' through an XmlTextWriter over a FileStream in UTF-16, and the other writes straight to a path.
' The other two run FOR XML AUTO queries through SqlXmlCommand: one streams the result to a file,
' and the other loads it into an XmlDocument and queries it with XPath. The handlers share no
' state; each builds its own connection, command and output.
Option Strict On

Imports System.Xml
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.Data.SqlXml


Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnWriter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWriter.Click


        Dim connString As String = ConfigurationManager.ConnectionStrings("NorthwindOnLocalhost").ConnectionString
        ' Create a new data adapter based on the specified query.
        Dim customerCMD As String = "Select * From Customers"
        Dim northwindConn As New SqlConnection(connString)


        Dim custDataAdapter As New SqlDataAdapter(customerCMD, northwindConn)

        ' Create a new dataset to fill with data.
        Dim custDataSet As New DataSet()
        ' Fill opens the closed connection and closes it again itself. The table name "Cust"
        ' becomes the element name for each row in the saved XML.
        custDataAdapter.Fill(custDataSet, "Cust")


        ' Create a new FileStream object and create a file.
        Dim fileName As String = "c:\SQL Server Development with VBDotNet\Chapter12\mySchema.xml"
        ' FileMode.Create replaces any existing file at this path.
        Dim stream As New FileStream(fileName, FileMode.Create)


        ' Create a new XmlTextWriter to write to the file.
        Dim xmlTextWriter As New XmlTextWriter(stream, System.Text.Encoding.Unicode)


        ' Write the schema using an XmlTextWriter object.
        Try
            ' WriteSchema puts the XSD ahead of the rows, so the file can be read back into a
            ' DataSet with its column types intact.
            custDataSet.WriteXml(xmlTextWriter, XmlWriteMode.WriteSchema)
            MsgBox("Save complete")
        Catch ReadException As Exception
            MessageBox.Show(ReadException.ToString())
        Finally
            ' The writer is closed first so its buffered output is flushed before the underlying
            ' stream closes.
            xmlTextWriter.Close()
            stream.Close()
        End Try

    End Sub

    Private Sub btnFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFile.Click
        Dim connString As String = ConfigurationManager.ConnectionStrings("NorthwindOnMySQLServer").ConnectionString
        ' Create a new data adapter based on the specified query.
        Dim customerCMD As String = "Select * From Customers"
        Dim northwindConn As New SqlConnection(connString)

        Dim fileName As String = "c:\mySchema.xml"

        Dim custDataAdapter As New SqlDataAdapter(customerCMD, northwindConn)

        ' Create a new dataset to fill with data.
        Dim custDataSet As New DataSet()

        custDataAdapter.Fill(custDataSet, "Cust")

        Try
            ' This overload opens and closes the file itself, so no stream needs cleanup here.
            custDataSet.WriteXml(fileName, XmlWriteMode.WriteSchema)
            MsgBox("Save complete")
        Catch ReadException As Exception
            MessageBox.Show(ReadException.ToString())
        End Try

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim myCommand As SqlXmlCommand
        Dim connString As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        myCommand = New SqlXmlCommand(connString)
        ' FOR XML returns a series of row elements with no single root, so RootTag wraps them into
        ' one well-formed document.
        myCommand.RootTag = "Shippers"
        myCommand.CommandType = SqlXmlCommandType.Sql
        ' AUTO mode emits one element per row, named after the table, with columns as attributes.
        myCommand.CommandText = "SELECT * FROM Shippers FOR XML AUTO"
        Dim oFile As FileStream
        oFile = New FileStream("c:\SQL Server Development with VBDotNet\Chapter12\myShippers.xml", FileMode.Create)
        Try
            ' If execution throws, Finally still closes the file, and the exception skips the
            ' success message.
            myCommand.ExecuteToStream(oFile)
        Finally
            oFile.Close()
        End Try
        MsgBox("Save complete")

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim myCommand As SqlXmlCommand
        Dim connString As String = "Provider=SQLOLEDB;Server=(local);database=Northwind;Integrated Security=SSPI"
        myCommand = New SqlXmlCommand(connString)
        ' The root "Products" wrapping row elements also named "Products" gives the XPath
        ' /Products/Products used below.
        myCommand.RootTag = "Products"
        myCommand.CommandType = SqlXmlCommandType.Sql
        myCommand.CommandText = "SELECT * FROM Products FOR XML AUTO"
        Dim xr As XmlReader
        xr = myCommand.ExecuteXmlReader()

        Dim xmlDoc As XmlDocument
        xmlDoc = New XmlDocument

        Try
            ' Load reads the whole result into memory, so the reader can be closed right after.
            xmlDoc.Load(xr)
        Finally
            xr.Close()
        End Try

        Dim nodeList As XmlNodeList
        ' If no row has that ProductID, the count shown is zero and the loop shows nothing.
        nodeList = xmlDoc.SelectNodes("/Products/Products[@ProductID='1']")

        Dim xn As XmlNode
        MsgBox(nodeList.Count.ToString())
        For Each xn In nodeList
            MsgBox(xn.OuterXml)
        Next xn
    End Sub
End Class

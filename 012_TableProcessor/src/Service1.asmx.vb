Imports System.Web.Services
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient

<WebService(Namespace:="http://MyService/XmlWebServices/", Description:="A Table Processing Service.")> _
Public Class Service1
    Inherits System.Web.Services.WebService

#Region " Web Services Designer Generated Code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Web Services Designer.
        InitializeComponent()

    End Sub

    'Required by the Web Services Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Services Designer
    'It can be modified using the Web Services Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'CODEGEN: This procedure is required by the Web Services Designer
        'Do not modify it using the code editor.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    Dim strValues As String
    Dim intCount As Integer

    <WebMethod(Description:="Return row count.")> _
    Public Function RowCount(ByVal adbname As String, ByVal atablename As String) As Integer
        ReadRows(adbname, atablename)
        Return intCount
    End Function

    <WebMethod(Description:="Return column values.")> _
    Public Function ColumnValues(ByVal adbname As String, ByVal atablename As String) As String
        ReadRows(adbname, atablename)
        Return strValues
    End Function

    Public Sub ReadRows(ByVal adbname As String, ByVal atablename As String)
        Dim strConnection As String
        Dim csBuilder As New SqlConnectionStringBuilder("Data Source=(local);Integrated Security=SSPI;")
        If Not adbname Is Nothing Then
            csBuilder.InitialCatalog = adbname
        End If
        strConnection = csBuilder.ConnectionString
        Dim SqlConnection1 As New SqlConnection(strConnection)
        SqlConnection1.Open()
        Try
            Dim SqlCommand1 As SqlCommand
            SqlCommand1 = SqlConnection1.CreateCommand()
            Dim tableParts() As String = atablename.Split("."c)
            Dim intPart As Integer
            For intPart = 0 To tableParts.Length - 1
                tableParts(intPart) = "[" & tableParts(intPart).Trim("["c, "]"c).Replace("]", "]]") & "]"
            Next
            SqlCommand1.CommandText = "SELECT * FROM " & String.Join(".", tableParts)
            Dim datareader As SqlDataReader = SqlCommand1.ExecuteReader()
            Do While datareader.Read()
                ' Convert.ToString gives an empty string for a database null, where CStr throws.
                strValues = strValues & Convert.ToString(datareader.GetValue(0)) & ", "
                intCount = intCount + 1
            Loop
            strValues = "Values in column 1 are: " & strValues
            datareader.Close()
        Finally
            ' Closing the connection also closes a reader left open by a failed read.
            SqlConnection1.Close()
        End Try
    End Sub

End Class

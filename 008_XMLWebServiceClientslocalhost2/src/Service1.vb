' Client proxy that asks a remote SOAP service for a row count and a string of column values,
' given a database name and a table name. Each operation has a blocking form and a Begin/End pair.
' The IAsyncResult from a Begin call must later go to the matching End call, which unpacks the
' reply. Every call uses the Url set in the constructor.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Ties the proxy to the Service1Soap binding in this XML namespace. DebuggerStepThrough makes the
''' debugger skip over these members.
''' </summary>
<System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://MyService/XmlWebServices/"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class Service1
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' Default endpoint; assign Url after construction to reach another server.
        Me.Url = "http://localhost/TableProcessor/Service1.asmx"
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MyService/XmlWebServices/RowCount", RequestNamespace:="http://MyService/XmlWebServices/", ResponseNamespace:="http://MyService/XmlWebServices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RowCount(ByVal adbname As String, ByVal atablename As String) As Integer
        ' Invoke finds this method's SOAP attribute by name, sends both strings as wrapped literal
        ' parameters and returns the reply values in an array whose first element is the result.
        Dim results() As Object = Me.Invoke("RowCount", New Object() {adbname, atablename})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginRowCount(ByVal adbname As String, ByVal atablename As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RowCount", New Object() {adbname, atablename}, callback, asyncState)
    End Function
    
    Public Function EndRowCount(ByVal asyncResult As System.IAsyncResult) As Integer
        ' EndInvoke waits for the reply and throws any fault from the call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MyService/XmlWebServices/ColumnValues", RequestNamespace:="http://MyService/XmlWebServices/", ResponseNamespace:="http://MyService/XmlWebServices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ColumnValues(ByVal adbname As String, ByVal atablename As String) As String
        ' Same pattern as RowCount, but the single reply value is read as a String.
        Dim results() As Object = Me.Invoke("ColumnValues", New Object() {adbname, atablename})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginColumnValues(ByVal adbname As String, ByVal atablename As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ColumnValues", New Object() {adbname, atablename}, callback, asyncState)
    End Function
    
    Public Function EndColumnValues(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
End Class

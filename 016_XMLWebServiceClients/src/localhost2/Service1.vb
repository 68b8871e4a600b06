' A SOAP client for a service that exposes two operations, RowCount and ColumnValues, and both
' take a database name and a table name as strings. RowCount returns an Integer and ColumnValues
' returns one String. Each operation can be called in two ways: a blocking call, or a Begin method
' whose IAsyncResult is later passed to the matching End method. Every call goes through the
' inherited Invoke, BeginInvoke or EndInvoke, and all of them use the endpoint that the
' constructor sets.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace localhost2
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://MyService/XmlWebServices/"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Both operations share this one endpoint, so changing Url redirects both of them.
            Me.Url = "http://localhost/TableProcessor/Service1.asmx"
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MyService/XmlWebServices/RowCount", RequestNamespace:="http://MyService/XmlWebServices/", ResponseNamespace:="http://MyService/XmlWebServices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RowCount(ByVal adbname As String, ByVal atablename As String) As Integer
            ' The two strings are placed in the order that the remote parameters expect, because
            ' Invoke matches them by position.
            Dim results() As Object = Me.Invoke("RowCount", New Object() {adbname, atablename})
            ' The serializer has already read the reply element as an Integer because of the
            ' declared return type, so CType only unboxes it.
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginRowCount(ByVal adbname As String, ByVal atablename As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("RowCount", New Object() {adbname, atablename}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Pass in the IAsyncResult from BeginRowCount. EndInvoke waits for that call to finish and
        ''' then gives back its reply array.
        ''' </summary>
        Public Function EndRowCount(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MyService/XmlWebServices/ColumnValues", RequestNamespace:="http://MyService/XmlWebServices/", ResponseNamespace:="http://MyService/XmlWebServices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ColumnValues(ByVal adbname As String, ByVal atablename As String) As String
            Dim results() As Object = Me.Invoke("ColumnValues", New Object() {adbname, atablename})
            ' CType of a Nothing reply to String yields Nothing rather than throwing, so callers
            ' should handle a null result.
            Return CType(results(0),String)
        End Function
        
        Public Function BeginColumnValues(ByVal adbname As String, ByVal atablename As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ColumnValues", New Object() {adbname, atablename}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' This method mirrors EndRowCount but needs the IAsyncResult returned by
        ''' BeginColumnValues.
        ''' </summary>
        Public Function EndColumnValues(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
End Namespace

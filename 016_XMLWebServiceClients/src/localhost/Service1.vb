' A SOAP client for a remote NthRoot operation that takes a number and a root, both Double, and
' returns a Double. Callers either call NthRoot, which blocks until the reply arrives, or pair
' BeginNthRoot with EndNthRoot so the call does not block. Each method hands the operation name
' and an argument array to the inherited SoapHttpClientProtocol machinery, which sends a wrapped,
' literal document message and returns the reply's values as an object array.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace localhost
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://MyService/XmlWebServices/")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Every call made through this instance goes to this endpoint unless Url is changed
            ' after construction.
            Me.Url = "http://localhost/TestNthRootService/Service1.asmx"
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MyService/XmlWebServices/NthRoot", RequestNamespace:="http://MyService/XmlWebServices/", ResponseNamespace:="http://MyService/XmlWebServices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NthRoot(ByVal anumber As Double, ByVal aroot As Double) As Double
            Dim results() As Object = Me.Invoke("NthRoot", New Object() {anumber, aroot})
            ' Index 0 of the reply array holds the operation's return value, so CType unboxes it
            ' to Double.
            Return CType(results(0),Double)
        End Function
        
        Public Function BeginNthRoot(ByVal anumber As Double, ByVal aroot As Double, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("NthRoot", New Object() {anumber, aroot}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' EndInvoke waits for the call started by BeginNthRoot if it has not yet completed, then
        ''' yields the same reply array as the blocking path.
        ''' </summary>
        Public Function EndNthRoot(ByVal asyncResult As System.IAsyncResult) As Double
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Double)
        End Function
    End Class
End Namespace

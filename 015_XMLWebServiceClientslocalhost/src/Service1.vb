' Client proxy that sends two doubles to a remote NthRoot SOAP operation and returns the double it
' answers with. The blocking call and the Begin/End pair send the same request, built by the
' inherited SOAP client plumbing.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://MyService/XmlWebServices/"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class Service1
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' Default endpoint; callers can reassign Url before any call to reach another host.
        Me.Url = "http://localhost/TestNthRootService/Service1.asmx"
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MyService/XmlWebServices/NthRoot", RequestNamespace:="http://MyService/XmlWebServices/", ResponseNamespace:="http://MyService/XmlWebServices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function NthRoot(ByVal anumber As Double, ByVal aroot As Double) As Double
        ' Arguments go in the order the wrapped request expects: number first, then root.
        Dim results() As Object = Me.Invoke("NthRoot", New Object() {anumber, aroot})
        ' The response carries a single return value at index 0.
        Return CType(results(0),Double)
    End Function
    
    Public Function BeginNthRoot(ByVal anumber As Double, ByVal aroot As Double, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The returned IAsyncResult must later be passed to EndNthRoot to obtain the answer.
        Return Me.BeginInvoke("NthRoot", New Object() {anumber, aroot}, callback, asyncState)
    End Function
    
    Public Function EndNthRoot(ByVal asyncResult As System.IAsyncResult) As Double
        ' Blocks until the call begun by BeginNthRoot finishes.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Double)
    End Function
End Class

' A SOAP client for the same NthRoot operation, with the same binding and SOAPAction, that points
' at a different endpoint. Form1 creates one instance as a field when the form is built. Its
' button handler converts the two text boxes to Double and then calls the blocking NthRoot, so the
' form waits for the server's reply before it shows the result. The Begin/End pair offers the same
' call without blocking the caller.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace localhost1
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://MyService/XmlWebServices/"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' This endpoint is the only thing that separates this client from the other NthRoot
            ' client, and Form1 uses this one.
            Me.Url = "http://webserver.example/DeployedNthRootService/Service1.asmx"
        End Sub
        
        ''' <summary>
        ''' The SOAPAction and the request and response namespaces must match the service's own
        ''' declaration, or the server will not dispatch the message to NthRoot.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MyService/XmlWebServices/NthRoot", RequestNamespace:="http://MyService/XmlWebServices/", ResponseNamespace:="http://MyService/XmlWebServices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NthRoot(ByVal anumber As Double, ByVal aroot As Double) As Double
            Dim results() As Object = Me.Invoke("NthRoot", New Object() {anumber, aroot})
            Return CType(results(0),Double)
        End Function
        
        Public Function BeginNthRoot(ByVal anumber As Double, ByVal aroot As Double, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Invoke maps arguments to message parameters by position, so the number must come
            ' before the root, as it does in NthRoot.
            Return Me.BeginInvoke("NthRoot", New Object() {anumber, aroot}, callback, asyncState)
        End Function
        
        Public Function EndNthRoot(ByVal asyncResult As System.IAsyncResult) As Double
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Double)
        End Function
    End Class
End Namespace

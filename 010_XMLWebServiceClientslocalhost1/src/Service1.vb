' Client proxy that calls a remote SOAP operation taking two doubles and returning a double,
' either synchronously or as an asynchronous Begin/End pair. Both paths pass the same operation
' name and argument array to the inherited SOAP client protocol, which returns the response values
' as an object array.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://MyService/XmlWebServices/"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class Service1
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' Every call goes to this endpoint unless Url is reassigned on the instance first.
        Me.Url = "http://webservices.example/DeployedNthRootService/Service1.asmx"
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MyService/XmlWebServices/NthRoot", RequestNamespace:="http://MyService/XmlWebServices/", ResponseNamespace:="http://MyService/XmlWebServices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function NthRoot(ByVal anumber As Double, ByVal aroot As Double) As Double
        ' Argument order must match the service's parameters; the single result arrives as the
        ' first element and is cast to Double.
        Dim results() As Object = Me.Invoke("NthRoot", New Object() {anumber, aroot})
        Return CType(results(0),Double)
    End Function
    
    '''<remarks/>
    Public Function BeginNthRoot(ByVal anumber As Double, ByVal aroot As Double, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Returns at once; the result must be collected through EndNthRoot with the returned
        ' IAsyncResult.
        Return Me.BeginInvoke("NthRoot", New Object() {anumber, aroot}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndNthRoot(ByVal asyncResult As System.IAsyncResult) As Double
        ' EndInvoke waits for the response and rethrows any failure from the call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Double)
    End Function
End Class

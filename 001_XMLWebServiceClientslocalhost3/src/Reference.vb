' Implements a SOAP client proxy for three operations of one web service endpoint, plus the
' SqlMessage type that can appear in one operation's result. Each operation has a blocking method
' that calls Invoke, and a Begin/End pair that calls BeginInvoke and EndInvoke. The base class
' serializes the request, sends it over HTTP and returns an object array that each method unpacks
' by position. A Begin call must be finished by passing its IAsyncResult to the matching End
' method.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' SoapHttpClientProtocol handles serialization and transport; the binding name and namespace here
''' identify which service binding this proxy targets.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SXSBinding", [Namespace]:="http://sqlserver.example/Chapter13/SoapFor13")>  _
Public Class SoapFor13
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' Url is only a default; callers may assign another endpoint before the first call.
        Me.Url = "http://sqlserver.example/Chapter13/SoapFor13"
    End Sub
    
    ''' <summary>
    ''' Document/literal wrapped style names the request and response elements after the operation
    ''' in the given namespaces, and the SOAPAction string must match what the server expects.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sqlserver.example/Chapter13/SoapFor13/Ten_Most_Expensive_Products", RequestNamespace:="http://sqlserver.example/Chapter13/SoapFor13", ResponseNamespace:="http://sqlserver.example/Chapter13/SoapFor13", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function Ten_Most_Expensive_Products() As <System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false)>  _
                Object()
        ' Invoke looks up this method by the name string to read its attributes, so the string
        ' must equal the method name; the array is empty because the operation takes no
        ' parameters.
        Dim results() As Object = Me.Invoke("Ten_Most_Expensive_Products", New Object(-1) {})
        ' The returned array can hold Integer result codes, XmlNode, DataSet or SqlMessage items,
        ' as the XmlArrayItem attributes map, so callers must type-test each element.
        Return CType(results(0),Object())
    End Function
    
    Public Function BeginTen_Most_Expensive_Products(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("Ten_Most_Expensive_Products", New Object(-1) {}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' EndInvoke blocks until the call started by the Begin method completes.
    ''' </summary>
    Public Function EndTen_Most_Expensive_Products(ByVal asyncResult As System.IAsyncResult) As Object()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Object())
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sqlserver.example/Chapter13/SoapFor13/udpListOfCategoryNamesAsDataset", RequestNamespace:="http://sqlserver.example/Chapter13/SoapFor13", ResponseNamespace:="http://sqlserver.example/Chapter13/SoapFor13", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function udpListOfCategoryNamesAsDataset(ByRef returnValue As Integer) As DataSet
        Dim results() As Object = Me.Invoke("udpListOfCategoryNamesAsDataset", New Object(-1) {})
        ' Index 0 holds the return value and out or ByRef values follow in parameter order, so
        ' index 1 is returnValue.
        returnValue = CType(results(1),Integer)
        Return CType(results(0),DataSet)
    End Function
    
    Public Function BeginudpListOfCategoryNamesAsDataset(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("udpListOfCategoryNamesAsDataset", New Object(-1) {}, callback, asyncState)
    End Function
    
    Public Function EndudpListOfCategoryNamesAsDataset(ByVal asyncResult As System.IAsyncResult, ByRef returnValue As Integer) As DataSet
        Dim results() As Object = Me.EndInvoke(asyncResult)
        returnValue = CType(results(1),Integer)
        Return CType(results(0),DataSet)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sqlserver.example/Chapter13/SoapFor13/udfProductsInACategoryAsDataset", RequestNamespace:="http://sqlserver.example/Chapter13/SoapFor13", ResponseNamespace:="http://sqlserver.example/Chapter13/SoapFor13", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function udfProductsInACategoryAsDataset(ByVal MyCategoryID As Integer) As DataSet
        ' The argument array must list values in the method's parameter order; here MyCategoryID
        ' is its single element.
        Dim results() As Object = Me.Invoke("udfProductsInACategoryAsDataset", New Object() {MyCategoryID})
        Return CType(results(0),DataSet)
    End Function
    
    Public Function BeginudfProductsInACategoryAsDataset(ByVal MyCategoryID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The same argument array as the blocking method precedes the callback and the state
        ' object that is passed back through IAsyncResult.
        Return Me.BeginInvoke("udfProductsInACategoryAsDataset", New Object() {MyCategoryID}, callback, asyncState)
    End Function
    
    Public Function EndudfProductsInACategoryAsDataset(ByVal asyncResult As System.IAsyncResult) As DataSet
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),DataSet)
    End Function
End Class

''' <summary>
''' Maps SqlMessage to a named XML type in its own namespace so deserialization recognizes message
''' elements in result arrays.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlMessage")>  _
Public Class SqlMessage
    
    ''' <summary>
    ''' Brackets escape the Class keyword so the field can keep its XML element name.
    ''' </summary>
    Public [Class] As Integer
    
    Public LineNumber As Integer
    
    Public Message As String
    
    Public Number As Integer
    
    Public Procedure As String
    
    Public Server As String
    
    Public Source As String
    
    Public State As Integer
    
    ''' <summary>
    ''' Written as an XML attribute rather than a child element.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute([Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types")>  _
    Public IsNested As Boolean
    
    ''' <summary>
    ''' XmlSerializer treats a "Specified" member as a flag: when false, IsNested is omitted on
    ''' output, and it is set true when the attribute is read.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public IsNestedSpecified As Boolean
End Class

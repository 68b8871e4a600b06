' A SOAP client for an endpoint whose operations return database results. One operation returns a
' mixed array of result items. Another returns a DataSet together with an integer status through a
' ByRef parameter. A third takes a category ID and returns a DataSet. Each operation has a
' blocking form and a Begin/End pair, and all of them go through the inherited Invoke machinery
' against the endpoint that the constructor sets. SqlMessage describes the message items that can
' appear in the mixed result array, so the serializer can turn them into objects.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.Serialization

Namespace localhost3
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SXSBinding", [Namespace]:="http://sqlserver.example/Chapter13/SoapFor13")>  _
    Public Class SoapFor13
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Every operation of this client is sent to this endpoint.
            Me.Url = "http://sqlserver.example/Chapter13/SoapFor13"
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sqlserver.example/Chapter13/SoapFor13/Ten_Most_Expensive_Products", RequestNamespace:="http://sqlserver.example/Chapter13/SoapFor13", ResponseNamespace:="http://sqlserver.example/Chapter13/SoapFor13", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Ten_Most_Expensive_Products() As <System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(System.Data.DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false)> Object()
            ' New Object(-1) {} has an upper bound of -1, which means zero elements, because the
            ' operation takes no arguments.
            Dim results() As Object = Me.Invoke("Ten_Most_Expensive_Products", New Object(-1) {})
            ' Each element of the array is whichever type its XML item name selects through the
            ' attributes above: SqlMessage, DataSet for SqlRowSet, Integer for SqlResultCode or
            ' XmlNode for SqlXml. Callers must therefore test each element with TypeOf before they
            ' use it.
            Return CType(results(0),Object())
        End Function
        
        Public Function BeginTen_Most_Expensive_Products(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Ten_Most_Expensive_Products", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndTen_Most_Expensive_Products(ByVal asyncResult As System.IAsyncResult) As Object()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Object())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sqlserver.example/Chapter13/SoapFor13/udpListOfCategoryNamesAsDataset", RequestNamespace:="http://sqlserver.example/Chapter13/SoapFor13", ResponseNamespace:="http://sqlserver.example/Chapter13/SoapFor13", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function udpListOfCategoryNamesAsDataset(ByRef returnValue As Integer) As System.Data.DataSet
            ' The reply array puts the return value at index 0 and the output parameter after it
            ' at index 1.
            Dim results() As Object = Me.Invoke("udpListOfCategoryNamesAsDataset", New Object(-1) {})
            ' The integer comes back through ByRef because a function can return only one value.
            returnValue = CType(results(1),Integer)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Function BeginudpListOfCategoryNamesAsDataset(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("udpListOfCategoryNamesAsDataset", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The asynchronous form takes returnValue here rather than in the Begin method, because
        ''' the value exists only once the reply has arrived.
        ''' </summary>
        Public Function EndudpListOfCategoryNamesAsDataset(ByVal asyncResult As System.IAsyncResult, ByRef returnValue As Integer) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            returnValue = CType(results(1),Integer)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sqlserver.example/Chapter13/SoapFor13/udfProductsInACategoryAsDataset", RequestNamespace:="http://sqlserver.example/Chapter13/SoapFor13", ResponseNamespace:="http://sqlserver.example/Chapter13/SoapFor13", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function udfProductsInACategoryAsDataset(ByVal MyCategoryID As Integer) As System.Data.DataSet
            ' The category ID is boxed into a one-element argument array.
            Dim results() As Object = Me.Invoke("udfProductsInACategoryAsDataset", New Object() {MyCategoryID})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Function BeginudfProductsInACategoryAsDataset(ByVal MyCategoryID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("udfProductsInACategoryAsDataset", New Object() {MyCategoryID}, callback, asyncState)
        End Function
        
        Public Function EndudfProductsInACategoryAsDataset(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
    End Class
    
    ''' <summary>
    ''' The XmlType namespace binds this class to SqlMessage elements in that namespace, so the
    ''' serializer creates it for message items in the mixed result array.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlMessage")>  _
    Public Class SqlMessage
        
        ''' <summary>
        ''' The square brackets let the reserved word Class serve as a field name, and the XML
        ''' element keeps the name Class.
        ''' </summary>
        Public [Class] As Integer
        
        Public LineNumber As Integer
        
        Public Message As String
        
        Public Number As Integer
        
        Public [Procedure] As String
        
        Public Server As String
        
        Public Source As String
        
        Public State As Integer
        
        ''' <summary>
        ''' IsNested is read and written as an XML attribute in its own namespace rather than as a
        ''' child element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute([Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types")>  _
        Public IsNested As Boolean
        
        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML. Following the serializer's Specified
        ''' convention, it is set True on reading only when the IsNested attribute is present, and
        ''' on writing IsNested is emitted only when this flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public IsNestedSpecified As Boolean
    End Class
End Namespace

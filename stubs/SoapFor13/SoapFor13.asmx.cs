// Stand-in for SQL Server's native SOAP endpoint http://sqlserver.example/Chapter13/SoapFor13:
// an ASMX service with the binding, namespaces, SOAP actions and result shapes that the client
// of part 001 declares, answering from the SQL Server stand-in through SqlClient.
using System.Data;
using System.Data.SqlClient;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace SoapFor13
{
    [WebService(Namespace = Endpoint)]
    [WebServiceBinding(Name = "SXSBinding", Namespace = Endpoint)]
    public class SoapFor13 : WebService
    {
        const string Endpoint = "http://sqlserver.example/Chapter13/SoapFor13";
        const string ResultStream = "http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream";

        [WebMethod]
        [SoapDocumentMethod(Endpoint + "/Ten_Most_Expensive_Products", Binding = "SXSBinding", RequestNamespace = Endpoint,
            ResponseNamespace = Endpoint, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlArrayItem("SqlResultCode", typeof(int), Namespace = ResultStream, IsNullable = false)]
        [return: XmlArrayItem("SqlRowSet", typeof(DataSet), Namespace = ResultStream, IsNullable = false)]
        public object[] Ten_Most_Expensive_Products()
        {
            // The SqlResultCode here is fixed at 0 rather than taken from a procedure's return
            // code.
            return new object[] { Fill("SELECT TOP 10 ProductName AS TenMostExpensiveProducts, UnitPrice FROM Products ORDER BY UnitPrice DESC"), 0 };
        }

        [WebMethod]
        [SoapDocumentMethod(Endpoint + "/udpListOfCategoryNamesAsDataset", Binding = "SXSBinding", RequestNamespace = Endpoint,
            ResponseNamespace = Endpoint, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public DataSet udpListOfCategoryNamesAsDataset(out int returnValue)
        {
            returnValue = 0;
            return Fill("SELECT CategoryName FROM Categories");
        }

        [WebMethod]
        [SoapDocumentMethod(Endpoint + "/udfProductsInACategoryAsDataset", Binding = "SXSBinding", RequestNamespace = Endpoint,
            ResponseNamespace = Endpoint, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public DataSet udfProductsInACategoryAsDataset(int MyCategoryID)
        {
            return Fill("SELECT ProductID, ProductName, UnitPrice FROM Products WHERE CategoryID = @MyCategoryID", MyCategoryID);
        }

        static DataSet Fill(string sql, object categoryID = null)
        {
            var adapter = new SqlDataAdapter(sql, "Data Source=(local);Initial Catalog=northwind;Integrated Security=SSPI");
            if (categoryID != null)
                adapter.SelectCommand.Parameters.AddWithValue("@MyCategoryID", categoryID);
            var rows = new DataSet();
            adapter.Fill(rows);
            return rows;
        }
    }
}

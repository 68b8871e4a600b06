' Calls the web services of the project through their client libraries; ./start web first.
Module Program

    ''' <summary>
    ''' The localhost and localhost1 clients call the same NthRoot(8, 3) operation at two different
    ''' addresses, so matching output shows that both deployments agree. Every call here goes over
    ''' the network, so the services must already be running.
    ''' </summary>
    Sub Main()
        Console.WriteLine("NthRoot(8, 3) at localhost/TestNthRootService: " &
            New XMLWebServiceClients.localhost.Service1().NthRoot(8, 3))
        Console.WriteLine("NthRoot(8, 3) at webservices.example/DeployedNthRootService: " &
            New XMLWebServiceClients.localhost1.Service1().NthRoot(8, 3))
        Dim tables As New XMLWebServiceClients.localhost2.Service1()
        Console.WriteLine("Rows in Shippers: " & tables.RowCount("northwind", "Shippers"))
        Console.WriteLine(tables.ColumnValues("northwind", "Shippers"))
        Dim endpoint As New XMLWebServiceClients.localhost3.SoapFor13()
        ' Ten_Most_Expensive_Products returns an array rather than a DataSet. Its first item holds
        ' the DataSet, and the tests expect its second item to be 0.
        For Each product As DataRow In CType(endpoint.Ten_Most_Expensive_Products()(0), DataSet).Tables(0).Rows
            Console.WriteLine(product(0) & ": " & product(1))
        Next
        ' The call below fills returnValue; the test starts it at -1 and then finds 0.
        Dim returnValue As Integer
        For Each category As DataRow In endpoint.udpListOfCategoryNamesAsDataset(returnValue).Tables(0).Rows
            Console.WriteLine("Category: " & category(0))
        Next
        ' Category rows above are read by column position, while these product rows are read by
        ' column name.
        For Each product As DataRow In endpoint.udfProductsInACategoryAsDataset(1).Tables(0).Rows
            Console.WriteLine("In category 1: " & product("ProductName"))
        Next
    End Sub

End Module

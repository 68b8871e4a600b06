' Calls the web services of the project through their client libraries; ./start web first.
Module Program

    Sub Main()
        Console.WriteLine("NthRoot(8, 3) at localhost/TestNthRootService: " &
            New XMLWebServiceClients.localhost.Service1().NthRoot(8, 3))
        Console.WriteLine("NthRoot(8, 3) at webservices.example/DeployedNthRootService: " &
            New XMLWebServiceClients.localhost1.Service1().NthRoot(8, 3))
        Dim tables As New XMLWebServiceClients.localhost2.Service1()
        Console.WriteLine("Rows in Shippers: " & tables.RowCount("northwind", "Shippers"))
        Console.WriteLine(tables.ColumnValues("northwind", "Shippers"))
    End Sub

End Module

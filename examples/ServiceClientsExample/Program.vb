' Calls the web services of the project through their client libraries; ./start web first.
Module Program

    Sub Main()
        Console.WriteLine("NthRoot(8, 3) at localhost/TestNthRootService: " &
            New XMLWebServiceClients.localhost.Service1().NthRoot(8, 3))
        Console.WriteLine("NthRoot(8, 3) at webservices.example/DeployedNthRootService: " &
            New XMLWebServiceClients.localhost1.Service1().NthRoot(8, 3))
    End Sub

End Module

' Demonstrates ADO.NET access to a local northwind database: opening connections with Windows or
' SQL logins, reading rows into message boxes with a SqlDataReader, calling CustOrderHist two
' ways, creating and calling a scalar function, inserting through a DataAdapter, and listing a
' form's data bindings. Most routines open their own connection and close it themselves. The two
' CustOrderHist routines instead hand their open reader and connection to drdToMessageBox, which
' closes both. Only CatchSQLClientException runs from main; the others are reached by changing
' that call.
Imports System.Data
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Windows.Forms

Module Module1

    Sub main()
        CatchSQLClientException()
    End Sub

    ''' <summary>
    ''' Integrated Security=SSPI logs in as the current Windows account, so the string carries no
    ''' user id or password.
    ''' </summary>
    Sub IntegratedCnnToNorthwind()
        Dim cnn1 As SqlConnection
        cnn1 = New SqlConnection("Data Source=(local);Initial Catalog=northwind;Integrated Security=SSPI")
        cnn1.Open()
        Debug.WriteLine(cnn1.ConnectionString)
        cnn1.Close()

    End Sub
    Sub SQLServerCnnToNorthwind()
        Dim cnn1 As SqlConnection
        Dim constring As String

        constring = "Data Source=(local);Initial Catalog=northwind;user id = sampleuser1; password=YOUR_PASSWORD"
        cnn1 = New SqlConnection(constring)
        cnn1.Open()
        Debug.WriteLine(cnn1.ConnectionString)
        cnn1.Close()
    End Sub

    ''' <summary>
    ''' Only a SqlException, such as a failed login or unreachable server, is caught and shown;
    ''' other exceptions propagate to the caller.
    ''' </summary>
    Sub CatchSQLClientException()
        Dim cnn1 As SqlConnection
        Dim constring As String

        constring = "Data Source=(local);Initial Catalog=northwind;user id = sampleuser1; password=YOUR_PASSWORD"
        cnn1 = New SqlConnection(constring)
        Try
            cnn1.Open()
            Debug.WriteLine(cnn1.ConnectionString)
            cnn1.Close()
        Catch ex As SqlClient.SqlException
            MsgBox(ex.Message)
        End Try
    End Sub
    Sub EnumerateCategories()
        Dim cnn1 As SqlConnection
        Dim cmd1 As SqlCommand
        Dim drd1 As SqlDataReader
        Dim str1 As String

        cnn1 = New SqlConnection("Data Source=(local);Integrated Security=SSPI;Initial Catalog=northwind")
        cnn1.Open()
        cmd1 = cnn1.CreateCommand
        cmd1.CommandText = "SELECT CategoryID, CategoryName FROM Categories"

        drd1 = cmd1.ExecuteReader
        ' StrDup(2, Chr(13)) adds two carriage returns, leaving a blank line under the heading in
        ' the message box.
        str1 = "Summary of CategoryID and Category Names" & _
                    StrDup(2, Chr(13))

        ' The values are read by ordinal, so this depends on the SELECT order: CategoryID is an
        ' int and CategoryName is a string.
        While drd1.Read()
            str1 = str1 & "Category " & drd1.GetInt32(0).ToString & _
                " is " & drd1.GetString(1) & Chr(13)

        End While
        MsgBox(str1)

        drd1.Close()
        cnn1.Close()

    End Sub
    ''' <summary>
    ''' Shows customers in pages of intSize rows; intSize must be nonzero, since Mod by zero throws.
    ''' With intSize 10 and 25 rows, boxes appear after rows 10 and 20, then a final box shows the
    ''' remaining 5.
    ''' </summary>
    Sub EnumerateCustomerIDNames(ByVal intSize As Integer)
        Dim cnn1 As SqlConnection
        Dim cmd1 As SqlCommand
        Dim drd1 As SqlDataReader
        Dim str1 As String
        Dim intCounter As Integer

        cnn1 = New SqlConnection("Data Source=(local);Integrated Security=SSPI;Initial Catalog=northwind")
        cnn1.Open()
        cmd1 = cnn1.CreateCommand
        cmd1.CommandText = "SELECT CustomerID, CompanyName FROM Customers"

        drd1 = cmd1.ExecuteReader
        str1 = "CustomerID and matching CompanyName column values" & _
                    StrDup(2, Chr(13))

        While drd1.Read()
            str1 = str1 & _
            drd1.GetString(0) & Chr(9) & drd1.GetString(1) & Chr(13) & Chr(10)
            intCounter += 1

            ' After each full page the text is shown and then reset to the heading, so no box
            ' holds more than intSize rows.
            If (intCounter Mod intSize = 0) Then

                str1 = str1 & StrDup(2, Chr(13)) & _
                    "Click OK for next " & intSize.ToString & " customers."

                MsgBox(str1, , "CustomerID and Customer Name")
                str1 = "CustomerID and matching CompanyName column values" & _
                            StrDup(2, Chr(13))

            End If
        End While

        ' A remainder of zero means the last page was already shown inside the loop, for example
        ' 20 rows with intSize 10, so no empty final box appears.
        If (intCounter Mod intSize) > 0 Then
            str1 = str1 & StrDup(2, Chr(13)) & _
                    "Click OK to close message box."

            MsgBox(str1, , "CustomerID and Customer Name")

        End If

        drd1.Close()
        cnn1.Close()


    End Sub
    Sub RunCustOrderHistWithString(ByVal CustomerID As String, _
    ByVal intSize As Integer)
        Dim cnn1 As SqlConnection
        Dim cmd1 As SqlCommand
        Dim drd1 As SqlDataReader

        cnn1 = New SqlConnection("Data Source=(local);Integrated Security=SSPI;Initial Catalog=northwind")
        cnn1.Open()
        ' Runs as a text batch, but the argument still travels as the @CustomerID parameter rather
        ' than being spliced into the SQL.
        cmd1 = New SqlCommand("EXEC CustOrderHist @CustomerID", cnn1)
        cmd1.Parameters.AddWithValue("@CustomerID", CustomerID)

        drd1 = cmd1.ExecuteReader
        drdToMessageBox(drd1, cnn1, CustomerID, intSize)

    End Sub

    ''' <summary>
    ''' Both the reader and the connection must be open on entry. This routine closes them, so
    ''' callers must not use them afterwards. Column 0 of the result is read as the product name and
    ''' column 1 as an int quantity.
    ''' </summary>
    Sub drdToMessageBox(ByRef drd1 As SqlDataReader, _
    ByRef cnn1 As SqlConnection, ByVal CustomerID As String, _
    ByVal intSize As Integer)

        Dim str1 As String
        Dim intCounter As Integer

        str1 = "Quantities for Products Ordered by " & CustomerID & _
                StrDup(2, Chr(13))

        While drd1.Read()
            str1 = str1 & drd1.GetInt32(1).ToString & _
            Chr(9) & drd1.GetString(0) & Chr(13) & Chr(10)

            intCounter += 1

            If (intCounter Mod intSize = 0) Then

                str1 = str1 & StrDup(2, Chr(13)) & _
                    "Click OK for next " & intSize.ToString & " customers."
                MsgBox(str1, , "From CustOrderHist Stored Proc")
                str1 = "Quantities for Products Ordered by " & CustomerID & _
                        StrDup(2, Chr(13))

            End If

        End While

        ' The nonzero remainder converts to True, so this is the same test as in
        ' EnumerateCustomerIDNames: only a partly filled last page is shown here.
        If intCounter Mod intSize Then
            str1 = str1 & StrDup(2, Chr(13)) & _
                "Click OK to close message box."
            MsgBox(str1, , "From CustOrderHist Stored Proc")
        End If

        drd1.Close()
        cnn1.Close()

    End Sub
    Sub RunCustOrderHistWithParameter(ByVal CustomerID As String, _
    ByVal intSize As Integer)

        Dim cnn1 As SqlConnection
        Dim cmd1 As SqlCommand
        Dim drd1 As SqlDataReader

        cnn1 = New SqlConnection("Data Source=(local);Integrated Security=SSPI;Initial Catalog=northwind")
        cnn1.Open()
        ' With CommandType.StoredProcedure the command text is just the procedure name, and the
        ' parameters are bound by name.
        cmd1 = New SqlCommand("CustOrderHist", cnn1)
        cmd1.CommandType = CommandType.StoredProcedure
        Dim par1 As SqlParameter

        par1 = cmd1.Parameters.Add("@CustomerID", SqlDbType.NChar, 5)
        par1.Value = CustomerID

        drd1 = cmd1.ExecuteReader()


        drdToMessageBox(drd1, cnn1, CustomerID, intSize)

    End Sub


    Sub CreateAndInvokeUDF(Optional ByVal intOrderNo As Integer = 10248, _
        Optional ByVal strx As String = "1")


        Dim cnn1 As SqlConnection
        Dim cmd1 As SqlCommand
        Dim drd1 As SqlDataReader
        Dim str1 As String

        cnn1 = New SqlConnection("Data Source=(local);Integrated Security=SSPI;Initial Catalog=northwind")
        cnn1.Open()

        ' CREATE FUNCTION fails when the function already exists, so any copy left from an earlier
        ' run is dropped first.
        str1 = "IF EXISTS " & _
                "(SELECT * " & _
                "FROM INFORMATION_SCHEMA.ROUTINES " & _
                "WHERE ROUTINE_NAME = 'udfDaysDiffLessx') " & _
               "DROP FUNCTION udfDaysDiffLessx"

        cmd1 = New SqlCommand(str1, cnn1)

        cmd1.ExecuteNonQuery()

        str1 = "CREATE FUNCTION udfDaysDiffLessx(@date1 as datetime, " & _
                "@date2 as datetime, @x as Integer) " & _
               "RETURNS int AS " & _
               "BEGIN " & _
               "Return(DATEDIFF(day,@date1,@date2)-@x) " & _
               "END"

        With cmd1

            .CommandText = str1

            .ExecuteNonQuery()
            ' LEFT(...,11) turns each datetime into text and keeps its first 11 characters, which
            ' is why columns 0 and 1 are read with GetString.
            str1 = "SELECT LEFT(OrderDate,11) AS 'Order Date', " & _
                      "LEFT(ShippedDate,11) AS 'Shipped Date', " & _
                      " dbo.udfDaysDiffLessx(OrderDate, ShippedDate, " & _
                      "@x" & _
                      ") AS 'Days Late' " & _
                      "FROM Orders WHERE OrderID = " & _
                       intOrderNo.ToString

            .CommandText = str1
            .Parameters.AddWithValue("@x", strx)

            drd1 = .ExecuteReader

            ' Only the first row is read; if no order matches, the Get calls below throw because
            ' Read returned False.
            drd1.Read()

            str1 = "For Order " & intOrderNo.ToString & _
                vbCr & "OrderDate is " & drd1.GetString(0) & _
                vbCr & "ShippedDate is " & drd1.GetString(1) & _
                vbCr & "Days to ship after " & strx & " days is " & _
                   drd1.GetInt32(2).ToString


            MsgBox(str1, , "SQL string with a scalar user-defined function")

            str1 = "IF EXISTS " & _
                     "(SELECT * " & _
                     "FROM INFORMATION_SCHEMA.ROUTINES " & _
                     "WHERE ROUTINE_NAME = 'udfDaysDiffLessx') " & _
                    "DROP FUNCTION udfDaysDiffLessx"

            .CommandText = str1

            ' The reader must be closed before the same connection can run the DROP command,
            ' because an open reader keeps the connection busy.
            drd1.Close()
            .Connection = cnn1
            .ExecuteNonQuery()

            cnn1.Close()

        End With


    End Sub

    Sub ShowForm2Bindings()
        Dim f2 As Form2
        f2 = New Form2()

        PrintBindingMemberInfo(f2)
    End Sub

    Sub PrintBindingMemberInfo(ByRef MyForm As Form)
        Dim c As Control
        Dim b As Binding
        Dim bmi As BindingMemberInfo
        ' Only controls placed directly on the form are visited; controls inside containers such
        ' as panels are not searched.
        For Each c In MyForm.Controls
            For Each b In c.DataBindings
                Console.WriteLine(Chr(13) & c.ToString)
                bmi = b.BindingMemberInfo
                Console.WriteLine("Binding Path " & Chr(9) & bmi.BindingPath)
                Console.WriteLine("Binding Field " & Chr(9) & bmi.BindingField)
                Console.WriteLine("Binding Member " & Chr(9) & bmi.BindingMember)

            Next
        Next
    End Sub

    ''' <summary>
    ''' das1 must already hold a Shippers table with ShipperID, CompanyName and Phone columns; the
    ''' new row is inserted through the InsertANewShipper procedure.
    ''' </summary>
    Sub InsertANewShipper(ByVal cnn1 As SqlConnection, ByVal dap1 As SqlDataAdapter, _
        ByVal das1 As DataSet, ByVal InCompanyName As String, _
        ByVal InPhone As String)
        Dim MyParameter As SqlParameter
        Dim MyDataRowBeingAdded As DataRow

        dap1.InsertCommand = New SqlCommand("InsertANewShipper", cnn1)
        dap1.InsertCommand.CommandType = CommandType.StoredProcedure

        ' The fourth argument names the source column, so during Update each parameter takes its
        ' value from the row being inserted.
        dap1.InsertCommand.Parameters.Add("@CompanyName", _
            SqlDbType.NVarChar, 40, "CompanyName")

        dap1.InsertCommand.Parameters.Add("@Phone", SqlDbType.NVarChar, _
            24, "Phone")

        MyParameter = dap1.InsertCommand.Parameters.Add("@Identity", _
              SqlDbType.Int, 0, "CategoryID")

        ' Marked as output so the value the procedure returns can be read back after Update.
        MyParameter.Direction = ParameterDirection.Output

        MyDataRowBeingAdded = das1.Tables("Shippers").NewRow()
        MyDataRowBeingAdded("CompanyName") = InCompanyName
        MyDataRowBeingAdded("Phone") = InPhone
        das1.Tables("Shippers").Rows.Add(MyDataRowBeingAdded)
        Dim strx As String

        ' Rows.Add appends, so after this loop the variable refers to the new row, which the
        ' assignment after Update relies on.
        For Each MyDataRowBeingAdded In _
                   das1.Tables("Shippers").Rows()
            strx = MyDataRowBeingAdded("ShipperID") & _
                    ", " & MyDataRowBeingAdded("CompanyName")
            Debug.WriteLine(strx)
        Next


        ' Update runs InsertCommand for each row whose state is Added, here the one row added
        ' above.
        dap1.Update(das1, "Shippers")

        ' Copies the output parameter into the new row's ShipperID, so the second listing shows
        ' the key from the server.
        MyDataRowBeingAdded("ShipperID") = MyParameter.Value

        cnn1.Close()

        For Each MyDataRowBeingAdded In _
            das1.Tables("Shippers").Rows()
            strx = MyDataRowBeingAdded("ShipperID") & _
                    ", " & MyDataRowBeingAdded("CompanyName")
            Debug.WriteLine(strx)
        Next

    End Sub


End Module

' Drives a one-record-at-a-time editor over the ASPNETShippers table, where the three text boxes
' show one row's ID, company name and phone. Each request builds a fresh adapter and DataSet in
' Page_Load and refills the table before any button handler runs. Only the current row index
' survives between requests, in Session("MyRowID"), which the navigation handlers move and
' MoveToRow reads. The insert, delete and validator-aware insert handlers write through the
' adapter, then reposition the index and redisplay.
Imports System.Web.UI

Public Class WebForm1
    Inherits System.Web.UI.Page


    Dim cnn1 As New SqlClient.SqlConnection()
    Dim cmd1 As New SqlClient.SqlCommand
    ''' <summary>
    ''' A page instance lasts one request, so these hold data only until the response is sent; the
    ''' row position lives in Session instead.
    ''' </summary>
    Dim dap1 As New SqlClient.SqlDataAdapter
    Dim das1 As New DataSet

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents cmdDelete As System.Web.UI.WebControls.Button
    Protected WithEvents cmdInsert As System.Web.UI.WebControls.Button
    Protected WithEvents cmdClear As System.Web.UI.WebControls.Button
    Protected WithEvents cmdLast As System.Web.UI.WebControls.Button
    Protected WithEvents cmdInsertAnyway As System.Web.UI.WebControls.Button
    Protected WithEvents cmdPrevious As System.Web.UI.WebControls.Button
    Protected WithEvents cmdFirst As System.Web.UI.WebControls.Button
    Protected WithEvents cmdNext As System.Web.UI.WebControls.Button
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents TextBox3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents RegularExpressionValidator1 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cnn1.ConnectionString = "Data Source=(local);Initial Catalog=northwind;Integrated " & _
            "Security=SSPI"
        ' The adapter is rebuilt on every request, so its insert and delete commands must be
        ' configured here before any click handler calls Update.
        dap1 = New SqlClient.SqlDataAdapter("SELECT * FROM ASPNETShippers", cnn1)

        dap1.InsertCommand = New SqlClient.SqlCommand( _
        "updInsertANewASPNETShipper", cnn1)

        dap1.InsertCommand.CommandType = CommandType.StoredProcedure

        dap1.InsertCommand.Parameters.Add("@CompanyName", SqlDbType.NVarChar, _
        40, "CompanyName")

        dap1.InsertCommand.Parameters.Add("@Phone", SqlDbType.NVarChar, 24, _
        "Phone")
        Dim parmID As SqlClient.SqlParameter
        ' Output parameter mapped to ShipperID: after Update runs the stored procedure, the
        ' returned identity is written back into the inserted row's ShipperID.
        parmID = dap1.InsertCommand.Parameters.Add("@Identity", _
        SqlDbType.Int, 0, "ShipperID")
        parmID.Direction = ParameterDirection.Output

        dap1.DeleteCommand = New SqlClient.SqlCommand( _
        "DELETE FROM ASPNETShippers WHERE ShipperID = @ShipperID", _
        cnn1)

        Dim myParam As SqlClient.SqlParameter
        myParam = dap1.DeleteCommand.Parameters.Add("@ShipperID", _
         SqlDbType.Int)
        myParam.SourceColumn = "ShipperID"
        ' Binds the key as originally read, so the DELETE matches the database row even if the
        ' in-memory value had changed.
        myParam.SourceVersion = DataRowVersion.Original

        das1 = New DataSet()
        dap1.Fill(das1, "ASPNETShippers")
        ' Only the first visit resets to row 0; on postbacks the stored index is kept and the
        ' click handlers, which run after Load, move it.
        If Not IsPostBack Then
            Session("MyRowID") = 0
            MoveToRow()
        End If
    End Sub

    ''' <summary>
    ''' Reads columns by position, so the SELECT * column order decides which field goes into which
    ''' text box. Expects the session index to fall within the table; an empty table clears the boxes.
    ''' </summary>
    Sub MoveToRow()
        Dim dRow As DataRow
        Dim MyData As String
        If das1.Tables("ASPNETShippers").Rows.Count = 0 Then
            cmdClear_Click(Me, EventArgs.Empty)
            Exit Sub
        End If
        dRow = das1.Tables("ASPNETShippers").Rows(Session("MyRowID"))
        MyData = dRow.Item(0)
        TextBox1.Text = MyData
        dRow = das1.Tables("ASPNETShippers").Rows(Session("MyRowID"))
        MyData = dRow.Item(1)
        TextBox2.Text = MyData
        dRow = das1.Tables("ASPNETShippers").Rows(Session("MyRowID"))
        MyData = dRow.Item(2)
        TextBox3.Text = MyData
    End Sub

    Private Sub cmdFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFirst.Click
        Session("MyRowID") = 0
        MoveToRow()
    End Sub

    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        ' Stops at the first row: an index of 0 stays 0 and the same row is redisplayed.
        If Session("MyRowID") > 0 Then
            Session("MyRowID") = Session("MyRowID") - 1
        End If
        MoveToRow()
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ' With 3 rows the highest index is 2, so pressing Next at index 2 leaves it at 2.
        If Session("MyRowID") < das1.Tables("ASPNETShippers").Rows.Count - 1 Then
            Session("MyRowID") = Session("MyRowID") + 1
        End If
        MoveToRow()
    End Sub

    Private Sub cmdLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLast.Click
        ' On an empty table this stores -1, but MoveToRow checks the row count first and only
        ' clears the boxes.
        Session("MyRowID") = das1.Tables("ASPNETShippers").Rows. _
        Count - 1
        MoveToRow()
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
    End Sub

    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
        Dim nRow As DataRow
        ' The row is added before checking validity; if validation fails it stays only in this
        ' request's DataSet and disappears when the next request refills the table.
        nRow = das1.Tables("ASPNETShippers").NewRow
        nRow("CompanyName") = TextBox2.Text
        nRow("Phone") = TextBox3.Text
        das1.Tables("ASPNETShippers").Rows.Add(nRow)
        If IsValid Then
            dap1.Update(das1, "ASPNETShippers")
            ' The new row was appended last, so Count - 1 points at it, and TextBox1 then shows
            ' the ShipperID returned by the stored procedure.
            Session("MyRowID") = das1.Tables("ASPNETShippers").Rows.Count - 1
            MoveToRow()
        End If
    End Sub

    Private Sub cmdInsertAnyway_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsertAnyway.Click
        Dim nRow As DataRow
        nRow = das1.Tables("ASPNETShippers").NewRow
        nRow("CompanyName") = TextBox2.Text
        nRow("Phone") = TextBox3.Text
        das1.Tables("ASPNETShippers").Rows.Add(nRow)
        ' The collection holds the page's validators in order, and the check below reads the first
        ' three by position.
        Dim validators As ValidatorCollection = Me.Page.Validators
        If IsValid Then
            dap1.Update(das1, "ASPNETShippers")
            Session("MyRowID") = das1.Tables("ASPNETShippers").Rows.Count - 1
            MoveToRow()
        Else
            ' Not binds tighter than And, so this is (Not v0) And v1 And v2: the insert goes ahead
            ' only when the first validator fails and the second and third pass; any other failure
            ' skips the insert.
            If Not validators.Item(0).IsValid And validators.Item(1).IsValid And _
                validators.Item(2).IsValid Then
                dap1.Update(das1, "ASPNETShippers")
                Session("MyRowID") = das1.Tables("ASPNETShippers").Rows.Count - 1
                MoveToRow()
            End If

        End If
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim MyDataView As DataView
        Dim position As Integer
        Dim id As Integer
        MyDataView = New DataView(das1.Tables("ASPNETShippers"))
        MyDataView.Sort = "ShipperID"
        ' Find searches the sort key, so the view must be sorted on ShipperID first. It returns
        ' the position within the sorted view, so the row is taken from the view; a key box that
        ' holds no shipper's ID deletes nothing.
        position = If(Integer.TryParse(TextBox1.Text, id), MyDataView.Find(id), -1)
        If position < 0 Then Exit Sub
        MyDataView(position).Row.Delete()
        ' Sends the pending deletion to the database through the DeleteCommand set up in
        ' Page_Load.
        dap1.Update(das1, "ASPNETShippers")

        ' Returns to the first row, since the deleted row's index may no longer exist; if the
        ' table is now empty, MoveToRow clears the boxes.
        Session("MyRowID") = 0

        MoveToRow()
    End Sub

End Class

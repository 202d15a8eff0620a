Imports System.IO
Imports Xunit
Imports Access = Microsoft.Office.Interop.Access
Imports Visio = Microsoft.Office.Interop.Visio

Public Class DrawingTests
    Inherits HostTest

    ''' <summary>
    ''' Graph Access draws the chosen database by drawDB's rules. It holds a system table, a hidden
    ''' query, a table with a space in its name, an INTO query, queries on other queries (the first on
    ''' the last), a form on a query whose name holds a table's, and a report on a table.
    ''' </summary>
    <Fact> Public Sub GraphAccessDrawsTheChosenDatabase()
        Dim database As String = MakeDatabase(
            "Table" & vbTab & "MSysObjects", "Table" & vbTab & "Customers", "Table" & vbTab & "Order Details", "Table" & vbTab & "Archive",
            "Query" & vbTab & "qOrders" & vbTab & "SELECT * FROM [Order Details] WHERE id IN (SELECT id FROM qCustomers);",
            "Query" & vbTab & "~sq_fHidden" & vbTab & "SELECT * FROM Customers;",
            "Query" & vbTab & "qArchive" & vbTab & "INSERT INTO Archive SELECT * FROM qOrders;",
            "Query" & vbTab & "qCustomers" & vbTab & "SELECT * FROM Customers;",
            "Form" & vbTab & "fCustomers" & vbTab & "qCustomers", "Report" & vbTab & "rDetails" & vbTab & "Order Details")

        Dim page As String() = RunVisio(New Visio.Application, Nothing, "click Graph Access" & vbLf & "page", Choose(database)).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)

        Assert.Equal({"Drawing2, Page-1: 15 shapes",
                      "shape Table_Customers ""Table: Customers"" at (1, 8)",
                      "shape Table_Order Details ""Table: Order Details"" at (1, 7)",
                      "shape Table_Archive ""Table: Archive"" at (1, 6)",
                      "shape Query_qOrders ""Query: qOrders"" at (3, 8)",
                      "connector Dynamic connector.5: Table_Order Details -> Query_qOrders",
                      "shape Query_qArchive ""Query: qArchive"" at (3, 7)",
                      "connector Dynamic connector.7: Query_qArchive -> Table_Archive",
                      "shape Query_qCustomers ""Query: qCustomers"" at (3, 6)",
                      "connector Dynamic connector.9: Table_Customers -> Query_qCustomers",
                      "connector Dynamic connector.10: Query_qCustomers -> Query_qOrders",
                      "connector Dynamic connector.11: Query_qOrders -> Query_qArchive",
                      "shape Form_fCustomers ""Form: fCustomers"" at (5, 7.5)",
                      "connector Dynamic connector.13: Query_qCustomers -> Form_fCustomers",
                      "shape Report_rDetails ""Report: rDetails"" at (7, 7.5)",
                      "connector Dynamic connector.15: Table_Order Details -> Report_rDetails"}, page)
        Assert.Null(RunningAccess())
    End Sub

    ''' <summary>Started beside a running Access, BelbeLio draws its database and leaves that Access open.</summary>
    <Fact> Public Sub DrawsTheRunningAccessDatabaseAtStart()
        Dim database As String = MakeDatabase(SmallDatabase)

        Dim output As String = RunVisio(New Visio.Application, database, "")

        Assert.Contains("Drawing1, Page-1: 7 shapes", output)
        Assert.Contains("connector Dynamic connector.3: Table_Customers -> Query_qCustomers", output)
        Assert.Contains("connector Dynamic connector.7: Table_Customers -> Report_rCustomers", output)
        Assert.DoesNotContain("Access:", output)
        Assert.Equal(Path.GetFileName(database), RunningAccess().CurrentProject.Name)
    End Sub

    ''' <summary>With no Access running, nothing is drawn and no error is shown.</summary>
    <Fact> Public Sub DrawsNothingWithoutARunningAccess()
        Assert.Equal("Drawing1, Page-1: 0 shapes", RunVisio(New Visio.Application, Nothing, "page").Trim())
    End Sub

    ''' <summary>A drawing run logs its trace and debug lines, and every dump runs to its end.</summary>
    <Fact> Public Sub LogsTheDrawingAndItsDumps()
        Dim log As New StringWriter
        Dim listener As New TextWriterTraceListener(log)
        Trace.Listeners.Add(listener)
        Try
            RunVisio(New Visio.Application, MakeDatabase(SmallDatabase), "")
            Dim addIn As New BelbeLio.Connect
            addIn.WriteApplication(New Access.Application, 0)
        Finally
            Trace.Listeners.Remove(listener)
        End Try

        Dim text As String = log.ToString()
        Assert.Contains("TRCE: [drawDB] Enter drawDB", text)
        Assert.Contains("<!----------------- WriteQuery qCustomers", text)
        Assert.Contains("Zoom Behavior", text)
        Assert.Contains("Visible                      False", text)
        Assert.DoesNotContain("Unhandled exception", text)
    End Sub
End Class

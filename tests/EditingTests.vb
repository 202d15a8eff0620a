Imports System.IO
Imports Xunit
Imports Visio = Microsoft.Office.Interop.Visio

''' <summary>Editing Access from a drawing of SmallDatabase made beside a running Access.</summary>
Public Class EditingTests
    Inherits HostTest

    Private ReadOnly database As String = MakeDatabase(SmallDatabase)
    Private Const AllFour As String = "select Table_Customers Query_qCustomers Form_fCustomers Report_rCustomers"

    ''' <summary>Design View opens each selected object in design view; a connector is no Access object.</summary>
    <Fact> Public Sub DesignViewOpensTheSelectedObjects()
        Dim output As String = RunVisio(New Visio.Application, database,
            AllFour & vbLf & "click Access–Design View" & vbLf & "select Dynamic connector.3" & vbLf & "click Access–Design View", Press("OK"))

        Assert.Contains("Access: Table Customers opened in acViewDesign" & vbLf & "Access: Query qCustomers opened in acViewDesign" & vbLf &
                        "Access: Form fCustomers opened in acDesign" & vbLf & "Access: Report rCustomers opened in acViewDesign", output)
        Assert.Contains("Please Select A Valid Object2", Dialogs.Shown(1))
    End Sub

    ''' <summary>Open Object opens each selected object in normal view, a report in preview.</summary>
    <Fact> Public Sub OpenObjectOpensTheSelectedObjects()
        Dim output As String = RunVisio(New Visio.Application, database, AllFour & vbLf & "click Access–Open Object")

        Assert.Contains("Access: Table Customers opened in acViewNormal" & vbLf & "Access: Query qCustomers opened in acViewNormal" & vbLf &
                        "Access: Form fCustomers opened in acNormal" & vbLf & "Access: Report rCustomers opened in acViewPreview", output)
    End Sub

    ''' <summary>A dropped master opens a new object of its kind on the database.</summary>
    <Fact> Public Sub DroppedMasterOpensANewObject()
        Dim output As String = RunVisio(New Visio.Application, database, "drop Table 2 2" & vbLf & "drop Report 2 1")

        Assert.Contains("Access: new Table window on " & Path.GetFileName(database) & vbLf &
                        "Access: new Report window on " & Path.GetFileName(database), output)
    End Sub

    ''' <summary>With no database known, the drop asks for one; cancelling removes the dropped shape.</summary>
    <Fact> Public Sub CancelledDropRemovesTheShape()
        Dim output As String = RunVisio(New Visio.Application, Nothing, "drop Query 2 2" & vbLf & "page", Press("Cancel"))

        Assert.Equal("Drawing1, Page-1: 0 shapes", output.Trim())
    End Sub

    ''' <summary>Yes deletes the object from the database and the shape goes; No keeps both.</summary>
    <Fact> Public Sub DeletedShapeDeletesItsObjectOnYes()
        Dim output As String = RunVisio(New Visio.Application, database,
            "select Table_Customers" & vbLf & "delete" & vbLf & "select Query_qCustomers" & vbLf & "delete" & vbLf & "page", Press("Yes"), Press("No"))

        Assert.Contains("Are you sure you want to delete this item?", Dialogs.Shown(1))
        Assert.Contains("Access: Table Customers deleted", output)
        Dim lastPage As String = output.Substring(output.LastIndexOf("Drawing1"))
        Assert.DoesNotContain("shape Table_Customers", lastPage)
        Assert.Contains("shape Query_qCustomers", lastPage)
        Assert.Equal(SmallDatabase.Skip(1), File.ReadAllLines(database))
    End Sub

    ''' <summary>Closing a drawing forgets the database, so a delete asks for it again; no file cancels the delete.</summary>
    <Fact> Public Sub ClosedDrawingForgetsTheDatabase()
        Dim output As String = RunVisio(New Visio.Application, database,
            "click Graph Access" & vbLf & "close" & vbLf & "select Table_Customers" & vbLf & "delete" & vbLf & "page", Choose(database), Press("Cancel"))

        Assert.Equal(Dialogs.Shown(1).Split("|"c)(0), Dialogs.Shown(2).Split("|"c)(0))
        Assert.Contains("Drawing1, Page-1: 7 shapes" & vbLf & "shape Table_Customers", output.Substring(output.LastIndexOf("Drawing")))
        Assert.Equal(SmallDatabase, File.ReadAllLines(database))
    End Sub
End Class

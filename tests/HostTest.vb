Imports System.IO
Imports Microsoft.Win32
Imports Access = Microsoft.Office.Interop.Access
Imports Visio = Microsoft.Office.Interop.Visio

''' <summary>
''' Each test starts as a fresh install (no BelbeLio registry key, no Access running) and runs the
''' stand-in hosts as their launchers do, with standard input and output of its own.
''' </summary>
Public MustInherit Class HostTest
    Implements IDisposable

    ''' <summary>The small database of the editing tests: a table, a query on it, a form on the query, a report on the table.</summary>
    Protected Shared ReadOnly SmallDatabase() As String =
        {"Table" & vbTab & "Customers", "Query" & vbTab & "qCustomers" & vbTab & "SELECT * FROM Customers;",
         "Form" & vbTab & "fCustomers" & vbTab & "qCustomers", "Report" & vbTab & "rCustomers" & vbTab & "Customers"}

    Public Sub New()
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\BelbeLio", False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable(OfficeHost.DatabaseVariable, Nothing)
        Dim running As Access.Application = RunningAccess()
        If running IsNot Nothing Then running.Quit()
    End Sub

    Protected Shared Function RunningAccess() As Access.Application
        Return CType(RunningObjects.Find("Access.Application"), Access.Application)
    End Function

    ''' <summary>Writes a database file of these lines, fields split by tabs.</summary>
    Protected Shared Function MakeDatabase(ByVal ParamArray lines() As String) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), "db" & Guid.NewGuid().ToString("N") & ".mdb")
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    ''' <summary>Runs the host on the commands, answering its dialogs in turn; returns what it printed.</summary>
    Protected Shared Function RunHost(ByVal host As Action, ByVal commands As String, ByVal ParamArray answers() As Action(Of Windows.Forms.Form)) As String
        Dim standardOut As TextWriter = Console.Out
        Dim output As New StringWriter
        Console.SetIn(New StringReader(commands))
        Console.SetOut(output)
        Try
            Dialogs.Answer(host, answers)
        Finally
            Console.SetOut(standardOut)
        End Try
        Return output.ToString()
    End Function

    ''' <summary>Visio with BelbeLio, past the trial dialog of a fresh install, beside an Access running on database (if not Nothing).</summary>
    Protected Shared Function RunVisio(ByVal app As Visio.Application, ByVal database As String, ByVal commands As String,
                                       ByVal ParamArray answers() As Action(Of Windows.Forms.Form)) As String
        Environment.SetEnvironmentVariable(OfficeHost.DatabaseVariable, database)
        Return RunHost(Sub() OfficeHost.RunVisio(app), commands, {Press("OK")}.Concat(answers).ToArray())
    End Function

    Protected Shared Function Captions(ByVal controls As Microsoft.Office.Core.CommandBarControls) As String()
        Return controls.Cast(Of Microsoft.Office.Core.CommandBarControl)().Select(Function(c) c.Caption).ToArray()
    End Function
End Class

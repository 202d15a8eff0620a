Imports System.IO
Imports Xunit

''' <summary>
''' Tests of the add-in loaded by the Access host, run through HostTest.RunHost with its own
''' standard input and output.
''' </summary>
Public Class AccessButtonsTests
    Inherits HostTest

    ''' <summary>Loaded by Access, the add-in puts its popup with two buttons on "Menu Bar".</summary>
    <Fact> Public Sub LoadsItsMenuOnTheMenuBar()
        ' The command text is empty, so the host only loads the add-in. No answers are given, so
        ' Dialogs.Answer throws if any dialog opens.
        RunHost(Sub() OfficeHost.Main({"access", MakeDatabase(SmallDatabase)}), "")

        ' Cast throws if any control on "Menu Bar" is not a popup, and Single throws unless there
        ' is exactly one. Access is still running here, and HostTest.Dispose quits it later.
        Dim menu As Microsoft.Office.Core.CommandBarPopup = RunningAccess().CommandBars("Menu Bar").Controls.Cast(Of Microsoft.Office.Core.CommandBarPopup)().Single()
        Assert.Equal("&BelbeLio", menu.Caption)
        Assert.Equal({"Open Database in Visio", "ProductSite.example"}, Captions(menu.Controls))
    End Sub

    ''' <summary>Each button starts its program, here a script first on PATH that records its call.</summary>
    <Fact> Public Sub ButtonsStartVisioAndTheProductSite()
        ' A new GUID-named temp folder keeps one run's .ran files apart from another's.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        For Each program As String In {"visio.exe", "iexplore.exe"}
            ' Each script writes its own path and arguments ("$0 $*") and a newline into
            ' <program>.ran. WaitForFile treats that newline as the sign that the write is done.
            File.WriteAllText(Path.Combine(folder, program), "#!/bin/sh" & vbLf & "echo ""$0 $*"" > """ & folder & "/" & program & ".ran""" & vbLf)
            Process.Start("chmod", "+x " & Path.Combine(folder, program)).WaitForExit()
        Next
        Dim path_ As String = Environment.GetEnvironmentVariable("PATH")
        ' Putting the folder first means these scripts are found before any program of the same
        ' name. Finally restores PATH even if the host throws.
        Environment.SetEnvironmentVariable("PATH", folder & ":" & path_)
        Try
            RunHost(Sub() OfficeHost.Main({"access", MakeDatabase(SmallDatabase)}), "click Open Database in Visio" & vbLf & "click ProductSite.example")
        Finally
            Environment.SetEnvironmentVariable("PATH", path_)
        End Try

        Assert.Equal(folder & "/visio.exe", WaitForFile(Path.Combine(folder, "visio.exe.ran")))
        Assert.Equal(folder & "/iexplore.exe http://www.productsite.example/", WaitForFile(Path.Combine(folder, "iexplore.exe.ran")))
    End Sub

    ''' <summary>
    ''' Polls up to 100 times at 100 ms apart, about 10 seconds, because the scripts run apart from
    ''' the test. A file without its final newline counts as unfinished. On timeout it returns
    ''' Nothing, so the caller's Assert fails.
    ''' </summary>
    Private Shared Function WaitForFile(ByVal file As String) As String
        For tries As Integer = 1 To 100
            If IO.File.Exists(file) AndAlso IO.File.ReadAllText(file).EndsWith(vbLf) Then Return IO.File.ReadAllText(file).TrimEnd()
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function
End Class

' Stand-in for the host programs Visio and Access, which can't be had here. Each loads its add-in
' by ProgId through CreateObject and calls it as Office does, then takes typed commands, one a
' line, until the end of its input:
'   both:        click CAPTION
'   Visio also:  drop MASTER X Y | select SHAPE... | delete | close | page
' "OfficeHost access DATABASE" opens the database, registers its Access as running and hands the
' database to the programs it starts in ACCESS_DATABASE; while a program that a click started runs,
' it waits. "OfficeHost visio", finding the database, starts an Access on it, registers it as
' running and shows the drawing it opens with.
Imports System.Globalization
Imports Extensibility
Imports Microsoft.Office.Core
Imports Access = Microsoft.Office.Interop.Access
Imports Visio = Microsoft.Office.Interop.Visio

Public Module OfficeHost
    Public Const DatabaseVariable As String = "ACCESS_DATABASE"

    Public Function Main(ByVal args() As String) As Integer
        If args.Length = 1 AndAlso args(0) = "visio" Then
            RunVisio(New Visio.Application)
        ElseIf args.Length = 2 AndAlso args(0) = "access" Then
            Dim accessApp As Access.Application = StartAccess(args(1))
            Environment.SetEnvironmentVariable(DatabaseVariable, accessApp.CurrentProject.FullName)
            Run(accessApp, accessApp.CommandBars, "AccessButtons.Connect", Function(verb, rest) False)
        Else
            Console.Error.WriteLine("usage: OfficeHost visio | OfficeHost access DATABASE")
            Return 2
        End If
        Return 0
    End Function

    Public Sub RunVisio(ByVal app As Visio.Application)
        Dim database As String = Environment.GetEnvironmentVariable(DatabaseVariable)
        If Not String.IsNullOrEmpty(database) Then StartAccess(database)
        Run(app, app.CommandBars, "BelbeLio.Connect", Function(verb, rest) VisioCommand(app, verb, rest),
            Sub() If Not String.IsNullOrEmpty(database) Then PrintPage(app))
    End Sub

    ''' <summary>An Access on the database, registered as running.</summary>
    Private Function StartAccess(ByVal database As String) As Access.Application
        Dim accessApp As New Access.Application
        accessApp.OpenCurrentDatabase(database)
        RunningObjects.Register("Access.Application", accessApp)
        Return accessApp
    End Function

    ''' <summary>
    ''' Loads the add-in, runs the commands of standard input (those other than click through
    ''' command, which answers False for one it doesn't know), then unloads the add-in.
    ''' </summary>
    Public Sub Run(ByVal application As Object, ByVal bars As CommandBars, ByVal progId As String,
                   ByVal command As Func(Of String, String, Boolean), Optional ByVal started As Action = Nothing)
        Dim addIn As IDTExtensibility2 = CType(CreateObject(progId), IDTExtensibility2)
        Dim custom As Array = New Object() {}
        addIn.OnConnection(application, ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        addIn.OnStartupComplete(custom)
        If started IsNot Nothing Then started()
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            Dim verb As String = line.Trim().Split(" "c)(0)
            Dim rest As String = line.Trim().Substring(verb.Length).Trim()
            Try
                If verb = "click" Then
                    Click(bars, rest)
                    WaitForStartedPrograms()
                ElseIf verb <> "" AndAlso Not command(verb, rest) Then
                    Console.WriteLine("unknown command: " & line)
                End If
            Catch ex As Exception
                Console.WriteLine("error: " & ex.Message)
            End Try
            line = Console.ReadLine()
        End While
        addIn.OnBeginShutdown(custom)
        addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub

    ''' <summary>Clicks the button of that caption on any bar, in popups too.</summary>
    Public Sub Click(ByVal bars As CommandBars, ByVal caption As String)
        Dim button As CommandBarButton = Nothing
        For Each bar As CommandBar In bars
            button = If(button, FindButton(bar.Controls, caption))
        Next
        If button Is Nothing Then Throw New ArgumentException("no button " & caption)
        button.Execute()
    End Sub

    Private Function FindButton(ByVal controls As CommandBarControls, ByVal caption As String) As CommandBarButton
        For Each control As CommandBarControl In controls
            If TypeOf control Is CommandBarPopup Then
                Dim found As CommandBarButton = FindButton(CType(control, CommandBarPopup).Controls, caption)
                If found IsNot Nothing Then Return found
            ElseIf control.Caption = caption Then
                Return CType(control, CommandBarButton)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Waits while a program that a click started runs, as Visio started from Access, so that it reads the input meanwhile.</summary>
    Private Sub WaitForStartedPrograms()
        Dim self As String = Process.GetCurrentProcess().Id.ToString()
        While IO.Directory.GetDirectories("/proc").Any(Function(folder) IsRunningChild(folder, self))
            Threading.Thread.Sleep(200)
        End While
    End Sub

    ''' <summary>True when the /proc folder is of a running process whose parent is self.</summary>
    Private Function IsRunningChild(ByVal folder As String, ByVal self As String) As Boolean
        Try
            Dim state() As String = IO.File.ReadAllText(folder & "/stat").Split(")"c).Last().Trim().Split(" "c)
            Return state(1) = self AndAlso state(0) <> "Z"
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function VisioCommand(ByVal app As Visio.Application, ByVal verb As String, ByVal rest As String) As Boolean
        Select Case verb
            Case "drop"
                Dim words() As String = rest.Split(" "c)
                Dim masterName As String = String.Join(" ", words, 0, words.Length - 2)
                Dim master As Visio.Master = Nothing
                For Each doc As Visio.Document In app.Documents
                    For Each candidate As Visio.Master In doc.Masters
                        If candidate.Name = masterName Then master = candidate
                    Next
                Next
                If master Is Nothing Then Throw New ArgumentException("no master " & masterName)
                DrawingPage(app).Drop(master, Double.Parse(words(words.Length - 2), CultureInfo.InvariantCulture),
                                      Double.Parse(words(words.Length - 1), CultureInfo.InvariantCulture))
            Case "select"
                app.ActiveWindow.Selection = New Visio.Selection(FindShapes(DrawingPage(app), rest.Split(" "c)))
            Case "delete"
                app.ActiveWindow.Selection.Delete()
            Case "close"
                DrawingPage(app).Document.Close()
            Case "page"
                PrintPage(app)
            Case Else
                Return False
        End Select
        Return True
    End Function

    Private Function DrawingPage(ByVal app As Visio.Application) As Visio.Page
        If app.ActivePage Is Nothing Then Throw New InvalidOperationException("no drawing is open")
        Return app.ActivePage
    End Function

    ''' <summary>The shapes named by the words; a name may hold spaces, and the longest name that fits is taken.</summary>
    Private Function FindShapes(ByVal page As Visio.Page, ByVal words() As String) As Visio.Shape()
        Dim found As New List(Of Visio.Shape)
        Dim first As Integer = 0
        While first < words.Length
            Dim last As Integer = words.Length - 1
            While last >= first AndAlso Not HasShape(page, String.Join(" ", words, first, last - first + 1))
                last -= 1
            End While
            If last < first Then Throw New ArgumentException("no shape " & words(first))
            found.Add(page.Shapes(String.Join(" ", words, first, last - first + 1)))
            first = last + 1
        End While
        Return found.ToArray()
    End Function

    Private Function HasShape(ByVal page As Visio.Page, ByVal name As String) As Boolean
        For Each shape As Visio.Shape In page.Shapes
            If shape.Name = name Then Return True
        Next
        Return False
    End Function

    ''' <summary>Prints each shape with its name, text and position, and each connector with the shapes its ends are glued to.</summary>
    Public Sub PrintPage(ByVal app As Visio.Application)
        If app.ActivePage Is Nothing Then
            Console.WriteLine("no drawing is open")
            Return
        End If
        Console.WriteLine("{0}, {1}: {2} shapes", app.ActivePage.Document.Name, app.ActivePage.Name, app.ActivePage.Shapes.Count)
        For Each shape As Visio.Shape In app.ActivePage.Shapes
            Dim head As Visio.Shape = shape.Cells("BeginX").GluedTo
            Dim tail As Visio.Shape = shape.Cells("EndX").GluedTo
            If head IsNot Nothing OrElse tail IsNot Nothing Then
                Console.WriteLine("connector {0}: {1} -> {2}", shape.Name, If(head?.Name, "?"), If(tail?.Name, "?"))
            Else
                Console.WriteLine(String.Format(CultureInfo.InvariantCulture, "shape {0} ""{1}"" at ({2}, {3})", shape.Name, shape.Text,
                                                shape.Cells("PinX").ResultIU, shape.Cells("PinY").ResultIU))
            End If
        Next
    End Sub
End Module

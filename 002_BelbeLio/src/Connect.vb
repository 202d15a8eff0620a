Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports Visio = Microsoft.Office.Interop.Visio
Imports Office = Microsoft.Office.Core
Imports Access = Microsoft.Office.Interop.Access

''' <summary>
''' The GUID and ProgId are how COM registration finds and creates this add-in. Changing either one
''' breaks an existing registration.
''' </summary>
<GuidAttribute("21db1920-8ffb-4858-acbc-45e8eedcb39f"), ProgId("BelbeLio.Connect")> Public Class Connect
    Implements IDTExtensibility2

    ''' <summary>
    ''' Assigning this WithEvents field in OnConnection is what connects the BeforeDocumentClose,
    ''' ShapeAdded and QueryCancelSelectionDelete handlers below. None of them fire before that.
    ''' </summary>
    Public WithEvents vsoApplication As Visio.Application

    Dim addInInstance As Object
    '
    '-----------------------------------------------------------------------------------------
    ' the following variables are needed for the ShapeAdded trapping code
    Public db_filename As String
    ''' <summary>
    ''' Set True only around Shape.Delete calls made by this class. QueryCancelSelectionDelete then
    ''' lets those deletions through without prompting and without touching the Access database.
    ''' </summary>
    Private canDelete As Boolean
    ''' <summary>
    ''' Set True while drawDB drops its own shapes, so ShapeAdded ignores them. When it is False, a
    ''' dropped shape came from the user and may open a new Access object.
    ''' </summary>
    Public canAdd As Boolean
    '
    '-----------------------------------------------------------------------------------------
    ' adding commands and menus as menu items
    Public WithEvents designViewButton As Office.CommandBarButton
    ''' <summary>
    ''' The button fields must stay assigned for their WithEvents Click handlers to fire. addMenus
    ''' assigns all three.
    ''' </summary>
    Public WithEvents openObjectButton As Office.CommandBarButton
    Public WithEvents graphAccessButton As Office.CommandBarButton

    ''' <summary>
    ''' Visio application used by OpenDB and drawDB. drawDB reads its ActivePage, which belongs to
    ''' the drawing OpenDB adds.
    ''' </summary>
    Private VisApp2 As Visio.Application
    ' Define database variables.
    Dim db As DAO.Database
    ''' <summary>
    ''' Access instance used to read form and report record sources in drawDB, and to open objects
    ''' from the menu commands. It is Nothing after drawDB, or a failed OpenDB, quits an instance
    ''' that OpenDB started itself.
    ''' </summary>
    Dim dbObj As Access.Application
    ''' <summary>
    ''' True when OpenDB started its own Access instance, so drawDB quits it afterwards. False when
    ''' OpenDB attached to an Access instance that was already running; drawDB then leaves that
    ''' instance open.
    ''' </summary>
    Dim bCloseAccess As Boolean = True

    Public Sub New()
        MyBase.New()
        ' Event gets raised when an instance of the component is created.
        Logger.Reset()

        '	these settings can be changed during runtime if necessary
        Logger.TraceEnable = True
        Logger.DebugEnable = True


        Logger.Trace("New")
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
        ' Event gets raised when another add-in is loaded or unloaded.
    End Sub

    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        ' Event gets raised when the application begins to shut down.
        Logger.Trace("Extensibility")

    End Sub
    ''' <summary>
    ''' Creates HKLM\SOFTWARE\BelbeLio with today's date as TrialDate and empty UserName and
    ''' KeyCode, but only when the key does not exist yet. An existing key is left as it is, so the
    ''' trial start stays fixed at the first load.
    ''' </summary>
    Private Sub PopulateRegistry()
        Logger.Trace("Enter PopulateRegistry")

        Try


            ' Dimension variables.
            Dim regKey As RegistryKey
            Dim regKeyNew As RegistryKey


            regKey = Registry.LocalMachine

            regKey = regKey.OpenSubKey("SOFTWARE\BelbeLio")

            ' OpenSubKey returns Nothing instead of throwing when the key is absent.
            If regKey Is Nothing Then
                ' This hasn't been created yet, 
                'so create the subkey
                regKeyNew = Registry.LocalMachine
                regKeyNew = regKeyNew.CreateSubKey("SOFTWARE\BelbeLio")
                ' ToShortDateString uses the current culture, and trialCheck and dateCheck parse
                ' this value back with CDate. Writing and reading must therefore run under the
                ' same date format.
                regKeyNew.SetValue("TrialDate", Now.Date.ToShortDateString())
                regKeyNew.SetValue("UserName", "")
                regKeyNew.SetValue("KeyCode", "")
                regKeyNew.Close()

            Else
                'This key already exists so
                'let us close it for housekeeping
                regKey.Close()

            End If
        Catch ex As Exception
            ' Any failure here, such as having no write access to HKLM, is reported and not
            ' rethrown, so OnConnection carries on.
            Logger.ErrorMsg("PopulateRegistry:  ", ex.Message)
            MsgBox("PopulateRegistry:  " & ex.ToString)
        End Try

        Logger.Trace("Exit  PopulateRegistry")

    End Sub
    ''' <summary>
    ''' Stores a user name and key in the registry key that registerCheck reads. Nothing here checks
    ''' the pair; registerCheck and keyCheck decide whether it is accepted.
    ''' </summary>
    Public Sub RegisterUser(ByVal userName As String, ByVal keyCode As String)

        Logger.Trace("Enter RegisterUser")

        Dim regKey As RegistryKey
        regKey = Registry.LocalMachine
        ' The second argument opens the key writable. SetValue throws on a key opened read-only.
        regKey = regKey.OpenSubKey("SOFTWARE\BelbeLio", True)

        If regKey Is Nothing Then
            ' This hasn't been created yet, 
            MsgBox("could not open subkey")
        Else
            MsgBox("userName= " & userName)

            regKey.SetValue("UserName", userName)
            regKey.SetValue("KeyCode", keyCode)
        End If

        Logger.Trace("Exit  RegisterUser")

    End Sub
    ' Do not rename the method, it is called by Microsoft.
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        ' Event gets raised after application initialization on startup or when a user manually starts or installs the add-in.

        Logger.Trace("Enter OnConnection")
        ' assign parameters
        vsoApplication = application
        addInInstance = addInInst

        Dim code As String

        '-----------------------------------------------------------------------------------------
        'registration and trial period code
        Dim t As String = Now
        Dim newDate As String = DateAdd(DateInterval.Day, 15, Now)
        code = codeGenerator(newDate)
        ' When the COM Add-In is loaded, Call PopulateRegistry to
        ' see if the registry settings have been created for this Add-In 
        ' (on the machine). This is Done whether this is a 
        ' first, subsequent, or any other startup of this Add-In.
        PopulateRegistry()

        Logger.Trace("Exit  OnConnection")

    End Sub

    ' Do not rename the method, it is called by Microsoft.
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        ' Event gets raised when the add-in is unloaded.
        Logger.Trace("OnDisconnection")

    End Sub

    ' Do not rename the method, it is called by Microsoft.
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
        ' Event gets raised after the application initializes and after all add-ins have been loaded (during startup).

        Logger.Trace("Enter OnStartupComplete")
        '
        '-----------------------------------------------------------------------------------------
        ' trial period code
        '
        Try
            ' There are three outcomes. A registered copy adds its menus and draws. An
            ' unregistered copy still in its trial shows TrialPeriod and then loads the same way.
            ' An unregistered copy past its trial shows TrialEnd and loads only if registerCheck
            ' passes after that dialog closes.
            If registerCheck() = False Then
                Logger.Debug("registerCheck() = False")
                If trialCheck() = False Then
                    Logger.Debug("trialCheck() = False")
                    Dim endDialog As New TrialEnd
                    endDialog.ShowDialog()
                    ' At this point the user will be allowed access or denied depending on the registration check
                    If registerCheck() = True Then
                        Logger.Debug("registerCheck() = True")
                        addMenus()
                        ' OpenDB returns 0 on success and -1 on failure, and Not works bitwise on
                        ' a Long: Not 0 is -1 (True) and Not -1 is 0 (False). drawDB therefore
                        ' runs only after a successful open.
                        If Not OpenDB() Then
                            drawDB()
                        End If
                    Else
                        Logger.Debug("registerCheck() = False")
                        ' User does not receive valid keyCode
                        ' Do nothing, the user will have no access to this add-in
                    End If
                Else
                    Dim startDialog As New TrialPeriod
                    startDialog.ShowDialog()
                    Logger.Debug("trialCheck() = False")
                    addMenus()

                    If Not OpenDB() Then
                        drawDB()
                    End If
                End If

            Else
                Logger.Debug("registerCheck() = True")
                addMenus()
                If Not OpenDB() Then
                    drawDB()
                End If

            End If
        Catch ex As Exception
            Logger.ErrorMsg("OnStartupComplete: {0}", ex.Message)
            MsgBox("OnStartupComplete:  " & ex.ToString)
        End Try

        Logger.Trace("Exit  OnStartupComplete")
    End Sub
    ''' <summary>
    ''' Runs for every document Visio closes. Clearing db_filename makes the next add or delete ask
    ''' for a database file again.
    ''' </summary>
    Private Sub vsoApplication_BeforeDocumentClose(ByVal doc As Visio.Document) Handles vsoApplication.BeforeDocumentClose
        Logger.Trace("vsoApplication_BeforeDocumentClose")
        ' reset db_filename so that prompt for file dialog to get filename for a new database for the next new document
        db_filename = ""
    End Sub
    '
    '-----------------------------------------------------------------------------------------
    '	the following determines if someone is permitted to add shapes rather than just
    '		interrogate objects in the design window
    '
    Private Sub vsoApplication_ShapeAdded(ByVal Shape As Microsoft.Office.Interop.Visio.Shape) Handles vsoApplication.ShapeAdded
        ' Event gets raised when a shape is added to the active window.

        Logger.Trace("Enter vsoApplication_ShapeAdded")
        Try
            ' Shapes dropped by drawDB arrive while canAdd is True and are skipped here. Only
            ' shapes the user drops are handled.
            If canAdd = False Then

                ' Note - relationships will not be auto-drawn when adding new table.  Relationships take place at the field level
                '	The following code just checks the name of the object being added, and then then sends a message to Access
                '	to open an appropriate window design window for the new object.  It won't work unless there is an
                '	appropriate DB to connect to.  If you are not connected to a DB, then nothing will happen.

                Dim dFile As New OpenFileDialog()
                dFile.Filter = "Access Files|*.mdb"
                Dim master As Visio.Master
                ' Master is Nothing for shapes not created from a master, and those shapes are
                ' ignored.
                master = Shape.Master
                If Not master Is Nothing Then
                    ' Master names are compared exactly. Only the stencil masters "Table",
                    ' "Query", "Report" and "Form" start a new Access object, and the four
                    ' branches differ only in the RunCommand argument.
                    If master.Name = "Table" Then
                        ' get database filename to open
                        Dim dbCanceled As Boolean
                        ' The file dialog appears only when no database is known yet. A file
                        ' chosen here stays in db_filename for later adds and deletes until the
                        ' document closes or OpenDB runs.
                        If db_filename = "" Then
                            If dFile.ShowDialog() = DialogResult.OK Then
                                db_filename = dFile.FileName
                            End If
                            ' db_filename can only still be empty here when the dialog was
                            ' cancelled.
                            If db_filename = "" Then
                                ' if use hits cancel button on file dialog, delete the element and exit this sub
                                dbCanceled = True
                                ' canDelete is raised around the delete so that
                                ' QueryCancelSelectionDelete lets this removal through, without
                                ' asking and without deleting anything in Access.
                                canDelete = True
                                Shape.Delete()
                                canDelete = False
                            End If
                        End If
                        ' if user hit cancel, otherwise continue
                        If Not dbCanceled Then
                            Dim AccessApp As Access.Application
                            ' connect to active access instance
                            AccessApp = GetObject(db_filename, "access.application")
                            ' GetObject with a file path binds to an Access instance holding that
                            ' file. Making it visible lets the user see the new-object window that
                            ' RunCommand opens next.
                            AccessApp.Visible = True
                            AccessApp.RunCommand(Access.AcCommand.acCmdNewObjectTable)
                        End If
                    ElseIf master.Name = "Query" Then
                        ' get database filename to open
                        Dim dbCanceled As Boolean
                        If db_filename = "" Then
                            If dFile.ShowDialog() = DialogResult.OK Then
                                db_filename = dFile.FileName
                            End If
                            If db_filename = "" Then
                                ' if use hits cancel button on file dialog, delete the element and exit this sub
                                dbCanceled = True
                                canDelete = True
                                Shape.Delete()
                                canDelete = False
                            End If
                        End If
                        ' if user hit cancel, otherwise continue
                        If Not dbCanceled Then
                            Dim AccessApp As Access.Application
                            ' connect to active access instance
                            AccessApp = GetObject(db_filename, "access.application")
                            AccessApp.Visible = True
                            AccessApp.RunCommand(Access.AcCommand.acCmdNewObjectQuery)
                        End If
                    ElseIf master.Name = "Report" Then
                        ' get database filename to open
                        Dim dbCanceled As Boolean
                        If db_filename = "" Then
                            If dFile.ShowDialog() = DialogResult.OK Then
                                db_filename = dFile.FileName
                            End If
                            If db_filename = "" Then
                                ' if use hits cancel button on file dialog, delete the element and exit this sub
                                dbCanceled = True
                                canDelete = True
                                Shape.Delete()
                                canDelete = False
                            End If
                        End If
                        ' if user hit cancel, otherwise continue
                        If Not dbCanceled Then
                            Dim AccessApp As Access.Application
                            ' connect to active access instance
                            AccessApp = GetObject(db_filename, "access.application")
                            AccessApp.Visible = True
                            AccessApp.RunCommand(Access.AcCommand.acCmdNewObjectReport)
                        End If
                    ElseIf master.Name = "Form" Then
                        ' get database filename to open
                        Dim dbCanceled As Boolean
                        If db_filename = "" Then
                            If dFile.ShowDialog() = DialogResult.OK Then
                                db_filename = dFile.FileName
                            End If
                            If db_filename = "" Then
                                ' if use hits cancel button on file dialog, delete the element and exit this sub
                                dbCanceled = True
                                canDelete = True
                                Shape.Delete()
                                canDelete = False
                            End If
                        End If
                        ' if user hit cancel, otherwise continue
                        If Not dbCanceled Then
                            Dim AccessApp As Access.Application
                            ' connect to active access instance
                            AccessApp = GetObject(db_filename, "access.application")
                            AccessApp.Visible = True
                            AccessApp.RunCommand(Access.AcCommand.acCmdNewObjectForm)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Logger.ErrorMsg("vsoApplication_ShapeAdded: ", ex.Message)
            MsgBox(ex.Message)
        End Try
        Logger.Trace("Exit  vsoApplication_ShapeAdded")
    End Sub
    '
    '-----------------------------------------------------------------------------------------
    '	deleting objects in the diagram also deletes them from the Access DB,
    '		and the user must confirm before deletion.
    '	therefore:
    '	true == nothing gets deleted
    '	false == deleted - and must confirm before deletion
    '	
    '-----------------------------------------------------------------------------------------
    Private Function vsoApplication_QueryCancelSelectionDelete(ByVal Selection As Microsoft.Office.Interop.Visio.Selection) As Boolean Handles vsoApplication.QueryCancelSelectionDelete
        '		Return True to indicate that the Visio application should not delete, and False to indicate that the Visio application should delete.

        Logger.Trace("Enter vsoApplication_QueryCancelSelectionDelete")

        ' Returning True cancels the Visio deletion. For shapes from the four Access masters, the
        ' matching Access object is deleted from the database once the user answers Yes. Any other
        ' selection returns False and Visio deletes it normally.
        Try
            ' When canDelete is True, ShapeAdded started this deletion itself. The function then
            ' returns its default, False, and Visio removes the shape.
            If canDelete = False Then
                ' launch dialog to get access database filename
                ' The following code set the filter for the FileName combo box to
                ' MDB files, which is the file type for access databases
                Dim dFile As New OpenFileDialog()
                dFile.Filter = "Access Files|*.mdb"
                Dim DBC As Access.Application
                ' Visio deletes the whole selection or none of it. A No cancels the deletion, but
                ' once a Yes has deleted an object, its shape must go and the selection is deleted.
                Dim deleted As Boolean
                For Each element In Selection
                    If element.Master.Name = "Table" Then
                        ' the name passed is in the form "Table_[name]"
                        Dim dbCanceled As Boolean
                        ' get database filename to open if necessary
                        If db_filename = "" Then
                            If dFile.ShowDialog() = DialogResult.OK Then
                                db_filename = dFile.FileName
                            End If
                            ' if user hits cancel, do not delete! just exit
                            If db_filename = "" Then
                                dbCanceled = True
                                ' With no database file the deletion is cancelled and the shape
                                ' stays in the diagram.
                                vsoApplication_QueryCancelSelectionDelete = True
                            End If
                        End If

                        If Not dbCanceled Then
                            DBC = GetObject(db_filename, "access.application")
                            ' Access's own confirmation for object deletions is switched on before
                            ' DeleteObject runs. The object name comes from the shape name drawDB
                            ' gave it, so "Table_Orders" becomes "Orders".
                            DBC.SetOption("Confirm Document Deletions", True)
                            ' Strip off the "Table_" prefix - the name of the object is just "name"
                            Dim newName As String = Replace(element.Name, "Table_", "")
                            ' Make sure we want to delete it before we nuke it
                            If MsgBox("Are you sure you want to delete this item?", MsgBoxStyle.YesNo, "Delete Table") = MsgBoxResult.Yes Then
                                ' Table should be deleted
                                DBC.DoCmd.DeleteObject(Access.AcObjectType.acTable, newName)
                                deleted = True
                                ' We are done with the object in Access, close it
                                DBC.CloseCurrentDatabase()
                            Else
                                ' Cancel the Delete
                                vsoApplication_QueryCancelSelectionDelete = True
                            End If
                        End If
                    ElseIf element.Master.Name = "Query" Then
                        ' the name passed is in the form "Query_[name]"
                        Dim dbCanceled As Boolean
                        ' get database filename to open if necessary
                        If db_filename = "" Then
                            If dFile.ShowDialog() = DialogResult.OK Then
                                db_filename = dFile.FileName
                            End If
                            ' if user hits cancel, do not delete! just exit
                            If db_filename = "" Then
                                dbCanceled = True
                                vsoApplication_QueryCancelSelectionDelete = True
                            End If
                        End If

                        If Not dbCanceled Then
                            DBC = GetObject(db_filename, "access.application")
                            DBC.SetOption("Confirm Document Deletions", True)
                            ' Strip off the "Query_" prefix - the actual Query.Name is just "name"
                            Dim newName As String = Replace(element.Name, "Query_", "")
                            ' Make sure we want to delete it before we nuke it
                            If MsgBox("Are you sure you want to delete this item?", MsgBoxStyle.YesNo, "Delete Table") = MsgBoxResult.Yes Then
                                ' Query should be deleted
                                DBC.DoCmd.DeleteObject(Access.AcObjectType.acQuery, newName)
                                deleted = True
                                ' We are done with the object in Access, close it
                                DBC.CloseCurrentDatabase()
                            Else
                                ' Cancel the Delete
                                vsoApplication_QueryCancelSelectionDelete = True
                            End If
                        End If
                    ElseIf element.Master.Name = "Report" Then
                        ' the name passed is in the form "Report_[name]"
                        Dim dbCanceled As Boolean
                        ' get database filename to open if necessary
                        If db_filename = "" Then
                            If dFile.ShowDialog() = DialogResult.OK Then
                                db_filename = dFile.FileName
                            End If
                            ' if user hits cancel, do not delete! just exit
                            If db_filename = "" Then
                                dbCanceled = True
                                vsoApplication_QueryCancelSelectionDelete = True
                            End If
                        End If

                        If Not dbCanceled Then
                            DBC = GetObject(db_filename, "access.application")
                            DBC.SetOption("Confirm Document Deletions", True)
                            ' Strip off the "Report_" prefix - the name of the object is just "name"
                            Dim newName As String = Replace(element.Name, "Report_", "")
                            ' Make sure we want to delete it before we nuke it
                            If MsgBox("Are you sure you want to delete this item?", MsgBoxStyle.YesNo, "Delete Table") = MsgBoxResult.Yes Then
                                ' Report should be deleted
                                DBC.DoCmd.DeleteObject(Access.AcObjectType.acReport, newName)
                                deleted = True
                                ' We are done with the object in Access, close it
                                DBC.CloseCurrentDatabase()
                            Else
                                ' Cancel the Delete
                                vsoApplication_QueryCancelSelectionDelete = True
                            End If
                        End If
                    ElseIf element.Master.Name = "Form" Then
                        ' the name passed is in the form "Form_[name]"
                        Dim dbCanceled As Boolean
                        ' get database filename to open if necessary
                        If db_filename = "" Then
                            If dFile.ShowDialog() = DialogResult.OK Then
                                db_filename = dFile.FileName
                            End If
                            ' if user hits cancel, do not delete! just exit
                            If db_filename = "" Then
                                dbCanceled = True
                                vsoApplication_QueryCancelSelectionDelete = True
                            End If
                        End If

                        If Not dbCanceled Then
                            DBC = GetObject(db_filename, "access.application")
                            DBC.SetOption("Confirm Document Deletions", True)
                            ' Strip off the "Form_" prefix - the name of the object is just "name"
                            Dim newName As String = Replace(element.Name, "Form_", "")
                            ' Make sure we want to delete it before we nuke it
                            If MsgBox("Are you sure you want to delete this item?", MsgBoxStyle.YesNo, "Delete Table") = MsgBoxResult.Yes Then
                                ' Form should be deleted
                                DBC.DoCmd.DeleteObject(Access.AcObjectType.acForm, newName)
                                deleted = True
                                ' We are done with the object in Access, close it
                                DBC.CloseCurrentDatabase()
                            Else
                                ' Cancel the Delete
                                vsoApplication_QueryCancelSelectionDelete = True
                            End If
                        End If
                    End If
                Next
                If deleted Then vsoApplication_QueryCancelSelectionDelete = False
                ' Release references
                Selection = Nothing
                DBC = Nothing
            End If
        Catch ex As Exception
            Logger.ErrorMsg("vsoApplication_QueryCancelSelectionDelete: {0}", ex.Message)
            MsgBox(ex.Message)
        End Try

        Logger.Trace("Exit  vsoApplication_QueryCancelSelectionDelete")

        ' The function name doubles as the result variable. If no branch set it, the result is
        ' False and Visio goes ahead with the deletion.
        Return vsoApplication_QueryCancelSelectionDelete
    End Function
    '
    '-----------------------------------------------------------------------------------------
    '		Open the corresponding designer for the Access object at hand
    '
    Public Sub edit_designView()


        ' Opens every selected Access shape in its Access design view. The object name is the
        ' shape name without its "<master>_" prefix, so only shapes named the way drawDB names
        ' them are found.
        Logger.Trace("Enter edit_designView")

        Try
            ' Get a pointer to the visio application
            Dim visioApp As Visio.Application
            visioApp = GetObject(Nothing, "Visio.Application")

            ' Get the selection set on the active window
            Dim visioSelected As Visio.Selection
            visioSelected = visioApp.ActiveWindow.Selection

            ' dbObj must refer to a live Access instance with the database open. That holds when
            ' OpenDB attached to an Access instance that was already running. When OpenDB started
            ' its own instance, drawDB has quit it and set dbObj to Nothing, and the calls below
            ' go to the Catch.
            Dim theAccessApp As Access.Application = dbObj

            Dim vsoShape
            Dim strShpName As String
            ' Selection items are late bound. A selected shape without a master throws on
            ' Master.Name, and that ends the whole loop through the Catch.
            For Each vsoShape In visioSelected
                ' For a shape named "Query_Sales" whose master is "Query", the object name becomes
                ' "Sales".
                Logger.Debug("edit_designView: {0} -- db_filename = '{1}'", vsoShape.Master.Name, db_filename)
                ' extract table name from shape name
                strShpName = Replace(vsoShape.Name, vsoShape.Master.Name + "_", "")
                ' this assumes that the mdb file that we want
                '  is the one that happens to be the active Access application
                If vsoShape.Master.Name = "Table" Then
                    Logger.Debug("edit_designView: whatev.OpenTable({0}, AcView.acViewDesign)", strShpName)
                    theAccessApp.DoCmd.OpenTable(strShpName, Access.AcView.acViewDesign, Access.AcOpenDataMode.acEdit)
                    vsoApplication.DoCmd(1865)
                    ' Restore acts on the Access window just opened, so it is shown at normal size
                    ' rather than minimized or maximized.
                    theAccessApp.DoCmd.Restore()
                    Logger.Debug("Table End")
                ElseIf vsoShape.Master.Name = "Query" Then
                    Logger.Debug("edit_designView: whatev.OpenQuery({0}, AcView.acViewDesign)", strShpName)
                    theAccessApp.DoCmd.OpenQuery(strShpName, Access.AcView.acViewDesign, Access.AcOpenDataMode.acEdit)
                    vsoApplication.DoCmd(1865)
                    theAccessApp.DoCmd.Restore()
                    Logger.Debug("Query End")
                ElseIf vsoShape.Master.Name = "Report" Then
                    Logger.Debug("edit_designView: whatev.OpenReport({0}, AcView.acViewDesign)", strShpName)
                    theAccessApp.DoCmd.OpenReport(strShpName, Access.AcView.acViewDesign)
                    vsoApplication.DoCmd(1865)
                    theAccessApp.DoCmd.Restore()
                    Logger.Debug("Report End")
                ElseIf vsoShape.Master.Name = "Form" Then
                    Logger.Debug("edit_designView: whatev.OpenForm({0}, AcView.acViewDesign)", strShpName)
                    theAccessApp.DoCmd.OpenForm(strShpName, Access.AcFormView.acDesign)
                    vsoApplication.DoCmd(1865)
                    theAccessApp.DoCmd.Restore()
                    Logger.Debug("Report End")
                Else
                    MsgBox("Please Select A Valid Object2")
                End If
            Next
            ' Release references
            visioSelected = Nothing
            theAccessApp = Nothing
        Catch ex As Exception
            Logger.ErrorMsg("edit_designView: {0}", ex.Message)
            MsgBox("edit_designView: " & ex.Message)
        End Try

        Logger.Trace("Exit  edit_designView")

    End Sub
    '
    '-----------------------------------------------------------------------------------------
    '		Open the corresponding 'normal'	view for the Access object at hand
    '
    Public Sub edit_openView()

        ' Works like edit_designView, but opens tables, queries and forms in normal view and
        ' reports in print preview. The same requirement on dbObj applies.
        Logger.Trace("Enter edit_openView")

        Try
            ' Get a pointer to the visio application
            Dim visioApp As Visio.Application
            visioApp = GetObject(Nothing, "Visio.Application")

            ' Get the selection set on the active window
            Dim visioSelected As Visio.Selection
            visioSelected = visioApp.ActiveWindow.Selection

            Dim theAccessApp As Access.Application = dbObj
            Dim vsoShape
            Dim strShpName As String
            For Each vsoShape In visioSelected
                Logger.Debug("edit_openView: {0} -- db_filename = '{1}'", vsoShape.Master.Name, db_filename)
                ' extract table name from shape name
                strShpName = Replace(vsoShape.Name, vsoShape.Master.Name + "_", "")
                ' this assumes that the mdb file that we want
                '  is the one that happens to be the active Access application
                If vsoShape.Master.Name = "Table" Then
                    Logger.Debug("edit_openView: whatev.OpenTable({0}, AcView.acViewNormal)", strShpName)
                    theAccessApp.DoCmd.OpenTable(strShpName, Access.AcView.acViewNormal, Access.AcOpenDataMode.acEdit)
                    vsoApplication.DoCmd(1865)
                    theAccessApp.DoCmd.Restore()
                    Logger.Debug("Table End")
                ElseIf vsoShape.Master.Name = "Query" Then
                    Logger.Debug("edit_openView: whatev.OpenQuery({0}, AcView.acViewNormal)", strShpName)
                    theAccessApp.DoCmd.OpenQuery(strShpName, Access.AcView.acViewNormal, Access.AcOpenDataMode.acEdit)
                    vsoApplication.DoCmd(1865)
                    theAccessApp.DoCmd.Restore()
                    Logger.Debug("Query End")
                ElseIf vsoShape.Master.Name = "Report" Then
                    Logger.Debug("edit_openView: whatev.OpenReport({0}, AcView.acViewPreview)", strShpName)
                    ' Preview is used because opening a report in normal view sends it straight to
                    ' the printer.
                    theAccessApp.DoCmd.OpenReport(strShpName, Access.AcView.acViewPreview)
                    vsoApplication.DoCmd(1865)
                    theAccessApp.DoCmd.Restore()
                    Logger.Debug("Report End")
                ElseIf vsoShape.Master.Name = "Form" Then
                    Logger.Debug("edit_openView: whatev.OpenForm({0}, AcView.acViewNormal)", strShpName)
                    theAccessApp.DoCmd.OpenForm(strShpName, Access.AcFormView.acNormal)
                    vsoApplication.DoCmd(1865)
                    theAccessApp.DoCmd.Restore()
                    Logger.Debug("Report End")
                Else
                    MsgBox("Please Select A Valid Object2")
                End If
            Next
            ' Release references
            visioSelected = Nothing
            theAccessApp = Nothing
        Catch ex As Exception
            Logger.ErrorMsg("edit_openView: {0}", ex.Message)
            MsgBox("edit_openView" & ex.Message)
        End Try

        Logger.Trace("Exit  edit_openView")

    End Sub
    '
    '-----------------------------------------------------------------------------------------
    '		Open the corresponding 'DB Access definition'	and get list of tables and queries.
    '		Returns 0 on success, -1 when no database could be opened
    '
    '-----------------------------------------------------------------------------------------
    Public Function OpenDB(Optional ByVal bPrompt As Boolean = False) As Long

        ' Loads the stencil, adds a new drawing, and opens the database read-only through DAO,
        ' plus an Access instance for forms and reports. Returns 0 on success, or -1 when no file
        ' name was obtained or anything threw. With bPrompt False it first attaches to a running
        ' Access and uses that instance's current database. With bPrompt True it always starts its
        ' own Access instance and asks for a file.
        Dim Rv As Long = 0
        Logger.Trace("Enter OpenDB")
        Try

            ' Cleared first so a name from an earlier call is never reused. Every path below must
            ' fill it again.
            db_filename = ""

            ' launch dialog to get access database filename
            Dim dFile As New OpenFileDialog()

            Dim ws As DAO.DBEngine = New DAO.DBEngine     ' for DBEngine object (Engine) based on the class DBEngine
            Dim strProgFiles As String
            Dim strStencil As String
            VisApp2 = GetObject(Nothing, "Visio.Application")
            Logger.Debug("OpenDB: VisApp2 Visio document()")

            Try
                '   read the ProgramFiles path to locate the stencil file

                strProgFiles = Environment.GetEnvironmentVariable("ProgramFiles")
                ' When ProgramFiles is missing, SystemDrive plus "\Program Files" is used, and a
                ' fixed path after that. For example, SystemDrive "D:" gives "D:\Program
                ' Files\Stencil2.VSS".
                If String.IsNullOrEmpty(strProgFiles) Then
                    strProgFiles = Environment.GetEnvironmentVariable("SystemDrive")
                    If String.IsNullOrEmpty(strProgFiles) Then
                        strProgFiles = "C:\Program Files"
                    Else
                        strProgFiles = strProgFiles & "\Program Files"
                    End If
                End If
                strStencil = strProgFiles & "\Stencil2.VSS"
                ' drawDB and drawArrows later look this stencil up by the name "Stencil2.VSS". A
                ' failure to open it here is only reported, and those lookups then throw.
                VisApp2.Documents.Open(strStencil)
            Catch ex As Exception
                Logger.ErrorMsg("OpenDB_1: {0}", ex.Message)
                MsgBox(ex.ToString)
            End Try

            ' The added document becomes the active one, so drawDB's ActivePage lies on this new
            ' drawing and every run draws into a fresh document.
            VisApp2.Documents.Add("")
            Logger.Debug("OpenDB: bPrompt = {0}", bPrompt)
            Logger.Debug("OpenDB: Rv      = {0}", Rv)
            'Not allowed to open multiple Access databases from Visio.
            dbObj = Nothing
            ' With bPrompt False an Access instance that is already running is preferred.
            ' GetObject without a path throws when none is running; the Catch below absorbs that
            ' and dbObj stays Nothing.
            If Not bPrompt Then
                Try
                    ' connect to active access instance
                    dbObj = GetObject(, "access.application")
                    ' An instance the user already had open must not be quit by drawDB.
                    bCloseAccess = False

                    Logger.Debug("OpenDB: GetObject(, ""access.application"") = {0}", dbObj)
                    Logger.Debug("OpenDB: bCloseAccess = {0}", bCloseAccess)
                    Try
                        ' The file name comes from the database open in that Access instance. If
                        ' reading it throws, db_filename stays empty and the user is asked below.
                        db_filename = dbObj.CurrentProject.Path & "\" & dbObj.CurrentProject.Name
                    Catch ex As Exception
                        Logger.ErrorMsg("OpenDB_2: {0}", ex.Message)
                    End Try
                    Logger.Debug("OpenDB: db_filename  {0}", db_filename)
                    If db_filename = "" Then
                        ' if failed or cancelled to automatically get db_filename from
                        ' current Access database then prompt user
                        dFile.Filter = "Access Files|*.mdb"
                        If dFile.ShowDialog() = DialogResult.OK Then
                            db_filename = dFile.FileName
                        End If
                        If db_filename = "" Then
                            ' if user did not open a file, then return an error
                            Rv = -1
                        End If
                    End If
                    If db_filename <> "" Then
                        ' The second argument is the exclusive flag and the third the read-only
                        ' flag, so the file is opened shared and read-only. drawDB reads only the
                        ' schema through db.
                        db = ws.OpenDatabase(db_filename, False, True)
                    End If
                Catch ex As Exception
                    Logger.ErrorMsg("OpenDB_3: {0}", ex.Message)
                    Rv = -1
                End Try
            End If
            'activate Access
            Logger.Debug("OpenDB: db_filename = {0}", db_filename)
            Logger.Debug("OpenDB: Rv          = {0}", Rv)
            ' Reached when no Access instance was running, when attaching failed, and always when
            ' bPrompt is True.
            If dbObj Is Nothing Then
                Logger.Debug("OpenDB: dbObj = null")
                bCloseAccess = True
                dbObj = New Access.Application
                Logger.Debug("OpenDB: GetObject(, ""access.application"") = {0}", dbObj)
                Logger.Debug("OpenDB: bCloseAccess = {0}", bCloseAccess)
                ' Only a prompted call asks for a file here. An unprompted call that got no name
                ' returns -1.
                If db_filename = "" And bPrompt Then
                    dFile.Filter = "Access Files|*.mdb"
                    If dFile.ShowDialog() = DialogResult.OK Then
                        db_filename = dFile.FileName
                    End If
                    If db_filename = "" Then
                        Rv = -1
                    End If
                Else
                    If db_filename = "" Then
                        Rv = -1
                    End If
                End If
                Logger.Debug("OpenDB: db_filename = {0}", db_filename)
                Logger.Debug("OpenDB: Rv          = {0}", Rv)
                If db_filename <> "" Then
                    db = ws.OpenDatabase(db_filename, False, True)
                End If
                Try
                    ' A failure here is only logged and does not change Rv.
                    dbObj.OpenCurrentDatabase(db_filename, False)
                Catch ex As Exception
                    Logger.ErrorMsg("OpenDB_4: {0}", ex.Message)
                End Try
            End If
            Logger.Debug("OpenDB: db_filename = {0}", db_filename)
            Logger.Debug("OpenDB: Rv          = {0}", Rv)
            Logger.Debug("bCloseAccess       = {0}", bCloseAccess)
            ws = Nothing
        Catch ex As Exception
            Logger.ErrorMsg("OpenDB_0: {0}", ex.Message)
            MsgBox(ex.ToString)
            Rv = -1
        End Try
        ' drawDB quits the Access instance started here, but it runs only on success.
        If Rv = -1 And bCloseAccess And dbObj IsNot Nothing Then
            dbObj.Quit()
            dbObj = Nothing
        End If

        Logger.Trace("Exit  OpenDB")
        ' Callers treat 0 as success: graphAccessButton_Click compares with 0, and OnStartupComplete
        ' uses Not.
        Return Rv

    End Function
    '
    '-----------------------------------------------------------------------------------------
    '		Once DB is open - check everything in DB and associated schema and
    '	  draw Visio boxes and go from there to draw associated elements
    '
    '-----------------------------------------------------------------------------------------
    Public Sub drawDB()

        ' Requires a successful OpenDB, so that db, VisApp2, the loaded stencil and dbObj are set.
        ' Draws four columns on the active page: tables at x=1, queries at x=3, forms at x=5 and
        ' reports at x=7. Each object is then connected to the tables and queries named in its SQL
        ' or record source. db is closed at the end, and dbObj is quit if OpenDB started it.
        Dim playpage As Visio.Page
        Dim master As Visio.Master
        Dim stnCollection As Visio.Document
        Dim shape As Visio.Shape

        Dim strSysTables(7) As Object
        Dim querySRC() As Object
        Dim targetTables() As Object

        Try
            Logger.Trace("Enter drawDB")
            '
            '-----------------------------------------------------------------------------------------
            ' The following variables always offer access to the specified classes of
            ' objects in the database:
            Dim tableCount, queryCount As Integer
            ' Raised before any shape is dropped so ShapeAdded ignores the add-in's own shapes.
            canAdd = True
            tableCount = db.TableDefs.Count            ' returns the # of tables in the DB
            queryCount = db.QueryDefs.Count     ' returns the # of queries
            '
            '-----------------------------------------------------------------------------------------
            ' use arrays for temp storage of table and queryname for use to draw direction arrows
            ReDim Preserve targetTables(tableCount)
            ' ReDim gives indices 0 to the count. Entries are filled from 1 and only for drawn
            ' objects, so the trailing slots stay Nothing. For example, 10 TableDefs of which 7
            ' are skipped leave targetTables(4) to targetTables(10) empty.
            ReDim Preserve querySRC(queryCount)

            ' first go thru tables

            Dim tableDef As Object
            Dim queryName As String
            Dim query As Object
            Dim queryDefinition As String
            Dim myTables As Object
            Dim myQueries As Object

            '	set the stencil file to a variable
            '		then set the specific master within the stencil to a variable

            Dim indent As Integer = 0

            ' PadLeft pads the whole format string to a total width of indent characters. It only
            ' indents when indent exceeds the string length, so with indent 4 "bCloseAccess = {0}"
            ' stays unchanged.
            Logger.Debug("bCloseAccess = {0}".PadLeft(indent), bCloseAccess)
            Logger.Debug("tableCount   = {0}".PadLeft(indent), tableCount)
            Logger.Debug("queryCount   = {0}".PadLeft(indent), queryCount)

            myTables = db.TableDefs

            ' Documents are looked up by name, so the stencil loaded by OpenDB must still be open
            ' under exactly this name.
            stnCollection = VisApp2.Documents("Stencil2.VSS")
            master = stnCollection.Masters("Table")


            ' write logging information about the document being opened
            WriteDocument(stnCollection, indent)
            ' write logging information about the master being opened
            WriteMaster(master, indent)

            Dim bFound As Boolean = False

            '		the following are system tables - we don't want to see these in Visio, so
            '			each table name is checked against them before it is drawn.
            strSysTables(1) = "MSysAccessStorage"
            strSysTables(2) = "MSysAccessXML"
            strSysTables(3) = "MSysACEs"
            strSysTables(4) = "MSysObjects"
            strSysTables(5) = "MSysQueries"
            strSysTables(6) = "MSysRelationships"
            strSysTables(7) = "MSysAccessObjects"
            playpage = VisApp2.ActivePage

            ' log information about the page being opened
            WritePage(playpage, indent)

            shape = Nothing
            ' the i is for incrementing x and y values

            Dim i As Integer = 1
            ' x stays fixed for each object kind and y steps down from 9. With a step of 1.0 the
            ' first table sits at y=8 and the ninth at y=0; any after that land at negative y.
            Dim x As Single = 1.0#
            Dim y As Single
            Logger.Debug("<1> i = {0}    x = {1:f3}".PadLeft(indent), i, x)
            Logger.Debug("For each myTables".PadLeft(indent))
            indent += 4

            For Each tableDef In myTables
                canAdd = True
                bFound = False
                Dim a As Integer
                ' log information about the table definition being opened
                WriteTableDef(tableDef, indent)

                Logger.Debug("For a: 1 to 7".PadLeft(indent))
                For a = 1 To 7
                    ' The comparison is exact against these seven names only. A table not in the
                    ' list is drawn whatever its name.
                    If tableDef.Name = strSysTables(a) Then
                        bFound = True
                    End If
                Next
                Logger.Debug("End (For a: 1 to 7)".PadLeft(indent))

                ' right here - y = 9-i, x = 1
                indent += 4

                If bFound = False Then
                    y = CSng(9.0# - i * 1.0#)
                    Logger.Debug("Y = 9 - {0} * 1.0# = {1}".PadLeft(indent), i, y)
                    shape = playpage.Drop(master, x, y)
                    WriteShape(shape, indent)
                    ' Shape names carry the object kind as a prefix. drawArrows, edit_designView,
                    ' edit_openView and QueryCancelSelectionDelete all depend on this "Table_"
                    ' form.
                    shape.Name = "Table_" & tableDef.Name
                    shape.Text = "Table: " & tableDef.Name

                    WriteShape(shape, indent)

                    ' Only drawn tables are recorded, numbered from 1 in drop order.
                    targetTables(i) = tableDef.Name
                    i = i + 1

                End If
                canAdd = False

                indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))

            Next
            indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))
            ' A nonzero indent here means the increments and clamped decrements in the loop above
            ' are unbalanced.
            If indent <> 0 Then
                System.Windows.Forms.MessageBox.Show("indent not 0 at line 1079: " + indent.ToString)
            End If
            Logger.Debug("End (For each myTables)".PadLeft(indent))


            myQueries = db.QueryDefs

            '	set the stencil file to a variable
            '		then set the specific master within the stencil to a variable

            master = stnCollection.Masters("Query")

            ' log information about the query definition being opened
            WriteQueryDefs(myQueries, indent)
            ' log information about the master being opened
            WriteMaster(master, indent)

            i = 1
            x = 3.0#
            Logger.Debug("<2> i = {0}   x = {1:f3}".PadLeft(indent), i, x)

            Logger.Debug("For each queries".PadLeft(indent))
            indent += 4

            For Each query In myQueries
                ' log the info about the query
                WriteQuery(query, indent)
                ' InStr returns a position, and any nonzero position counts as True, so a name
                ' containing "~sq_" anywhere is treated as hidden. Each hidden query lowers
                ' queryCount, so afterwards queryCount equals the number of drawn queries, and
                ' querySRC(1) to querySRC(queryCount) are filled. For example, 5 QueryDefs with 2
                ' hidden leave queryCount at 3.
                canAdd = True
                ' hidden queries have names that begin with ~sq_...
                If InStr(query.Name, "~sq_") Then
                    ' this is a hidden query so don't count it
                    queryCount = queryCount - 1
                ElseIf InStr(query.Name, "~sq_r") Then
                ElseIf InStr(query.Name, "~sq_d") Then
                Else

                    indent += 4
                    y = CSng(9.0# - i * 1.0#)

                    shape = playpage.Drop(master, x, y)
                    shape.Name = "Query_" & query.Name
                    shape.Text = "Query: " & query.Name
                    Logger.Debug("Y = 9 - {0} * 1.0# = {1}".PadLeft(indent), i, y)
                    Logger.Debug("queryCount={0}".PadLeft(indent), queryCount, y)
                    WriteShape(shape, indent)

                    queryDefinition = query.SQL
                    ' querySRC shares i with the layout, so its index is the query's drop order
                    ' among the visible queries.
                    querySRC(i) = query.Name
                    Logger.Debug("For b: 1 to tableCount={0}".PadLeft(indent), tableCount)
                    Logger.Debug("query[{0}] Name = {1}".PadLeft(indent), i, querySRC(i))
                    Logger.Debug("query SQL       = {0}".PadLeft(indent), queryDefinition)

                    indent += 4

                    Dim b As Integer
                    ' Names containing a space are searched in brackets and all others with a
                    ' leading space: "Order Details" is searched as "[Order Details]" and Orders
                    ' as " Orders". The test is a plain substring search of the SQL text.
                    Dim tableName1 As String      '	table with [space] needs brackets
                    For b = 1 To tableCount
                        tableName1 = targetTables(b)
                        Logger.Debug("tableName{0} = {1:s-20}".PadLeft(indent), b, tableName1)

                        If InStr(tableName1, " ") Then
                            tableName1 = "[" & targetTables(b) & "]"
                        Else
                            tableName1 = " " & targetTables(b)

                        End If

                        ' Empty slots of targetTables end up as a single space above and are
                        ' skipped here.
                        If tableName1 <> " " Then
                            ' INSTR is used to find the table name in the SQL text of the query
                            ' We are only connecting the Tables for the sake of connections
                            ' the query will be a default thin black line

                            indent += 4
                            Logger.Debug("Table Name = {0:s-20}".PadLeft(indent), tableName1)

                            '_______________________________________________________________________________
                            ' If the name of the table is in the SQL text of the query
                            If InStr(queryDefinition, tableName1) Then
                                ' then draw the arrow between the table and the query
                                tableName1 = "Table_" & targetTables(b)
                                Logger.Debug("Table Name = {0:s-20}".PadLeft(indent), tableName1)
                                indent += 4
                                ' Any "INTO " in the SQL, as in an append or make-table query,
                                ' reverses the roles: the query shape is passed as head and the
                                ' table as tail.
                                If InStr(queryDefinition, "INTO ") Then
                                    drawArrows(shape.Name, tableName1)          'this line draws arrow from query to table
                                Else
                                    drawArrows(tableName1, shape.Name)          'this line draws arrow from table to query
                                End If
                                indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))
                            End If
                            indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))
                        End If
                    Next
                    indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))
                    Logger.Debug("End (For b: 1 to tableCount={0})".PadLeft(indent), tableCount)

                    i = i + 1
                    indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))

                End If
                canAdd = False
            Next
            indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))
            Logger.Debug("End (For each queries (1))".PadLeft(indent))

            Logger.Debug("For each queries (2)".PadLeft(indent))
            indent += 4


            ' This second pass runs after every query shape exists, because drawArrows looks both
            ' shapes up by name and would throw for one not yet dropped.
            For Each query In myQueries
                canAdd = True
                If InStr(query.Name, "~sq_") Then
                    ' this is a hidden query so don't count it
                ElseIf InStr(query.Name, "~sq_d") Then
                ElseIf InStr(query.Name, "~sq_r") Then
                Else

                    queryName = query.name
                    indent += 4
                    queryDefinition = query.SQL
                    Logger.Debug("SQL Query = {0}".PadLeft(indent), queryDefinition)
                    Logger.Debug("For b: 1 to queryCount={0}".PadLeft(indent), queryCount)
                    Dim b As Integer
                    For b = 1 To queryCount
                        Dim querySRCname As String = querySRC(b)  'Just an Example: "mc_trade"
                        Logger.Debug("QuerySRC[{0}] = {1}".PadLeft(indent), b, querySRCname)
                        '
                        ' Just an Example:
                        ' queryDefinition = "INSERT INTO mc_trade SELECT mc_temptrade.*
                        '  FROM [mc_temptrade] LEFT JOIN mc_trade ON mc_temptrade.TradeID = mc_trade.TradeID
                        '   WHERE (((mc_trade.TradeID) Is Null));"
                        If InStr(queryDefinition, querySRCname) Then
                            drawArrows("Query_" & querySRCname, "Query_" & queryName)
                        End If
                    Next
                    indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))
                    Logger.Debug("End (For b: 1 to queryCount={0})", queryCount)
                End If
                canAdd = False
            Next
            indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))
            If indent <> 0 Then
                System.Windows.Forms.MessageBox.Show("indent not 0 at line 1279: " + indent.ToString)
            End If


            Logger.Debug("End (For each queries (2))")

            '******Begin code to check form code connections
            Dim myForms As Object
            myForms = db.Containers(2).Documents

            'set the stencil file to a variable
            '	then set the specific master within the stencil to a variable

            master = stnCollection.Masters("Form")

            i = 1
            x = 5.0#

            Logger.Trace("<3> i = {0} x = {1}".PadLeft(indent), i, x)
            WriteMaster(master, indent)
            Logger.Trace("Forms Count = {0}".PadLeft(indent), myForms.Count)

            Logger.Trace("For each Form (1)".PadLeft(indent))
            indent += 4

            ' Each form is opened hidden and read-only just long enough to read RecordSource, then
            ' closed without saving. This needs dbObj to have the same database open as db.
            For Each Document In myForms
                canAdd = True
                ' Forms and reports are spaced 1.5 apart, so the first sits at y=7.5 and the
                ' second at 6.0.
                y = CSng(9.0# - i * 1.5#)


                shape = playpage.Drop(master, x, y)
                shape.Name = "Form_" & Document.Name
                shape.Text = "Form: " & Document.Name
                Logger.Trace("Y = 9 - i={0} * 1.5 = {1}".PadLeft(indent), i, x)

                WriteShape(shape, indent)

                ' open the form hidden to get the recordsource of the form
                dbObj.DoCmd.OpenForm(Document.name, Access.AcFormView.acNormal, , , Access.AcFormOpenDataMode.acFormReadOnly, Access.AcWindowMode.acHidden)
                Dim stringForm As String = dbObj.Forms(Document.Name).RecordSource
                dbObj.DoCmd.Close(Access.AcObjectType.acForm, Document.name, Access.AcCloseSave.acSaveNo)

                Logger.Trace("dbObj.Forms({0}).RecordSource = {1}".PadLeft(indent), Document.Name, stringForm)
                Logger.Trace("stringForm = {0}".PadLeft(indent), stringForm)
                Logger.Debug("For b = 1 to {0}".PadLeft(indent), queryCount)
                Dim b As Integer
                indent += 4
                Dim queryText1 As String
                For b = 1 To queryCount
                    queryName = querySRC(b)
                    Logger.Debug("queryName({0}) = {1}".PadLeft(indent + 4), b, queryName)

                    ' Slots past the filled range hold Nothing, which compares equal to "" in VB,
                    ' so they are skipped.
                    If querySRC(b) <> "" Then
                        If InStr(stringForm, queryName) Then

                            indent += 4
                            ' Matched query names are removed from the record source before the
                            ' table loop below. A table whose name is part of a query name, such
                            ' as Orders inside qOrders, then gets no arrow from that text. Replace
                            ' already removes every occurrence, so this loop ends after one pass.
                            Do While InStr(stringForm, queryName)
                                stringForm = Replace(stringForm, queryName, "")
                                Logger.Debug("StringForm = {0}".PadLeft(indent + 4), stringForm)
                            Loop
                            queryText1 = "Query_" & querySRC(b)
                            drawArrows(queryText1, shape.Name)
                            indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))

                        End If
                    End If
                Next
                indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))
                Logger.Trace("End (For b: 1 to queryCount={0})".PadLeft(indent), queryCount)
                '********************************************************************
                Logger.Trace("For a: 1 to tableCount={0}".PadLeft(indent), tableCount)
                indent += 4
                Dim tableText As String
                For b = 1 To tableCount
                    tableText = targetTables(b)
                    Logger.Debug("stringTable = tableName({0}) = {1}".PadLeft(indent), b, tableText)
                    If targetTables(b) <> "" Then
                        If InStr(stringForm, tableText) Then

                            tableText = "Table_" & targetTables(b)
                            Logger.Debug("stringTable = {0}".PadLeft(indent + 4), tableText)
                            drawArrows(tableText, shape.Name)
                        End If
                    End If
                Next
                indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))
                Logger.Trace("End (For a: 1 to tableCount={0})".PadLeft(indent), tableCount)
                '********************************************************************
                i = i + 1
                canAdd = False

            Next
            indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))

            Logger.Trace("End (For each Form (1))".PadLeft(indent))
            '********************End Form Code***************************************
            '********************************************************************
            Logger.Trace("For each Report (1)".PadLeft(indent))
            Dim myReports As Object
            myReports = db.Containers(5).Documents

            '	set the stencil file to a variable
            '		then set the specific master within the stencil to a variable

            master = stnCollection.Masters("Report")

            i = 1
            x = 7.0#
            WriteMaster(master, indent)
            Logger.Debug("<1> i = {0} x = {1}".PadLeft(indent), i, x)
            indent += 4
            For Each Document In myReports

                canAdd = True
                y = CSng(9.0# - i * 1.5#)

                shape = playpage.Drop(master, x, y)
                shape.Name = "Report_" & Document.Name
                shape.Text = "Report: " & Document.Name
                Logger.Trace("Y = 9 - i={0} * 1.5 = {1}".PadLeft(indent), i, x)

                WriteShape(shape, indent)

                ' open the report hidden to get the recordsource of the report
                dbObj.DoCmd.OpenReport(Document.name, Access.AcView.acViewPreview, , , Access.AcWindowMode.acHidden)
                ' Same hidden open, read and close as for forms. Preview is used so that opening
                ' the report does not print it.
                Dim stringReport As String = dbObj.Reports(Document.Name).RecordSource
                dbObj.DoCmd.Close(Access.AcObjectType.acReport, Document.name, Access.AcCloseSave.acSaveNo)


                Logger.Trace("For b: 1 to queryCount={0}".PadLeft(indent), queryCount)

                Dim b As Integer
                Dim queryText1 As String
                For b = 1 To queryCount
                    queryName = querySRC(b)
                    Logger.Debug("queryName[{0}] = {1}".PadLeft(indent), b, queryName)


                    If querySRC(b) <> "" Then
                        If InStr(stringReport, queryName) Then
                            ' As for forms, query names are cut out before tables are matched
                            ' against what remains.
                            Do While InStr(stringReport, queryName)
                                stringReport = Replace(stringReport, queryName, "")
                                Logger.Debug("stringReport = {0}".PadLeft(indent + 4), stringReport)
                            Loop
                            queryText1 = "Query_" & querySRC(b)
                            drawArrows(queryText1, shape.Name)
                            Logger.Debug("stringQuery = {0}".PadLeft(indent), queryText1)
                        End If
                    End If
                Next
                indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))
                Logger.Trace("End (For b: 1 to queryCount={0})".PadLeft(indent), queryCount)


                Logger.Trace("For a: 1 to tableCount={0}".PadLeft(indent), tableCount)
                indent += 4
                Dim tableText As String
                For b = 1 To tableCount
                    tableText = targetTables(b)
                    Logger.Debug("tableName(a=(0))".PadLeft(indent), b)
                    If targetTables(b) <> "" Then
                        If InStr(stringReport, tableText) Then
                            tableText = "Table_" & targetTables(b)
                            Logger.Debug("stringTable = {0}".PadLeft(indent + 4), tableText)
                            drawArrows(tableText, shape.Name)
                        End If
                    End If
                Next
                indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))

                i = i + 1
                canAdd = False
            Next
            indent = CInt(IIf((indent - 4) < 0, 0, indent - 4))
            Logger.Trace("End (For a: 1 to tableCount={0})".PadLeft(indent), tableCount)
            Logger.Trace("End (For each Report (1))".PadLeft(indent))

            '****************************End Report Code*******************************

            ' close the Access instance that was started here
            If bCloseAccess Then
                ' Only an Access instance started by OpenDB is quit. acQuitSaveAll saves any open
                ' objects in it first, and errors while quitting are ignored.
                Try
                    dbObj.CloseCurrentDatabase()
                    dbObj.Quit(Access.AcQuitOption.acQuitSaveAll)
                    dbObj = Nothing
                Catch ex As Exception
                End Try
            End If
            ' db is closed on every successful pass, so drawDB needs a fresh OpenDB before it can
            ' run again.
            db.Close()

        Catch ex As Exception
            MsgBox("drawDB: " & ex.Message & vbCrLf & ex.StackTrace)
            Logger.ErrorMsg("Unhandled exception in drawDB: {0}", ex.Message)
            Logger.Log("Stack Trace: \n {0}", ex.StackTrace)
            Dim de As IDictionaryEnumerator = ex.Data.GetEnumerator()
            While de.MoveNext()
                Logger.Log("Key {0} / Value {1}".PadLeft(4), de.Key, de.Value)
            End While
            Logger.Log("Exception : {0}".PadLeft(4), ex.ToString)
            ' As at the end of a drawing: quit the Access instance started by OpenDB, close db.
            Try
                If bCloseAccess Then
                    dbObj.Quit(Access.AcQuitOption.acQuitSaveAll)
                    dbObj = Nothing
                End If
                db.Close()
            Catch exClose As Exception
            End Try
        End Try
        '
        playpage = Nothing
        master = Nothing
        shape = Nothing
        '

        Logger.Trace("Exit  drawDB")

    End Sub

    '
    '-----------------------------------------------------------------------------------------
    ' the following code will draw the direction arrows for the query sources
    '-----------------------------------------------------------------------------------------
    Public Function drawArrows(ByVal head As String, ByVal tail As String) As Boolean
        ' Drops a "Dynamic connector" from Stencil2.VSS on the active page, gluing its begin to
        ' the shape named head and its end to the shape named tail. Both shapes must already exist
        ' on that page under those names, or Shapes(name) throws. Returns True whenever it returns
        ' at all.
        Dim visioApp As Visio.Application
        visioApp = GetObject(Nothing, "visio.application")
        'the need for the playpage comes from the fact that we may
        'not always be on page one.

        Dim drawNewPage As Visio.Page
        Dim drawNewStencil As Visio.Document

        ' Get page, stencil, and master for connectors
        drawNewPage = visioApp.ActivePage
        drawNewStencil = visioApp.Documents("Stencil2.VSS")
        '
        '-----------------------------------------------------------------------------------------
        ' define a new master for arrows!!!!!
        Dim drawmaster As Visio.Master
        Dim drawshape As Visio.Shape
        drawmaster = drawNewStencil.Masters("Dynamic connector")

        ' The drop position does not matter, because gluing both ends moves the connector.
        drawshape = drawNewPage.Drop(drawmaster, 0.0, 0.0)

        ' we have our arrow
        ' we now use glue to point the arrow at the query which is the
        ' head at the start of the sub and at the table which is the tail
        ' the arrow is actually a cloned version of the connector from the
        ' shapeshet shape.

        Dim drawBegin As Visio.Cell
        Dim drawTGTcell As Visio.Cell
        Dim drawTGTshape As Visio.Shape
        drawBegin = drawshape.Cells("BeginX")
        drawTGTshape = drawNewPage.Shapes(head)
        ' Gluing to PinX attaches to the shape as a whole, so Visio routes the connector between
        ' the two shapes instead of to a fixed connection point.
        drawTGTcell = drawTGTshape.Cells("PinX")
        drawBegin.GlueTo(drawTGTcell)

        Dim drawEnd As Visio.Cell
        drawEnd = drawshape.Cells("EndX")
        drawTGTshape = drawNewPage.Shapes(tail)
        drawTGTcell = drawTGTshape.Cells("PinX")
        drawEnd.GlueTo(drawTGTcell)

        Return True
    End Function
    '
    Public Sub addMenus()
        ' add menu commands
        Dim visioApp As Visio.Application

        ' Adds three buttons to the Visio "Drawing Object Selected" command bar. The last argument
        ' to Controls.Add marks them temporary, so Visio drops them when it closes. Each call adds
        ' another set, so this should run once per session.
        visioApp = GetObject(Nothing, "Visio.Application")

        Dim AccessCmd As Office.CommandBar
        Dim drawBar As Office.CommandBars


        drawBar = visioApp.CommandBars

        '-----------------------------------------------------------------------------------------
        ' create new toolbar menu

        Try
            '-----------------------------------------------------------------------------------------

            ' configure the commandbar and commandbarbuttons of the Node status
            ' commandbars provide a structure for your menu
            ' the commandbarbuttons are adjuncts to the structure

            ' first we specify the place wewant our menu to reside
            ' then .. we create the commandbarbutton which binds a button to both the menu and the drawing document


            AccessCmd = drawBar.Item("Drawing Object Selected")
            designViewButton = AccessCmd.Controls.Add(Office.MsoControlType.msoControlButton, , , , True)
            ' Set the caption
            designViewButton.Caption = "Access–Design View"
            ' set button formatting
            designViewButton.Style = Office.MsoButtonStyle.msoButtonCaption
            designViewButton.Tag = "cbDesign"
            ' finally make it visible
            designViewButton.Visible = True

            openObjectButton = AccessCmd.Controls.Add(Office.MsoControlType.msoControlButton, , , , True)
            ' Set the caption
            openObjectButton.Caption = "Access–Open Object"
            ' set button formatting
            openObjectButton.Style = Office.MsoButtonStyle.msoButtonCaption
            openObjectButton.Tag = "cbOpen"
            ' finally make it visible
            openObjectButton.Visible = True


            ''' Menu line 3 "Graph Access"

            AccessCmd = drawBar.Item("Drawing Object Selected")

            graphAccessButton = AccessCmd.Controls.Add(Office.MsoControlType.msoControlButton, , , , True)
            ' Set the caption
            graphAccessButton.Caption = "Graph Access"
            ' set button formatting
            graphAccessButton.Style = Office.MsoButtonStyle.msoButtonCaption
            graphAccessButton.Tag = "cbGraph"
            ' finally make it visible
            graphAccessButton.Visible = True
            '
            '-----------------------------------------------------------------------------------------
        Catch myException As Exception
            MsgBox(myException.Message)
        End Try
    End Sub
    '
    ' design view
    Private Sub designViewButton_Click(ByVal Ctrl As Office.CommandBarButton, ByRef CancelDefault As Boolean) Handles designViewButton.Click
        edit_designView()
    End Sub
    ' open object
    Private Sub openObjectButton_Click(ByVal Ctrl As Office.CommandBarButton, ByRef CancelDefault As Boolean) Handles openObjectButton.Click
        edit_openView()
    End Sub
    ' graph access module
    Private Sub graphAccessButton_Click(ByVal Ctrl As Office.CommandBarButton, ByRef CancelDefault As Boolean) Handles graphAccessButton.Click
        ' OpenDB(True) always starts a fresh Access instance and asks for a file, and each
        ' successful click draws into a new drawing.
        If OpenDB(True) = 0 Then
            drawDB()
        End If
    End Sub
    '
    '-----------------------------------------------------------------------------------------
    '	the rest of the code in this file is registration and trial period code
    '-----------------------------------------------------------------------------------------
    '
    Public Function keyCheck(ByVal userName As String, ByVal key As String) As Boolean
        ' key check for keycodes versus username
        Dim lastNum, i, sum, charCode, charValue As Integer
        ' The expected key is rebuilt from the upper-cased name and compared with key exactly,
        ' including case. Names shorter than three characters throw at Chars(2) and give False
        ' through the Catch. For a name of n characters, where n is at most 30, the key holds n
        ' verification letters followed by 30-n filler letters; an 8-character name gives 8 + 22 =
        ' 30.
        Dim length, letterPos, endNum As Integer
        Dim strSum, KeyCodeStr As String
        Try
            userName = userName.ToUpper
            length = userName.Length
            strSum = ""
            KeyCodeStr = ""
            sum = 0
            charCode = 7
            lastNum = 1
            endNum = length - 1
            letterPos = 30 - length
            i = 0
            ' Generate fixed sequence of random letters.
            Dim alpha1, alpha2 As Char
            Dim rndNum As Integer
            ' The filler letters are seeded from the third and last characters of the name.
            alpha1 = userName.Chars(2)
            alpha2 = userName.Chars(endNum)
            rndNum = Convert.ToInt16(alpha1) + Convert.ToInt16(alpha2)
            While (i < letterPos)
                rndNum = rndNum + 4
                ' Values are kept between 65 and 90, which is 'A' to 'Z'. Assigning the Double
                ' from / back to an Integer rounds half to even, while the second loop truncates
                ' with \. Changing either operator changes every key already issued.
                While rndNum > 90
                    rndNum = rndNum / 2
                End While
                ' A value that falls below 65 is replaced by 65+lastNum, from 'B' upward, for the
                ' first 24 such cases. After that the raw value is kept.
                If rndNum < 65 Then
                    If lastNum < 25 Then
                        rndNum = (65 + lastNum)
                    End If
                    lastNum = lastNum + 1
                End If
                Dim rndAlpha As String = Convert.ToChar(rndNum)
                KeyCodeStr = KeyCodeStr & rndAlpha
                i = i + 1
            End While
            ' Generate actual verification code.
            lastNum = 1
            While (sum < length)
                ' chars holds the previous letter's value. It is 0 on the first pass.
                Dim chars As Integer = charValue
                charValue = Convert.ToInt16(userName.Chars(sum))
                sum = sum + 1
                charValue = (sum * charCode)
                While charValue > 90
                    charValue = charValue \ 3
                End While
                If charValue < 65 Then
                    If lastNum < 25 Then
                        charValue = (65 + lastNum)
                    End If
                    lastNum = lastNum + 1
                End If
                ' Two equal neighbouring letters are avoided: a repeat is shifted up by one, or
                ' down by one from 90 ('Z').
                If chars = charValue Then
                    If chars = 90 Then
                        charValue = (charValue - 1)
                    Else
                        charValue = (charValue + 1)
                    End If
                End If
                Dim alpha As String = Convert.ToChar(charValue)
                strSum = strSum & alpha
                charCode = charCode + 7
            End While
            strSum = strSum & KeyCodeStr

            If key = strSum Then
                Return True
            Else
                Return False
            End If
        Catch exception As Exception
            MsgBox(exception.Source & ": " & exception.ToString)
            Return False
        End Try
    End Function
    '
    '-----------------------------------------------------------------------------------------
    Public Function registerCheck() As Boolean
        ' Registry Check
        Dim regKey As RegistryKey
        ' Returns True only when the stored UserName is non-empty and keyCheck accepts the stored
        ' KeyCode for it. A missing registry key throws; the Catch has no Return, so the function
        ' then returns the default False.
        Dim code, user As String
        Try
            regKey = Registry.LocalMachine
            regKey = regKey.OpenSubKey("SOFTWARE\BelbeLio")
            ' A missing value reads as Nothing, which compares equal to "".
            user = regKey.GetValue("UserName")
            If user = "" Then
                Return False
            Else
                code = regKey.GetValue("KeyCode")
                If keyCheck(user, code) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    '
    '-----------------------------------------------------------------------------------------
    ' the following 2 functions provide the trial duration logic.
    '-----------------------------------------------------------------------------------------
    Public Function dateCheck(ByVal startDate As String) As Boolean
        ' The trial lasts 14 days from startDate and is running while the current time is before
        ' startDate plus 14 days. Because the stored value holds a date only, a trial begun on day
        ' 0 ends at midnight at the start of day 14.
        Dim sDate, tDate, xDate As Date
        ' CDate parses with the current culture, which must match the one ToShortDateString used
        ' when the date was stored.
        sDate = CDate(startDate)
        tDate = Now
        xDate = DateAdd(DateInterval.Day, 14, sDate)
        If DateTime.Compare(tDate, xDate) < 0 Then
            Return True     'Trial still running
        Else
            Return False    'Trial over
        End If
    End Function
    ''' <summary>
    ''' Returns True while the stored trial date is less than 14 days old. It reads the "TrialDate"
    ''' that PopulateRegistry wrote, by its exact name. An empty value is set to today, but this
    ''' call still returns False.
    ''' </summary>
    Public Function trialCheck() As Boolean
        Dim storedDate As Date
        Dim regKey As RegistryKey
        regKey = Registry.LocalMachine
        regKey = regKey.OpenSubKey("SOFTWARE\BelbeLio")
        Dim trialDate As String
        trialDate = regKey.GetValue("TrialDate")
        If trialDate = "" Then
            regKey.SetValue("TrialDate", Now.Date.ToShortDateString())
            Return False
        Else
            regKey.Close()
            storedDate = CDate(trialDate)
            ' storedDate is converted back to a string for dateCheck and parsed again there.
            If dateCheck(storedDate) Then
                Return True    'Trial In'
            Else
                Return False    ' Trial Out'
            End If
        End If
    End Function
    '
    '-----------------------------------------------------------------------------------------
    ' generates a code from a string with the same scheme as the registration key
    '-----------------------------------------------------------------------------------------
    Public Function codeGenerator(ByVal inputString As String) As String
        ' codeGenerator
        Dim lastNum, i, sum, charCode, charValue As Integer
        ' Uses the same letter scheme as keyCheck on any input string. The input needs at least
        ' three characters, because Chars(2) is read.
        Dim length, letterPos, endNum As Integer
        inputString = inputString.ToUpper
        Dim strSum, keyCodeString As String
        length = inputString.Length
        strSum = ""
        sum = 0
        charCode = 7
        lastNum = 1
        endNum = length - 1
        letterPos = 30 - length
        i = 0
        ' Generate fixed sequence of random letters.
        Dim alpha1, alpha2 As Char
        Dim rndNum As Integer
        alpha1 = inputString.Chars(2)
        alpha2 = inputString.Chars(endNum)
        rndNum = Convert.ToInt16(alpha1) + Convert.ToInt16(alpha2)
        While (i < letterPos)
            rndNum = rndNum + 4
            While rndNum > 90
                rndNum = rndNum / 2
            End While
            If rndNum < 65 Then
                If lastNum < 25 Then
                    rndNum = (65 + lastNum)
                End If
                lastNum = lastNum + 1
            End If

            Dim rndAlpha As String = Convert.ToChar(rndNum)
            keyCodeString = rndAlpha
            i = i + 1
        End While
        ' Generate actual verification code.
        lastNum = 1
        While (sum < length)
            Dim chars As Integer = charValue
            charValue = Convert.ToInt16(inputString.Chars(sum))
            sum = sum + 1
            charValue = (sum * charCode)
            While charValue > 90
                charValue = charValue \ 3
            End While
            If charValue < 65 Then
                If lastNum < 25 Then
                    charValue = (65 + lastNum)
                End If
                lastNum = lastNum + 1
            End If
            If chars = charValue Then
                If chars = 90 Then
                    charValue = (charValue - 1)
                Else
                    charValue = (charValue + 1)
                End If
            End If
            Dim alpha As String = Convert.ToChar(charValue)
            strSum = strSum & alpha
            charCode = charCode + 7
        End While
        strSum = strSum & keyCodeString
        Return strSum
    End Function

    ' WriteDocuments: Takes a Visio.Documents object and a indent value
    '
    Private Sub WriteDocuments(ByVal docs As Visio.Documents, ByVal indent As Integer)
        ' Debug dump of every document in docs through WriteDocument, numbered from 1.
        Dim count As Integer
        Try
            count = 1
            Logger.Debug(" ")
            Logger.Debug("<!--------------- WriteDocuments {0} ---------------!>".PadLeft(indent), docs.Count)
            Logger.Debug(" ")
            indent += 4
            For Each doc As Visio.Document In docs
                If Not (doc Is Nothing) Then
                    Logger.Debug("Documents[{0}].Name = {1}".PadLeft(indent), count, doc.Name)
                    count += 1
                    WriteDocument(doc, indent)
                End If
            Next
            Logger.Debug(" ")
        Catch ex As Exception
            Logger.Debug("Unhandled exception in WriteDocuments -- {0}", ex.Message)
        End Try

        Logger.Debug(" ")

    End Sub

    ' WriteDocument: Takes a Visio.Document object and a indent value
    '
    Private Sub WriteDocument(ByVal doc As Visio.Document, ByVal indent As Integer)
        ' Logs the document's properties one per line. If any property read throws, the Catch ends
        ' the dump for this document and nothing reaches the caller.
        Try
            Logger.Debug(" ")
            Logger.Debug("<!--------------- WriteDocument {0} ---------------!>".PadLeft(indent), doc.Name)

            Logger.Debug(" ")
            indent += 4
            Logger.Debug("Alternate Names              {0}".PadLeft(indent), doc.AlternateNames)
            Logger.Debug("Application Name             {0}".PadLeft(indent), doc.Application.Name)
            Logger.Debug("AutoRecover                  {0}".PadLeft(indent), doc.AutoRecover)
            Logger.Debug("Build Number Created         {0}".PadLeft(indent), doc.BuildNumberCreated)
            Logger.Debug("Build Number Edited          {0}".PadLeft(indent), doc.BuildNumberEdited)
            Logger.Debug("Category                     {0}".PadLeft(indent), doc.Category)
            Logger.Debug("Class ID                     {0}".PadLeft(indent), doc.ClassID)
            Logger.Debug("AutoRecover                  {0}".PadLeft(indent), doc.Colors)
            Logger.Debug("Company                      {0}".PadLeft(indent), doc.Company)
            If Not (doc.Container Is Nothing) Then
                Logger.Debug("Container                    {0}".PadLeft(indent), doc.Container.ToString)
            Else
                Logger.Debug("Container                ".PadLeft(indent))
            End If

            If Not (doc.CustomMenus Is Nothing) Then
                Logger.Debug("Custom Menus                 {0}".PadLeft(indent), doc.CustomMenus)
            Else
                Logger.Debug("Custom Menus             ".PadLeft(indent))
            End If

            Logger.Debug("Custom Menu Files            {0}".PadLeft(indent), doc.CustomMenusFile)
            If Not (doc.CustomMenus Is Nothing) Then
                Logger.Debug("Custom Tool Bars             {0}".PadLeft(indent), doc.CustomToolbars)
            Else
                Logger.Debug("Custom Tool Bars         ".PadLeft(indent))
            End If

            Logger.Debug("Custom Toolbars File         {0}".PadLeft(indent), doc.CustomToolbarsFile)
            Logger.Debug("Default Fill Style           {0}".PadLeft(indent), doc.DefaultFillStyle)
            Logger.Debug("Default Guide Style          {0}".PadLeft(indent), doc.DefaultGuideStyle)
            Logger.Debug("Default Line Style           {0}".PadLeft(indent), doc.DefaultLineStyle)
            Logger.Debug("Default Style                {0}".PadLeft(indent), doc.DefaultStyle)
            Logger.Debug("Default Text Style           {0}".PadLeft(indent), doc.DefaultTextStyle)
            Logger.Debug("Description                  {0}".PadLeft(indent), doc.Description)
            If Not (doc.DocumentSheet Is Nothing) Then
                Logger.Debug("Document Sheet               {0}".PadLeft(indent), doc.DocumentSheet)
            Else
                Logger.Debug("Document Sheet           ".PadLeft(indent))
            End If

            Logger.Debug("Dynamic Grid Enabled         {0}".PadLeft(indent), doc.DynamicGridEnabled)
            Logger.Debug("Event List             Count {0}".PadLeft(indent), doc.EventList.Count)
            Logger.Debug("Fonts                  Count {0}".PadLeft(indent), doc.Fonts.Count)
            Logger.Debug("Full Build Number Created    {0}".PadLeft(indent), doc.FullBuildNumberCreated)
            Logger.Debug("Full Build Number Edited     {0}".PadLeft(indent), doc.FullBuildNumberEdited)
            Logger.Debug("Full Name                    {0}".PadLeft(indent), doc.FullName)
            If Not (doc.GestureFormatSheet Is Nothing) Then
                Logger.Debug("Gesture Format Sheet    Name {0}".PadLeft(indent), doc.GestureFormatSheet.Name)
            Else
                Logger.Debug("Gesture Format Sheet    Name ".PadLeft(indent))
            End If

            Logger.Debug("Glue Enabled                 {0}".PadLeft(indent), doc.GlueEnabled)
            Logger.Debug("GlueSettings                 {0}".PadLeft(indent), doc.GlueSettings.ToString)
            Logger.Debug("HyperLink Base               {0}".PadLeft(indent), doc.HyperlinkBase)
            Logger.Debug("ID                           {0}".PadLeft(indent), doc.ID)
            Logger.Debug("InPlace                      {0}".PadLeft(indent), doc.InPlace)
            Logger.Debug("Keywords                     {0}".PadLeft(indent), doc.Keywords)
            Logger.Debug("Language                     {0}".PadLeft(indent), doc.Language)
            Logger.Debug("AutoRecover                  {0}".PadLeft(indent), doc.LeftMargin)
            Logger.Debug("Macros Enabled               {0}".PadLeft(indent), doc.MacrosEnabled)
            Logger.Debug("Manager                      {0}".PadLeft(indent), doc.Manager)
            Logger.Debug("Masters               Count  {0}".PadLeft(indent), doc.Masters.Count())
            Logger.Debug("Mode                         {0}".PadLeft(indent), doc.Mode)
            If Not (doc.OLEObjects Is Nothing) Then
                Logger.Debug("OLEObjects                   {0}".PadLeft(indent), doc.OLEObjects.Count())
            Else
                Logger.Debug("OLEObjects                   ".PadLeft(indent))
            End If
            Logger.Debug("Pages                 Count  {0}".PadLeft(indent), doc.Pages.Count())
            Logger.Debug("Paper Size                   {0}".PadLeft(indent), doc.PaperSize)
            Logger.Debug("Path                         {0}".PadLeft(indent), doc.Path)
            Logger.Debug("AutoRecover                  {0}".PadLeft(indent), doc.PersistsEvents)
            Logger.Debug("Print Centered Horz          {0}".PadLeft(indent), doc.PrintCenteredH)
            Logger.Debug("Print Centered Vert          {0}".PadLeft(indent), doc.PrintCenteredV)
            Logger.Debug("Printer                      {0}".PadLeft(indent), doc.Printer)
            Logger.Debug("Print Fit On Pages           {0}".PadLeft(indent), doc.PrintFitOnPages)
            Logger.Debug("Print Landscape              {0}".PadLeft(indent), doc.PrintLandscape)
            Logger.Debug("Print Pages Across           {0}".PadLeft(indent), doc.PrintPagesAcross)
            Logger.Debug("Print Pages Down             {0}".PadLeft(indent), doc.PrintPagesDown)
            Logger.Debug("Print Scale                  {0:f4}".PadLeft(indent), doc.PrintScale)
            Logger.Debug("Prog ID                      {0}".PadLeft(indent), doc.ProgID)
            Logger.Debug("Protection                   {0}".PadLeft(indent), doc.Protection)
            Logger.Debug("ReadOnly                     {0}".PadLeft(indent), doc.ReadOnly)
            Logger.Debug("Remove Personal Info         {0}".PadLeft(indent), doc.RemovePersonalInformation)
            Logger.Debug("Right Margin                 {0}".PadLeft(indent), doc.RightMargin)
            Logger.Debug("Saved                        {0}".PadLeft(indent), doc.Saved)
            Logger.Debug("Save Preview Mode            {0}".PadLeft(indent), doc.SavePreviewMode)
            If Not (doc.SharedWorkspace Is Nothing) Then
                Logger.Debug("Shared Workspace             {0}".PadLeft(indent), doc.SharedWorkspace.ToString)
            Else
                Logger.Debug("Shared Workspace             ".PadLeft(indent))
            End If
            Logger.Debug("AutoRecover                  {0}".PadLeft(indent), doc.SnapAngles)
            Logger.Debug("Snap Enabled                 {0}".PadLeft(indent), doc.SnapEnabled)
            Logger.Debug("Snap Extensions              {0}".PadLeft(indent), doc.SnapExtensions)
            Logger.Debug("Snap Settings                {0}".PadLeft(indent), doc.SnapSettings)
            Logger.Debug("Stat                         {0}".PadLeft(indent), doc.Stat)
            Logger.Debug("Styles                 Count {0}".PadLeft(indent), doc.Styles().Count)
            Logger.Debug("Subject                      {0}".PadLeft(indent), doc.Subject)
            Logger.Debug("Template                     {0}".PadLeft(indent), doc.Template)
            Logger.Debug("Time                         {0}".PadLeft(indent), doc.Time)
            Logger.Debug("Time Created                 {0}".PadLeft(indent), doc.TimeCreated)
            Logger.Debug("Time Edited                  {0}".PadLeft(indent), doc.TimeEdited)
            Logger.Debug("Time Printed                 {0}".PadLeft(indent), doc.TimePrinted)
            Logger.Debug("Time Saved                   {0}".PadLeft(indent), doc.TimeSaved)
            Logger.Debug("Title                        {0}".PadLeft(indent), doc.Title)
            Logger.Debug("AutoRecover                  {0}".PadLeft(indent), doc.TopMargin)
            Logger.Debug("Type                         {0}".PadLeft(indent), doc.Type)
            Logger.Debug("UnDoable                     {0}".PadLeft(indent), doc.UndoEnabled)
            Logger.Debug("Version                      {0}".PadLeft(indent), doc.Version)
            Logger.Debug("Zoom Behavior                {0}".PadLeft(indent), doc.ZoomBehavior)

        Catch ex As Exception
            Logger.Debug("Unhandled exception in WriteDocument -- {0}", ex.Message)
        End Try

        Logger.Debug(" ")

    End Sub

    ' WriteMaster: Takes a Visio.Master object and a indent value
    '
    Private Sub WriteMaster(ByVal master As Visio.Master, ByVal indent As Integer)

        ' Logs the master's properties; the Catch behaviour matches WriteDocument.
        Try
            Logger.Debug(" ")
            Logger.Debug("<!---------------- WriteMaster {0} ----------------!>".PadLeft(indent), master.Name)

            Logger.Debug(" ")
            Logger.Debug("NameU                        {0}".PadLeft(indent), master.NameU)
            indent += 4
            Logger.Debug("Align Name                   {0}".PadLeft(indent), master.AlignName)
            If Not (master.Application Is Nothing) Then
                Logger.Debug("Application Name             {0}".PadLeft(indent), master.Application.Name)
            Else
                Logger.Debug("Application Name             ".PadLeft(indent))
            End If
            Logger.Debug("Base ID                      {0}".PadLeft(indent), master.BaseID)
            If Not (master.Connects Is Nothing) Then
                Logger.Debug("Connects               Count {0}".PadLeft(indent), master.Connects.Count)
            Else
                Logger.Debug("Connects               ".PadLeft(indent))
            End If
            If Not (master.Document Is Nothing) Then
                Logger.Debug("Document Name                {0}".PadLeft(indent), master.Document.Name)
            Else
                Logger.Debug("Document Name                ".PadLeft(indent))
            End If
            Logger.Debug("Edit Copy                    {0}".PadLeft(indent), master.EditCopy)
            If Not (master.EventList Is Nothing) Then
                Logger.Debug("Event List             Count {0}".PadLeft(indent), master.EventList.Count)
            Else
                Logger.Debug("Event List             ".PadLeft(indent))
            End If

            Logger.Debug("Hidden                       {0}".PadLeft(indent), master.Hidden)
            Logger.Debug("ID                           {0}".PadLeft(indent), master.ID)
            Logger.Debug("Index                        {0}".PadLeft(indent), master.Index)
            Logger.Debug("Index In Stencil             {0}".PadLeft(indent), master.IndexInStencil)
            Logger.Debug("Is Changed                   {0}".PadLeft(indent), master.IsChanged)
            Logger.Debug("Layers                       {0}".PadLeft(indent), master.Layers)
            Logger.Debug("Match By Name                {0}".PadLeft(indent), master.MatchByName)
            Logger.Debug("New Base ID                  {0}".PadLeft(indent), master.NewBaseID)
            If Not (master.OLEObjects Is Nothing) Then
                Logger.Debug("OLEObjects                   {0}".PadLeft(indent), master.OLEObjects.Count)
            Else
                Logger.Debug("OLEObjects                   ".PadLeft(indent))
            End If
            Logger.Debug("OneD                         {0}".PadLeft(indent), master.OneD)
            If Not (master.Original Is Nothing) Then
                Logger.Debug("Original                Name {0}".PadLeft(indent), master.Original.Name)
            Else
                Logger.Debug("Original                Name".PadLeft(indent))
            End If
            If Not (master.PageSheet Is Nothing) Then
                Logger.Debug("Page Sheet              Name {0}".PadLeft(indent), master.PageSheet.Name)
            Else
                Logger.Debug("Page Sheet              Name ".PadLeft(indent))
            End If
            Logger.Debug("Pattern Flags                {0}".PadLeft(indent), master.PatternFlags)
            Logger.Debug("Persist Events               {0}".PadLeft(indent), master.PersistsEvents)
            Logger.Debug("Prompt                       {0}".PadLeft(indent), master.Prompt)
            Logger.Debug("Shapes                 Count {0}".PadLeft(indent), master.Shapes.Count)
            Logger.Debug("Stat                         {0}".PadLeft(indent), master.Stat)
            Logger.Debug("Unique ID                    {0}".PadLeft(indent), master.UniqueID)

        Catch ex As Exception
            Logger.Debug("Unhandled exception in WriteMaster -- {0}", ex.Message)
        End Try

        Logger.Debug(" ")

    End Sub

    ' WritePage: Takes a Visio.Page object and a indent value
    '
    Private Sub WritePage(ByVal page As Visio.Page, ByVal indent As Integer)

        ' Logs the page's properties, including a full dump of its document through WriteDocument.
        Try
            Logger.Debug(" ")
            Logger.Debug("<!----------------- WritePage {0} -----------------!>".PadLeft(indent), page.Name)

            Logger.Debug(" ")
            Logger.Debug("NameU                        {0}".PadLeft(indent), page.NameU)
            indent += 4
            If Not (page.Application Is Nothing) Then
                Logger.Debug("Application             Name {0}".PadLeft(indent), page.Application.Name)
            Else
                Logger.Debug("Application             Name ".PadLeft(indent))
            End If
            Logger.Debug("Background                   {0}".PadLeft(indent), page.Background)
            If Not (page.BackPage Is Nothing) Then
                Logger.Debug("Back Page                    {0}".PadLeft(indent), page.BackPage)
            Else
                Logger.Debug("Back Page                       ".PadLeft(indent))
            End If
            Logger.Debug("Background                   {0}".PadLeft(indent), page.Connects.Count)
            If Not (page.Document Is Nothing) Then
                WriteDocument(page.Document, indent)
            Else
                Logger.Debug("page.Document                ".PadLeft(indent))
            End If
            If Not (page.Document Is Nothing) Then
                Logger.Debug("Event List             Count {0}".PadLeft(indent), page.EventList.Count)
            Else
                Logger.Debug("Event List             Count ".PadLeft(indent))
            End If
            Logger.Debug("ID                           {0}".PadLeft(indent), page.ID)
            Logger.Debug("Index                        {0}".PadLeft(indent), page.Index)
            Logger.Debug("Layer                  Count {0}".PadLeft(indent), page.Layers.Count)
            If Not (page.OLEObjects Is Nothing) Then
                Logger.Debug("OLEObjects                   {0}".PadLeft(indent), page.OLEObjects)
            Else
                Logger.Debug("OLEObjects                   ".PadLeft(indent))
            End If
            If Not (page.PageSheet Is Nothing) Then
                Logger.Debug("Page Sheet              Name {0}".PadLeft(indent), page.PageSheet.Name)
            Else
                Logger.Debug("Page Sheet                   ".PadLeft(indent))
            End If
            Logger.Debug("Persists Events               {0}".PadLeft(indent), page.PersistsEvents)
            Logger.Debug("Print Title Count             {0}".PadLeft(indent), page.PrintTileCount)
            Logger.Debug("Shapes                  Count {0}".PadLeft(indent), page.Shapes.count)
            Logger.Debug("Stat                         {0}".PadLeft(indent), page.Stat)
        Catch ex As Exception
            Logger.Debug("Unhandled exception in WritePage -- {0}", ex.Message)
        End Try

        Logger.Debug(" ")

    End Sub

    ' WriteShape: Takes a Visio.Shape object and a indent value
    '
    Private Sub WriteShape(ByVal shape As Visio.Shape, ByVal indent As Integer)

        ' Logs the shape's properties and dumps its containing master through WriteMaster when
        ' there is one.
        Try
            Logger.Debug(" ")
            Logger.Debug("<!----------------- WriteShape {0} ----------------!>".PadLeft(indent), shape.Name)
            Logger.Debug(" ")
            Logger.Debug("NameU                        {0}".PadLeft(indent), shape.NameU)
            indent += 4
            If Not (shape.Application Is Nothing) Then
                Logger.Debug("Application             Name {0}".PadLeft(indent), shape.Application.Name)
            Else
                Logger.Debug("Application             Name ".PadLeft(indent))
            End If
            Logger.Debug("Characters             Count {0}".PadLeft(indent), shape.Characters.CharCount)
            Logger.Debug("Char Count                   {0}".PadLeft(indent), shape.CharCount)
            If Not (shape.ContainingMaster Is Nothing) Then
                WriteMaster(shape.ContainingMaster, indent)
                Logger.Debug("Containing Master       Name {0}".PadLeft(indent), shape.ContainingMaster.Name)
            Else
                Logger.Debug("Containing Master            ".PadLeft(indent))
            End If
            Logger.Debug("ContainingID                 {0}".PadLeft(indent), shape.ContainingMasterID)
            Logger.Debug("Char Count                   {0}".PadLeft(indent), shape.ContainingMasterID)
            Logger.Debug("Char Count                   {0}".PadLeft(indent), shape.CharCount)
            Logger.Debug("Char Count                   {0}".PadLeft(indent), shape.CharCount)
            Logger.Debug("Char Count                   {0}".PadLeft(indent), shape.CharCount)
            Logger.Debug("Char Count                   {0}".PadLeft(indent), shape.CharCount)
            Logger.Debug("Char Count                   {0}".PadLeft(indent), shape.CharCount)

        Catch ex As Exception
            Logger.Debug("Unhandled exception in WriteShape -- {0}", ex.Message)
        End Try

        Logger.Debug(" ")

    End Sub

    ' WriteQueryDefs: Takes a DAO.QueryDefs object and a indent value
    '
    Private Sub WriteQueryDefs(ByVal queries As DAO.QueryDefs, ByVal indent As Integer)

        ' Logs how many query definitions there are; the Catch behaviour matches WriteDocument.
        Try
            Logger.Debug(" ")
            Logger.Debug("<!--------------- WriteQueryDefs {0} ---------------!>".PadLeft(indent), queries.Count)
            Logger.Debug(" ")
        Catch ex As Exception
            Logger.Debug("Unhandled exception in WriteQueryDefs -- {0}", ex.Message)
        End Try

        Logger.Debug(" ")

    End Sub

    ' WriteQuery: Takes a DAO.QueryDef object and a indent value
    '
    Private Sub WriteQuery(ByVal query As DAO.QueryDef, ByVal indent As Integer)

        ' Logs the query's name and SQL; the Catch behaviour matches WriteDocument.
        Try
            Logger.Debug(" ")
            Logger.Debug("<!----------------- WriteQuery {0} -----------------!>".PadLeft(indent), query.Name)
            Logger.Debug(" ")
            indent += 4
            Logger.Debug("SQL                          {0}".PadLeft(indent), query.SQL)
        Catch ex As Exception
            Logger.Debug("Unhandled exception in WriteQuery -- {0}", ex.Message)
        End Try

        Logger.Debug(" ")

    End Sub

    ' WriteTableDef: Takes a DAO.TableDef object and a indent value
    '
    Private Sub WriteTableDef(ByVal def As DAO.TableDef, ByVal indent As Integer)

        ' Logs the table's name; the Catch behaviour matches WriteDocument.
        Try
            Logger.Debug(" ")
            Logger.Debug("<!--------------- WriteTableDef {0} ----------------!>".PadLeft(indent), def.Name)
            Logger.Debug(" ")
        Catch ex As Exception
            Logger.Debug("Unhandled exception in WriteTableDef -- {0}", ex.Message)
        End Try

        Logger.Debug(" ")

    End Sub

    ' WriteApplication: Takes a Access.Application object and a indent value
    '
    Public Sub WriteApplication(ByVal accessApp As Access.Application, ByVal indent As Integer)

        ' Does nothing for Nothing. Otherwise it logs the Access instance's properties, and the
        ' Catch behaviour matches WriteDocument.
        If accessApp Is Nothing Then
        Else
            Try
                Logger.Debug(" ")
                Logger.Debug("<!------------- WriteApplication {0} --------------!>".PadLeft(indent), accessApp.Name)
                Logger.Debug(" ")
                indent += 4
                If Not (accessApp.AnswerWizard Is Nothing) Then
                    If Not (accessApp.AnswerWizard.Application Is Nothing) Then
                        Logger.Debug("AnswerWizard.Application.Name {0}".PadLeft(indent), accessApp.AnswerWizard.Application.Name)
                    End If
                    If Not (accessApp.AnswerWizard.Files Is Nothing) Then
                        Logger.Debug("AnswerWizard.Files     Count {0}".PadLeft(indent), accessApp.AnswerWizard.Files.Count)
                    End If
                    Logger.Debug("AnswerWizard.Creator         {0}".PadLeft(indent), accessApp.AnswerWizard.Creator)
                    If Not (accessApp.AnswerWizard.Parent Is Nothing) Then
                        Logger.Debug("AnswerWizard.Parent.Name     {0}".PadLeft(indent), accessApp.AnswerWizard.Parent.Name)
                    End If
                Else
                    Logger.Debug("AnswerWizard                 ".PadLeft(indent))
                End If
                If Not (accessApp.Application Is Nothing) Then
                    Logger.Debug("Application.Name             {0}".PadLeft(indent), accessApp.Application.Name)
                Else
                    Logger.Debug("Application.Name             ".PadLeft(indent))
                End If
                If Not (accessApp.Assistant Is Nothing) Then
                    Logger.Debug("Assistant                    {0}".PadLeft(indent), accessApp.Assistant.Name)
                Else
                    Logger.Debug("Assistant                    ".PadLeft(indent))
                End If
                Logger.Debug("AutoCorrect                  {0}".PadLeft(indent), accessApp.AutoCorrect)
                Logger.Debug("AutomationSecurity           {0}".PadLeft(indent), accessApp.AutomationSecurity)
                Logger.Debug("BrokenReference              {0}".PadLeft(indent), accessApp.BrokenReference)
                Logger.Debug("Build                        {0}".PadLeft(indent), accessApp.Build)
                If Not (accessApp.CodeContextObject Is Nothing) Then
                    Logger.Debug("CodeContextObject            {0}".PadLeft(indent), accessApp.CodeContextObject)
                Else
                    Logger.Debug("CodeContextObject            ".PadLeft(indent))
                End If
                If Not (accessApp.CodeData Is Nothing) Then
                    Logger.Debug("CodeData                     {0}".PadLeft(indent), accessApp.CodeData)
                Else
                    Logger.Debug("CodeData                     ".PadLeft(indent))
                End If
                If Not (accessApp.CodeProject Is Nothing) Then
                    Logger.Debug("CodeProject                  {0}".PadLeft(indent), accessApp.CodeProject)
                Else
                    Logger.Debug("CodeProject                  ".PadLeft(indent))
                End If
                If Not (accessApp.COMAddIns Is Nothing) Then
                    Logger.Debug("COMAddIns              Count {0}".PadLeft(indent), accessApp.COMAddIns.Count)
                Else
                    Logger.Debug("COMAddIns              ".PadLeft(indent))
                End If
                If Not (accessApp.CommandBars Is Nothing) Then
                    Logger.Debug("CommandBars            Count {0}".PadLeft(indent), accessApp.CommandBars.Count)
                Else
                    Logger.Debug("CommandBars            ".PadLeft(indent))
                End If
                If Not (accessApp.CurrentData Is Nothing) Then
                    Logger.Debug("CurrentData                  {0}".PadLeft(indent), accessApp.CurrentData)
                Else
                    Logger.Debug("CurrentData                  ".PadLeft(indent))
                End If
                Logger.Debug("CurrentObjectName            {0}".PadLeft(indent), accessApp.CurrentObjectName)
                Logger.Debug("CurrentObjectType            {0}".PadLeft(indent), accessApp.CurrentObjectType)
                If Not (accessApp.CurrentProject Is Nothing) Then
                    Logger.Debug("CurrentProject          Name {0}".PadLeft(indent), accessApp.CurrentProject.Name)
                Else
                    Logger.Debug("CurrentProject          ".PadLeft(indent))
                End If

                If Not (accessApp.DataAccessPages Is Nothing) Then
                    Logger.Debug("DataAccessPages        Count {0}".PadLeft(indent), accessApp.DataAccessPages.Count)
                Else
                    Logger.Debug("DataAccessPages        ".PadLeft(indent))
                End If

                If Not (accessApp.DBEngine Is Nothing) Then
                    Logger.Debug("DBEngine.Version             {0}".PadLeft(indent), accessApp.DBEngine.Version)
                Else
                    Logger.Debug("DBEngine.Version             ".PadLeft(indent))
                End If

                Logger.Debug("DefaultWebOptions            {0}".PadLeft(indent), accessApp.DefaultWebOptions)

                If Not (accessApp.Forms Is Nothing) Then
                    Logger.Debug("Forms                  Count {0}".PadLeft(indent), accessApp.Forms.Count)
                Else
                    Logger.Debug("Forms                  ".PadLeft(indent))
                End If

                Logger.Debug("IsCompiled                   {0}".PadLeft(indent), accessApp.IsCompiled)

                If Not (accessApp.Modules Is Nothing) Then
                    Logger.Debug("Modules                Count {0}".PadLeft(indent), accessApp.Modules.Count)
                Else
                    Logger.Debug("Modules                ".PadLeft(indent))
                End If

                Logger.Debug("Product Code                 {0}".PadLeft(indent), accessApp.ProductCode)
                If Not (accessApp.Reports Is Nothing) Then
                    Logger.Debug("Reports                Count {0}".PadLeft(indent), accessApp.Reports.Count)
                Else
                    Logger.Debug("Reports                ".PadLeft(indent))
                End If

                Logger.Debug("Version                      {0}".PadLeft(indent), accessApp.Version)
                Logger.Debug("Visible                      {0}".PadLeft(indent), accessApp.Visible)

            Catch ex As Exception
                Logger.Debug("Unhandled exception in WriteApplication -- {0}", ex.Message)
            End Try

            Logger.Debug(" ")
        End If

    End Sub

End Class

' Stand-in for Microsoft Access's object library (Microsoft.Office.Interop.Access), which can't be
' had here. It works on the text database file that the DAO stand-in reads, and writes one line to
' standard output for each thing a user of Access would see: an object opened, a new-object
' window, an object deleted.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Access

    Public Enum AcObjectType
        acTable
        acQuery
        acForm
        acReport
    End Enum

    Public Enum AcCommand
        acCmdNewObjectTable
        acCmdNewObjectQuery
        acCmdNewObjectForm
        acCmdNewObjectReport
    End Enum

    Public Enum AcView
        acViewNormal
        acViewDesign
        acViewPreview
    End Enum

    Public Enum AcFormView
        acNormal
        acDesign
    End Enum

    Public Enum AcOpenDataMode
        acEdit
    End Enum

    Public Enum AcFormOpenDataMode
        acFormEdit
        acFormReadOnly
    End Enum

    Public Enum AcWindowMode
        acWindowNormal
        acHidden
    End Enum

    Public Enum AcCloseSave
        acSavePrompt
        acSaveNo
    End Enum

    Public Enum AcQuitOption
        acQuitSaveAll
    End Enum

    <ProgId("Access.Application")> Public Class Application
        Implements IPersistFile

        Public Property Visible As Boolean
        Public ReadOnly Property Name As String = "Access"
        ''' <summary>
        ''' Only the bar named Menu Bar exists here, so asking CommandBars for any other name
        ''' throws, whereas Access itself has many built-in bars, Menu Bar among them.
        ''' </summary>
        Public ReadOnly Property CommandBars As New CommandBars("Menu Bar")
        Public ReadOnly Property DoCmd As DoCmd
        ''' <summary>Nothing while no database is open.</summary>
        Public ReadOnly Property CurrentProject As CurrentProject
        ''' <summary>The forms and reports that are open.</summary>
        Public ReadOnly Property Forms As New Forms
        Public ReadOnly Property Reports As New Reports

        ' Read by the add-in's logging dump alone.
        Public ReadOnly AnswerWizard, Assistant, AutoCorrect, CodeContextObject, CodeData, CodeProject,
            COMAddIns, CurrentData, DataAccessPages, DBEngine, DefaultWebOptions, Modules As Object
        Public ReadOnly AutomationSecurity, Build, CurrentObjectType As Integer
        Public ReadOnly BrokenReference, IsCompiled As Boolean
        Public ReadOnly CurrentObjectName As String = ""
        Public ReadOnly ProductCode As String = ""
        ''' <summary>
        ''' A fixed text here, where Access gives its version number.
        ''' </summary>
        Public ReadOnly Version As String = "stand-in"

        Public Sub New()
            _DoCmd = New DoCmd(Me)
        End Sub

        Public ReadOnly Property Application As Object
            Get
                Return Me
            End Get
        End Property

        Public Sub OpenCurrentDatabase(ByVal filepath As String, Optional ByVal Exclusive As Boolean = False)
            If Not File.Exists(filepath) Then Throw New FileNotFoundException("Access can't find the database " & filepath)
            _CurrentProject = New CurrentProject(Path.GetFullPath(filepath))
        End Sub

        Public Sub CloseCurrentDatabase()
            _CurrentProject = Nothing
            Forms.Clear()
            Reports.Clear()
        End Sub

        Public Sub RunCommand(ByVal Command As AcCommand)
            Console.WriteLine("Access: new {0} window on {1}", Command.ToString().Substring("acCmdNewObject".Length), CurrentProject.Name)
        End Sub

        ''' <summary>
        ''' The setting is dropped here, whereas Access stores it as the named option's new value.
        ''' </summary>
        Public Sub SetOption(ByVal OptionName As String, ByVal Setting As Object)
        End Sub

        ''' <summary>
        ''' Option is ignored and nothing is saved here, whereas Access with acQuitSaveAll saves all
        ''' objects without asking before it quits.
        ''' </summary>
        Public Sub Quit(Optional ByVal [Option] As AcQuitOption = AcQuitOption.acQuitSaveAll)
            CloseCurrentDatabase()
            RunningObjects.Revoke(Me)
        End Sub

        Private Sub Load(ByVal pszFileName As String, ByVal dwMode As Integer) Implements IPersistFile.Load
            OpenCurrentDatabase(pszFileName)
        End Sub

        Private Sub GetClassID(ByRef pClassID As Guid) Implements IPersistFile.GetClassID
            pClassID = GetType(Application).GUID
        End Sub

        Private Function IsDirty() As Integer Implements IPersistFile.IsDirty
            Return 1
        End Function

        Private Sub Save(ByVal pszFileName As String, ByVal fRemember As Boolean) Implements IPersistFile.Save
        End Sub

        Private Sub SaveCompleted(ByVal pszFileName As String) Implements IPersistFile.SaveCompleted
        End Sub

        Private Sub GetCurFile(ByRef ppszFileName As String) Implements IPersistFile.GetCurFile
            ppszFileName = CurrentProject.FullName
        End Sub
    End Class

    Public Class CurrentProject
        Public ReadOnly Property FullName As String

        Public Sub New(ByVal fullName As String)
            Me.FullName = fullName
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return IO.Path.GetDirectoryName(FullName)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(FullName)
            End Get
        End Property
    End Class

    Public Class DoCmd
        Private ReadOnly access As Application

        Friend Sub New(ByVal access As Application)
            Me.access = access
        End Sub

        Public Sub OpenTable(ByVal TableName As String, Optional ByVal View As AcView = AcView.acViewNormal,
                             Optional ByVal DataMode As AcOpenDataMode = AcOpenDataMode.acEdit)
            Show(Find("Table", TableName), View.ToString())
        End Sub

        Public Sub OpenQuery(ByVal QueryName As String, Optional ByVal View As AcView = AcView.acViewNormal,
                             Optional ByVal DataMode As AcOpenDataMode = AcOpenDataMode.acEdit)
            Show(Find("Query", QueryName), View.ToString())
        End Sub

        ''' <summary>
        ''' FilterName, WhereCondition and DataMode are ignored here, so the form is never filtered
        ''' or read-only, whereas Access applies them to the records it shows.
        ''' </summary>
        Public Sub OpenForm(ByVal FormName As String, Optional ByVal View As AcFormView = AcFormView.acNormal,
                            Optional ByVal FilterName As Object = Nothing, Optional ByVal WhereCondition As Object = Nothing,
                            Optional ByVal DataMode As AcFormOpenDataMode = AcFormOpenDataMode.acFormEdit,
                            Optional ByVal WindowMode As AcWindowMode = AcWindowMode.acWindowNormal)
            Dim fields() As String = Find("Form", FormName)
            If Not access.Forms.Contains(FormName) Then access.Forms.Add(New Form With {.Name = FormName, .RecordSource = fields(2)})
            If WindowMode <> AcWindowMode.acHidden Then Show(fields, View.ToString())
        End Sub

        Public Sub OpenReport(ByVal ReportName As String, Optional ByVal View As AcView = AcView.acViewNormal,
                              Optional ByVal FilterName As Object = Nothing, Optional ByVal WhereCondition As Object = Nothing,
                              Optional ByVal WindowMode As AcWindowMode = AcWindowMode.acWindowNormal)
            Dim fields() As String = Find("Report", ReportName)
            If Not access.Reports.Contains(ReportName) Then access.Reports.Add(New Report With {.Name = ReportName, .RecordSource = fields(2)})
            If WindowMode <> AcWindowMode.acHidden Then Show(fields, View.ToString())
        End Sub

        ''' <summary>
        ''' Save is ignored, and only forms and reports are tracked, so closing a table or query
        ''' changes nothing here, whereas Access closes that object's window and, for acSavePrompt,
        ''' asks whether to save changes.
        ''' </summary>
        Public Sub Close(ByVal ObjectType As AcObjectType, ByVal ObjectName As String, Optional ByVal Save As AcCloseSave = AcCloseSave.acSavePrompt)
            If ObjectType = AcObjectType.acForm Then access.Forms.Remove(ObjectName)
            If ObjectType = AcObjectType.acReport Then access.Reports.Remove(ObjectName)
        End Sub

        ''' <summary>
        ''' An empty body here, whereas Access restores a maximized or minimized window to its
        ''' former size.
        ''' </summary>
        Public Sub Restore()
        End Sub

        ''' <summary>Rewrites the database file without that object.</summary>
        Public Sub DeleteObject(ByVal ObjectType As AcObjectType, ByVal ObjectName As String)
            Dim kind As String = ObjectType.ToString().Substring(2)
            Find(kind, ObjectName)
            Dim kept As New List(Of String)
            For Each line As String In File.ReadAllLines(access.CurrentProject.FullName)
                If Not line.StartsWith(kind & ControlChars.Tab & ObjectName & ControlChars.Tab) AndAlso line <> kind & ControlChars.Tab & ObjectName Then kept.Add(line)
            Next
            File.WriteAllLines(access.CurrentProject.FullName, kept)
            Console.WriteLine("Access: {0} {1} deleted", kind, ObjectName)
        End Sub

        ''' <summary>The object's fields in the open database; Access's error when it has none of that name.</summary>
        Private Function Find(ByVal kind As String, ByVal name As String) As String()
            If access.CurrentProject Is Nothing Then Throw New InvalidOperationException("No database is open.")
            For Each fields() As String In DAO.Database.ReadObjects(access.CurrentProject.FullName)
                If fields(0) = kind AndAlso fields(1) = name Then Return fields
            Next
            Throw New ArgumentException(String.Format("The object '{0}' isn't in the database.", name))
        End Function

        Private Shared Sub Show(ByVal fields() As String, ByVal view As String)
            Console.WriteLine("Access: {0} {1} opened in {2}", fields(0), fields(1), view)
        End Sub
    End Class

    Public Class Form
        Public Property Name As String
        Public Property RecordSource As String
    End Class

    Public Class Report
        Public Property Name As String
        Public Property RecordSource As String
    End Class

    Public Class Forms
        Inherits KeyedCollection(Of String, Form)
        Protected Overrides Function GetKeyForItem(ByVal item As Form) As String
            Return item.Name
        End Function
    End Class

    Public Class Reports
        Inherits KeyedCollection(Of String, Report)
        Protected Overrides Function GetKeyForItem(ByVal item As Report) As String
            Return item.Name
        End Function
    End Class

End Namespace

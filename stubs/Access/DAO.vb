' Stand-in for the Access database engine's object library (DAO), which can't be had here.
' A database is a text file, one object a line, its fields split by a tab:
'   Table<TAB>name, Query<TAB>name<TAB>SQL, Form<TAB>name<TAB>record source, Report<TAB>name<TAB>record source
Imports System.Collections.ObjectModel
Imports System.IO

Namespace DAO

    Public Class DBEngine
        ''' <summary>
        ''' Options and ReadOnly are ignored here, whereas DAO opens the database exclusive or
        ''' read-only as they ask.
        ''' </summary>
        Public Function OpenDatabase(ByVal Name As String, Optional ByVal Options As Object = Nothing,
                                     Optional ByVal [ReadOnly] As Object = Nothing) As Database
            Return New Database(Name)
        End Function
    End Class

    Public Class Database
        ' DAO's containers, in DAO's order: 2 is Forms, 5 is Reports.
        Private Shared ReadOnly containerNames() As String =
            {"DataAccessPages", "Databases", "Forms", "Modules", "Relationships", "Reports", "Scripts", "SysRel", "Tables"}

        Public ReadOnly Property Name As String
        Public ReadOnly Property TableDefs As New TableDefs
        Public ReadOnly Property QueryDefs As New QueryDefs
        Public ReadOnly Property Containers As New Containers

        Public Sub New(ByVal name As String)
            Me.Name = name
            For Each containerName As String In containerNames
                Containers.Add(New Container With {.Name = containerName})
            Next
            For Each fields() As String In ReadObjects(name)
                Select Case fields(0)
                    Case "Table" : TableDefs.Add(New TableDef With {.Name = fields(1)})
                    Case "Query" : QueryDefs.Add(New QueryDef With {.Name = fields(1), .SQL = fields(2)})
                End Select
                For Each container As Container In Containers
                    If container.Name = fields(0) & "s" Then container.Documents.Add(New Document With {.Name = fields(1)})
                Next
            Next
        End Sub

        ''' <summary>
        ''' Does nothing here, since New reads the file whole, whereas DAO's Close releases the
        ''' database, and its objects can't be used afterwards.
        ''' </summary>
        Public Sub Close()
        End Sub

        ''' <summary>The database file's objects, each as its fields: kind, name and text (empty when absent).</summary>
        Public Shared Function ReadObjects(ByVal path As String) As List(Of String())
            Dim objects As New List(Of String())
            For Each line As String In File.ReadAllLines(path)
                If line.Trim() = "" Then Continue For
                Dim fields() As String = line.Split(ControlChars.Tab)
                objects.Add({fields(0), fields(1), If(fields.Length > 2, fields(2), "")})
            Next
            Return objects
        End Function
    End Class

    Public Class TableDef
        Public Property Name As String
    End Class

    Public Class QueryDef
        Public Property Name As String
        Public Property SQL As String
    End Class

    Public Class Container
        Public Property Name As String
        Public ReadOnly Property Documents As New Documents
    End Class

    Public Class Document
        Public Property Name As String
    End Class

    Public Class TableDefs
        Inherits Collection(Of TableDef)
    End Class

    Public Class QueryDefs
        Inherits Collection(Of QueryDef)
    End Class

    Public Class Containers
        Inherits Collection(Of Container)
    End Class

    Public Class Documents
        Inherits Collection(Of Document)
    End Class

End Namespace

' Stand-in for two things that can't be had here: COM's running object table, where a program
' that runs registers its application object, and the one VB runtime member that needs it,
' GetObject, which always fails under Mono. Being a module in the global namespace of a referenced
' assembly, this GetObject is found before the runtime's, so the add-ins' calls stay as written.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices.ComTypes

''' <summary>The application objects running in this process, by ProgId (case does not matter).</summary>
Public Class RunningObjects
    Private Shared ReadOnly table As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public Shared Sub Register(ByVal progId As String, ByVal running As Object)
        SyncLock table
            table(progId) = running
        End SyncLock
    End Sub

    ''' <summary>Takes the object out of the table, as a program that quits leaves it.</summary>
    Public Shared Sub Revoke(ByVal running As Object)
        SyncLock table
            For Each progId As String In New List(Of String)(table.Keys)
                If table(progId) Is running Then table.Remove(progId)
            Next
        End SyncLock
    End Sub

    Public Shared Function Find(ByVal progId As String) As Object
        SyncLock table
            Dim running As Object = Nothing
            table.TryGetValue(progId, running)
            Return running
        End SyncLock
    End Function
End Class

Public Module Interaction
    ''' <summary>
    ''' No path: the running object of that class, else error 429 as the runtime raises it.
    ''' "": a new object. A file path: a new object that loads the file through IPersistFile.
    ''' </summary>
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName Is Nothing Then
            Dim running As Object = RunningObjects.Find([Class])
            If running Is Nothing Then Throw New Exception("Cannot create ActiveX component.")
            Return running
        End If
        Dim created As Object = CreateObject([Class])
        If PathName <> "" Then CType(created, IPersistFile).Load(PathName, 0)
        Return created
    End Function
End Module

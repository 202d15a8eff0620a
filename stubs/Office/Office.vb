' Stand-in for Microsoft Office's shared command bar library (Microsoft.Office.Core), which can't
' be had here. It holds the menus and buttons that the add-ins put on their host's bars, and a
' button's Execute raises its Click as a user's click would.
Imports System.Collections.Generic

Namespace Microsoft.Office.Core

    Public Enum MsoControlType
        msoControlButton
        msoControlPopup
    End Enum

    Public Enum MsoButtonStyle
        msoButtonAutomatic
        msoButtonCaption
    End Enum

    ''' <summary>The bars a host has, found by name.</summary>
    Public Class CommandBars
        Implements IEnumerable
        Private ReadOnly bars As New List(Of CommandBar)

        Public Sub New(ByVal ParamArray names() As String)
            For Each name As String In names
                bars.Add(New CommandBar(name))
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As CommandBar
            Get
                Dim bar As CommandBar = bars.Find(Function(b) b.Name = name)
                If bar Is Nothing Then Throw New ArgumentException("No command bar named " & name)
                Return bar
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return bars.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return bars.GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Public ReadOnly Property Name As String
        Public ReadOnly Property Controls As New CommandBarControls

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class CommandBarControls
        Implements IEnumerable
        Private ReadOnly items As New List(Of CommandBarControl)

        ''' <summary>Adds a button, or a popup menu when Type is msoControlPopup.</summary>
        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing,
                            Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing,
                            Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            Dim control As CommandBarControl
            ' Id, Parameter, Before and Temporary are ignored here, so every control is a new
            ' blank one added at the end, whereas Office can copy a built-in control by Id and
            ' place the new control before Before.
            If Type IsNot Nothing AndAlso CType(Type, MsoControlType) = MsoControlType.msoControlPopup Then
                control = New CommandBarPopup
            Else
                control = New CommandBarButton
            End If
            items.Add(control)
            Return control
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public MustInherit Class CommandBarControl
        Public Property Caption As String = ""
        Public Property Tag As String = ""
        Public Property Visible As Boolean = True
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
        Public Property Style As MsoButtonStyle
        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        ''' <summary>Clicks the button.</summary>
        Public Sub Execute()
            Dim cancelDefault As Boolean
            RaiseEvent Click(Me, cancelDefault)
        End Sub
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
        Public ReadOnly Property Controls As New CommandBarControls
    End Class

End Namespace

Imports System.Windows.Forms

''' <summary>
''' Answers the modal dialogs that a call opens, in the order they open: a Windows Forms timer,
''' started before the call, ticks inside each dialog's modal loop.
''' </summary>
Public Module Dialogs
    ''' <summary>What each dialog showed, see Describe.</summary>
    Public ReadOnly Shown As New List(Of String)

    Public Sub Answer(ByVal action As Action, ByVal ParamArray answers() As Action(Of Form))
        Dim handled As New HashSet(Of Form)
        Dim answered As Integer = 0
        Shown.Clear()
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    For Each dialog As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                        If dialog.Visible AndAlso handled.Add(dialog) Then
                            Shown.Add(Describe(dialog))
                            If answered = answers.Length Then Throw New InvalidOperationException("unexpected dialog: " & Describe(dialog))
                            answered += 1
                            Dim answer As Action(Of Form) = answers(answered - 1)
                            dialog.BeginInvoke(Sub() answer(dialog))
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        If answered < answers.Length Then Throw New InvalidOperationException("dialogs expected but not shown: " & (answers.Length - answered))
    End Sub

    ''' <summary>The dialog's caption, a message box's text and the texts of its controls.</summary>
    Public Function Describe(ByVal dialog As Form) As String
        Dim texts As New List(Of String) From {dialog.Text}
        Dim message As Reflection.FieldInfo = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        If message IsNot Nothing Then texts.Add(CStr(message.GetValue(dialog)))
        AddTexts(dialog, texts)
        Return String.Join(" | ", texts)
    End Function

    Private Sub AddTexts(ByVal parent As Control, ByVal texts As List(Of String))
        For Each child As Control In parent.Controls
            texts.Add(child.Text)
            AddTexts(child, texts)
        Next
    End Sub

    ''' <summary>Clicks the dialog's button of that text.</summary>
    Public Function Press(ByVal text As String) As Action(Of Form)
        Return Sub(dialog) Find(Of Button)(dialog, Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Function

    ''' <summary>Types the file's path into a file dialog and opens it.</summary>
    Public Function Choose(ByVal path As String) As Action(Of Form)
        Return Sub(dialog)
                   Find(Of ComboBox)(dialog, Function(box) box.Text = "").Text = path
                   Press("Open")(dialog)
               End Sub
    End Function

    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal fits As Func(Of T, Boolean)) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T AndAlso fits(CType(child, T)) Then Return CType(child, T)
            Dim found As T = Find(Of T)(child, fits)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function
End Module

Imports System.Diagnostics
''' <summary>
''' Has only shared members, and MustInherit keeps it from being instantiated directly. Output goes
''' through System.Diagnostics.Debug, so it reaches listeners only in builds that define the DEBUG
''' constant.
''' </summary>
Public MustInherit Class Logger

#Region " Properties "

    ''' <summary>
    ''' Nullable so the setting is read once, on first use. A value set through the property then
    ''' overrides the setting for the rest of the process.
    ''' </summary>
    Private Shared s_TraceEnable As Boolean? = Nothing
    Public Shared Property TraceEnable() As Boolean
        Get
            If (s_TraceEnable Is Nothing) Then
                s_TraceEnable = My.Settings.TraceEnabled()
            End If
            Return CType(s_TraceEnable, Boolean)
        End Get
        Set(value As Boolean)
            s_TraceEnable = value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy read and override as TraceEnable.
    ''' </summary>
    Private Shared s_DebugEnable As Boolean? = Nothing
    Public Shared Property DebugEnable() As Boolean
        Get
            If (s_DebugEnable Is Nothing) Then
                s_DebugEnable = My.Settings.DebugEnabled()
            End If
            Return CType(s_DebugEnable, Boolean)
        End Get
        Set(value As Boolean)
            s_DebugEnable = value
        End Set
    End Property

#End Region

#Region " Logger Functions "

    ''' <summary>
    ''' Clear Debug output
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Clear()
        Trace("Clear")
        ' Only flushes the Debug listeners; output already written stays.
        System.Diagnostics.Debug.Flush()
    End Sub
    ''' <summary>
    ''' Reset
    ''' </summary>
    ''' <remarks></remarks>
    Shared Sub Reset()
        Clear()
        Trace("Reset")
    End Sub

#End Region

#Region " Log Functions Trace "

    ''' <summary>
    ''' write a message to the listener(s), if TraceEnable is true
    ''' Caller Info is obtained from the function stack
    ''' </summary>
    ''' <param name="message">Message</param>
    ''' <remarks></remarks>
    Public Shared Sub Trace(ByVal message As String, ByVal ParamArray args() As Object)
        If TraceEnable() Then
            ' message is a String.Format pattern, so literal braces must be doubled. GetFrame(1)
            ' gives the name of the calling method.
            System.Diagnostics.Debug.WriteLine("TRCE: " & "[" & New StackTrace().GetFrame(1).GetMethod().Name & "] " & String.Format(message, args))
        End If
    End Sub

#End Region

#Region " Log functions Debug"

    ''' <summary>
    ''' write a message to the listener(s), if DebugEnable is true
    ''' </summary>
    ''' <param name="message">Message</param>
    ''' <remarks></remarks>
    Public Shared Sub Debug(ByVal message As String, ByVal ParamArray args() As Object)
        If DebugEnable Then
            System.Diagnostics.Debug.WriteLine("DBUG: " + String.Format(message, args))
        End If
    End Sub
    ''' <summary>
    ''' write an error message to the listener(s), if DebugEnable is true
    ''' </summary>
    ''' <param name="message">Message</param>
    ''' <remarks></remarks>
    Public Shared Sub ErrorMsg(ByVal message As String, ByVal ParamArray args() As Object)
        ' Errors are gated by DebugEnable, not by a flag of their own.
        If DebugEnable Then
            System.Diagnostics.Debug.WriteLine("ERR: [" & New StackTrace().GetFrame(1).GetMethod().Name & "]" + String.Format(message, args))
        End If
    End Sub

#End Region

#Region " Logger Dump Functions "

    ''' <summary>
    ''' write the message and variables to the listener(s)
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Log(ByVal message As String, ByVal ParamArray args() As Object)
        ' Log writes regardless of either flag.
        System.Diagnostics.Debug.WriteLine(String.Format(message, args))
    End Sub

#End Region


End Class

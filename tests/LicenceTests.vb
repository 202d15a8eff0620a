Imports Microsoft.Win32
Imports Xunit
Imports Visio = Microsoft.Office.Interop.Visio

Public Class LicenceTests
    Inherits HostTest

    ''' <summary>
    ''' Opened again on each call, so each assert reads the current values. It returns Nothing when
    ''' the key is absent.
    ''' </summary>
    Private Shared Function StoredKey() As RegistryKey
        Return Registry.LocalMachine.OpenSubKey("SOFTWARE\BelbeLio")
    End Function

    ''' <summary>OnConnection makes the key once, with today's TrialDate, and leaves an existing key alone.</summary>
    <Fact> Public Sub ConnectionMakesTheTrialKeyOnce()
        Dim addIn As New BelbeLio.Connect
        ' HostTest's constructor deleted the key, so this first connection finds none and creates
        ' it.
        addIn.OnConnection(New Visio.Application, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, New Object() {})
        Assert.Equal(Today.ToShortDateString(), StoredKey().GetValue("TrialDate"))
        Assert.Equal("", StoredKey().GetValue("UserName"))
        Assert.Equal("", StoredKey().GetValue("KeyCode"))

        ' An older TrialDate is written and the add-in connects again, which shows that an
        ' existing key is not reset.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\BelbeLio").SetValue("TrialDate", "01/02/2020")
        addIn.OnConnection(New Visio.Application, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, New Object() {})
        Assert.Equal("01/02/2020", StoredKey().GetValue("TrialDate"))
    End Sub

    ''' <summary>A fresh install shows TrialPeriod, then loads its three menu buttons.</summary>
    <Fact> Public Sub FreshInstallShowsTheTrialThenLoads()
        Dim app As New Visio.Application
        RunVisio(app, Nothing, "")

        ' Shown(0) is the first dialog, which RunVisio answers with its leading Press("OK").
        Assert.Contains("trial period", Dialogs.Shown(0))
        Assert.Equal({"Access–Design View", "Access–Open Object", "Graph Access"}, Captions(app.CommandBars("Drawing Object Selected").Controls))
    End Sub

    ''' <summary>Past the trial, TrialEnd stores what is typed into it, and a wrong key leaves BelbeLio unloaded.</summary>
    <Fact> Public Sub TrialOverStoresAndRefusesAWrongKey()
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\BelbeLio")
        ' Twenty days back is past the 14-day limit checked below, so the trial-over dialog opens
        ' instead of the trial one.
        key.SetValue("TrialDate", Today.AddDays(-20).ToShortDateString())
        key.SetValue("UserName", "")
        key.SetValue("KeyCode", "")
        Dim app As New Visio.Application
        Dim typeWrongKey As Action(Of Windows.Forms.Form) =
            Sub(dialog)
                ' OfType keeps the dialog's direct TextBox children in Controls order. The first
                ' is filled as the name and the second as the key.
                Dim boxes As List(Of Windows.Forms.TextBox) = dialog.Controls.OfType(Of Windows.Forms.TextBox)().ToList()
                boxes(0).Text = "Alice Smith"
                boxes(1).Text = "ABCDEFGHIJKLMNOPQRSTUVWXYZABCD"
                Press("Register")(dialog)
            End Sub

        ' RunHost is called directly because RunVisio would add an OK for the trial dialog. Here
        ' the first dialog is answered by typeWrongKey and the second with OK.
        RunHost(Sub() OfficeHost.RunVisio(app), "", typeWrongKey, Press("OK"))

        Assert.Contains("trial period of BelbeLio is over", Dialogs.Shown(0))
        Assert.Equal("Alice Smith", StoredKey().GetValue("UserName"))
        Assert.Equal("ABCDEFGHIJKLMNOPQRSTUVWXYZABCD", StoredKey().GetValue("KeyCode"))
        ' An empty bar shows that the refused key stopped the add-in from adding its buttons.
        Assert.Equal(0, app.CommandBars("Drawing Object Selected").Controls.Count)
    End Sub

    ''' <summary>The rules under the gate: the trial's 14-day edge, and keys that keyCheck refuses.</summary>
    <Fact> Public Sub TrialEndsOnDayFourteenAndKeyCheckRefuses()
        Dim addIn As New BelbeLio.Connect
        ' Thirteen days back passes and fourteen fails, so the trial covers days 0 to 13.
        Assert.True(addIn.dateCheck(Today.AddDays(-13).ToShortDateString()))
        Assert.False(addIn.dateCheck(Today.AddDays(-14).ToShortDateString()))

        ' This call must open no dialog. The two-letter name below must open one, or Answer
        ' throws. shortName starts True, so a False result can only come from keyCheck.
        Assert.False(addIn.keyCheck("Alice Smith", "ABCDEFGHIJKLMNOPQRSTUVWXYZABCD"))
        Dim shortName As Boolean = True
        Dialogs.Answer(Sub() shortName = addIn.keyCheck("Al", "ABCDEFGHIJKLMNOPQRSTUVWXYZABCD"), Press("OK"))
        Assert.False(shortName)
    End Sub
End Class

Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports System.Diagnostics
Imports Extensibility

<GuidAttribute("3FD5BCC8-EFA3-4A54-A0D2-CF3ECCCDA176"), ProgId("AccessButtons.Connect")> Public Class Connect
    Implements Extensibility.IDTExtensibility2
    Public vsoApplication As Microsoft.Office.Interop.Access.Application
    Private applicationObject, addInInstance As Object
    ''' <summary>
    ''' These are fields, not locals, so the buttons stay referenced and their Click handlers
    ''' keep firing.
    ''' </summary>
    Public WithEvents menuButton As CommandBarButton
    Public WithEvents menuButton2 As CommandBarButton
    Public menu3 As CommandBarPopup

    Sub OnBeginShutdown(ByRef custom As System.Array) Implements IDTExtensibility2.OnBeginShutdown
    End Sub

    Sub OnAddInsUpdate(ByRef custom As System.Array) Implements IDTExtensibility2.OnAddInsUpdate
    End Sub

    Sub OnStartupComplete(ByRef custom As System.Array) Implements IDTExtensibility2.OnStartupComplete
        ' Runs after OnConnection, which has already set vsoApplication.
        addMouse()

    End Sub

    Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements IDTExtensibility2.OnDisconnection
    End Sub

    Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements IDTExtensibility2.OnConnection
        applicationObject = application
        addInInstance = addInInst
        ' Option Strict Off allows this implicit cast, which throws at run time if the host is
        ' not Access.
        vsoApplication = application
    End Sub

    Sub addMouse()
        Try
            Dim CommandBarsObj As Microsoft.Office.Core.CommandBars
            Dim CommandBarObj As Microsoft.Office.Core.CommandBar

            CommandBarsObj = vsoApplication.CommandBars
            CommandBarObj = CommandBarsObj.Item("Menu Bar")

            ' Temporary controls are not saved by the host, so each start adds the menu afresh
            ' without duplicates.
            menu3 = CommandBarObj.Controls.Add(Type:=MsoControlType.msoControlPopup, Temporary:=True)

            ' The ampersand makes L the menu's access key.
            menu3.Caption = "&BelbeLio"

            menuButton = menu3.Controls.Add(Type:=MsoControlType.msoControlButton, Temporary:=True)

            menuButton.Caption = "Open Database in Visio"

            menuButton2 = menu3.Controls.Add(Type:=MsoControlType.msoControlButton, Temporary:=True)

            menuButton2.Caption = "ProductSite.example"

        Catch ex As Exception
            ' If "Menu Bar" is missing or any Add fails, the menu stays partly built.
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub menuButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles menuButton.Click

        Process.Start("visio.exe")

    End Sub

    Private Sub menuButton2_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles menuButton2.Click

        Process.Start("iexplore.exe", "http://www.productsite.example/")

    End Sub

End Class

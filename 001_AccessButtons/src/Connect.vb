' Adds a custom menu to Access through a COM add-in: OnConnection stores the host object, and
' OnStartupComplete builds a popup on the "Menu Bar" command bar holding two buttons. The buttons
' are kept in WithEvents fields, so their Click events reach the handlers below, which start
' external programs. The other lifecycle methods do nothing.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports System.Diagnostics
Imports Extensibility

<GuidAttribute("3FD5BCC8-EFA3-4A54-A0D2-CF3ECCCDA176"), ProgId("AccessButtons.Connect")> Public Class Connect
    Implements Extensibility.IDTExtensibility2
    Public accessApplication As Microsoft.Office.Interop.Access.Application
    Private applicationObject, addInInstance As Object
    ''' <summary>
    ''' Assigning a control to one of these WithEvents fields is what connects its Handles clause; a
    ''' button not stored here would raise Click with no handler.
    ''' </summary>
    Public WithEvents visioButton As CommandBarButton
    Public WithEvents productSiteButton As CommandBarButton
    Public belbeLioMenu As CommandBarPopup

    Sub OnBeginShutdown(ByRef custom As System.Array) Implements IDTExtensibility2.OnBeginShutdown
    End Sub

    Sub OnAddInsUpdate(ByRef custom As System.Array) Implements IDTExtensibility2.OnAddInsUpdate
    End Sub

    Sub OnStartupComplete(ByRef custom As System.Array) Implements IDTExtensibility2.OnStartupComplete
        ' Runs after OnConnection, which has already set accessApplication.
        addMenu()

    End Sub

    Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements IDTExtensibility2.OnDisconnection
    End Sub

    Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements IDTExtensibility2.OnConnection
        applicationObject = application
        addInInstance = addInInst
        ' Option Strict Off lets the untyped host object go into the Access-typed field without an
        ' explicit cast, with the conversion checked at run time.
        accessApplication = application
    End Sub

    Sub addMenu()
        Try
            Dim CommandBarsObj As Microsoft.Office.Core.CommandBars
            Dim CommandBarObj As Microsoft.Office.Core.CommandBar

            CommandBarsObj = accessApplication.CommandBars
            CommandBarObj = CommandBarsObj.Item("Menu Bar")

            ' Temporary controls are not kept with Access's command bars, so the menu is built
            ' again on each startup instead of piling up.
            belbeLioMenu = CommandBarObj.Controls.Add(Type:=MsoControlType.msoControlPopup, Temporary:=True)

            ' The ampersand makes B the menu's access key.
            belbeLioMenu.Caption = "&BelbeLio"

            visioButton = belbeLioMenu.Controls.Add(Type:=MsoControlType.msoControlButton, Temporary:=True)

            visioButton.Caption = "Open Database in Visio"

            productSiteButton = belbeLioMenu.Controls.Add(Type:=MsoControlType.msoControlButton, Temporary:=True)

            productSiteButton.Caption = "ProductSite.example"

        Catch ex As Exception
            ' Any failure, such as no bar named "Menu Bar", is only shown to the user, and the
            ' buttons not yet created stay Nothing.
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub visioButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles visioButton.Click

        ' Visio is started by executable name alone, and no database path is passed to it.
        Process.Start("visio.exe")

    End Sub

    Private Sub productSiteButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles productSiteButton.Click

        ' The site opens in Internet Explorer, not the default browser.
        Process.Start("iexplore.exe", "http://www.productsite.example/")

    End Sub

End Class

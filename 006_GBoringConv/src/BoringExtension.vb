Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Starts the boring context menu when the host loads the plug-in and removes it when the host
''' ends.
''' </summary>
Public Class BoringExtension
    Implements IExtensionApplication

    Private ReadOnly _menu As New BoringContextMenu

    Public Sub Initialize() Implements IExtensionApplication.Initialize
        _menu.Init()
    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate
        _menu.Terminate()
    End Sub
End Class

Imports Inventor

''' <summary>Job 1: loading registers the commands and puts the weld button on the panel once.</summary>
Public Class LoadTests
    <Fact>
    Public Sub ActivateRegistersCommandsAndOneButtonDeactivateDeletesIt()
        Dim Host As New Session
        Dim Definitions = Host.App.CommandManager.ControlDefinitions
        ' Every command the add-in uses must be registered under its own internal name.
        For Each Name In {"WeldReverseLine", "WeldReverseArrow", "WeldBack", "WeldEdit", "WeldOk", "WeldCancel",
                          "EditWeldRedefy", "EditExistSymbol", "EditOriginView", "WeldButton"}
            Assert.Equal(Name, Definitions(Name).InternalName)
        Next
        Assert.Equal("Сварка ЕСКД", Definitions("WeldButton").DisplayName)
        Dim Panel = Host.App.UserInterfaceManager.CommandBars("DLxDrawingAnnotationPanelCmdBar").Controls
        ' The definitions already exist before this call, so this is a second activation; the
        ' panel still ends up with one WeldButton.
        Host.AddIn.Activate(New ApplicationAddInSite(Host.App), False)
        Assert.Equal({"WeldButton"}, Panel.Select(Function(c) c.InternalName))
        Assert.EndsWith(IO.Path.DirectorySeparatorChar, PathFolderDLL)
        Assert.True(IO.File.Exists(PathFolderDLL & "WeldSymbol.dll"))

        ' Deactivate empties the panel and deletes the definition, so looking it up afterwards
        ' throws.
        Host.AddIn.Deactivate()
        Assert.Empty(Panel)
        Assert.Throws(Of ArgumentException)(Function() Definitions("WeldButton"))
    End Sub
End Class

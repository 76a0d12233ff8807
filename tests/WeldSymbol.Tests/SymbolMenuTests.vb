Imports Inventor

''' <summary>Jobs 7 to 10: a placed weld symbol's right-click menu, copy, edit and reset.</summary>
Public Class SymbolMenuTests
    ''' <summary>A session with one weld symbol placed from (10, 10) to (14, 12).</summary>
    Private Shared Function Placed() As Session
        ' The six Work.dat lines become the symbol's texts, which the copy test later reads back
        ' as the first six WeldSymbol attribute values; the symbol is inserted at (10, 10) and
        ' given one leader point at (14, 12).
        Dim Host As New Session({"\к\5", "4", "Доп", "", "False", "True"})
        Host.StartPlacing()
        Host.FinishPlacing(14, 12)
        Return Host
    End Function

    ''' <summary>Selects the placed symbols and right-clicks: the menu as the add-in's handlers left it.</summary>
    Private Shared Function MenuFor(ByVal Host As Session, ByVal ParamArray Numbers() As Integer) As String()
        ' Cleared first so that the selection holds only the listed symbols and nothing left over
        ' from placing or an earlier call.
        Host.Drawing.SelectSet.Clear()
        For Each Number In Numbers
            Host.Drawing.SelectSet.Select(Host.Drawing.ActiveSheet.SketchedSymbols(Number))
        Next
        ' Each menu entry becomes its internal name, with " disabled" appended when its control
        ' definition is disabled, so one string array can be compared.
        Return Host.App.RightClick().Controls.Select(Function(c) c.InternalName & If(c.ControlDefinition.Enabled, "", " disabled")).ToArray()
    End Function

    <Fact>
    Public Sub MenuOffersCopyEditAndResetForOneWeldSymbolOnly()
        Dim Host = Placed()
        Dim Menu = MenuFor(Host, 1)
        ' Just after placing, the symbol has not been turned, so reset is offered but disabled;
        ' turning it by 0.5 below enables it.
        Assert.Equal({"EditWeldRedefy", "EditExistSymbol", "EditOriginView disabled"}, Menu.Take(3))
        Assert.Equal(11, Menu.Length)
        Host.Drawing.ActiveSheet.SketchedSymbols(1).Rotation = 0.5
        Assert.Equal("EditOriginView", MenuFor(Host, 1)(2))

        ' A second instance of the same definition, placed through the host's own symbols command,
        ' makes two selected symbols; then the menu holds only host entries.
        Host.Click("DrawingSymbolsCmd")
        Host.App.PlaceSymbol(30, 10, "GostWeld:1")
        Host.App.PressKey(27)
        Assert.Equal({"HostRepeat", "HostDelete", "HostPan", "HostZoomAll", "HostZoomWindow", "HostSpin"}, MenuFor(Host, 1, 2))
    End Sub

    <Fact>
    Public Sub CopyPlacesANewSymbolWithTheSameTexts()
        Dim Host = Placed()
        ' Work.dat is blanked before copying, so the texts checked on the copy can only have come
        ' from the selected symbol.
        SaveData(PathFolderDLL, "Work.dat", {"", "", "", "", "False", "False"})
        MenuFor(Host, 1)
        Host.ClickWithDialogOk("EditWeldRedefy")
        Host.App.PlaceSymbol(20, 10)
        Host.App.PressKey(27)
        Dim Copy = Host.FinishPlacing(24, 12)

        ' The copy is a new definition, the second one, not another instance of the first.
        Assert.Equal("GostWeld:2", Copy.Name)
        ' Reads the first six values of the WeldSymbol attribute set as strings, in stored order.
        Dim Texts = Function(d As SketchedSymbolDefinition) d.Sketch.AttributeSets("WeldSymbol").Take(6).Select(Function(a) CStr(a.Value))
        Assert.Equal({"\к\5", "4", "Доп", "", "False", "True"}, Texts(Copy))
        Assert.Equal(Texts(Host.Drawing.SketchedSymbolDefinitions(1)), Texts(Copy))
    End Sub

    <Fact>
    Public Sub EditDragsTheEndPointEditsTheTextAndOkRedrawsInPlace()
        Dim Host = Placed()
        Dim Sketch = Host.Drawing.SketchedSymbolDefinitions(1).Sketch
        ' Two extra points the add-in did not draw, so the edit runs over a sketch holding foreign
        ' geometry.
        Sketch.SketchPoints.Add(New Point2d(1, 1)) : Sketch.SketchPoints.Add(New Point2d(2, 2))     ' the user's own points
        MenuFor(Host, 1)
        Host.Click("EditExistSymbol")
        ' The press lands 0.1 from the leader end at (14, 12) and drags it to (15, 13); the move
        ' to (17, 10) happens after the drag.
        Host.App.MouseInput("down", 14.1, 12)
        Host.App.MouseInput("move", 15, 13)
        Host.App.MouseInput("up", 15, 13)
        Host.App.MouseInput("move", 17, 10)
        Host.App.RightClick()
        ' WeldEdit opens the weld dialog mid-edit; only the lower text is changed here, and WeldOk
        ' then commits.
        Session.Answering(Of frmWeldEdit)(Sub(f)
                                              f.txtDown.Text = "77"
                                              f.btnOk.PerformClick()
                                          End Sub, Sub() Host.Click("WeldEdit"))
        Host.Click("WeldOk")

        Assert.Equal({15.0, 13}, Session.EndOfLeader(Host.Drawing.SketchedSymbolDefinitions(1)))
        Assert.Contains(Sketch.SketchLines, Function(l) l.StartSketchPoint.Geometry.X = 15 AndAlso l.StartSketchPoint.Geometry.Y = 13 AndAlso l.EndSketchPoint.Geometry.Y = 13)
        Assert.Equal({"5", "77", "Доп"}, Sketch.TextBoxes.Select(Function(t) t.Text))
        ' A single definition remains, so Ok redraws the existing symbol rather than adding one.
        Assert.Equal(1, Host.Drawing.SketchedSymbolDefinitions.Count)
        Assert.Null(Host.App.TransactionManager.CurrentTransaction)
    End Sub

    <Fact>
    Public Sub EditCancelledOrEscapedLeavesTheSymbolAsItWas()
        Dim Host = Placed()
        Dim Lines = Host.Drawing.SketchedSymbolDefinitions(1).Sketch.SketchLines.Count
        ' Escape and the menu's cancel run in turn on the same host, so the second case starts
        ' from whatever the first left behind.
        Dim Cancels As Action() = {Sub() Host.App.PressKey(27), Sub()
                                                                    Host.App.RightClick()
                                                                    Host.Click("WeldCancel")
                                                                End Sub}
        For Each Cancel In Cancels
            MenuFor(Host, 1)
            Host.Click("EditExistSymbol")
            Host.App.MouseInput("down", 14, 12)
            Host.App.MouseInput("move", 15, 13)
            Host.App.MouseInput("up", 15, 13)
            Cancel()
            Assert.Equal({14.0, 12}, Session.EndOfLeader(Host.Drawing.SketchedSymbolDefinitions(1)))
            Assert.Equal(Lines, Host.Drawing.SketchedSymbolDefinitions(1).Sketch.SketchLines.Count)
            Assert.Null(Host.App.TransactionManager.CurrentTransaction)
            Assert.Null(Host.App.RunningInteraction)
        Next
    End Sub

    <Fact>
    Public Sub ResetTurnsAndScalesTheSymbolBack()
        Dim Host = Placed()
        Dim Symbol = Host.Drawing.ActiveSheet.SketchedSymbols(1)
        Symbol.Rotation = 0.5
        Symbol.Scale = 2
        MenuFor(Host, 1)
        Host.Click("EditOriginView")
        Assert.Equal({0.0, 1}, {Symbol.Rotation, Symbol.Scale})
    End Sub

    <Fact>
    Public Sub LeaderPointsFollowASymbolThatWasMoved()
        Dim Host = Placed()
        Dim Symbol = Host.Drawing.ActiveSheet.SketchedSymbols(1)
        ' Moving the insertion point from (10, 10) to (12, 11) shifts everything by (2, 1): the
        ' leader end (14, 12) becomes (16, 13), as the last triple shows.
        Symbol.Position = New Point2d(12, 11)
        Dim Coordinates As Double() = ConvertSketchLinesToCoordinateSet(Symbol)
        Assert.Equal(9, Coordinates.Length)
        ' Nine values are three x, y, z triples; the first triple is skipped and every z is 0.
        Assert.Equal({12.0, 11, 0, 16, 13, 0}, Coordinates.Skip(3))
    End Sub
End Class

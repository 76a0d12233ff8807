Imports Inventor

''' <summary>Jobs 2 and 6: placing a new weld symbol, and its cancel paths.</summary>
Public Class PlacingTests
    ''' <summary>
    ''' Saved dialog lines in Work.dat's layout: upper text with a mark and roughness, lower text
    ''' with a mark, two empty extra texts, circle ticked, assembly not.
    ''' </summary>
    ReadOnly Marked As String() = {"\к\5\Ra6,3\", "\оо\4", "", "", "True", "False"}

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub PlacingDrawsTheWeldSymbolIntoANewDefinition(ByVal FilledArrow As Boolean)
        Dim Host As New Session(Marked, FilledArrow)
        Host.StartPlacing()
        ' FinishPlacing picks the bend at (14, 12); the assertions show the leader starts at (10,
        ' 10).
        Dim Definition = Host.FinishPlacing(14, 12)

        Assert.Equal("GostWeld:1", Definition.Name)
        Dim Sketch = Definition.Sketch
        Dim Leader = Session.BaseLines(Definition)
        ' A filled arrow adds one leader line and one fill region to the plain arrow's two lines.
        Assert.Equal(If(FilledArrow, 3, 2), Leader.Length)
        Assert.Equal(If(FilledArrow, 1, 0), Sketch.SketchFillRegions.Count)
        Dim Last = Leader.Last()
        Assert.Equal({10.0, 10, 14, 12}, {Last.StartSketchPoint.Geometry.X, Last.StartSketchPoint.Geometry.Y, Last.EndSketchPoint.Geometry.X, Last.EndSketchPoint.Geometry.Y})
        ' The shelf starts at the bend point itself and runs right along y = 12 past x = 15.
        Assert.Contains(Sketch.SketchLines, Function(l) l.StartSketchPoint Is Last.EndSketchPoint AndAlso l.EndSketchPoint.Geometry.Y = 12 AndAlso l.EndSketchPoint.Geometry.X > 15)
        ' The mark codes are in no text box; the texts are "5 " with the space before the
        ' roughness kept, "Ra6,3" and "4".
        Assert.Equal({"5 ", "Ra6,3", "4"}, Sketch.TextBoxes.Select(Function(t) t.Text))
        Assert.Equal(2, Sketch.SketchArcs.Count)
        ' The circle carrying the WeldCircle attribute is drawn at the bend, x = 14, because the
        ' circle line is True.
        Assert.Equal(14, Sketch.SketchCircles.Single(Function(c) c.AttributeSets.NameIsUsed("WeldCircle")).CenterSketchPoint.Geometry.X)
        Assert.Equal({"WeldSymbol"}, Sketch.AttributeSets.Select(Function(s) s.Name))
        ' The stored lines gain the space before \Ra and a seventh value, 1.
        Assert.Equal({"\к\5 \Ra6,3\", "\оо\4", "", "", "True", "False", "1"}, Sketch.AttributeSets("WeldSymbol").Select(Function(a) CStr(a.Value)))
        Assert.Null(Host.App.TransactionManager.CurrentTransaction)
        Assert.Null(Host.App.RunningInteraction)
        ' Every symbol definition's node in the drawing browser is left hidden.
        Assert.All(Host.Drawing.BrowserPanes("DlHierarchy").TopNode.BrowserNodes(1).BrowserNodes(4).BrowserNodes, Sub(n) Assert.False(n.Visible))
    End Sub

    <Fact>
    Public Sub CancelEscOrAnotherCommandLeaveTheDrawingAsItWas()
        Dim Host As New Session
        ' Three ways out: WeldCancel from the right-click menu, Esc (key code 27), and starting
        ' another command; the same Host is reused, so placing must also restart cleanly after
        ' each.
        Dim Aborts As Action() = {Sub()
                                      Host.App.RightClick()
                                      Host.Click("WeldCancel")
                                  End Sub, Sub() Host.App.PressKey(27), Sub() Host.Click("HostPan")}
        For Each Abort In Aborts
            Host.StartPlacing()
            Host.MoveAndPick(14, 12)
            Abort()
            Assert.Equal(0, Host.Drawing.SketchedSymbolDefinitions.Count)
            Assert.Equal(0, Host.Drawing.ActiveSheet.SketchedSymbols.Count)
            Assert.Null(Host.App.TransactionManager.CurrentTransaction)
            Assert.Null(Host.App.RunningInteraction)
        Next
    End Sub

    <Fact>
    Public Sub EndingTheSymbolsCommandWithNothingPlacedRollsBack()
        Dim Host As New Session
        Host.ClickWithDialogOk("WeldButton")
        Assert.Equal("DrawingSymbolsCmd", Host.App.RunningCommand)
        ' Esc with nothing placed ends the symbols command; no definition remains and no
        ' transaction is left open.
        Host.App.PressKey(27)
        Assert.Equal(0, Host.Drawing.SketchedSymbolDefinitions.Count)
        Assert.Null(Host.App.TransactionManager.CurrentTransaction)
    End Sub

    <Fact>
    Public Sub AnotherDefinitionPlacedIsRemovedAndTheCommandRunsAgain()
        Dim Host As New Session
        Host.Drawing.SketchedSymbolDefinitions.Add("Другой")
        Host.ClickWithDialogOk("WeldButton")
        ' The user places a symbol of another definition instead of the weld one.
        Host.App.PlaceSymbol(20, 10, "Другой")
        ' Esc makes the add-in remove that symbol, report in a message naming GostWeld:1, and
        ' start the symbols command again.
        Dim Message = Session.MessageOf(Sub() Host.App.PressKey(27))
        Assert.Contains("GostWeld:1", Message)
        Assert.Equal(0, Host.Drawing.ActiveSheet.SketchedSymbols.Count)
        Assert.Equal("DrawingSymbolsCmd", Host.App.RunningCommand)
        Host.App.PlaceSymbol(10, 10)
        Host.App.PressKey(27)
        ' Two bends, (14, 12) and (16, 14), give three leader lines, against two for a single bend
        ' with a plain arrow.
        Assert.Equal(3, Session.BaseLines(Host.FinishPlacing(14, 12, 16, 14)).Length)
    End Sub

    <Fact>
    Public Sub BackRemovesTheLastPoint()
        Dim Host As New Session
        Host.StartPlacing()
        Host.MoveAndPick(14, 12)
        Host.MoveAndPick(16, 14)
        ' The preview polyline of the running interaction; its coordinates are x, y, z triples.
        Dim Preview = Host.App.RunningInteraction.InteractionGraphics.OverlayClientGraphics(1).LineStrips(0).CoordinateSet
        Host.App.RightClick()
        Host.Click("WeldBack")
        ' After WeldBack it holds 12 values, four x, y, z points.
        Assert.Equal(12, Preview.Coordinates.Length)
        Host.App.MouseInput("move", 18, 12)
        Host.App.RightClick()
        Host.Click("WeldOk")
        ' WeldOk does not add the cursor's (18, 12): the leader ends at the remaining bend (14,
        ' 12).
        Assert.Equal({14.0, 12}, Session.EndOfLeader(Host.Drawing.SketchedSymbolDefinitions(1)))
    End Sub

    <Theory>
    <InlineData(False, False)>
    <InlineData(True, False)>
    <InlineData(True, True)>
    Public Sub ReversedTextAndArrowAreDrawnOnTheOtherSide(ByVal ArrowAfterAClick As Boolean, ByVal FilledArrow As Boolean)
        Dim Host As New Session({"5", "", "", "", "False", "False"}, FilledArrow)
        Host.StartPlacing()
        Host.App.MouseInput("move", 14, 12)
        Host.App.RightClick()
        ' WeldReverseLine flips the shelf to run left of the bend, and the attribute stores
        ' ReverseLine as -1.
        Host.Click("WeldReverseLine")
        If ArrowAfterAClick Then Host.MoveAndPick(14, 12)                   ' the barb stays put from here on
        Host.Click("WeldReverseArrow")
        Dim Definition = Host.FinishPlacing(14, 12)                         ' a point picked twice is drawn once
        Dim Sketch = Definition.Sketch
        Assert.Equal("-1", Sketch.AttributeSets("WeldSymbol")("ReverseLine").Value)
        Assert.Contains(Sketch.SketchLines, Function(l) l.StartSketchPoint.Geometry.X = 14 AndAlso l.EndSketchPoint.Geometry.Y = 12 AndAlso l.EndSketchPoint.Geometry.X < 13)
        Dim Barb = Session.BaseLines(Definition)(If(FilledArrow, 1, 0)).StartSketchPoint.Geometry
        ' Cross product of the leader step (4, 2) with the barb's offset from (10, 10): a negative
        ' value puts the barb on the right when looking from the start toward the bend.
        Assert.True((Barb.Y - 10) * 4 - (Barb.X - 10) * 2 < 0, "the barb lies right of the leader")
    End Sub

    <Fact>
    Public Sub ANewDefinitionIsNumberedPastTheHighestOne()
        Dim Host As New Session
        Host.Drawing.SketchedSymbolDefinitions.Add("GostWeld:2")
        Host.StartPlacing()
        ' Numbering continues after the highest existing suffix, 2, rather than taking the free 1.
        Assert.Equal("GostWeld:3", Host.FinishPlacing(14, 12).Name)
    End Sub

    <Fact>
    Public Sub EditTextRebuildsThePreviewWithTheNewText()
        Dim Host As New Session({"5", "", "", "", "False", "False"})
        Host.StartPlacing()
        Host.App.MouseInput("move", 14, 12)
        Dim Graphics = Host.App.RunningInteraction.InteractionGraphics
        ' Width of the text preview: x of the strip's second point minus x of its first, the
        ' coordinates being x, y, z triples.
        Dim Width = Function() Graphics.OverlayClientGraphics(2).LineStrips(0).CoordinateSet.Coordinates(3) - Graphics.OverlayClientGraphics(2).LineStrips(0).CoordinateSet.Coordinates(0)
        Dim Before = Width()
        Host.App.RightClick()
        Session.Answering(Of frmWeldEdit)(Sub(f)
                                              ' The options tab is disabled while the dialog is
                                              ' opened from the placing menu.
                                              Assert.False(f.tbpOption.Enabled)
                                              f.txtUp.Text = "55555"
                                              f.btnOk.PerformClick()
                                          End Sub, Sub() Host.Click("WeldEdit"))
        ' The rebuilt preview has 8 overlay nodes over 9 data sets, and the longer text makes the
        ' strip more than three times as wide.
        Assert.Equal(8, Graphics.OverlayClientGraphics.Count)
        Assert.Equal(9, Graphics.GraphicsDataSets.Count)
        Assert.True(Width() > 3 * Before)
    End Sub

    <Fact>
    Public Sub WeldButtonInAPartDocumentSaysItIsForDrawings()
        Dim Host As New Session
        Host.App.ActiveDocument = New Document(DocumentTypeEnum.kPartDocumentObject)
        Assert.Equal("Эта команда предназначена для черетежей.", Session.MessageOf(Sub() Host.Click("WeldButton")))
    End Sub
End Class

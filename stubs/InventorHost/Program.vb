' Stand-in for Inventor's host session (Inventor can't run here): starts the stand-in Application
' with a drawing, creates the add-in and activates it, then reads one user action a line from
' standard input and prints what it did. Numbers are read and printed with a decimal point.

Imports System.Globalization
Imports Inventor

''' <summary>
''' Main pumps Windows Forms events every 20 ms while it waits for a line, so the add-in's dialogs
''' and timers keep running between actions. End of input is queued as quit. An exception from an
''' action is printed as an error line and the loop goes on. The add-in is deactivated only after
''' the loop ends.
''' </summary>
Module Program
    ReadOnly Invariant As CultureInfo = CultureInfo.InvariantCulture

    <STAThread>
    Sub Main()
        Dim App As New Inventor.Application
        Dim Drawing As DrawingDocument = App.ActiveDocument
        Dim AddIn As New WeldSymbol.Generator
        AddIn.Activate(New ApplicationAddInSite(App), True)
        Console.WriteLine("Drawing open, add-in loaded. Actions: click, place, esc, move, pick, down, up, menu, select, rotate, scale, part, drawing, show, quit")
        ' Input is read on its own thread, so that windows keep getting their events meanwhile (a
        ' dialog hears only after it closed that it lost activation).
        Dim Input As New Concurrent.BlockingCollection(Of String)
        Dim Reader As New Threading.Thread(Sub()
                                               Do
                                                   Dim Typed = Console.ReadLine()
                                                   Input.Add(If(Typed, "quit"))
                                                   If Typed Is Nothing Then Exit Do
                                               Loop
                                           End Sub) With {.IsBackground = True}
        Reader.Start()
        Do
            Dim Line As String = Nothing
            While Not Input.TryTake(Line, 20)
                System.Windows.Forms.Application.DoEvents()
            End While
            Dim Words = Line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            If Words.Length = 0 Then Continue Do
            If Words(0) = "quit" Then Exit Do
            Try
                Console.WriteLine(Act(App, Drawing, Words))
            Catch ex As Exception
                Console.WriteLine("error: " & ex.Message)
            End Try
        Loop
        AddIn.Deactivate()
        Console.WriteLine("add-in unloaded")
    End Sub

    Function N(ByVal Text As String) As Double
        Return Double.Parse(Text, Invariant)
    End Function

    Function F(ByVal Value As Double) As String
        Return Math.Round(Value, 3).ToString(Invariant)
    End Function

    Function P(ByVal Point As Point2d) As String
        Return "(" & F(Point.X) & ", " & F(Point.Y) & ")"
    End Function

    Function Act(ByVal App As Inventor.Application, ByVal Drawing As DrawingDocument, ByVal Words() As String) As String
        Dim Symbols = Drawing.ActiveSheet.SketchedSymbols
        Select Case Words(0)
            Case "click"
                Dim Definition = App.CommandManager.ControlDefinitions(Words(1))
                If Not Definition.Enabled Then Return Words(1) & " is disabled"
                Definition.Execute()
                Return "ran " & Words(1) & If(App.RunningCommand Is Nothing, "", "; running: " & App.RunningCommand)
            Case "place"
                Dim Symbol = App.PlaceSymbol(N(Words(1)), N(Words(2)), If(Words.Length > 3, Words(3), Nothing))
                Return "placed symbol " & Symbols.Count & " of " & Symbol.Definition.Name & " at " & P(Symbol.Position)
            Case "esc"
                App.PressKey(27)
                Return "esc" & If(App.RunningCommand Is Nothing, "", "; running: " & App.RunningCommand)
            Case "move", "pick", "down", "up"
                App.MouseInput(Words(0), N(Words(1)), N(Words(2)))
                Return Words(0) & " " & Words(1) & " " & Words(2) & If(App.RunningInteraction Is Nothing, " (no interaction)", "")
            Case "menu"
                Return "menu: " & String.Join(" | ", App.RightClick().Controls.Select(
                    Function(c) c.InternalName & " """ & c.ControlDefinition.DisplayName & """" & If(c.ControlDefinition.Enabled, "", " (disabled)")))
            Case "select"
                Drawing.SelectSet.Clear()
                For Each Number In Words.Skip(1)
                    Drawing.SelectSet.Select(Symbols(CInt(Number)))
                Next
                Return "selected " & Drawing.SelectSet.Count
            Case "rotate"
                Symbols(CInt(Words(1))).Rotation = N(Words(2))
                Return "rotated"
            Case "scale"
                Symbols(CInt(Words(1))).Scale = N(Words(2))
                Return "scaled"
            Case "part"
                App.ActiveDocument = New Document(DocumentTypeEnum.kPartDocumentObject)
                Return "a part document is active"
            Case "drawing"
                App.ActiveDocument = Drawing
                Return "the drawing is active"
            Case "show"
                Return Show(App, Drawing)
        End Select
        Return "unknown action " & Words(0)
    End Function

    Function Attributes(ByVal Sets As AttributeSets) As String
        Return String.Join("", Sets.Select(Function(s) " [" & s.Name & String.Join("", s.Select(Function(a) " " & a.Name & "=" & CStr(a.Value))) & "]"))
    End Function

    Function Show(ByVal App As Inventor.Application, ByVal Drawing As DrawingDocument) As String
        Dim Out As New Text.StringBuilder
        Dim Nodes = Drawing.BrowserPanes("DlHierarchy").TopNode.BrowserNodes(1).BrowserNodes(4).BrowserNodes
        For Each Definition In Drawing.SketchedSymbolDefinitions
            Dim Sketch = Definition.Sketch
            Out.AppendLine("definition " & Definition.Name & ", browser " & If(Nodes(Definition.Name).Visible, "visible", "hidden") & Attributes(Sketch.AttributeSets))
            Out.AppendLine("  points: " & String.Join(" ", Sketch.SketchPoints.Select(Function(x) P(x.Geometry))))
            For Each Line In Sketch.SketchLines
                Out.AppendLine("  line " & P(Line.StartSketchPoint.Geometry) & "-" & P(Line.EndSketchPoint.Geometry) & " weight " & F(Line.LineWeight) & Attributes(Line.AttributeSets))
            Next
            For Each Circle In Sketch.SketchCircles
                Out.AppendLine("  circle " & P(Circle.CenterSketchPoint.Geometry) & " r " & F(Circle.Radius) & Attributes(Circle.AttributeSets))
            Next
            For Each Arc In Sketch.SketchArcs
                Out.AppendLine("  arc " & P(Arc.CenterSketchPoint.Geometry) & " r " & F(Arc.Radius) & " from " & F(Arc.StartAngle) & " sweep " & F(Arc.SweepAngle))
            Next
            For Each Box In Sketch.TextBoxes
                Out.AppendLine("  text """ & Box.Text & """ " & String.Join(" ", Box.BoundaryGeometry.Select(Function(x) P(x.StartSketchPoint.Geometry))))
            Next
            Out.AppendLine("  fill regions: " & Sketch.SketchFillRegions.Count & ", constraints: " & String.Join(" ", Sketch.GeometricConstraints))
        Next
        For Number = 1 To Drawing.ActiveSheet.SketchedSymbols.Count
            Dim Symbol = Drawing.ActiveSheet.SketchedSymbols(Number)
            Out.AppendLine("symbol " & Number & ": " & Symbol.Definition.Name & " at " & P(Symbol.Position) & " rotation " & F(Symbol.Rotation) & " scale " & F(Symbol.Scale))
        Next
        Out.AppendLine("selected: " & Drawing.SelectSet.Count)
        If App.RunningInteraction IsNot Nothing Then
            Out.AppendLine("cursor: " & App.RunningInteraction.Cursor.ToString())
            For Each Node In App.RunningInteraction.InteractionGraphics.OverlayClientGraphics
                For Each Strip In Node.LineStrips
                    Dim C = Strip.CoordinateSet.Coordinates
                    Out.AppendLine("preview strip: " & String.Join(" ", Enumerable.Range(0, C.Length \ 3).Select(Function(k) P(New Point2d(C(3 * k), C(3 * k + 1))))))
                Next
            Next
        End If
        Out.Append("transaction: " & If(App.TransactionManager.CurrentTransaction Is Nothing, "none", App.TransactionManager.CurrentTransaction.DisplayName))
        Return Out.ToString()
    End Function
End Module

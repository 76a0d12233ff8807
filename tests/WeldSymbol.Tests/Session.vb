Imports Inventor

''' <summary>
''' Starts the stand-in with a drawing and activates the add-in, as the host session does, with the
''' add-in's data files at their shipped defaults (or the given Work.dat lines).
''' </summary>
Friend Class Session
    Friend ReadOnly App As New Inventor.Application
    Friend ReadOnly AddIn As New Generator
    Friend ReadOnly Drawing As DrawingDocument = App.ActiveDocument

    Friend Sub New(Optional ByVal Work() As String = Nothing, Optional ByVal FilledArrow As Boolean = False)
        AddIn.Activate(New ApplicationAddInSite(App), True)
        SaveData(PathFolderDLL, "Option.dat", {"7", "5", "8", "8", "3", "10", "5", "7", "10", "0,25", CStr(FilledArrow)})
        SaveData(PathFolderDLL, "Work.dat", If(Work, {"", "", "", "", "False", "False"}))
        SaveData(PathFolderDLL, "Favorite.dat", New String() {})
    End Sub

    ''' <summary>
    ''' Runs Action; when a form of type TForm shows meanwhile, Answer gets it once the window manager
    ''' has had a quarter second to make it active (two seconds at most): a dialog closed before that
    ''' never hears that it lost activation.
    ''' </summary>
    Friend Shared Sub Answering(Of TForm As Form)(ByVal Answer As Action(Of TForm), ByVal Action As Action)
        Dim Watch As New Timer With {.Interval = 50}, Waited = 0
        AddHandler Watch.Tick, Sub()
                                   Dim Shown = System.Windows.Forms.Application.OpenForms.OfType(Of TForm).FirstOrDefault(Function(f) f.Visible)
                                   If Shown Is Nothing Then Return
                                   Waited += 1
                                   If (Form.ActiveForm IsNot Shown Or Waited < 5) And Waited < 40 Then Return
                                   Watch.Stop()
                                   Answer(Shown)
                               End Sub
        Watch.Start()
        Try
            Action()
        Finally
            Watch.Dispose()
        End Try
    End Sub

    ''' <summary>Clicks a button of the host's (a control definition), answering the weld dialog with Ok.</summary>
    Friend Sub ClickWithDialogOk(ByVal Name As String, Optional ByVal Fill As Action(Of frmWeldEdit) = Nothing)
        Answering(Of frmWeldEdit)(Sub(f)
                                      If Fill IsNot Nothing Then Fill(f)
                                      f.btnOk.PerformClick()
                                  End Sub, Sub() Click(Name))
    End Sub

    Friend Sub Click(ByVal Name As String)
        App.CommandManager.ControlDefinitions(Name).Execute()
    End Sub

    ''' <summary>Runs Action and answers the message box it shows with OK; returns the message.</summary>
    Friend Shared Function MessageOf(ByVal Action As Action) As String
        Dim Message As String = Nothing
        Answering(Of Form)(Sub(f)
                               Message = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                               f.Controls.OfType(Of Button).First().PerformClick()
                           End Sub, Action)
        Return Message
    End Function

    ''' <summary>The weld button, Ok in the dialog, the insertion point at (10, 10) and Esc.</summary>
    Friend Sub StartPlacing(Optional ByVal Fill As Action(Of frmWeldEdit) = Nothing)
        ClickWithDialogOk("WeldButton", Fill)
        App.PlaceSymbol(10, 10)
        App.PressKey(27)
    End Sub

    Friend Sub MoveAndPick(ByVal X As Double, ByVal Y As Double)
        App.MouseInput("move", X, Y)
        App.MouseInput("move", X, Y)
        App.MouseInput("pick", X, Y)
    End Sub

    ''' <summary>Picks the leader's points, moves on and ends with Ok from the right-click menu.</summary>
    Friend Function FinishPlacing(ByVal ParamArray Points() As Double) As SketchedSymbolDefinition
        For k = 0 To Points.Length - 1 Step 2
            MoveAndPick(Points(k), Points(k + 1))
        Next
        App.MouseInput("move", Points(Points.Length - 2) + 3, Points(Points.Length - 1))
        App.RightClick()
        Click("WeldOk")
        Return Drawing.SketchedSymbolDefinitions(Drawing.SketchedSymbolDefinitions.Count)
    End Function

    Friend Shared Function EndOfLeader(ByVal Definition As SketchedSymbolDefinition) As Double()
        Dim Point = BaseLines(Definition).Last().EndSketchPoint.Geometry
        Return {Point.X, Point.Y}
    End Function

    Friend Shared Function BaseLines(ByVal Definition As SketchedSymbolDefinition) As SketchLine()
        Return Definition.Sketch.SketchLines.Where(Function(l) l.AttributeSets.NameIsUsed("BaseLine")).ToArray()
    End Function
End Class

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

    ''' <summary>Runs Action; when a form of type TForm shows meanwhile, Answer gets it.</summary>
    Friend Shared Sub Answering(Of TForm As Form)(ByVal Answer As Action(Of TForm), ByVal Action As Action)
        Dim Watch As New Timer With {.Interval = 50}
        AddHandler Watch.Tick, Sub()
                                   Dim Shown = System.Windows.Forms.Application.OpenForms.OfType(Of TForm).FirstOrDefault(Function(f) f.Visible)
                                   If Shown Is Nothing Then Return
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
End Class

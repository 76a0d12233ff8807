Imports System.Reflection

''' <summary>Jobs 3-5: the weld dialog, driven through its own controls.</summary>
Public Class DialogTests
    ''' <summary>
    ''' Characters the dialog's text boxes show in place of marks; the file lines asserted below
    ''' hold the same marks as backslash codes instead.
    ''' </summary>
    Const Kat = ChrW(&H2601), UpO = ChrW(&H2602), DownO = ChrW(&H2603), DownOO = ChrW(&H2605), NotClosed = ChrW(&H2606)

    ''' <summary>Opens the dialog as the add-in does; Answer fills it in and ends with Ok or Cancel.</summary>
    Private Shared Function Open(ByVal Answer As Action(Of frmWeldEdit)) As frmWeldEdit
        ' Exceptions from Answer are caught so the dialog can be hidden and ShowDialog returns
        ' instead of blocking the test. This includes the check that Ok or Cancel closed the form.
        ' The captured exception is rethrown afterwards with ExceptionDispatchInfo, which keeps
        ' its original stack trace.
        Dim Form As New frmWeldEdit, Failure As Exception = Nothing
        Session.Answering(Of frmWeldEdit)(Sub(f)
                                              Try
                                                  Answer(f)
                                                  If f.Visible Then Throw New InvalidOperationException("The dialog is still open.")
                                              Catch ex As Exception
                                                  Failure = ex : f.Hide()
                                              End Try
                                          End Sub, Sub() Form.ShowDialog())
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
        Return Form
    End Function

    ''' <summary>
    ''' Keystrokes and clicks go through the controls' own message and event methods, so that no
    ''' other window can take them.
    ''' </summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal Name As String, ByVal Arg As Object)
        ' The method is looked up on Control by name and invoked on c, and reflection calls a
        ' virtual method through the instance, so c's own override runs and raises the event the
        ' dialog handles.
        GetType(Control).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {Arg})
    End Sub
    Private Shared Sub Press(ByVal c As Control, ByVal Key As Keys)
        ' Keys.Control is always added, so Press with Keys.C sends Ctrl+C and with Keys.V sends
        ' Ctrl+V.
        Raise(c, "OnKeyDown", New KeyEventArgs(Keys.Control Or Key))
    End Sub
    Private Shared Sub Type(ByVal Box As TextBox, ByVal Text As String) ' WM_CHAR, at the caret
        ' Box.Handle creates the window if needed; each character goes as its own &H102 message
        ' with its code as wParam, so a key filter judges it against the text typed so far.
        For Each Ch In Text : Raise(Box, "WndProc", Message.Create(Box.Handle, &H102, New IntPtr(AscW(Ch)), IntPtr.Zero)) : Next
    End Sub

    <Fact>
    Public Sub EditTabOkWritesMarksRoughnessAndChecksCancelWritesNothing()
        Dim Host As New Session
        ' Two favourites to start, one holding a mark code, so that Sort, Copy and Delete below
        ' have entries to work on.
        SaveData(PathFolderDLL, "Favorite.dat", {"b", "a\о\"})
        Dim Texts = {Kat & "5" & UpO & NotClosed, "5" & DownO & DownOO & "a" & DownO}    ' marks in upper, lower forms
        Open(Sub(f)
                 f.txtUp.Focus()
                 Type(f.txtUp, "5x")
                 ' Starting from "5x": Katet inserts its mark at 0, NonClose adds one at the end
                 ' (index 3), and NonUsil replaces the selected "x", giving Texts(0).
                 f.txtUp.SelectionStart = 0 : f.Katet.PerformClick()
                 f.txtUp.SelectionStart = 3 : f.NonClose.PerformClick()
                 f.txtUp.Select(2, 1) : f.NonUsil.PerformClick()           ' replaces the selected "x"
                 f.txtUp.Select(1, 2) : Press(f.txtUp, Keys.C)              ' "5" and the upper mark
                 ' AddFavorite adds the same "5" and mark just copied, the first entry the list
                 ' assertion below finds.
                 f.AddFavorite.PerformClick()
                 f.txtDown.Focus()
                 ' By the assertion further down, this text never reaches txtDown: the box ends up
                 ' starting with the "5" and mark copied above, in its lower form.
                 Clipboard.SetText("another program's")
                 Press(f.txtDown, Keys.V) : f.txtDown.Paste()               ' KeyDown, then the box's paste
                 f.Plavno.PerformClick()
                 f.lstFavorite.Focus()
                 f.Sort.PerformClick()
                 ' After Sort the favourite with the mark code sits at index 1; it is copied to
                 ' the dialog's buffer and deleted, leaving the two entries asserted.
                 f.lstFavorite.SelectedIndex = 1 : f.Copy.PerformClick() : f.Delete.PerformClick()
                 Assert.Equal({"5" & UpO, "b"}, f.lstFavorite.Items.Cast(Of String))
                 f.txtDown.Focus() : f.txtDown.SelectionStart = f.txtDown.TextLength
                 f.FromBuffer.PerformClick()                                ' the copied favourite
                 f.cboUp.SelectedIndex = 1
                 ' Work.dat below keeps the blank text as an empty line and the ticked circle as
                 ' True.
                 f.txtAddUp.Text = "   " : f.chkCircle.Checked = True
                 Assert.Equal(Texts, {f.txtUp.Text, f.txtDown.Text})
                 f.btnOk.PerformClick()
             End Sub)
        ' Ok writes six lines: the upper text with marks as codes and roughness 6,3 from cboUp
        ' appended after one space, the lower text, two empty extra texts, then the circle and
        ' assembly boxes.
        Dim Work = {"\к\5\о\\==\ \Ra6,3\", "5\о\\оо\a\о\", "", "", "True", "False"}
        Assert.Equal(Work, LoadStringData(PathFolderDLL, "Work.dat"))

        Dim Again = Open(Sub(f)
                             Assert.Equal(Texts.Concat({"6,3", ""}),                                   ' + the space before \Ra:
                                          {f.txtUp.Text.TrimEnd(), f.txtDown.Text, f.cboUp.Text, f.cboDown.Text})
                             Assert.True(f.chkCircle.Checked And Not f.chkAssembly.Checked)
                             f.txtUp.Text = "7" : f.chkAssembly.Checked = True
                             f.btnCancel.PerformClick()
                         End Sub)
        ' Cancel leaves PressOk False and Work.dat unchanged even though txtUp and chkAssembly
        ' were edited.
        Assert.False(Again.PressOk)
        Assert.Equal(Work, LoadStringData(PathFolderDLL, "Work.dat"))
        Open(Sub(f) f.btnOk.PerformClick())
        Assert.Equal(Work, LoadStringData(PathFolderDLL, "Work.dat"))          ' no second space before \Ra
    End Sub

    <Fact>
    Public Sub OptionsAreCheckedAndSavedWithFavouritesWhenTheDialogLosesActivation()
        Dim Host As New Session
        ' The empty middle favourite is dropped when the favourites are saved, as asserted after
        ' the dialog closes.
        SaveData(PathFolderDLL, "Favorite.dat", {"\оо\1", "", "2\к\"})
        Open(Sub(f)
                 f.tbcWeldSymbol.SelectedTab = f.tbpOption
                 ' Filters act per keystroke: the point shows as a comma, and the second separator
                 ' and the letter are refused, so "1.5.7x" leaves "1,57"; "45" typed into txtAlpha
                 ' leaves "40".
                 f.txtA.SelectAll() : Type(f.txtA, "1.5.7x")
                 f.txtAlpha.SelectAll() : Type(f.txtAlpha, "45")
                 f.txtB.Clear()
                 f.txtC.SelectAll() : Type(f.txtC, "0")
                 f.txtD.SelectAll() : Type(f.txtD, "0")
                 f.txtF.SelectionStart = 1 : Type(f.txtF, "a")            ' "1a0"
                 Assert.Equal({"1,57", "40", "1a0"}, {f.txtA.Text, f.txtAlpha.Text, f.txtF.Text})
                 f.chkTypeArrow.Checked = True
                 f.tbcWeldSymbol.SelectedTab = f.tbpEdit                   ' where Ok is
                 f.btnOk.PerformClick()                                    ' hides it: it loses activation
             End Sub)
        ' Up to 40 rounds of 25 ms, about a second, of event pumping so the deactivation can
        ' arrive before the files are read.
        For Wait = 1 To 40                        ' the window manager's word of that may come after Ok
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(25)
        Next
        ' Saved in the order A, B, C, D, E, F, G, H, alpha, line width, then the arrow box: the
        ' cleared B comes back as 5, D's 0 as 8 while C keeps 0, and F's "1a0" is saved as 10.
        Dim Options = {"1,57", "5", "0", "8", "3", "10", "5", "7", "40", "0,25", "True"}
        Assert.Equal(Options, LoadStringData(PathFolderDLL, "Option.dat"))
        Assert.Equal({"\оо\1", "2\к\"}, LoadStringData(PathFolderDLL, "Favorite.dat"))
        Dim Shown = Open(Sub(f) f.btnCancel.PerformClick())
        Assert.Equal(Options.Take(10), {Shown.txtA, Shown.txtB, Shown.txtC, Shown.txtD, Shown.txtE, Shown.txtF,
                                        Shown.txtG, Shown.txtH, Shown.txtAlpha, Shown.txtLineWidth}.Select(Function(t) t.Text))
        Assert.True(Shown.chkTypeArrow.Checked)
    End Sub

    <Fact(Skip:="Mono 6.8 here never runs an opener for Process.Start of a file (it looks xdg-open up, then throws " &
                 "Win32Exception), and xunit's shadow copy puts the add-in in a folder without Help/")>
    Public Sub HelpButtonsHandTheHelpFilesToTheDesktopsOpener()
        Dim Host As New Session
        ' A fresh temp folder holds a fake xdg-open that appends its first argument to Log;
        ' putting the folder first on PATH makes it the opener found.
        Dim Folder = IO.Path.Combine(IO.Path.GetTempPath(), "weld-opener-" & Guid.NewGuid().ToString("N"))
        Dim Log = IO.Path.Combine(Folder, "log"), OldPath = Environment.GetEnvironmentVariable("PATH")
        IO.Directory.CreateDirectory(Folder)
        IO.File.WriteAllText(IO.Path.Combine(Folder, "xdg-open"), "#!/bin/sh" & vbLf & "printf '%s\n' ""$1"" >> '" & Log & "'" & vbLf)
        ' The script must be executable for the shell to run it as the opener.
        Process.Start(New ProcessStartInfo("chmod", "+x xdg-open") With {.WorkingDirectory = Folder, .UseShellExecute = False}).WaitForExit()
        Dim Logged As String() = {}
        Try
            Environment.SetEnvironmentVariable("PATH", Folder & IO.Path.PathSeparator & OldPath)
            Open(Sub(f)
                     f.cmdHelp.PerformClick() : f.btnGOST.PerformClick()
                     f.btnCancel.PerformClick()
                 End Sub)
            ' Polls up to 50 times at 100 ms until both help paths are logged, since the opener
            ' runs in its own process.
            For i = 1 To 50
                If IO.File.Exists(Log) Then Logged = IO.File.ReadAllLines(Log)
                If Logged.Length = 2 Then Exit For
                Threading.Thread.Sleep(100)
            Next
        Finally
            ' PATH is restored and the folder deleted even when the dialog or the polling fails.
            Environment.SetEnvironmentVariable("PATH", OldPath)
            IO.Directory.Delete(Folder, True)
        End Try
        Dim Help = PathFolderDLL & "Help" & IO.Path.DirectorySeparatorChar
        ' Each button hands one file from the Help folder beside the add-in, in click order.
        Assert.Equal({Help & "WeldHelp.chm", Help & "GOST2.312-72.chm"}, Logged)
        Assert.All(Logged, Sub(p) Assert.True(IO.File.Exists(p), p))
    End Sub

    <Fact>
    Public Sub RightClickMenusFollowTheSelectionAndTheBuffer()
        Dim Host As New Session({"ab", "", "", "", "False", "False"})
        SaveData(PathFolderDLL, "Favorite.dat", {"c"})
        Open(Sub(f)
                 Dim Right As New MouseEventArgs(MouseButtons.Right, 1, 3, 3, 0)
                 ' With no selection and nothing copied, the right button gives txtUp the text
                 ' menu with AddFavorite and FromBuffer disabled.
                 f.txtUp.Focus() : f.txtUp.SelectionLength = 0 : Raise(f.txtUp, "OnMouseDown", Right)
                 Assert.Same(f.ctmTextBox, f.txtUp.ContextMenu)
                 Assert.False(f.AddFavorite.Enabled Or f.FromBuffer.Enabled)
                 ' After Ctrl+C of the selected text, both items are enabled.
                 f.txtUp.SelectAll() : Press(f.txtUp, Keys.C) : Raise(f.txtUp, "OnMouseDown", Right)
                 Assert.True(f.AddFavorite.Enabled And f.FromBuffer.Enabled)
                 f.lstFavorite.Focus()
                 ' Moving focus to the list swaps txtUp's menu for the empty one.
                 Assert.Same(f.ctmEmpty, f.txtUp.ContextMenu)
                 Raise(f.lstFavorite, "OnClick", EventArgs.Empty)
                 Assert.NotSame(f.ctmFavorite, f.lstFavorite.ContextMenu)      ' nothing selected
                 f.lstFavorite.SelectedIndex = 0 : Raise(f.lstFavorite, "OnClick", EventArgs.Empty)
                 Assert.Same(f.ctmFavorite, f.lstFavorite.ContextMenu)
                 ' Delete removes the single favourite seeded above.
                 f.Delete.PerformClick()
                 Assert.Same(f.ctmEmpty, f.lstFavorite.ContextMenu)            ' the list is empty
                 f.btnCancel.PerformClick()
             End Sub)
    End Sub

    <Fact>
    Public Sub NumberBoxesTakeOneKeystrokeAtATime()
        Dim Host As New Session
        Open(Sub(f)
                 ' Each box is cleared first so its filter sees only these keystrokes.
                 f.txtE.Clear() : Type(f.txtE, ",5")      ' a lone separator gets a zero
                 f.txtG.Clear() : Type(f.txtG, "007")     ' no second leading zero
                 Assert.Equal({"0,5", "07"}, {f.txtE.Text, f.txtG.Text})
                 f.btnCancel.PerformClick()
             End Sub)
    End Sub
End Class

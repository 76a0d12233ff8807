''' <summary>
''' Edits a weld designation: two text boxes hold the text above and below the leader shelf, where
''' single symbol characters stand in for the stored tokens "\к\", "\о\", "\оо\" and "\==\", and a
''' roughness value is kept as a trailing "\Ra...\" token. Load reads Work.dat, Option.dat and
''' Favorite.dat through LoadStringData and turns tokens into display characters with
''' GetUserFormattedText. OK turns them back with GetSaveFormattedText and writes Work.dat, while
''' each deactivation validates and writes the numeric options and the favourites list. The preview
''' on tbpEdit is redrawn into an off-screen bitmap by FormDrawWeldSymbol on every paint and
''' checkbox change. The symbols "\о\" and "\оо\" use different code points below the line than
''' above, and ConvertFavoriteToUp and ConvertFavoriteToDown swap between the two sets when text
''' passes through the internal buffer CopyData.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class frmWeldEdit

    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Создаем Bitmap объект, для используем в качества
    'холст для рисования при изменении размеров
    Private m_objDrawingSurface As Bitmap
    ''' <summary>
    ''' Graphics bound to m_objDrawingSurface; FormDrawWeldSymbol disposes and recreates both
    ''' together, so it never outlives its bitmap.
    ''' </summary>
    Private oG As Graphics
    ''' <summary>
    ''' Point where the leader meets the shelf and the circle is centred, fixed once in Load
    ''' relative to txtDown so the drawing follows the form layout.
    ''' </summary>
    Private CenterX As Integer, CenterY As Integer
    ''' <summary>
    ''' Set just before the form hides itself, so code holding the form can tell OK (True) from
    ''' Cancel (False) afterwards.
    ''' </summary>
    Public PressOk As Boolean
    Dim SetCursor As Integer
    ''' <summary>
    ''' Internal copy buffer for text with symbol characters, kept apart from the system clipboard;
    ''' an empty string disables the paste menu item in the text box context menu.
    ''' </summary>
    Dim CopyData As String

    Private Sub frmWeldEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Example: with txtDown at (230, 150) the shelf point is (205, 142).
        CenterX = txtDown.Location.X - 25
        CenterY = txtDown.Location.Y - 8
        lblHelp.Text = "Символы:" & ChrW(&H2601) & "," & ChrW(&H2602) & "," & ChrW(&H2604) & "," & ChrW(&H2606) & " -правый клик на текстовом поле"
        PressOk = False
        ' Work.dat holds six entries: upper text, lower text, the two additional texts, then the
        ' circle and assembly flags.
        Dim SaveData As Array = LoadStringData(PathFolderDLL, "Work.dat")
        ' Stored tokens become display characters; the upper box gets the upper variants (1) and
        ' the lower box the lower variants (-1).
        txtUp.Text = GetUserFormattedText(SaveData(0), 1)
        txtDown.Text = GetUserFormattedText(SaveData(1), -1)
        txtAddUp.Text = SaveData(2)
        txtAddDown.Text = SaveData(3)
        ' The stored string converts implicitly to Boolean; setting Checked raises CheckedChanged,
        ' which already draws the preview.
        chkCircle.Checked = SaveData(4)
        chkAssembly.Checked = SaveData(5)
        ' The raw stored strings go here because the text boxes no longer hold the "\Ra...\"
        ' roughness token that these read back.
        LoadcboUp(SaveData(0))
        LoadcboDown(SaveData(1))
        SaveData = Nothing
        SaveData = LoadStringData(PathFolderDLL, "Option.dat")
        ' Option.dat holds eleven entries; each assignment runs the matching TextChanged handler,
        ' so loaded values also pass the ConvertText filter.
        txtA.Text = SaveData(0)
        txtB.Text = SaveData(1)
        txtC.Text = SaveData(2)
        txtD.Text = SaveData(3)
        txtE.Text = SaveData(4)
        txtF.Text = SaveData(5)
        txtG.Text = SaveData(6)
        txtH.Text = SaveData(7)
        txtAlpha.Text = SaveData(8)
        txtLineWidth.Text = SaveData(9)
        chkTypeArrow.Checked = SaveData(10)
        SaveData = Nothing
        SaveData = LoadStringData(PathFolderDLL, "Favorite.dat")
        Dim obj As Object
        ' Favorite.dat may return Nothing, and blank entries are skipped; favourites always load
        ' in their upper-line form.
        If Not SaveData Is Nothing Then
            For Each obj In SaveData
                If Not obj = "" Then lstFavorite.Items.Add(GetUserFormattedText(obj, 1))
            Next
        End If
        CopyData = ""
    End Sub
    Private Sub tbpEdit_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles tbpEdit.Paint
        ' The bitmap is rebuilt on every paint from the current checkbox states, so its size
        ' follows the tab page's current client area.
        FormDrawWeldSymbol(chkCircle.Checked, chkAssembly.Checked, CenterX, CenterY)
        Dim objG As Graphics
        objG = e.Graphics
        objG.DrawImage(m_objDrawingSurface, 0, 0, m_objDrawingSurface.Width, m_objDrawingSurface.Height)
    End Sub
    ''' <summary>
    ''' The Invalidate at the end makes tbpEdit_Paint redraw from the real checkbox states, so what
    ''' stays on screen is set by the paint handler, not by the flags chosen in this branch.
    ''' </summary>
    Private Sub chkCircle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCircle.CheckedChanged
        If chkCircle.Checked = True Then
            If chkAssembly.Checked = True Then
                FormDrawWeldSymbol(True, True, CenterX, CenterY)
            Else
                FormDrawWeldSymbol(True, False, CenterX, CenterY)
            End If

        Else
            If chkAssembly.Checked = True Then
                FormDrawWeldSymbol(True, False, CenterX, CenterY)
            Else
                FormDrawWeldSymbol(False, False, CenterX, CenterY)
            End If
        End If
        tbpEdit.Invalidate()
    End Sub

    ''' <summary>
    ''' Works the same way as chkCircle_CheckedChanged: draw, then invalidate so the paint handler
    ''' redraws from both checkboxes.
    ''' </summary>
    Private Sub chkAssembly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAssembly.CheckedChanged
        If chkAssembly.Checked = True Then
            If chkCircle.Checked = True Then
                FormDrawWeldSymbol(True, True, CenterX, CenterY)
            Else
                FormDrawWeldSymbol(False, True, CenterX, CenterY)
            End If
        Else
            If chkCircle.Checked = True Then
                FormDrawWeldSymbol(True, False, CenterX, CenterY)
            Else
                FormDrawWeldSymbol(False, False, CenterX, CenterY)
            End If

        End If
        tbpEdit.Invalidate()
    End Sub
    ''' <summary>
    ''' Draws the leader line, the shelf and the optional circle and assembly flag onto a fresh
    ''' bitmap the size of tbpEdit's client area. The circle is centred on CenterX/CenterY whatever
    ''' X and Y are passed, so callers pass those same fields.
    ''' </summary>
    Public Sub FormDrawWeldSymbol(ByVal DrawCircleSymbol As Boolean, ByVal DrawAssemblySymbol As Boolean, ByVal X As Integer, ByVal Y As Integer)
        'Изменяем размер холста для рисования
        If oG IsNot Nothing Then oG.Dispose()
        If m_objDrawingSurface IsNot Nothing Then m_objDrawingSurface.Dispose()
        ' The 24-bit format has no alpha channel, so Clear with the control colour fully covers
        ' the previous picture.
        m_objDrawingSurface = New Bitmap(tbpEdit.ClientSize.Width, tbpEdit.ClientSize.Height, Imaging.PixelFormat.Format24bppRgb)
        'Будем рисовать на холсте
        oG = Graphics.FromImage(m_objDrawingSurface)

        'цвет заполнения: 
        oG.Clear(SystemColors.Control)
        Dim MyDrawGrIncl As Pen = New Pen(Color.Black)
        MyDrawGrIncl.Width = 2
        ' Leader runs from near the bottom-left corner (x = 1, 10 pixels above the bottom) up to
        ' the shelf point.
        oG.DrawLine(MyDrawGrIncl, 1, tbpEdit.ClientSize.Height - 10, X, Y)
        ' The shelf ends 10 pixels past the right edge of txtUp, so it always reaches under the
        ' upper text.
        oG.DrawLine(MyDrawGrIncl, X, Y, txtUp.Left + txtUp.Width + 10, Y)
        Dim r As Integer = 18 'радиус окружности
        ' Example for X = 200, Y = 100: the circle's bounding box is (182, 82, 36, 36), and the
        ' flag rises to (200, 60) and turns left to (175, 60). With neither flag set, only the
        ' leader and shelf are drawn.
        If DrawCircleSymbol And DrawAssemblySymbol Then
            oG.DrawArc(MyDrawGrIncl, CenterX - r, CenterY - r, 2 * r, 2 * r, 0, 360)
            oG.DrawLine(MyDrawGrIncl, X, Y, X, Y - 40)
            oG.DrawLine(MyDrawGrIncl, X, Y - 40, X - 25, Y - 40)
        ElseIf DrawCircleSymbol And Not DrawAssemblySymbol Then
            oG.DrawArc(MyDrawGrIncl, CenterX - r, CenterY - r, 2 * r, 2 * r, 0, 360)

        ElseIf Not DrawCircleSymbol And DrawAssemblySymbol Then
            oG.DrawLine(MyDrawGrIncl, X, Y, X, Y - 40)
            oG.DrawLine(MyDrawGrIncl, X, Y - 40, X - 25, Y - 40)
        End If
        ' The pen is created on each call, so it is disposed here; the bitmap and Graphics stay
        ' alive for the paint handler.
        MyDrawGrIncl.Dispose()
    End Sub

    ''' <summary>
    ''' Filters each keystroke through ConvertText. Assigning a changed value raises TextChanged
    ''' again, and that second pass finds the text already accepted, so it stops. The caret is then
    ''' put back at the end because replacing Text resets it. The txtB to txtH and txtLineWidth
    ''' handlers below work the same way.
    ''' </summary>
    Private Sub txtA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtA.TextChanged
        txtA.Text = ConvertText(txtA.Text)
        txtA.SelectionStart = Len(txtA.Text)
    End Sub

    Private Sub txtB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtB.TextChanged
        txtB.Text = ConvertText(txtB.Text)
        txtB.SelectionStart = Len(txtB.Text)
    End Sub

    Private Sub txtC_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtC.TextChanged
        txtC.Text = ConvertText(txtC.Text)
        txtC.SelectionStart = Len(txtC.Text)
    End Sub

    Private Sub txtD_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtD.TextChanged
        txtD.Text = ConvertText(txtD.Text)
        txtD.SelectionStart = Len(txtD.Text)
    End Sub

    Private Sub txtE_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtE.TextChanged
        txtE.Text = ConvertText(txtE.Text)
        txtE.SelectionStart = Len(txtE.Text)
    End Sub

    Private Sub txtF_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtF.TextChanged
        txtF.Text = ConvertText(txtF.Text)
        txtF.SelectionStart = Len(txtF.Text)
    End Sub

    Private Sub txtG_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtG.TextChanged
        txtG.Text = ConvertText(txtG.Text)
        txtG.SelectionStart = Len(txtG.Text)
    End Sub

    Private Sub txtH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtH.TextChanged
        txtH.Text = ConvertText(txtH.Text)
        txtH.SelectionStart = Len(txtH.Text)
    End Sub

    Private Sub txtAlpha_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlpha.TextChanged
        txtAlpha.Text = ConvertText(txtAlpha.Text)
        txtAlpha.SelectionStart = Len(txtAlpha.Text)
        ' Caps the value at 40 once it is not empty; the capped value is then filtered again by
        ' this same handler.
        If txtAlpha.Text <> "" AndAlso CDbl(txtAlpha.Text) > 40 Then txtAlpha.Text = "40"
    End Sub

    Private Sub txtLineWidth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLineWidth.TextChanged
        txtLineWidth.Text = ConvertText(txtLineWidth.Text)
        txtLineWidth.SelectionStart = Len(txtLineWidth.Text)
    End Sub

    ''' <summary>
    ''' Checks only the last character typed, so it relies on paste being blocked in these boxes. A
    ''' trailing "." becomes ",". The last character is dropped if it is not a digit or separator,
    ''' if it would make a second separator, or if the text begins with "00". A lone separator gets
    ''' a leading zero. Examples: "." gives "0,", "1,2," gives "1,2", "12a" gives "12", "00" gives
    ''' "0".
    ''' </summary>
    Private Function ConvertText(ByVal Text As String) As String
        'разрешим ввод только цифр и запятых в этом коде 
        If Not Text = "" Then
            ' Dot becomes comma, so the stored numbers always use a comma as the decimal
            ' separator.
            If Mid(Text, Len(Text)) = "." Then
                Text = Mid(Text, 1, Len(Text) - 1) & ","
            End If
            Dim LastChar As String = Mid(Text, Len(Text)) 'последний символ
            Dim ConvertChar As Boolean = False
            Select Case LastChar
                Case "0"
                    ConvertChar = True
                Case "1"
                    ConvertChar = True
                Case "2"
                    ConvertChar = True
                Case "3"
                    ConvertChar = True
                Case "4"
                    ConvertChar = True
                Case "5"
                    ConvertChar = True
                Case "6"
                    ConvertChar = True
                Case "7"
                    ConvertChar = True
                Case "8"
                    ConvertChar = True
                Case "9"
                    ConvertChar = True
                Case "."
                    ConvertChar = True
                Case ","
                    ConvertChar = True
            End Select
            'запрещаем ввод более одной запятой
            Dim SearchChar As Integer = 0
            Dim TempChar As Char
            ' Counts both separator kinds over the whole text, so "1,5," counts two and its last
            ' comma is removed.
            For Each TempChar In Text
                If TempChar = "." Or TempChar = "," Then SearchChar = SearchChar + 1
            Next
            If SearchChar > 1 Then
                ConvertChar = False
            End If
            'Запрещаем ввод нескольких нулей подряд
            If Mid(Text, 1, 1) = "0" And Mid(Text, 2, 1) = "0" Then
                ConvertChar = False
            End If
            ' Removing one character is enough because each TextChanged sees at most one new
            ' character when typing.
            If Not ConvertChar = True Then
                Text = Mid(Text, 1, Len(Text) - 1)
            End If
            'добавленние 0 если после нажатия клавиши точка или запятая
            If (LastChar = "," Or LastChar = ".") And (Len(Text) = 1) Then Text = "0" & Text
            Return Text
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Ctrl+V is seen here before the box handles the paste, so emptying the clipboard first makes
    ''' the paste insert nothing. The other numeric boxes below do the same.
    ''' </summary>
    Private Sub txtA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtA.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.V Then
            Clipboard.SetDataObject("")
        End If
    End Sub
    Private Sub txtB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtB.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.V Then
            Clipboard.SetDataObject("")
        End If
    End Sub
    Private Sub txtC_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtC.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.V Then
            Clipboard.SetDataObject("")
        End If
    End Sub
    Private Sub txtD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtD.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.V Then
            Clipboard.SetDataObject("")
        End If
    End Sub
    Private Sub txtE_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtE.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.V Then
            Clipboard.SetDataObject("")
        End If
    End Sub
    Private Sub txtF_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtF.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.V Then
            Clipboard.SetDataObject("")
        End If
    End Sub
    Private Sub txtG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtG.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.V Then
            Clipboard.SetDataObject("")
        End If
    End Sub
    Private Sub txtH_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtH.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.V Then
            Clipboard.SetDataObject("")
        End If
    End Sub
    Private Sub txtAlpha_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlpha.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.V Then
            Clipboard.SetDataObject("")
        End If
    End Sub
    Private Sub txtLineWidth_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLineWidth.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.V Then
            Clipboard.SetDataObject("")
        End If
    End Sub

    ''' <summary>
    ''' Writes the six Work.dat entries in the same order Load reads them. Each text is turned back
    ''' into token form with its roughness value appended.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        PressOk = True
        Dim SaveData(5) As String
        SaveData(0) = GetSaveFormattedText(txtUp.Text, cboUp.Text)
        SaveData(1) = GetSaveFormattedText(txtDown.Text, cboDown.Text)
        SaveData(2) = DeleteSpaceString(txtAddUp.Text)
        SaveData(3) = DeleteSpaceString(txtAddDown.Text)
        SaveData(4) = chkCircle.Checked
        SaveData(5) = chkAssembly.Checked
        Module2.SaveData(PathFolderDLL, "Work.dat", SaveData)
        ' Hidden, not closed, so PressOk and the field values stay readable on this instance.
        Me.Hide()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel writes nothing to Work.dat; options and favourites are still saved by the
        ' Deactivate handler.
        PressOk = False
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Runs each time the form loses activation, not only on OK. It saves the options and the whole
    ''' favourites list every time.
    ''' </summary>
    Private Sub frmWeldEdit_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        ' Invalid values are replaced with defaults before saving, so Option.dat receives only
        ' numbers that CDbl accepts.
        ResurrectOptionData()
        Dim SaveData(10) As String
        SaveData(0) = txtA.Text
        SaveData(1) = txtB.Text
        SaveData(2) = txtC.Text
        SaveData(3) = txtD.Text
        SaveData(4) = txtE.Text
        SaveData(5) = txtF.Text
        SaveData(6) = txtG.Text
        SaveData(7) = txtH.Text
        SaveData(8) = txtAlpha.Text
        SaveData(9) = txtLineWidth.Text
        SaveData(10) = chkTypeArrow.Checked
        Module2.SaveData(PathFolderDLL, "Option.dat", SaveData)

        ' With no favourites this declares an empty array, so an empty list is written.
        Dim FavoriteData(lstFavorite.Items.Count - 1) As String
        Dim TempFavorite As String
        Dim iItems As Integer
        For iItems = 0 To lstFavorite.Items.Count - 1
            ' Each favourite is stored in token form with an empty roughness, so no "\Ra" token is
            ' appended. Both symbol variants collapse to one token, which is why favourites reload
            ' in upper form.
            TempFavorite = GetSaveFormattedText(lstFavorite.Items(iItems), "")
            FavoriteData.SetValue(TempFavorite, iItems)
        Next
        Module2.SaveData(PathFolderDLL, "Favorite.dat", FavoriteData)
    End Sub
    ''' <summary>
    ''' Any text that CDbl rejects, including an empty string, falls back to that field's default.
    ''' Each reassignment also goes through the ConvertText filter, which the defaults pass
    ''' unchanged, for example "0,25".
    ''' </summary>
    Private Sub ResurrectOptionData()

        'Проверяем на правильность вводимые значения в настройках
        'так как в настройках можно установить сколь угодно большое значение
        'в случае неправильности вводимых значений восстанавливаем их к исходным
        Try : Dim TempCDbl As Double = CDbl(txtA.Text) : Catch Ex As Exception : txtA.Text = "7" : End Try
        Try : Dim TempCDbl As Double = CDbl(txtB.Text) : Catch Ex As Exception : txtB.Text = "5" : End Try
        Try : Dim TempCDbl As Double = CDbl(txtC.Text) : Catch Ex As Exception : txtC.Text = "8" : End Try
        Try : Dim TempCDbl As Double = CDbl(txtD.Text) : Catch Ex As Exception : txtD.Text = "8" : End Try
        Try : Dim TempCDbl As Double = CDbl(txtE.Text) : Catch Ex As Exception : txtE.Text = "3" : End Try
        Try : Dim TempCDbl As Double = CDbl(txtF.Text) : Catch Ex As Exception : txtF.Text = "10" : End Try
        Try : Dim TempCDbl As Double = CDbl(txtG.Text) : Catch Ex As Exception : txtG.Text = "5" : End Try
        Try : Dim TempCDbl As Double = CDbl(txtH.Text) : Catch Ex As Exception : txtH.Text = "7" : End Try
        Try : Dim TempCDbl As Double = CDbl(txtAlpha.Text) : Catch Ex As Exception : txtAlpha.Text = "10" : End Try
        Try : Dim TempCDbl As Double = CDbl(txtLineWidth.Text) : Catch Ex As Exception : txtLineWidth.Text = "0,25" : End Try

        ' Only an exact "0" is replaced, and only for these seven fields, so txtC, txtE and txtF
        ' may be zero and "0,0" is kept.
        If txtA.Text = "0" Then txtA.Text = "7"
        If txtB.Text = "0" Then txtB.Text = "5"
        If txtD.Text = "0" Then txtD.Text = "8"
        If txtG.Text = "0" Then txtG.Text = "5"
        If txtH.Text = "0" Then txtH.Text = "7"
        If txtAlpha.Text = "0" Then txtAlpha.Text = "10"
        If txtLineWidth.Text = "0" Then txtLineWidth.Text = "0,25"

    End Sub
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ' The "Help" folder name is joined to GetPathFolder's result with no separator added here,
        ' so that result must end with one.
        Dim AppPath As String = GetPathFolder(Reflection.Assembly.GetExecutingAssembly.Location)
        System.Diagnostics.Process.Start(AppPath & "Help" & IO.Path.DirectorySeparatorChar & "WeldHelp.chm")
    End Sub
    Private Sub btnGOST_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGOST.Click
        Dim AppPath As String = GetPathFolder(Reflection.Assembly.GetExecutingAssembly.Location)
        System.Diagnostics.Process.Start(AppPath & "Help" & IO.Path.DirectorySeparatorChar & "GOST2.312-72.chm")
    End Sub

    Private Sub lnkCAD_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCAD.LinkClicked
        ' Process.Start with a web address passes it to the shell's default handler.
        System.Diagnostics.Process.Start("http://www.vendor.example/")
    End Sub
    Private Sub lnkForum_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkForum.LinkClicked
        System.Diagnostics.Process.Start("http://www.vendor.example/ru/forum/list.php?FID=20")
    End Sub

    ''' <summary>
    ''' The symbol menu is attached only when the box is clicked. Item 6 is enabled only with a
    ''' selection, and item 5 only when CopyData holds something, so those positions in ctmTextBox
    ''' must not move.
    ''' </summary>
    Private Sub txtUp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtUp.MouseDown
        txtUp.ContextMenu = ctmTextBox
        If txtUp.SelectedText = "" Then
            txtUp.ContextMenu.MenuItems(6).Enabled = False
        Else
            txtUp.ContextMenu.MenuItems(6).Enabled = True
        End If
        If CopyData = "" Then
            txtUp.ContextMenu.MenuItems(5).Enabled = False
        Else
            txtUp.ContextMenu.MenuItems(5).Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Replacing the menu on focus loss keeps the symbol menu from appearing on a box that is not
    ''' active.
    ''' </summary>
    Private Sub txtUp_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUp.LostFocus
        txtUp.ContextMenu = ctmEmpty
    End Sub

    Private Sub txtDown_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtDown.MouseDown
        txtDown.ContextMenu = ctmTextBox
        If txtDown.SelectedText = "" Then
            txtDown.ContextMenu.MenuItems(6).Enabled = False
        Else
            txtDown.ContextMenu.MenuItems(6).Enabled = True
        End If
        If CopyData = "" Then
            txtDown.ContextMenu.MenuItems(5).Enabled = False
        Else
            txtDown.ContextMenu.MenuItems(5).Enabled = True
        End If
    End Sub
    Private Sub txtDown_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDown.LostFocus
        txtDown.ContextMenu = ctmEmpty
    End Sub
    ''' <summary>
    ''' Any active control other than txtUp is treated as txtDown. The selection is cut out, the
    ''' symbol is put at SelectionStart and the caret moves past it. Example: "abcd" with "c"
    ''' selected (start 2, length 1) becomes "ab" + symbol + "d", with the caret at 3.
    ''' </summary>
    Private Sub Katet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Katet.Click
        If Me.ActiveControl.Name = txtUp.Name Then
            Dim TextInsert As String = txtUp.Text
            If txtUp.SelectedText <> "" Then _
            TextInsert = Mid(TextInsert, 1, txtUp.SelectionStart) & Mid(TextInsert, txtUp.SelectionStart + txtUp.SelectionLength + 1)
            Dim PosCursor As Integer = txtUp.SelectionStart
            txtUp.Text = Mid(TextInsert, 1, PosCursor) & ChrW(&H2601) & _
            Mid(TextInsert, PosCursor + 1, Len(TextInsert) - PosCursor)
            txtUp.SelectionStart = PosCursor + 1
        Else
            Dim TextInsert As String = txtDown.Text
            If txtDown.SelectedText <> "" Then _
            TextInsert = Mid(TextInsert, 1, txtDown.SelectionStart) & Mid(TextInsert, txtDown.SelectionStart + txtDown.SelectionLength + 1)
            Dim PosCursor As Integer = txtDown.SelectionStart
            txtDown.Text = Mid(TextInsert, 1, PosCursor) & ChrW(&H2601) & Mid(TextInsert, PosCursor + 1, Len(TextInsert) - PosCursor)
            txtDown.SelectionStart = PosCursor + 1
        End If
    End Sub
    ''' <summary>
    ''' Inserts the upper-line variant into txtUp and the lower-line variant into txtDown, matching
    ''' what GetUserFormattedText produces for "\о\".
    ''' </summary>
    Private Sub NonUsil_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NonUsil.Click
        If Me.ActiveControl.Name = txtUp.Name Then
            Dim TextInsert As String = txtUp.Text
            If txtUp.SelectedText <> "" Then _
            TextInsert = Mid(TextInsert, 1, txtUp.SelectionStart) & Mid(TextInsert, txtUp.SelectionStart + txtUp.SelectionLength + 1)
            Dim PosCursor As Integer = txtUp.SelectionStart
            txtUp.Text = Mid(TextInsert, 1, PosCursor) & ChrW(&H2602) & Mid(TextInsert, PosCursor + 1, Len(TextInsert) - PosCursor)
            txtUp.SelectionStart = PosCursor + 1
        Else
            Dim TextInsert As String = txtDown.Text
            If txtDown.SelectedText <> "" Then _
            TextInsert = Mid(TextInsert, 1, txtDown.SelectionStart) & Mid(TextInsert, txtDown.SelectionStart + txtDown.SelectionLength + 1)
            Dim PosCursor As Integer = txtDown.SelectionStart
            txtDown.Text = Mid(TextInsert, 1, PosCursor) & ChrW(&H2603) & Mid(TextInsert, PosCursor + 1, Len(TextInsert) - PosCursor)
            txtDown.SelectionStart = PosCursor + 1
        End If
    End Sub
    ''' <summary>
    ''' Same insertion as Katet_Click, with separate upper and lower code points that both save as
    ''' "\оо\".
    ''' </summary>
    Private Sub Plavno_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Plavno.Click
        If Me.ActiveControl.Name = txtUp.Name Then
            Dim TextInsert As String = txtUp.Text
            If txtUp.SelectedText <> "" Then _
            TextInsert = Mid(TextInsert, 1, txtUp.SelectionStart) & Mid(TextInsert, txtUp.SelectionStart + txtUp.SelectionLength + 1)
            Dim PosCursor As Integer = txtUp.SelectionStart
            txtUp.Text = Mid(TextInsert, 1, PosCursor) & ChrW(&H2604) & Mid(TextInsert, PosCursor + 1, Len(TextInsert) - PosCursor)
            txtUp.SelectionStart = PosCursor + 1
        Else
            Dim TextInsert As String = txtDown.Text
            If txtDown.SelectedText <> "" Then _
            TextInsert = Mid(TextInsert, 1, txtDown.SelectionStart) & Mid(TextInsert, txtDown.SelectionStart + txtDown.SelectionLength + 1)
            Dim PosCursor As Integer = txtDown.SelectionStart
            txtDown.Text = Mid(TextInsert, 1, PosCursor) & ChrW(&H2605) & Mid(TextInsert, PosCursor + 1, Len(TextInsert) - PosCursor)
            txtDown.SelectionStart = PosCursor + 1
        End If
    End Sub
    ''' <summary>
    ''' This symbol has one code point for both lines, saved as "\==\".
    ''' </summary>
    Private Sub NonClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NonClose.Click
        If Me.ActiveControl.Name = txtUp.Name Then
            Dim TextInsert As String = txtUp.Text
            If txtUp.SelectedText <> "" Then _
            TextInsert = Mid(TextInsert, 1, txtUp.SelectionStart) & Mid(TextInsert, txtUp.SelectionStart + txtUp.SelectionLength + 1)
            Dim PosCursor As Integer = txtUp.SelectionStart
            txtUp.Text = Mid(TextInsert, 1, PosCursor) & ChrW(&H2606) & Mid(TextInsert, PosCursor + 1, Len(TextInsert) - PosCursor)
            txtUp.SelectionStart = PosCursor + 1
        Else
            Dim TextInsert As String = txtDown.Text
            If txtDown.SelectedText <> "" Then _
            TextInsert = Mid(TextInsert, 1, txtDown.SelectionStart) & Mid(TextInsert, txtDown.SelectionStart + txtDown.SelectionLength + 1)
            Dim PosCursor As Integer = txtDown.SelectionStart
            txtDown.Text = Mid(TextInsert, 1, PosCursor) & ChrW(&H2606) & Mid(TextInsert, PosCursor + 1, Len(TextInsert) - PosCursor)
            txtDown.SelectionStart = PosCursor + 1
        End If
    End Sub
    ''' <summary>
    ''' Inserts the buffer converted to the target line's variants, replacing any selection.
    ''' </summary>
    Private Sub FromBuffer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FromBuffer.Click
        If Me.ActiveControl.Name = txtUp.Name Then
            Dim TextInsert As String = txtUp.Text
            If txtUp.SelectedText <> "" Then _
            TextInsert = Mid(TextInsert, 1, txtUp.SelectionStart) & Mid(TextInsert, txtUp.SelectionStart + txtUp.SelectionLength + 1)
            Dim PosCursor As Integer = txtUp.SelectionStart
            txtUp.Text = Mid(TextInsert, 1, PosCursor) & ConvertFavoriteToUp(CopyData) & Mid(TextInsert, PosCursor + 1, Len(TextInsert) - PosCursor)
            ' The conversion maps one character to one character, so CopyData.Length is also the
            ' length of what was inserted.
            txtUp.SelectionStart = PosCursor + CopyData.Length
        Else
            Dim TextInsert As String = txtDown.Text
            If txtDown.SelectedText <> "" Then _
           TextInsert = Mid(TextInsert, 1, txtDown.SelectionStart) & Mid(TextInsert, txtDown.SelectionStart + txtDown.SelectionLength + 1)
            Dim PosCursor As Integer = txtDown.SelectionStart
            txtDown.Text = Mid(TextInsert, 1, PosCursor) & ConvertFavoriteToDown(CopyData) & Mid(TextInsert, PosCursor + 1, Len(TextInsert) - PosCursor)
            txtDown.SelectionStart = PosCursor + CopyData.Length
        End If
    End Sub
    ''' <summary>
    ''' On Ctrl+V the system clipboard is filled with the converted buffer just before the box
    ''' pastes it, so symbols arrive in the upper form.
    ''' </summary>
    Private Sub txtUp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUp.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.V Then
            Clipboard.SetDataObject(ConvertFavoriteToUp(CopyData))
        End If
        ' Ctrl+C also remembers the selection in CopyData, which feeds the paste above and the
        ' buffer menu item.
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.C And txtUp.SelectedText <> "" Then
            CopyData = txtUp.SelectedText
        End If
    End Sub
    Private Sub txtDown_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDown.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.V Then
            Clipboard.SetDataObject(ConvertFavoriteToDown(CopyData))
        End If
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.C And txtDown.SelectedText <> "" Then
            CopyData = txtDown.SelectedText
        End If
    End Sub
    ''' <summary>
    ''' Adds the selection in display form; on save it goes to token form, and on reload it is in
    ''' upper form.
    ''' </summary>
    Private Sub AddFavorite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddFavorite.Click
        Dim StrText As String
        If Me.ActiveControl.Name = txtUp.Name Then StrText = txtUp.SelectedText Else StrText = txtDown.SelectedText
        lstFavorite.Items.Add(StrText)
    End Sub
    ''' <summary>
    ''' Switching Sorted on sorts the current items once; switching it off keeps that order while
    ''' later additions go to the end.
    ''' </summary>
    Private Sub Sort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Sort.Click
        lstFavorite.Sorted = True
        lstFavorite.Show()
        lstFavorite.Sorted = False

    End Sub

    ''' <summary>
    ''' Reselects the item that moved into the deleted slot, or the new last item. Example: deleting
    ''' index 2 of 3 leaves 2 items, so index 1 is selected. An empty list loses its context menu.
    ''' </summary>
    Private Sub Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Delete.Click
        Dim DeleteItem As Integer = lstFavorite.SelectedIndex
        lstFavorite.Items.RemoveAt(DeleteItem)
        If DeleteItem > lstFavorite.Items.Count - 1 Then DeleteItem = lstFavorite.Items.Count - 1
        If lstFavorite.Items.Count <> 0 Then
            lstFavorite.SetSelected(DeleteItem, True)
        Else
            lstFavorite.ContextMenu = ctmEmpty
        End If
    End Sub
    ''' <summary>
    ''' The favourites menu is attached only while an item is selected, because its actions read
    ''' SelectedIndex.
    ''' </summary>
    Private Sub lstFavorite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFavorite.Click
        If lstFavorite.SelectedIndex >= 0 Then lstFavorite.ContextMenu = ctmFavorite
    End Sub

    ''' <summary>
    ''' Clearing the menu and the selection together keeps the favourites menu from acting on a
    ''' stale selection after focus moves away.
    ''' </summary>
    Private Sub lstFavorite_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFavorite.Leave
        lstFavorite.ContextMenu = ctmEmpty
        lstFavorite.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' The item is stored as is; the paste paths convert it to the target line's variants.
    ''' </summary>
    Private Sub Copy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Copy.Click
        CopyData = lstFavorite.Items(lstFavorite.SelectedIndex)
    End Sub

    Private Sub lstFavorite_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFavorite.KeyDown
        If e.KeyData = System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.C And lstFavorite.SelectedIndex >= 0 Then
            CopyData = lstFavorite.Items(lstFavorite.SelectedIndex)
        End If
    End Sub
    ''' <summary>
    ''' Text made only of spaces becomes empty; any other text is returned untrimmed, inner and
    ''' trailing spaces included.
    ''' </summary>
    Private Function DeleteSpaceString(ByVal Text As String) As String
        If LTrim(Text) = "" Then Return ""
        Return Text
    End Function
    ''' <summary>
    ''' Rebuilds display text from the pieces GetSplitText returns. "\к\" and "\==\" give the same
    ''' character for both lines, "\о\" and "\оо\" give the upper or lower variant by UpOrDown,
    ''' roughness pieces are dropped, and anything else is copied. If nothing is appended the result
    ''' stays Nothing, which a text box shows as empty.
    ''' </summary>
    Private Function GetUserFormattedText(ByVal Text As String, ByVal UpOrDown As Integer) As String
        Dim TextDown As String, TextUp As String
        If Not Text = "" Then
            Dim TempArray As Array = GetSplitText(Text)
            Dim iArray As Integer
            For iArray = 0 To TempArray.Length - 1
                ' LCase makes the Cyrillic tokens match in either case; the "\Ra" test below is
                ' case-sensitive.
                If LCase(TempArray(iArray)) = "\к\" Then
                    TextUp = TextUp & ChrW(&H2601)
                    TextDown = TextDown & ChrW(&H2601)
                ElseIf LCase(TempArray(iArray)) = "\о\" Then
                    If UpOrDown = 1 Then
                        TextUp = TextUp & ChrW(&H2602)
                    ElseIf UpOrDown = -1 Then
                        TextDown = TextDown & ChrW(&H2603)
                    End If
                ElseIf LCase(TempArray(iArray)) = "\оо\" Then
                    If UpOrDown = 1 Then
                        TextUp = TextUp & ChrW(&H2604)
                    ElseIf UpOrDown = -1 Then
                        TextDown = TextDown & ChrW(&H2605)
                    End If
                ElseIf LCase(TempArray(iArray)) = "\==\" Then
                    TextUp = TextUp & ChrW(&H2606)
                    TextDown = TextDown & ChrW(&H2606)
                ElseIf Not (Mid(TempArray(iArray), 1, 3) = "\Ra" And Mid(TempArray(iArray), Len(TempArray(iArray)), 1) = "\") Then
                    TextUp = TextUp & TempArray(iArray)
                    TextDown = TextDown & TempArray(iArray)
                End If
            Next
            If UpOrDown = 1 Then
                Return TextUp
            Else
                Return TextDown
            End If
        Else
            Return ""
        End If

    End Function
    ''' <summary>
    ''' Returns the text between "\Ra" and the closing "\"; if several pieces match, the last one
    ''' wins. Example: "\Ra6,3\" has length 7, so Mid from 4 for 3 characters gives "6,3". No match
    ''' gives "".
    ''' </summary>
    Private Function GetRoughness(ByVal Text As String) As String
        Dim TempText As String
        If Not Text = "" Then
            TempText = ""
            Dim TempArray As Array = GetSplitText(Text)
            Dim iArray As Integer
            For iArray = 0 To TempArray.Length - 1
                If Mid(TempArray(iArray), 1, 3) = "\Ra" And Mid(TempArray(iArray), Len(TempArray(iArray)), 1) = "\" And _
                Not (LCase(TempArray(iArray)) = "\к\" Or LCase(TempArray(iArray)) = "\о\" Or LCase(TempArray(iArray)) = "\оо\" Or LCase(TempArray(iArray)) = "\==\") Then
                    TempText = Mid(TempArray(iArray), 4, Len(TempArray(iArray)) - 4)
                End If
            Next
            Return TempText
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Reverse of GetUserFormattedText: each symbol character becomes its token, and both variants
    ''' of a symbol give the same token. A non-blank roughness is appended as a "\Ra...\" piece.
    ''' Text made only of spaces becomes empty first.
    ''' </summary>
    Private Function GetSaveFormattedText(ByVal TextFromTextBox As String, ByVal TextRoughness As String) As String
        TextFromTextBox = DeleteSpaceString(TextFromTextBox)
        Dim TempText As String = ""
        Dim i As Integer
        For i = 1 To Len(TextFromTextBox)
            ' Mid from i returns the rest of the string; assigning it to a Char keeps only its
            ' first character.
            Dim ConvertChar As Char = Mid(TextFromTextBox, i)
            If ConvertChar = ChrW(&H2601) Then
                TempText = TempText & "\к\"
            ElseIf ConvertChar = ChrW(&H2602) Or ConvertChar = ChrW(&H2603) Then
                TempText = TempText & "\о\"
            ElseIf ConvertChar = ChrW(&H2604) Or ConvertChar = ChrW(&H2605) Then
                TempText = TempText & "\оо\"
            ElseIf ConvertChar = ChrW(&H2606) Then
                TempText = TempText & "\==\"
            Else
                TempText = TempText & ConvertChar
            End If
        Next
        ' A space is put before the roughness token unless the text is longer than 2 characters
        ' and already ends in a space. Example: "\к\5" with "6,3" gives "\к\5 \Ra6,3\".
        If Not DeleteSpaceString(TextRoughness) = "" Then
            If Len(TempText) > 2 AndAlso Mid(TempText, Len(TempText)) = " " Then
                TempText = TempText & "\Ra" & TextRoughness & "\"
            Else
                TempText = TempText & " \Ra" & TextRoughness & "\"
            End If
        End If
        Return TempText
    End Function
    ''' <summary>
    ''' Adds three fixed roughness values, then the stored one, and selects that last entry; a text
    ''' without roughness adds and selects an empty entry. Each call appends, and Load calls it once
    ''' per form instance.
    ''' </summary>
    Private Sub LoadcboUp(ByVal Text As String)
        cboUp.Items.Add("3,2")
        cboUp.Items.Add("6,3")
        cboUp.Items.Add("12,5")
        cboUp.Items.Add(GetRoughness(Text))
        cboUp.SelectedItem = cboUp.Items(cboUp.Items.Count - 1)
    End Sub
    Private Sub LoadcboDown(ByVal Text As String)
        cboDown.Items.Add("3,2")
        cboDown.Items.Add("6,3")
        cboDown.Items.Add("12,5")
        cboDown.Items.Add(GetRoughness(Text))
        cboDown.SelectedItem = cboDown.Items(cboDown.Items.Count - 1)
    End Sub

    ''' <summary>
    ''' Maps the two lower-line code points to their upper counterparts character by character and
    ''' leaves all others unchanged, so the output length always equals the input length.
    ''' </summary>
    Public Function ConvertFavoriteToUp(ByVal Text As String) As String
        Dim TempText As String = ""
        Dim i As Integer
        For i = 1 To Len(Text)
            Dim TempChar As Char = Mid(Text, i, 1)
            If TempChar = ChrW(&H2603) Then
                TempChar = ChrW(&H2602)
            ElseIf TempChar = ChrW(&H2605) Then
                TempChar = ChrW(&H2604)
            Else
                TempChar = Mid(Text, i, 1)
            End If
            TempText = TempText & TempChar
        Next
        Return TempText
    End Function
    ''' <summary>
    ''' Mirror of ConvertFavoriteToUp: upper-line code points become their lower counterparts, one
    ''' character for one.
    ''' </summary>
    Public Function ConvertFavoriteToDown(ByVal Text As String) As String
        Dim TempText As String = ""
        Dim i As Integer
        For i = 1 To Len(Text)
            Dim TempChar As Char = Mid(Text, i, 1)
            If TempChar = ChrW(&H2602) Then
                TempChar = ChrW(&H2603)
            ElseIf TempChar = ChrW(&H2604) Then
                TempChar = ChrW(&H2605)
            Else
                TempChar = Mid(Text, i, 1)
            End If
            TempText = TempText & TempChar
        Next
        Return TempText
    End Function


End Class

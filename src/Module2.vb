' Shared helpers for the weld add-in: reading and writing text files line by line, taking the
' folder from a path, plane angles, measuring text width on the active sheet, turning a sketched
' symbol's tagged lines into sheet coordinates, and splitting text at backslash tokens.
' PathFolderDLL is set by the add-in's Activate and keeps its trailing separator, which is the
' form the file helpers expect. GetTextLength and ConvertSketchLinesToCoordinateSet attach to the
' running Inventor and need a drawing as the active document.
Imports Inventor

Module Module2

    Public PathFolderDLL As String
    ''' <summary>
    ''' 4·atan(1) is π. GetAngle writes it as PI, which still reaches this field because VB names
    ''' are case-insensitive.
    ''' </summary>
    Public Pi As Double = 4 * Math.Atan(1)


    Function LoadStringData(ByVal PathFolder As String, ByVal FileName As String) As Array
        ' ПО УМОЛЧАНИЮ В PathFolder ДОЛЖЕН БЫТЬ "\" В КОНЦЕ

        Dim FileNum As Integer
        FileNum = FreeFile()

        FileOpen(FileNum, PathFolder & FileName, OpenMode.Input, OpenAccess.Read)

        Dim i As Integer
        i = 0

        Dim StringArray() As String

        ' The array grows by one slot per line read. An empty file leaves it unassigned, so the
        ' function then returns Nothing rather than an empty array.
        While Not EOF(FileNum)
            ReDim Preserve StringArray(i)
            StringArray(i) = LineInput(FileNum)
            i = i + 1
        End While

        FileClose(FileNum)

        LoadStringData = StringArray

    End Function

    Sub SaveData(ByVal PathFolder As String, ByVal FileName As String, ByVal DataArray As Array)
        ' ПО УМОЛЧАНИЮ В PathFolder ДОЛЖЕН БЫТЬ "\" В КОНЦЕ

        Dim FileNum As Integer
        FileNum = FreeFile()

        ' Output mode replaces any existing file, so the file ends up with exactly one line per
        ' element, which LoadStringData reads back in order.
        FileOpen(FileNum, PathFolder & FileName, OpenMode.Output, OpenAccess.Write)

        Dim i As Integer

        For i = 0 To DataArray.Length - 1
            PrintLine(FileNum, DataArray(i))
        Next

        FileClose(FileNum)

    End Sub

    ''' <summary>
    ''' Returns the text up to and including the last directory separator, e.g. "C:\Addins\Weld.dll"
    ''' gives "C:\Addins\". The trailing separator is what LoadStringData and SaveData expect.
    ''' </summary>
    Public Function GetPathFolder(ByVal FullFilePath As String) As String

        Dim i As Integer
        Dim SlashPos As Integer

        ' Scanning from the end finds the last separator, so the parent directories stay in the
        ' result.
        For i = Len(FullFilePath) To 0 Step -1
            If Mid(FullFilePath, i, 1) = IO.Path.DirectorySeparatorChar Then
                SlashPos = i
                Exit For
            End If
        Next i

        GetPathFolder = Mid(FullFilePath, 1, SlashPos)

    End Function

    ''' <summary>
    ''' Returns the direction from (X0, Y0) to (X1, Y1) in radians within [0, 2π), counterclockwise
    ''' from +X, using one formula per quadrant of (dX, dY). Example: from (1, 1) to (0, 0), dX = -1
    ''' and dY = -1, so the third branch gives π + acos(1/√2) = 5π/4.
    ''' </summary>
    Function GetAngle(ByVal X1 As Double, ByVal Y1 As Double, ByVal X0 As Double, ByVal Y0 As Double) As Double
        Dim Len As Double
        Dim dX As Double
        Dim dY As Double
        dX = X1 - X0
        dY = Y1 - Y0
        Len = Math.Sqrt(dX * dX + dY * dY)

        If dX >= 0 And dY >= 0 Then
            Return Math.Asin(dY / Len)
        ElseIf dX < 0 And dY >= 0 Then
            Return PI / 2 + Math.Acos(dY / Len)
        ElseIf dX < 0 And dY < 0 Then
            Return PI + Math.Acos(-dX / Len)
        Else
            Return 2 * PI - Math.Acos(dX / Len)
        End If

    End Function

    ''' <summary>
    ''' Measures width by placing a temporary fitted note at the sheet origin and reading width
    ''' times WidthScale before deleting the note. The note uses the active standard's sketch-text
    ''' font, bold and italic settings with the caller's FontSize. Empty text returns 0 without
    ''' touching the document.
    ''' </summary>
    Function GetTextLength(ByVal [Text] As String, ByVal FontSize As Double) As Double
        ' ОПРЕДЕЛЯЕТ ДЛИНУ ТЕКСТА в заданным параметром FontSize размерах

        If [Text] <> "" Then

            Dim MyApp As Inventor.Application
            Dim MyDoc As DrawingDocument


            ' ПРИСПОСАБЛИВАЕМ ТЕКСТ К НАСТРОЙКАМ PowerCOPY
            Dim FontName As String
            Dim TextFontSize As String
            Dim Bold As String
            Dim Italic As String

            Dim ActiveTextStyle As TextStyle


            MyApp = GetObject(, "Inventor.Application")
            MyDoc = MyApp.ActiveDocument
            Dim TransGeom As TransientGeometry
            TransGeom = MyApp.TransientGeometry

            Dim MyText As String
            Dim CollectionOfTexts As GeneralNotes
            Dim TestGeneralNote As GeneralNote


            ActiveTextStyle = MyApp.ActiveDocument.StylesManager.ActiveStandardStyle.ActiveObjectDefaults.SketchTextStyle

            FontName = ActiveTextStyle.Font
            TextFontSize = FontSize
            Bold = ActiveTextStyle.Bold
            Italic = ActiveTextStyle.Italic

            MyText = "<StyleOverride "

            MyText = MyText & "Font='" & FontName & "' "
            MyText = MyText & "FontSize='" & TextFontSize & "' "
            MyText = MyText & "Bold='" & Bold & "' "
            MyText = MyText & "Italic='" & Italic & "'>"

            MyText = MyText & [Text] & "</StyleOverride>"

            CollectionOfTexts = MyDoc.ActiveSheet.DrawingNotes.GeneralNotes

            TestGeneralNote = CollectionOfTexts.AddFitted(TransGeom.CreatePoint2d(0, 0), MyText)

            GetTextLength = TestGeneralNote.width * TestGeneralNote.WidthScale

            TestGeneralNote.Delete()

            Exit Function

        End If

        GetTextLength = 0

    End Function

    ''' <summary>
    ''' Treats the sketch lines tagged with a BaseLine attribute set, in enumeration order, as a
    ''' chain. Returns their vertices as a flat X, Y, Z array moved into sheet position. At least
    ''' one tagged line is needed.
    ''' </summary>
    Function ConvertSketchLinesToCoordinateSet(ByVal SketchSymbol As SketchedSymbol) As Array
        ' ПРЕОБРАЗУЕТ НАБОР БАЗОВЫХ ЛИНИЙ В НАБОР КООРДИНАТ ВЕРШИН

        Dim MyApp As Inventor.Application
        Dim MyDoc As Inventor.DrawingDocument
        MyApp = GetObject(, "Inventor.Application")
        MyDoc = MyApp.ActiveDocument

        Dim SketchLine As SketchLine

        Dim DrawSketch As DrawingSketch = SketchSymbol.Definition.Sketch

        Dim i As Integer

        Dim j As Integer = 0

        Dim BaseLine() As Inventor.SketchLine


        For Each SketchLine In DrawSketch.SketchLines

            If SketchLine.AttributeSets.NameIsUsed("BaseLine") Then
                j = j + 1
                ReDim Preserve BaseLine(j - 1)
                BaseLine(j - 1) = SketchLine
            End If

        Next

        ' An upper bound of BaseLine.Length gives N + 1 slots: the start of each line plus the end
        ' of the last one. Two lines therefore give three vertices and nine doubles.
        Dim SketchPointArray(BaseLine.Length) As SketchPoint

        For i = 0 To BaseLine.Length - 1
            SketchPointArray(i) = BaseLine(i).StartSketchPoint
        Next i

        SketchPointArray(SketchPointArray.Length - 1) = BaseLine(BaseLine.Length - 1).EndSketchPoint

        Dim ptr As Integer
        Dim CeltrOfSymbolOnSheet_X As Double
        Dim CeltrOfSymbolOnSheet_Y As Double

        Dim WeldSymbolCoordinateSet(SketchPointArray.Length * 3 - 1) As Double

        ptr = 0
        For i = 0 To WeldSymbolCoordinateSet.Length - 1 Step 3
            WeldSymbolCoordinateSet(i) = SketchPointArray(ptr).Geometry.X
            WeldSymbolCoordinateSet(i + 1) = SketchPointArray(ptr).Geometry.Y
            WeldSymbolCoordinateSet(i + 2) = 0 ' Z-Координата

            ptr = ptr + 1
        Next

        ' The offset maps sketch point 1 onto the symbol's Position. With sketch point 1 at (2, 3)
        ' and Position at (10, 20), the offset is (-8, -17), so a vertex at (2, 3) becomes (10,
        ' 20).
        CeltrOfSymbolOnSheet_X = DrawSketch.SketchPoints(1).Geometry.X - SketchSymbol.Position.X
        CeltrOfSymbolOnSheet_Y = DrawSketch.SketchPoints(1).Geometry.Y - SketchSymbol.Position.Y

        For i = 0 To WeldSymbolCoordinateSet.Length - 1 Step 3
            WeldSymbolCoordinateSet(i) = WeldSymbolCoordinateSet(i) - CeltrOfSymbolOnSheet_X
            WeldSymbolCoordinateSet(i + 1) = WeldSymbolCoordinateSet(i + 1) - CeltrOfSymbolOnSheet_Y
        Next

        ConvertSketchLinesToCoordinateSet = WeldSymbolCoordinateSet

    End Function

    ''' <summary>
    ''' Keeps the backslashes and the original order. For example, "ab\cd\ef" gives "ab", "\cd\",
    ''' "ef". A lone backslash, as in "a\b", forms no token, so that remainder becomes a single
    ''' element. Empty input returns Nothing.
    ''' </summary>
    Function GetSplitText(ByVal [Text] As String) As Array
        ' РАЗДЕЛЯЕТ ТЕКСТ [Text] НА ЧАСТИ по символу "\"

        Dim i1 As Integer
        Dim i2 As Integer
        Dim Flag As Boolean

        Dim LastIndex As Integer = -1
        i2 = 0
        i1 = 1
        Flag = True
        Dim NewTextArray() As String

        While Flag

            i1 = InStr(1, [Text], "\")
            i2 = InStr(i1 + 1, [Text], "\")

            If i1 <> 0 And i2 <> 0 Then
                ' When the token starts the text, a Mid length of i2 equals the token length.
                ' Otherwise the text before the token and the token are added as two elements,
                ' prefix first.
                If i1 = 1 Then
                    LastIndex = LastIndex + 1
                    ReDim Preserve NewTextArray(LastIndex)
                    NewTextArray(NewTextArray.Length - 1) = Mid([Text], i1, i2)
                Else
                    LastIndex = LastIndex + 2
                    ReDim Preserve NewTextArray(LastIndex)
                    NewTextArray(NewTextArray.Length - 1) = Mid([Text], i1, i2 - i1 + 1)
                    NewTextArray(NewTextArray.Length - 2) = Mid([Text], 1, i1 - 1)
                End If

                ' Dropping everything through the closing backslash lets the next pass search the
                ' rest from its start.
                [Text] = Mid([Text], i2 + 1)
            ElseIf [Text] <> "" Then
                LastIndex = LastIndex + 1
                ReDim Preserve NewTextArray(LastIndex)
                NewTextArray(NewTextArray.Length - 1) = [Text]
                Flag = False
            Else
                Flag = False
            End If

        End While

        GetSplitText = NewTextArray

    End Function


End Module

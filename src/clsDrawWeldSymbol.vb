' Draws a welding mark into the sketch of a sketched-symbol definition in an Inventor drawing,
' using a polyline of points, length settings and six text or flag entries loaded from data files.
' The constructor attaches to the running Inventor session and reads the settings; the caller then
' sets PointArray and ReverseProperty and calls DrawSymbol. DrawSymbol turns the flat coordinates
' into 2D points and draws the leader lines first. It then records how many lines they made and
' the angle of the last one, and every later step hangs off that last line's end point. Shared
' fields such as oPointText, TextLengthUp and EndNodeBaseLines carry positions between steps, so
' the call order inside DrawSymbol matters. The finished sketch gets a uniform line weight and an
' attribute set recording its inputs, and matching browser nodes are hidden.
Imports Inventor
Imports WeldSymbol.Module2
Imports Microsoft.Win32
''' <summary>
''' Marks this class as not visible to COM clients.
''' </summary>
<System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Public Class clsDrawWeldSymbol
    'Основные переменные
    Dim oApp As Inventor.Application
    Dim oDraw As DrawingDocument
    ''' <summary>
    ''' Factory for the transient points used as coordinates throughout the drawing steps.
    ''' </summary>
    Dim oTG As TransientGeometry
    Dim oSketch As DrawingSketch 'Эскиз
    ''' <summary>
    ''' Settings from Option.dat, as the code uses them. a and b give the height and length of the
    ''' DrawAssemblySymbol lines. c and e give the horizontal start offset and vertical gap of shelf
    ''' text. d is the circle diameter, and f the distance back along the last leader line for the
    ''' side texts. g is both the font size and the size of drawn marks. LineWidth is applied to
    ''' every curve at the end.
    ''' </summary>
    Dim a, b, c, d, e, f, g, h, Alpha, LineWidth As Double
    ''' <summary>
    ''' True when the first three points form a filled arrowhead; this changes both how the leader
    ''' lines are built and where sketch point 1 is moved.
    ''' </summary>
    Dim FillTypeArrow As Boolean
    ''' <summary>
    ''' Leader polyline as 2D points, rebuilt from WeldPointArray on each DrawSymbol call and
    ''' cleared at its end.
    ''' </summary>
    Dim TransArray() As Inventor.Point2d
    ''' <summary>
    ''' Scratch reference reassigned by most drawing steps; it is read back only right after being
    ''' set.
    ''' </summary>
    Dim oLine As SketchLine
    ''' <summary>
    ''' Running text cursor (X, Y) shared by the text-drawing methods; each one resets it from
    ''' EndNodePoint before use.
    ''' </summary>
    Dim oPointText(1) As Double
    Dim WeldCircle, WeldAssembly As Boolean
    ''' <summary>
    ''' Signed widths of the upper and lower shelf text returned by DrawHorizontalTextLine;
    ''' DrawHorizontLine extends the shelf to the longer one.
    ''' </summary>
    Dim TextLengthUp As Double = 0
    Dim TextLengthDown As Double = 0
    ''' <summary>
    ''' Number of sketch lines right after DrawLinesSymbol, so SketchLines(EndNodeBaseLines) is the
    ''' last leader segment and every line added later has a higher index.
    ''' </summary>
    Dim EndNodeBaseLines As Integer
    ''' <summary>
    ''' Six entries from Work.dat: up text, down text, additional up and down texts, and the circle
    ''' and assembly flags, in the order of the attribute names written at the end of DrawSymbol.
    ''' </summary>
    Dim SymbolData(5) As String
    Dim WeldPointArray() As Double
    ''' <summary>
    ''' Flat coordinate list in X, Y, Z triples; DrawSymbol uses only X and Y, so the length must be
    ''' a multiple of 3, for example 9 values for 3 points.
    ''' </summary>
    Public WriteOnly Property PointArray() As System.Array
        Set(ByVal Value As System.Array)
            ReDim WeldPointArray(Value.Length - 1)
            WeldPointArray = Value
        End Set
    End Property
    Dim Reverse As Integer
    ''' <summary>
    ''' Direction sign, expected as 1 or -1. It multiplies every horizontal offset of texts and
    ''' marks and decides the order in which words are drawn.
    ''' </summary>
    Public WriteOnly Property ReverseProperty() As Integer
        Set(ByVal Value As Integer)
            Reverse = Value
        End Set
    End Property
    Dim Gamma As Double 'Угол наклона линии самого символа к базовой линии
    ''' <summary>
    ''' Copy of the end point of the last leader segment, the anchor for the shelf line, the texts,
    ''' and the circle and assembly marks.
    ''' </summary>
    Dim EndNodePoint As Inventor.Point2d
    ''' <summary>
    ''' Entry point; PointArray and ReverseProperty must be set first. When CreateSymbol is True,
    ''' the definition's first circle is removed. When it is False, all existing geometry except the
    ''' first sketch point is deleted before redrawing.
    ''' </summary>
    Sub DrawSymbol(ByVal SketchSymbolDef As SketchedSymbolDefinition, ByVal CreateSymbol As Boolean)
        'процедура рисования сварного шва
        'Перевод массива точек в массив двухмерных точек
        ReDim Preserve TransArray(Int(WeldPointArray.Length / 3 - 1))
        Dim i As Integer
        For i = 0 To (WeldPointArray.Length - 1) Step 3
            ' i steps by 3, so i/3 is an exact whole index; the Z value at i+2 is skipped.
            TransArray(i / 3) = oTG.CreatePoint2d(WeldPointArray(i), WeldPointArray(i + 1))
        Next

        'Проверка на наличие двух одинаковых точек с удалением
        'Создание эскиза знака в чертеже
        i = 0
        ' Removes consecutive duplicate points so no zero-length line is drawn. When point i
        ' equals point i+1, the tail from i+2 is shifted one slot left over i+1 and the array
        ' shrinks by one. i is then stepped back so the same pair is compared again, turning
        ' A,A,A,B into A,A,B and then A,B.
        While i <= TransArray.Length - 2
            If TransArray(i).X = TransArray(i + 1).X And TransArray(i).Y = TransArray(i + 1).Y Then
                ' This local f hides the field f inside the block. It holds the Length-i-2 points
                ' after the pair: for 5 points and i=1, these are points 3 and 4, which land at
                ' indexes 2 and 3 after the shrink.
                Dim f(TransArray.Length - 1 - (i + 2)) As Point2d
                System.Array.Copy(TransArray, i + 2, f, 0, f.Length)
                ReDim Preserve TransArray(TransArray.Length - 1 - 1)
                System.Array.Copy(f, 0, TransArray, i + 1, TransArray.Length - 1 - i)
                i = i - 1
            End If
            i = i + 1
        End While
        ' Edit opens the definition's sketch; everything up to ExitEdit below draws into it.
        oSketch = SketchSymbolDef.Sketch
        SketchSymbolDef.Edit(oSketch)
        If CreateSymbol = True Then
            oSketch.SketchCircles(1).Delete() 'Удаление первого круга
        Else
            DeleteData() 'Очищение данных
        End If
        ' Sketch point 1 is the only point DeleteData keeps. When the first segments form the
        ' filled arrowhead, it is moved one point further along the polyline.
        If FillTypeArrow = True Then
            oSketch.SketchPoints(1).MoveTo(TransArray(2))
        Else
            oSketch.SketchPoints(1).MoveTo(TransArray(1))
        End If

        ' Must run before EndNodeBaseLines is read, because that count comes from the lines this
        ' call creates.
        DrawLinesSymbol()
        ' VB converts the stored strings to Boolean, so Work.dat must hold True, False or numeric
        ' text in these slots; other text raises InvalidCastException.
        WeldCircle = SymbolData(4)
        WeldAssembly = SymbolData(5)
        EndNodeBaseLines = oSketch.SketchLines.Count
        oLine = oSketch.SketchLines(EndNodeBaseLines)
        ' Kept as a new transient point built from the coordinates, so it does not follow later
        ' changes to the sketch point.
        EndNodePoint = oTG.CreatePoint2d(oLine.EndSketchPoint.Geometry.X, oLine.EndSketchPoint.Geometry.Y)
        ' Passed as end point then start point; the side-text code compares the result with π/2
        ' and 1.5π, treating it as radians in the 0 to 2π range.
        Gamma = GetAngle(oLine.EndSketchPoint.Geometry.X, oLine.EndSketchPoint.Geometry.Y, oLine.StartSketchPoint.Geometry.X, oLine.StartSketchPoint.Geometry.Y)
        DrawCircleSymbol()
        ' Relies on EndNodeBaseLines still indexing the last leader line and on being the next
        ' step to add lines, since it finds its second line's base at index EndNodeBaseLines+1.
        DrawAssemblySymbol()
        ' The upper row uses UpOrDown 1 and the lower row -1; both widths must exist before
        ' DrawHorizontLine runs.
        TextLengthUp = DrawHorizontalTextLine(SymbolData(0), 1)
        TextLengthDown = DrawHorizontalTextLine(SymbolData(1), -1)
        DrawHorizontLine()
        DrawAddUpTextLine()
        DrawAddDownTextLine()

        ' Runs after all drawing, so every line, circle and arc, including the marks drawn for
        ' shelf text, gets the configured weight and a continuous line type.
        For Each ori As SketchLine In oSketch.SketchLines
            ori.LineWeight = LineWidth
            ori.LineType = LineTypeEnum.kContinuousLineType
        Next
        For Each ori As SketchCircle In oSketch.SketchCircles
            ori.LineWeight = LineWidth
            ori.LineType = LineTypeEnum.kContinuousLineType
        Next
        For Each ori As SketchArc In oSketch.SketchArcs
            ori.LineWeight = LineWidth
            ori.LineType = LineTypeEnum.kContinuousLineType
        Next
        'Вернуть линий их характеристики
        SketchSymbolDef.ExitEdit()
        ' After ExitEdit, the first attribute set is replaced by a WeldSymbol set that stores all
        ' six SymbolData entries and the direction sign as strings on the sketch.
        SketchSymbolDef.Sketch.AttributeSets(1).Delete() 'Удаление атрибутной группы "SymbolName"
        SketchSymbolDef.Sketch.AttributeSets.Add("WeldSymbol")
        SketchSymbolDef.Sketch.AttributeSets("WeldSymbol").Add("UpText", ValueTypeEnum.kStringType, SymbolData(0))
        SketchSymbolDef.Sketch.AttributeSets("WeldSymbol").Add("DownText", ValueTypeEnum.kStringType, SymbolData(1))
        SketchSymbolDef.Sketch.AttributeSets("WeldSymbol").Add("AddUpText", ValueTypeEnum.kStringType, SymbolData(2))
        SketchSymbolDef.Sketch.AttributeSets("WeldSymbol").Add("AddDownText", ValueTypeEnum.kStringType, SymbolData(3))
        SketchSymbolDef.Sketch.AttributeSets("WeldSymbol").Add("CircleSymbol", ValueTypeEnum.kStringType, SymbolData(4))
        SketchSymbolDef.Sketch.AttributeSets("WeldSymbol").Add("AssemblySymbol", ValueTypeEnum.kStringType, SymbolData(5))
        SketchSymbolDef.Sketch.AttributeSets("WeldSymbol").Add("ReverseLine", ValueTypeEnum.kStringType, CStr(Reverse))
        HideWeldSymbol()
        Finalize()
        TransArray = Nothing
        oApp = Nothing
        EndNodeBaseLines = 0
    End Sub
    ''' <summary>
    ''' Builds one line per pair of consecutive points, each starting at the previous line's end
    ''' sketch point so the leader stays connected, and tags each line with a BaseLine attribute
    ''' set.
    ''' </summary>
    Private Sub DrawLinesSymbol()
        If FillTypeArrow = True Then
            'Прямой сварной шов объемная стрелка
            oLine = oSketch.SketchLines.AddByTwoPoints(TransArray(0), TransArray(1))
            oLine.AttributeSets.Add("BaseLine")
            oLine = oSketch.SketchLines.AddByTwoPoints(oSketch.SketchLines(1).EndSketchPoint, TransArray(2))
            oLine.AttributeSets.Add("BaseLine")
            For i = 2 To (TransArray.Length - 2)
                oLine = oSketch.SketchLines.AddByTwoPoints(oSketch.SketchLines(i).EndSketchPoint, TransArray(i + 1))
                oLine.AttributeSets.Add("BaseLine")
            Next i
            oSketch.GeometricConstraints.AddCoincident(oSketch.SketchLines(1).StartSketchPoint, oSketch.SketchLines(3))
            Dim b As ObjectCollection = oApp.TransientObjects.CreateObjectCollection
            b.Add(oSketch.SketchLines(1))
            b.Add(oSketch.SketchLines(2))
            b.Add(oSketch.SketchLines(3))
            ' Builds a profile from just the three collected lines, which SketchFillRegions then
            ' fills solid.
            Dim Prof As Profile = oSketch.Profiles.AddForSolid(False, b)
            oSketch.SketchFillRegions.Add(Prof)
        Else
            oLine = oSketch.SketchLines.AddByTwoPoints(TransArray(0), TransArray(1))
            oLine.AttributeSets.Add("BaseLine")
            For i = 1 To (TransArray.Length - 2)
                oLine = oSketch.SketchLines.AddByTwoPoints(oSketch.SketchLines(i).EndSketchPoint, TransArray(i + 1))
                oLine.AttributeSets.Add("BaseLine")
            Next i
            ' Without a filled arrowhead, the last leader line is grounded, which fixes it in
            ' place.
            oSketch.GeometricConstraints.AddGround(oSketch.SketchLines(oSketch.SketchLines.Count))
        End If
    End Sub
    ''' <summary>
    ''' Draws a circle of diameter d centred on the end of the last leader line and tags it
    ''' WeldCircle.
    ''' </summary>
    Private Sub DrawCircleSymbol()
        'Построение круга на стыке линий
        If WeldCircle = True Then
            Dim oSkeCir As SketchCircle = oSketch.SketchCircles.AddByCenterRadius(oSketch.SketchLines(EndNodeBaseLines).EndSketchPoint, d / 2)
            'устанавливаем круг как круг обозначения
            oSkeCir.AttributeSets.Add("WeldCircle")
        End If
    End Sub
    ''' <summary>
    ''' Adds two lines at the leader's end. The first rises vertically by a. From its top, the
    ''' second runs horizontally for b, to the left when Reverse is 1 and to the right when it is
    ''' -1.
    ''' </summary>
    Private Sub DrawAssemblySymbol()
        'Построение монтажного на стыке прямых линий
        If WeldAssembly = True Then
            Dim BasePoint As Inventor.SketchPoint = oSketch.SketchLines(EndNodeBaseLines).EndSketchPoint()
            oLine = oSketch.SketchLines.AddByTwoPoints(BasePoint, oTG.CreatePoint2d(BasePoint.Geometry.X, BasePoint.Geometry.Y + a))
            ' Index EndNodeBaseLines+1 is the vertical line just added, since circles are not
            ' counted in SketchLines.
            BasePoint = oSketch.SketchLines(EndNodeBaseLines + 1).EndSketchPoint()
            oLine = oSketch.SketchLines.AddByTwoPoints(BasePoint, oTG.CreatePoint2d(BasePoint.Geometry.X - Reverse * b, BasePoint.Geometry.Y))
        End If
    End Sub
    ''' <summary>
    ''' Draws one shelf text row piece by piece, starting c to the side of the leader end and e
    ''' above it (UpOrDown 1) or below it (-1). Returns the signed horizontal distance the cursor
    ''' travelled; empty text draws nothing and returns 0. Pieces wrapped in backslashes are
    ''' special: \о\, \оо\, \==\ and \к\ draw shapes of size g, and any other wrapped piece becomes
    ''' text inside a sloped frame.
    ''' </summary>
    Private Function DrawHorizontalTextLine(ByVal Text As String, ByVal UpOrDown As Integer) As Double
        If Text = "" Then
            Return 0
        End If
        Dim SymText As String
        Dim word() As String = GetSplitText(Text)
        Dim ConPoint As Point2d
        ConPoint = EndNodePoint
        Dim StartPoX As Double = ConPoint.X
        Dim StartPoY As Double = ConPoint.Y
        oPointText(0) = StartPoX + c * Reverse
        oPointText(1) = StartPoY + e * UpOrDown 'Наверно стремление к верхней линии*
        Dim WordLoopExit As Boolean = True
        Dim w As Integer
        ' With Reverse -1 the cursor moves left, so pieces are taken from last to first to keep
        ' their reading order on the page.
        If Reverse = 1 Then
            w = 0
        Else
            w = word.Length - 1
        End If
        While WordLoopExit = True
            ' Lower-casing affects only the shape tokens; plain text below is drawn from word(w)
            ' with its case kept.
            SymText = LCase(word(w))
            If SymText = "\о\" Then
                Dim PCurCen As Point2d
                ' A circle of diameter g sits on the text line, with a tangent line of width g
                ' along its base; the cursor then advances g.
                PCurCen = oTG.CreatePoint2d(oPointText(0) + g / 2 * Reverse, oPointText(1) + g / 2 * UpOrDown)
                Dim oSkeCir As SketchCircle
                oSkeCir = oSketch.SketchCircles.AddByCenterRadius(PCurCen, g / 2)
                Dim PLeft, PRight As Point2d
                PLeft = oTG.CreatePoint2d(PCurCen.X - g / 2, PCurCen.Y - g / 2 * UpOrDown)
                PRight = oTG.CreatePoint2d(PCurCen.X + g / 2, PCurCen.Y - g / 2 * UpOrDown)
                oLine = oSketch.SketchLines.AddByTwoPoints(PLeft, PRight)
                oPointText(0) = oPointText(0) + g * Reverse
            ElseIf SymText = "\оо\" Then
                Dim PCurCen As Point2d
                ' Two half circles of diameter g sit side by side over one 2g line. They open away
                ' from the text line: lower halves above it, upper halves below it. The cursor
                ' advances 2g.
                PCurCen = oTG.CreatePoint2d(oPointText(0) + g / 2 * Reverse, oPointText(1) + g / 2 * UpOrDown)
                Dim CirArcCur As SketchArc
                If UpOrDown = 1 Then
                    CirArcCur = oSketch.SketchArcs.AddByCenterStartSweepAngle(PCurCen, g / 2, Pi, Pi)
                Else
                    CirArcCur = oSketch.SketchArcs.AddByCenterStartSweepAngle(PCurCen, g / 2, 0, Pi)
                End If
                PCurCen = oTG.CreatePoint2d(oPointText(0) + 3 * g / 2 * Reverse, oPointText(1) + g / 2 * UpOrDown)
                If UpOrDown = 1 Then
                    CirArcCur = oSketch.SketchArcs.AddByCenterStartSweepAngle(PCurCen, g / 2, Pi, Pi)
                Else
                    CirArcCur = oSketch.SketchArcs.AddByCenterStartSweepAngle(PCurCen, g / 2, 0, Pi)
                End If
                Dim PLeft, PRight As Point2d
                PLeft = oTG.CreatePoint2d(PCurCen.X - 3 * g / 2 * Reverse, PCurCen.Y - g / 2 * UpOrDown)
                PRight = oTG.CreatePoint2d(PCurCen.X + g / 2 * Reverse, PCurCen.Y - g / 2 * UpOrDown)
                oLine = oSketch.SketchLines.AddByTwoPoints(PLeft, PRight)
                oPointText(0) = oPointText(0) + 2 * g * Reverse
            ElseIf SymText = "\==\" Then
                ' Three lines form a 2g by g bracket open on its left side, rising or dropping
                ' with UpOrDown. For Reverse -1 it starts 2g left of the cursor, so it covers the
                ' span the cursor moves across.
                Dim PointDrawLine, ConNodePoint As Point2d
                Dim SkeLinCur(2) As SketchLine
                If Reverse = 1 Then
                    ConNodePoint = oTG.CreatePoint2d(oPointText(0), oPointText(1))
                Else
                    ConNodePoint = oTG.CreatePoint2d(oPointText(0) - 2 * g, oPointText(1))
                End If
                PointDrawLine = oTG.CreatePoint2d(ConNodePoint.X + 2 * g, ConNodePoint.Y)
                SkeLinCur(0) = oSketch.SketchLines.AddByTwoPoints(ConNodePoint, PointDrawLine)
                PointDrawLine = oTG.CreatePoint2d(PointDrawLine.X, PointDrawLine.Y + g * UpOrDown)
                SkeLinCur(1) = oSketch.SketchLines.AddByTwoPoints(SkeLinCur(0).EndSketchPoint, PointDrawLine)
                PointDrawLine = oTG.CreatePoint2d(PointDrawLine.X - 2 * g, PointDrawLine.Y)
                SkeLinCur(2) = oSketch.SketchLines.AddByTwoPoints(SkeLinCur(1).EndSketchPoint, PointDrawLine)
                oPointText(0) = oPointText(0) + 2 * g * Reverse
            ElseIf SymText = "\к\" Then
                ' A right triangle with legs g: a vertical edge on the left, a diagonal down to
                ' the right, and a closing edge back to the start. In the upper row its base lies
                ' on the text line. In the lower row it is moved down by g so it hangs below the
                ' line, and for Reverse -1 it is moved left by g.
                Dim PointDrawLine, ConNodePoint As Point2d
                Dim SkeLinCur(2) As SketchLine
                If Reverse = 1 Then
                    If UpOrDown = 1 Then
                        ConNodePoint = oTG.CreatePoint2d(oPointText(0), oPointText(1))
                    Else
                        ConNodePoint = oTG.CreatePoint2d(oPointText(0), oPointText(1) - g)
                    End If
                Else
                    If UpOrDown = 1 Then
                        ConNodePoint = oTG.CreatePoint2d(oPointText(0) - g, oPointText(1))
                    Else
                        ConNodePoint = oTG.CreatePoint2d(oPointText(0) - g, oPointText(1) - g)
                    End If
                End If
                PointDrawLine = oTG.CreatePoint2d(ConNodePoint.X, ConNodePoint.Y + g)
                SkeLinCur(0) = oSketch.SketchLines.AddByTwoPoints(ConNodePoint, PointDrawLine)
                PointDrawLine = oTG.CreatePoint2d(PointDrawLine.X + g, PointDrawLine.Y - g)
                SkeLinCur(1) = oSketch.SketchLines.AddByTwoPoints(SkeLinCur(0).EndSketchPoint, PointDrawLine)
                SkeLinCur(2) = oSketch.SketchLines.AddByTwoPoints(SkeLinCur(1).EndSketchPoint, SkeLinCur(0).StartSketchPoint)
                oPointText(0) = oPointText(0) + g * Reverse
            Else
                ' Any other backslash-wrapped piece is drawn as inner text with a sloped frame.
                ' With Reverse 1 the frame slopes come first, then the text. With -1 the text
                ' comes first, so the frame can be built leftward from its width.
                If Mid(word(w), 1, 1) = "\" And Mid(word(w), Len(word(w)), 1) = "\" Then 'Выравнивание двойного обозначения и русского
                    Dim OTextCur As Inventor.TextBox
                    If Reverse = 1 Then
                        Dim IsUpperAlign As Boolean
                        Dim DeltaHgt As Double
                        Dim SkeLinWel(2) As SketchLine
                        Dim TransPointStart, TransPointNext As Point2d
                        'треугольная часть обозначения двойного импорта
                        Dim sSizeWel As Double = g
                        ' Heights are measured from StartPoY, not from the cursor. With g=0.35 and
                        ' e=0.1, the first slope drops from height g to the shelf over
                        ' 0.35·tan(π/6)≈0.202. The second rises to g+2e=0.55 over
                        ' 0.55·tan(π/6)≈0.318, so both slopes lean 30° from vertical.
                        TransPointStart = oTG.CreatePoint2d(oPointText(0), StartPoY + sSizeWel * UpOrDown)
                        oPointText(0) = oPointText(0) + sSizeWel * Math.Tan(Pi / 6)
                        TransPointNext = oTG.CreatePoint2d(oPointText(0), StartPoY)
                        SkeLinWel(0) = oSketch.SketchLines.AddByTwoPoints(TransPointStart, TransPointNext)
                        oPointText(0) = oPointText(0) + (sSizeWel + 2 * e) * Math.Tan(Pi / 6)
                        TransPointNext = oTG.CreatePoint2d(oPointText(0), StartPoY + (sSizeWel + 2 * e) * UpOrDown)
                        SkeLinWel(1) = oSketch.SketchLines.AddByTwoPoints(SkeLinWel(0).EndSketchPoint, TransPointNext)
                        '    'русское обозначение сварки
                        SymText = Mid(word(w), 2, Len(word(w)) - 2)
                        DeltaHgt = Delta_g(SymText, g)
                        IsUpperAlign = UpperAlign(SymText)
                        ' Delta_g lowers the box for letters that reach below the line, and the
                        ' lower row sits a further g lower.
                        If UpOrDown = 1 Then
                            OTextCur = oSketch.TextBoxes.AddFitted(oTG.CreatePoint2d(oPointText(0), oPointText(1) - DeltaHgt), "<StyleOverride FontSize='" & g & "'>" & SymText & "</StyleOverride>")
                        ElseIf UpOrDown = -1 Then
                            OTextCur = oSketch.TextBoxes.AddFitted(oTG.CreatePoint2d(oPointText(0), oPointText(1) - g - DeltaHgt), "<StyleOverride FontSize='" & g & "'>" & SymText & "</StyleOverride>")
                        End If
                        OTextCur.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextUpper
                        If Reverse = 1 Then
                            OTextCur.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                        Else
                            OTextCur.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextRight
                        End If
                        OTextCur.ShowBoundaries = True
                        If IsUpperAlign = False Then
                            OTextCur.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextMiddle
                        End If
                        Dim LenthTex As Double = OTextCur.BoundaryGeometry(2).RangeBox.MaxPoint.X - OTextCur.BoundaryGeometry(2).RangeBox.MinPoint.X
                        oPointText(0) = oPointText(0) + LenthTex
                        ' A line at the frame's top height runs over the text and closes the
                        ' frame.
                        TransPointNext = oTG.CreatePoint2d(oPointText(0), StartPoY + (sSizeWel + 2 * e) * UpOrDown)
                        SkeLinWel(2) = oSketch.SketchLines.AddByTwoPoints(SkeLinWel(1).EndSketchPoint, TransPointNext)
                    ElseIf Reverse = -1 Then
                        '    'русское обозначение сварки
                        SymText = Mid(word(w), 2, Len(word(w)) - 2)
                        Dim IsUpperAlign As Boolean
                        Dim DeltaHgt As Double
                        DeltaHgt = Delta_g(SymText, g)
                        IsUpperAlign = UpperAlign(SymText)
                        If UpOrDown = 1 Then
                            OTextCur = oSketch.TextBoxes.AddFitted(oTG.CreatePoint2d(oPointText(0), oPointText(1) - DeltaHgt), "<StyleOverride FontSize='" & g & "'>" & SymText & "</StyleOverride>")
                        ElseIf UpOrDown = -1 Then
                            OTextCur = oSketch.TextBoxes.AddFitted(oTG.CreatePoint2d(oPointText(0), oPointText(1) - g - DeltaHgt), "<StyleOverride FontSize='" & g & "'>" & SymText & "</StyleOverride>")
                        End If
                        OTextCur.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextUpper
                        If Reverse = 1 Then
                            OTextCur.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                        Else
                            OTextCur.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextRight
                        End If
                        OTextCur.ShowBoundaries = True
                        If IsUpperAlign = False Then
                            OTextCur.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextMiddle
                        End If
                        Dim LenthTex As Double = OTextCur.BoundaryGeometry(2).RangeBox.MaxPoint.X - OTextCur.BoundaryGeometry(2).RangeBox.MinPoint.X
                        ' Here the cursor moves left by the text width before the frame is drawn
                        ' right to left. The top line runs back over the text, then a slope goes
                        ' down to the shelf and another rises to height g, mirroring the Reverse 1
                        ' case.
                        oPointText(0) = oPointText(0) - LenthTex
                        Dim SkeLinWel(2) As SketchLine
                        Dim TransPointStart, TransPointNext As Point2d
                        'разделка двойного импорта
                        TransPointStart = oTG.CreatePoint2d(oPointText(0) + LenthTex, StartPoY + (2 * e + g) * UpOrDown)
                        TransPointNext = oTG.CreatePoint2d(oPointText(0), TransPointStart.Y)
                        SkeLinWel(0) = oSketch.SketchLines.AddByTwoPoints(TransPointStart, TransPointNext)
                        oPointText(0) = oPointText(0) - (g + 2 * e) * Math.Tan(Pi / 6)
                        TransPointNext = oTG.CreatePoint2d(oPointText(0), StartPoY)
                        SkeLinWel(1) = oSketch.SketchLines.AddByTwoPoints(SkeLinWel(0).EndSketchPoint, TransPointNext)
                        oPointText(0) = oPointText(0) - g * Math.Tan(Pi / 6)
                        TransPointNext = oTG.CreatePoint2d(oPointText(0), StartPoY + g * UpOrDown)
                        SkeLinWel(2) = oSketch.SketchLines.AddByTwoPoints(SkeLinWel(1).EndSketchPoint, TransPointNext)
                    End If
                Else
                    ' A plain piece becomes a fitted text box at the cursor, lowered by Delta_g
                    ' and, in the lower row, by g more. The cursor then advances by the box width
                    ' in the direction of Reverse.
                    SymText = word(w)
                    Dim IsUpperAlign As Boolean
                    Dim DeltaHgt As Double
                    Dim OTextCur As Inventor.TextBox
                    DeltaHgt = Delta_g(SymText, g)
                    IsUpperAlign = UpperAlign(SymText)
                    If UpOrDown = 1 Then
                        ' The StyleOverride tag makes the font size come from g rather than from
                        ' the text style.
                        OTextCur = oSketch.TextBoxes.AddFitted(oTG.CreatePoint2d(oPointText(0), oPointText(1) - DeltaHgt), "<StyleOverride FontSize='" & g & "'>" & SymText & "</StyleOverride>")
                    ElseIf UpOrDown = -1 Then
                        OTextCur = oSketch.TextBoxes.AddFitted(oTG.CreatePoint2d(oPointText(0), oPointText(1) - g - DeltaHgt), "<StyleOverride FontSize='" & g & "'>" & SymText & "</StyleOverride>")
                    End If
                    OTextCur.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextUpper
                    If Reverse = 1 Then
                        OTextCur.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                    Else
                        OTextCur.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextRight
                    End If
                    OTextCur.ShowBoundaries = True
                    ' Text made only of the signs - + = * is centred vertically instead of hung
                    ' from its top, as decided by UpperAlign.
                    If IsUpperAlign = False Then
                        OTextCur.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextMiddle
                    End If
                    oPointText(0) = oPointText(0) + (OTextCur.BoundaryGeometry(2).RangeBox.MaxPoint.X - OTextCur.BoundaryGeometry(2).RangeBox.MinPoint.X) * Reverse
                End If
            End If
            ' The exit flag is set after the last piece in the current direction is drawn; w still
            ' moves one more step, but the loop ends before using it. A single piece exits after
            ' one pass in either direction.
            If Reverse = 1 And w = word.Length - 1 Then WordLoopExit = False
            If Reverse = -1 And w = 0 Then WordLoopExit = False
            If Reverse = 1 Then
                w = w + 1
            Else
                w = w - 1
            End If
        End While
        ' Signed result: positive for Reverse 1 and negative for -1. For example, a cursor moving
        ' from 10 to 8.8 returns -1.2.
        Return oPointText(0) - StartPoX
    End Function
    Private Sub DrawHorizontLine()
        If SymbolData(0) <> "" Or SymbolData(1) <> "" Then
            Dim PointEndLine As Point2d
            Dim ConNodePoint As SketchPoint
            Dim StartPoX As Double = EndNodePoint.X
            ' The sketch point itself is the start, so the shelf is joined to the leader.
            ConNodePoint = oSketch.SketchLines(EndNodeBaseLines).EndSketchPoint
            If Math.Abs(TextLengthUp) > Math.Abs(TextLengthDown) Then
                PointEndLine = oTG.CreatePoint2d(StartPoX + TextLengthUp, ConNodePoint.Geometry.Y)
            Else
                PointEndLine = oTG.CreatePoint2d(StartPoX + TextLengthDown, ConNodePoint.Geometry.Y)
            End If
            oLine = oSketch.SketchLines.AddByTwoPoints(ConNodePoint, PointEndLine)
        End If
    End Sub
    ''' <summary>
    ''' Places the additional upper text beside the last leader line. Its anchor is f back from the
    ''' line's end along direction Gamma and e off to one side, with the side chosen by Reverse. The
    ''' text is then rotated to lie along that line.
    ''' </summary>
    Private Sub DrawAddUpTextLine()
        If SymbolData(2) = "" Then Exit Sub
        Dim ConPoint, UpTextPoint As Point2d
        ConPoint = EndNodePoint
        Dim StartPoX As Double = ConPoint.X
        Dim StartPoY As Double = ConPoint.Y
        oPointText(0) = StartPoX - f * Math.Cos(Gamma) - e * Math.Sin(Gamma) * Reverse
        oPointText(1) = StartPoY - f * Math.Sin(Gamma) + e * Math.Cos(Gamma) * Reverse
        Dim SymText As String = "<StyleOverride FontSize='" & g & "'>" & SymbolData(2) & "</StyleOverride>"
        UpTextPoint = oTG.CreatePoint2d(oPointText(0), oPointText(1))
        Dim oAddText As Inventor.TextBox = oSketch.TextBoxes.AddFitted(UpTextPoint, SymText)
        If Reverse = 1 Then
            If Gamma <= Pi / 2 Or Gamma >= 1.5 * Pi Then
                oAddText.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextRight
                oAddText.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextUpper
            Else
                oAddText.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                oAddText.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextLower
            End If
        ElseIf Reverse = -1 Then
            If Gamma <= Pi / 2 Or Gamma >= 1.5 * Pi Then
                oAddText.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextRight
                oAddText.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextLower
            Else
                oAddText.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                oAddText.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextUpper
            End If
        End If
        oAddText.ShowBoundaries = True
        ' The four boundary lines are collected so they can be rotated together about the chosen
        ' corner.
        Dim ReveObjeCol As ObjectCollection = oApp.TransientObjects.CreateObjectCollection
        ReveObjeCol.Add(oAddText.BoundaryGeometry(1))
        ReveObjeCol.Add(oAddText.BoundaryGeometry(2))
        ReveObjeCol.Add(oAddText.BoundaryGeometry(3))
        ReveObjeCol.Add(oAddText.BoundaryGeometry(4))
        If Reverse = 1 Then
            If Gamma <= Pi / 2 Or Gamma >= 1.5 * Pi Then
                oLine = ReveObjeCol(4)
                UpTextPoint = oTG.CreatePoint2d(oLine.StartSketchPoint.Geometry.X, oLine.StartSketchPoint.Geometry.Y)
                oSketch.RotateSketchObjects(ReveObjeCol, UpTextPoint, Gamma)
            Else
                oLine = ReveObjeCol(2)
                UpTextPoint = oTG.CreatePoint2d(oLine.StartSketchPoint.Geometry.X, oLine.StartSketchPoint.Geometry.Y)
                oSketch.RotateSketchObjects(ReveObjeCol, UpTextPoint, Gamma - Pi)
            End If
        ElseIf Reverse = -1 Then
            If Gamma <= Pi / 2 Or Gamma >= 1.5 * Pi Then
                oLine = ReveObjeCol(2)
                UpTextPoint = oTG.CreatePoint2d(oLine.EndSketchPoint.Geometry.X, oLine.EndSketchPoint.Geometry.Y)
                oSketch.RotateSketchObjects(ReveObjeCol, UpTextPoint, Gamma)
            Else
                oLine = ReveObjeCol(4)
                UpTextPoint = oTG.CreatePoint2d(oLine.EndSketchPoint.Geometry.X, oLine.EndSketchPoint.Geometry.Y)
                oSketch.RotateSketchObjects(ReveObjeCol, UpTextPoint, Gamma - Pi)
            End If
        End If
        oSketch.GeometricConstraints.AddParallel(oSketch.SketchLines(EndNodeBaseLines), oAddText.BoundaryGeometry(2))
    End Sub
    ''' <summary>
    ''' Mirror of DrawAddUpTextLine for the additional lower text. The side offset e has the
    ''' opposite sign, and the upper and lower justifications and pivot choices are swapped.
    ''' </summary>
    Private Sub DrawAddDownTextLine()
        If SymbolData(3) = "" Then Exit Sub
        Dim ConPoint, UpTextPoint As Point2d
        ConPoint = EndNodePoint
        Dim StartPoX As Double = ConPoint.X
        Dim StartPoY As Double = ConPoint.Y
        oPointText(0) = StartPoX - f * Math.Cos(Gamma) + e * Math.Sin(Gamma) * Reverse
        oPointText(1) = StartPoY - f * Math.Sin(Gamma) - e * Math.Cos(Gamma) * Reverse
        UpTextPoint = oTG.CreatePoint2d(oPointText(0), oPointText(1))
        Dim SymText As String = "<StyleOverride FontSize='" & g & "'>" & SymbolData(3) & "</StyleOverride>"
        Dim oAddText As Inventor.TextBox = oSketch.TextBoxes.AddFitted(UpTextPoint, SymText)
        If Reverse = 1 Then
            If Gamma <= Pi / 2 Or Gamma >= 1.5 * Pi Then
                oAddText.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextRight
                oAddText.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextLower
            Else
                oAddText.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                oAddText.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextUpper
            End If
        ElseIf Reverse = -1 Then
            If Gamma <= Pi / 2 Or Gamma >= 1.5 * Pi Then
                oAddText.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextRight
                oAddText.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextUpper
            Else
                oAddText.HorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                oAddText.VerticalJustification = VerticalTextAlignmentEnum.kAlignTextLower
            End If
        End If
        oAddText.ShowBoundaries = True
        Dim ReveObjeCol As ObjectCollection = oApp.TransientObjects.CreateObjectCollection
        ReveObjeCol.Add(oAddText.BoundaryGeometry(1))
        ReveObjeCol.Add(oAddText.BoundaryGeometry(2))
        ReveObjeCol.Add(oAddText.BoundaryGeometry(3))
        ReveObjeCol.Add(oAddText.BoundaryGeometry(4))
        If Reverse = 1 Then
            If Gamma <= Pi / 2 Or Gamma >= 1.5 * Pi Then
                oLine = ReveObjeCol(2)
                UpTextPoint = oTG.CreatePoint2d(oLine.EndSketchPoint.Geometry.X, oLine.EndSketchPoint.Geometry.Y)
                oSketch.RotateSketchObjects(ReveObjeCol, UpTextPoint, Gamma)
            Else
                oLine = ReveObjeCol(4)
                UpTextPoint = oTG.CreatePoint2d(oLine.EndSketchPoint.Geometry.X, oLine.EndSketchPoint.Geometry.Y)
                oSketch.RotateSketchObjects(ReveObjeCol, UpTextPoint, Gamma - Pi)
            End If
        ElseIf Reverse = -1 Then
            If Gamma <= Pi / 2 Or Gamma >= 1.5 * Pi Then
                oLine = ReveObjeCol(4)
                UpTextPoint = oTG.CreatePoint2d(oLine.StartSketchPoint.Geometry.X, oLine.StartSketchPoint.Geometry.Y)
                oSketch.RotateSketchObjects(ReveObjeCol, UpTextPoint, Gamma)
            Else
                oLine = ReveObjeCol(2)
                UpTextPoint = oTG.CreatePoint2d(oLine.StartSketchPoint.Geometry.X, oLine.StartSketchPoint.Geometry.Y)
                oSketch.RotateSketchObjects(ReveObjeCol, UpTextPoint, Gamma - Pi)
            End If
        End If
        oSketch.GeometricConstraints.AddParallel(oSketch.SketchLines(EndNodeBaseLines), oAddText.BoundaryGeometry(2))
    End Sub
    ''' <summary>
    ''' Returns how far to lower a text anchor for font size FontSize. It gives 0.3×size when the
    ''' text has a descender letter (Cyrillic р, у, ф or Latin g, j, p, q, y), -0.5×size when it is
    ''' only spaces, hyphens or underscores, and otherwise 0, before a final 0.2×size rule. Size
    ''' 0.35 with the text "ру" gives 0.105.
    ''' </summary>
    Private Function Delta_g(ByVal Text As String, ByVal FontSize As Double) As Double
        'определение длин прыжков
        'при наличии букв которые выходят за пределы верхней строки
        Dim Rdel_g As Boolean = False
        If InStr(Text, "р") <> 0 Then Rdel_g = True
        If InStr(Text, "у") <> 0 Then Rdel_g = True
        If InStr(Text, "ф") <> 0 Then Rdel_g = True
        If InStr(Text, "g") <> 0 Then Rdel_g = True
        If InStr(Text, "j") <> 0 Then Rdel_g = True
        If InStr(Text, "p") <> 0 Then Rdel_g = True
        If InStr(Text, "q") <> 0 Then Rdel_g = True
        If InStr(Text, "y") <> 0 Then Rdel_g = True
        Dim Del_g As Double
        If Rdel_g = True Then
            Del_g = FontSize * 0.3
        Else
            Del_g = 0
        End If
        ' Empty or all-space text also leaves this flag True, so it gets -0.5×size.
        Dim Rdel_g_puncmark As Boolean = True
        Text = Trim(Text)
        For i = 1 To (Len(Text))
            If Not Mid(Text, i, 1) = " " And Not Mid(Text, i, 1) = "-" And Not Mid(Text, i, 1) = "_" Then
                Rdel_g_puncmark = False
            End If
        Next i
        If Rdel_g_puncmark = True Then
            Del_g = -FontSize * 0.5
        End If
        ' The last rule depends on the active standard's sketch text font. Texts without
        ' descenders that contain a slash, a backslash, a comma, a semicolon or one of several
        ' Cyrillic letters get 0.2×size. Lowercase д is in that list only when the font name does
        ' not start with "gost" in any case.
        Dim ActiveTextStyle As TextStyle = oApp.ActiveDocument.StylesManager.ActiveStandardStyle.ActiveObjectDefaults.SketchTextStyle
        If LCase(Mid(ActiveTextStyle.Font, 1, 4)) <> "gost" Then
            If (Rdel_g = False And ((InStr(Text, "\") <> 0 Or InStr(Text, "/") <> 0 Or InStr(Text, "Щ") <> 0 Or InStr(Text, "щ") <> 0 Or InStr(Text, ",") <> 0 Or InStr(Text, ";") <> 0 Or InStr(Text, "Д") <> 0) Or InStr(Text, "ц") Or InStr(Text, "Ц") Or InStr(Text, "д") <> 0)) Then Del_g = FontSize * 0.2
        Else
            If (Rdel_g = False And ((InStr(Text, "\") <> 0 Or InStr(Text, "/") <> 0 Or InStr(Text, "Щ") <> 0 Or InStr(Text, "щ") <> 0 Or InStr(Text, ",") <> 0 Or InStr(Text, ";") <> 0 Or InStr(Text, "Д") <> 0) Or InStr(Text, "ц") Or InStr(Text, "Ц"))) Then Del_g = FontSize * 0.2
        End If
        Return Del_g
    End Function
    ''' <summary>
    ''' True when the text holds any character other than -, +, = or *. So "+-" and an empty string
    ''' give False, and callers then centre the box vertically.
    ''' </summary>
    Private Function UpperAlign(ByVal Text As String) As Boolean
        'True, если выравнивание по верхнему краю, False на указанную высоту
        Dim TextPart As Char
        Dim ValUpp As Boolean = False
        For i = 1 To (Len(Text))
            TextPart = Mid(Text, i, 1)
            If Not TextPart = "-" And Not TextPart = "+" And Not TextPart = "=" And Not TextPart = "*" Then
                ValUpp = True
            End If
        Next i
        Return ValUpp
    End Function
    ''' <summary>
    ''' Clears the sketch for a redraw: every circle, arc, text box and line, then every sketch
    ''' point except the first, which DrawSymbol moves into place afterwards.
    ''' </summary>
    Private Sub DeleteData()
        If oSketch.SketchCircles.Count <> 0 Then
            For Each Skec As SketchCircle In oSketch.SketchCircles
                Skec.Delete()
            Next
        End If
        If oSketch.SketchArcs.Count <> 0 Then
            For Each Skea As SketchArc In oSketch.SketchArcs
                Skea.Delete()
            Next
        End If
        If oSketch.TextBoxes.Count <> 0 Then
            For Each Sket As Inventor.TextBox In oSketch.TextBoxes
                Sket.Delete()
            Next
        End If
        If oSketch.SketchLines.Count <> 0 Then
            For Each Skel As SketchLine In oSketch.SketchLines
                Skel.Delete()
            Next
        End If
        If oSketch.SketchPoints.Count > 1 Then
            Dim Poit As SketchPoint
            ' Points are removed from the highest index down, so the indexes still to be visited
            ' stay valid.
            For i = oSketch.SketchPoints.Count To 2 Step -1
                Poit = oSketch.SketchPoints(i)
                Poit.Delete()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Hides nodes whose label starts with GostWeld, looking exactly three levels below the top
    ''' node of the document's DlHierarchy browser pane; matches at other depths stay visible.
    ''' </summary>
    Private Sub HideWeldSymbol()
        Dim oDoc As Document = oApp.ActiveDocument
        Dim oBrow As BrowserPaneObject = oDoc.BrowserPanes.Item("DlHierarchy")
        Dim oElem As BrowserNodesEnumerator = oBrow.TopNode.BrowserNodes
        For Each oNode1 As BrowserNode In oElem
            Dim oNode1Elems As BrowserNodesEnumerator = oNode1.BrowserNodes
            For Each oNode2 As BrowserNode In oNode1Elems
                Dim oNode2Elems As BrowserNodesEnumerator = oNode2.BrowserNodes
                For Each NodeWelSym As BrowserNode In oNode2Elems
                    If Mid(NodeWelSym.BrowserNodeDefinition.Label, 1, 8) = "GostWeld" Then
                        NodeWelSym.Visible = False
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Loads the six symbol entries, attaches to the running Inventor session through GetObject,
    ''' takes the active document as a drawing, and reads Option.dat. Length settings are divided by
    ''' 10, so 3.5 becomes 0.35 in the centimetre units the Inventor API uses for sketch lengths.
    ''' </summary>
    Sub New()
        SymbolData = LoadStringData(PathFolderDLL, "Work.dat")
        'Начальная загрузка настроек рисования пользователя
        oApp = GetObject( , "Inventor.Application")
        oDraw = oApp.ActiveDocument
        oTG = oApp.TransientGeometry
        Dim DataOption As System.Array = LoadStringData(PathFolderDLL, "Option.dat")
        a = DataOption(0) / 10
        b = DataOption(1) / 10
        c = DataOption(2) / 10
        d = DataOption(3) / 10
        e = DataOption(4) / 10
        f = DataOption(5) / 10
        g = DataOption(6) / 10
        h = DataOption(7) / 10
        ' Converts degrees to radians, so 30 gives about 0.5236.
        Alpha = DataOption(8) * Pi / 180
        LineWidth = DataOption(9) / 10
        ' Converted from the stored string to Boolean, so it must read as True, False or a number.
        FillTypeArrow = DataOption(10)
    End Sub
End Class

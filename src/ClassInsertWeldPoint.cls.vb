Option Strict On
Option Explicit On 


Imports Inventor

''' <summary>
''' Lets the user place a weld insertion point. It opens the form, creates a symbol definition
''' tagged "InsertWeldPoint" and starts the host's symbol command. The command's end events then
''' check where the point landed.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class clsInsertWeldPoint

    ''' <summary>
    ''' Set just before the symbol command runs. KillObject clears it, which stops both handlers
    ''' from firing again.
    ''' </summary>
    Dim WithEvents eTerminateInsertDrawSym As UserInputEvents

    Dim oApp As Application

    Dim QtyPointBefore As Integer

    Dim oDraw As DrawingDocument

    ''' <summary>
    ''' Class-level counter shared by the loops in the terminate handler. Those loops decrement it
    ''' inside the For body.
    ''' </summary>
    Dim i As Integer

    Public Sub InsertWeldPoint()

        'Запуск формы с вкладкой ввода полей для вставки точки маркера
        Dim oForm As New frmWeldEdit

        oForm.ShowDialog()

        If oForm.PressOk Then

            Dim oTrans As Transaction
            Dim oTransMngr As TransactionManager
            Dim oDrawingSymbols As ControlDefinition

            ' Attaches to an Inventor instance that is already running, so this fails if none is
            ' running.
            oApp = CType(GetObject(, "Inventor.Application"), Application)

            oDraw = CType(oApp.ActiveDocument, DrawingDocument)

            oTransMngr = oApp.TransactionManager
            ' Stays open after this method returns. The terminate handler aborts it when no symbol
            ' was placed, which also removes the definition created below.
            oTrans = oTransMngr.StartTransaction(oDraw, "CreateWeldSymbol")

            'Создание определения эскиза для точки вставки символа
            CreateSketchSymDefInsertWeldPoint()

            ' Must be hooked before Execute so OnActivateCommand can record the symbol count
            ' first.
            eTerminateInsertDrawSym = oApp.CommandManager.UserInputEvents

            'Вызов команды вставки символа
            oDrawingSymbols = oApp.CommandManager.ControlDefinitions.Item("DrawingSymbolsCmd")

            oDrawingSymbols.Execute()

        End If

        oForm = Nothing

    End Sub

    Private Sub eTerminateInsertDrawSym_OnTerminateCommand(ByVal CommandName As String, ByVal Context As NameValueMap) Handles eTerminateInsertDrawSym.OnTerminateCommand

        Dim QtyPointsAfter As Integer

        If CommandName = "DrawingSymbolsCmd" Then

            'Определение количества символов на чертеже после вставки символа точки
            QtyPointsAfter = oDraw.ActiveSheet.SketchedSymbols.Count

            Dim aAttrSet As AttributeSet

            Dim aSym As SketchedSymbol

            ' With zero symbols on the sheet nothing was placed, so the whole transaction is
            ' rolled back.
            If QtyPointsAfter <> 0 Then

                ' The symbol last in the collection is taken to be the one just placed.
                aSym = oDraw.ActiveSheet.SketchedSymbols.Item(oDraw.ActiveSheet.SketchedSymbols.Count)

            Else

                Dim oTrans As Transaction
                Dim oTransMngr As TransactionManager

                oTransMngr = oApp.TransactionManager
                oTrans = oTransMngr.CurrentTransaction
                oTrans.Abort()

                KillObject()

                Exit Sub

            End If

            Dim IsIt As Boolean = False

            'Проверка наличия набора атрибутов
            If aSym.Definition.Sketch.AttributeSets.NameIsUsed("InsertWeldPoint") Then

                IsIt = True

            End If

            ' The new symbol uses the insertion-point definition, so keep only the newest point
            ' and hand its position on.
            If IsIt And ((QtyPointsAfter - QtyPointBefore) <> 0) Then

                'Точка установлена на символ

                'Удаление последующих точек вставки символа
                Dim c As Integer = 0

                'Цикл по количеству символов
                For i = 1 To oDraw.ActiveSheet.SketchedSymbols.Count

                    ' The For bound is evaluated once, but deletions shrink the collection, so the
                    ' live count is re-read and checked on every pass.
                    c = oDraw.ActiveSheet.SketchedSymbols.Count

                    If c < i Then

                        Exit For

                    End If

                    aSym = oDraw.ActiveSheet.SketchedSymbols.Item(i)

                    'Цикл определения количества наборов атрибутов
                    For Each aAttrSet In aSym.Definition.Sketch.AttributeSets

                        ' Every insertion-point symbol except the last one (i = c) is deleted.
                        ' Stepping i back re-examines the item that shifted into this index.
                        If aAttrSet.Name = "InsertWeldPoint" And (i <> c) Then


                            oDraw.ActiveSheet.SketchedSymbols.Item(i).Delete()

                            i = i - 1

                        End If

                    Next

                Next i

                c = oDraw.ActiveSheet.SketchedSymbols.Count

                aSym = oDraw.ActiveSheet.SketchedSymbols.Item(c)

                'Удаление обьекта отвечающего за автоматическую генерацию события OnTerminateCommand
                KillObject()

                'Установка точки положения окаймления
                'и его содержимого
                Dim ClientPosition As New clsClientPosition

                ClientPosition.clsCreatePosition(aSym.Position.X, aSym.Position.Y)

                ClientPosition = Nothing

            ElseIf Not IsIt And ((QtyPointsAfter - QtyPointBefore) <> 0) Then

                'Точка установлена на плоскости чертежа

                'Удаление последующих точек установленных вне изображения
                'Отмена действия (отмена вставки символа точки)

                For i = QtyPointBefore + 1 To oDraw.ActiveSheet.SketchedSymbols.Count

                    If (oDraw.ActiveSheet.SketchedSymbols.Count - QtyPointBefore) = 0 Then

                        Exit For

                    End If

                    oDraw.ActiveSheet.SketchedSymbols.Item(i).Delete()

                    i = i - 1

                Next i

                ' Names the last definition in the collection, the one created for this insertion.
                MsgBox("Требуемый символ для точки вставки:" & vbCr & _
                       "        " & oDraw.SketchedSymbolDefinitions.Item _
                       (oDraw.SketchedSymbolDefinitions.Count).Name & vbCr & _
                       "    Повторите ввод.")

                'Повторный вызов команды вставки символа
                oApp.CommandManager.ControlDefinitions.Item _
                ("DrawingSymbolsCmd").Execute()

            ElseIf (QtyPointsAfter - QtyPointBefore) = 0 Then

                'Отмена операции вставки символа

                Dim oTrans As Transaction
                Dim oTransMngr As TransactionManager

                ' No symbol was added. Aborting removes the definition created for this attempt.
                oTransMngr = oApp.TransactionManager
                oTrans = oTransMngr.CurrentTransaction
                oTrans.Abort()

                KillObject()

            End If

        End If

    End Sub

    Private Sub eTerminateInsertDrawSym_OnActivateCommand(ByVal CommandName As String, ByVal Context As NameValueMap) Handles eTerminateInsertDrawSym.OnActivateCommand

        If CommandName = "DrawingSymbolsCmd" Then

            'Определение количества символов на чертеже перед вставкой символа точки
            QtyPointBefore = oDraw.ActiveSheet.SketchedSymbols.Count

        End If

    End Sub

    Private Sub KillObject()

        ' Releasing the WithEvents reference detaches both handlers. Assigning Nothing to the
        ' Integer resets it to 0.
        eTerminateInsertDrawSym = Nothing

        oApp = Nothing

        eTerminateInsertDrawSym = Nothing

        QtyPointBefore = Nothing

    End Sub

    ''' <summary>
    ''' Builds the next "GostWeld:N" definition. N is one more than the highest number after
    ''' "GostWeld:" in the definitions' names. For example, with only GostWeld:2 present the new
    ''' one is GostWeld:3.
    ''' </summary>
    Private Sub CreateSketchSymDefInsertWeldPoint()

        Dim QtyBefore As Integer = 0
        Dim SymName As String
        Dim QtyBrowserNodeDefinition As Integer

        Dim oTempNode As BrowserNode

        Dim oTempCircle As SketchCircle

        Dim oColor As Color

        Dim oPoint As Point2d

        Dim oDlBaseCenterPoint As SketchPoint

        Dim oSelectSet As SelectSet

        Dim oSketchSymDef As DrawingSketch

        Dim oSketchedSymDef As SketchedSymbolDefinition

        Dim oTransG As TransientGeometry

        'Определение наличия эскизных обьектов в чертеже
        If Not (oDraw.SketchedSymbolDefinitions.Count = 0) Then

            'Проверка наличия эскизной в определениях эскизных символов
            'По шаблону первых 9 символов начала имени
            For Each oSketchedSymDef In oDraw.SketchedSymbolDefinitions

                ' "GostWeld:" is nine characters long, so this is a prefix match.
                If Mid(oSketchedSymDef.Name, 1, 9) = "GostWeld:" Then

                    QtyBefore = Math.Max(QtyBefore, CInt(Val(Mid(oSketchedSymDef.Name, 10))))

                End If

            Next

            'Формирование имени нового эскизного символа
            SymName = "GostWeld:" & CStr(QtyBefore + 1)

        Else

            SymName = "GostWeld:1"

        End If

        'Создание и вызов окна редактирования эскизного символа
        oSketchedSymDef = oDraw.SketchedSymbolDefinitions.Add(SymName)

        ' The terminate handler looks for this tag to tell an insertion point from other symbols.
        oSketchedSymDef.Sketch.AttributeSets.Add("InsertWeldPoint")

        oSketchSymDef = oSketchedSymDef.Sketch

        ' The sketch must be in edit mode before geometry is added. ExitEdit below closes it.
        oSketchedSymDef.Edit(oSketchSymDef)

        'Расчет точки начала системы координат определения символа
        '0, 0 - координаты указывающий конец линии выноски
        oTransG = oApp.TransientGeometry

        oPoint = oTransG.CreatePoint2d(0, 0)

        oDlBaseCenterPoint = oSketchSymDef.SketchPoints.Add(oPoint, True)

        oSelectSet = oDraw.SelectSet

        ' SketchInsertionPtCmd acts on the current selection, so the origin point must be selected
        ' before Execute.
        oSelectSet.Select(oDlBaseCenterPoint)

        oApp.CommandManager.ControlDefinitions.Item _
        ("SketchInsertionPtCmd").Execute()

        ' Radius is in the API's internal length unit, centimetres.
        oTempCircle = oSketchSymDef.SketchCircles.AddByCenterRadius(oPoint, 0.15)
        'Изменение типа линии окружности
        oTempCircle.LineType = LineTypeEnum.kContinuousLineType
        'Изменение цвета эскиза на красный
        oColor = oApp.TransientObjects.CreateColor(255, 0, 0, 1)

        oTempCircle.OverrideColor() = oColor

        'Выход из режима редактирования эскиза
        oSketchedSymDef.ExitEdit()

        'Размещение символа интерфейса точки вставки на панели отладки
        'в папке Sketched Symbols
        oTempNode = oApp.ActiveDocument.BrowserPanes.Item _
            ("DlHierarchy").TopNode

        ' Takes the last node under the fourth child of the first top-level node. This depends on
        ' the pane's fixed node order and on the new definition being listed last.
        QtyBrowserNodeDefinition = oTempNode.BrowserNodes.Item(1).BrowserNodes.Item(4).BrowserNodes.Count

        oTempNode.BrowserNodes.Item(1).BrowserNodes.Item(4).BrowserNodes.Item(QtyBrowserNodeDefinition).Visible = False

    End Sub
End Class

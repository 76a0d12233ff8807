' Customizes the drawing context menu for weld marker symbols and runs the three commands it adds.
' The constructor attaches to the running Inventor instance and subscribes to its user input
' events. When a single selected sketched symbol's definition carries the "WeldSymbol" attribute
' set, the context-menu handler removes some stock entries by position and inserts the re-attach,
' edit and reset-view buttons. The re-attach and edit handlers copy six attribute values into
' "Work.dat" before handing off to clsInsertWeldPoint or clsEditExistSymbol. Every handler relies
' on oApp, which only New sets.
Option Strict On
Option Explicit On 

Imports Inventor

<System.Runtime.InteropServices.ComVisible(False)> Public Class clsMenuEdit

    ''' <summary>
    ''' These button fields are assigned only inside the context-menu handler, so their OnExecute
    ''' handlers can fire only after that menu has been built at least once.
    ''' </summary>
    Dim WithEvents oButtonReAttach As ButtonDefinition

    Dim WithEvents oButtonEditExistSymbol As ButtonDefinition

    Dim WithEvents oButtonOriginVeiw As ButtonDefinition

    Dim WithEvents oMenuEdit As UserInputEvents

    Dim oApp As Inventor.Application

    Dim oDraw As DrawingDocument

    Dim oSketch As DrawingSketch

    Dim oSymDef As SketchedSymbolDefinition

    Private Sub oMenuEdit_OnContextMenu(ByVal SelectionDevice As SelectionDeviceEnum, ByVal AdditionalInfo As NameValueMap, ByVal CommandBar As CommandBar) Handles oMenuEdit.OnContextMenu

        ' The code recognises only two stock menu layouts, with 13 or 14 controls, and the
        ' positional deletions below depend on exactly those layouts.
        If (CommandBar.Controls.Count = 13 Or CommandBar.Controls.Count = 14) And _
        oApp.ActiveDocument.DocumentType = DocumentTypeEnum.kDrawingDocumentObject Then

            oDraw = CType(oApp.ActiveDocument, DrawingDocument)

            ' Only a selection of exactly one sketched symbol qualifies, so Item(1) below always
            ' refers to that symbol.
            If (oDraw.SelectSet.Count = 1) AndAlso _
            (oDraw.SelectSet.Type = SelectionTypeEnum.kDrawingSketchedSymbolSelectionSet) Then

                Dim aSymbol As SketchedSymbol

                aSymbol = CType(oDraw.SelectSet.Item(1), SketchedSymbol)

                'Проверка наличия вызываемой формы
                'при помощи проверки наличия в символе
                'набора атрибутов "WeldSymbol"
                If aSymbol.Definition.Sketch.AttributeSets.NameIsUsed("WeldSymbol") Then

                    'Дополнение меню контекстной меню кнопками
                    If CommandBar.Controls.Count = 13 Then

                        ' Deletions go from the highest index down so the lower indices stay
                        ' valid; removing item 1 first would shift item 8 to position 7 and delete
                        ' the wrong entry.
                        CommandBar.Controls.Item(8).Delete()

                        CommandBar.Controls.Item(7).Delete()

                        CommandBar.Controls.Item(6).Delete()

                        CommandBar.Controls.Item(3).Delete()

                        CommandBar.Controls.Item(1).Delete()

                    Else

                        CommandBar.Controls.Item(9).Delete()

                        CommandBar.Controls.Item(7).Delete()

                        CommandBar.Controls.Item(6).Delete()

                        CommandBar.Controls.Item(1).Delete()

                    End If

                    oButtonReAttach = CType(oApp.CommandManager.ControlDefinitions.Item("EditWeldRedefy"), ButtonDefinition)

                    ' Inserting at positions 1, 2 and 3 in this order places the three weld
                    ' commands at the top of the menu in that same order.
                    CommandBar.Controls.AddButton(oButtonReAttach, 1)

                    oButtonEditExistSymbol = CType(oApp.CommandManager.ControlDefinitions.Item("EditExistSymbol"), ButtonDefinition)

                    CommandBar.Controls.AddButton(oButtonEditExistSymbol, 2)

                    oButtonOriginVeiw = CType(oApp.CommandManager.ControlDefinitions.Item("EditOriginView"), ButtonDefinition)

                    CommandBar.Controls.AddButton(oButtonOriginVeiw, 3)

                    aSymbol = CType(oDraw.SelectSet.Item(1), SketchedSymbol)

                    'Задание доступности
                    'команды сброса параметров символа
                    If (aSymbol.Scale <> 1) Or (aSymbol.Rotation <> 0) Then

                        oButtonOriginVeiw.Enabled = True

                    Else

                        oButtonOriginVeiw.Enabled = False

                    End If

                End If

            End If

        End If

        'Удаление команд неактуальных при работе со скетчами
        If (CommandBar.Controls.Count = 8 Or CommandBar.Controls.Count = 9) And _
        oApp.ActiveDocument.DocumentType = DocumentTypeEnum.kDrawingDocumentObject Then

            oDraw = CType(oApp.ActiveDocument, DrawingDocument)

            If (oDraw.SelectSet.Count <> 1) AndAlso _
            (oDraw.SelectSet.Type = SelectionTypeEnum.kDrawingSketchedSymbolSelectionSet) Then

                Dim aSymbol As SketchedSymbol

                aSymbol = CType(oDraw.SelectSet.Item(1), SketchedSymbol)

                'Удаление команд несоответствующих режиму
                If CommandBar.Controls.Count = 8 Then

                    CommandBar.Controls.Item(3).Delete()

                    CommandBar.Controls.Item(2).Delete()

                ElseIf CommandBar.Controls.Count = 9 Then

                    CommandBar.Controls.Item(4).Delete()

                    CommandBar.Controls.Item(3).Delete()

                End If

            End If

        End If

    End Sub

    Private Sub oButtonReAttach_OnExecute(ByVal Context As NameValueMap) Handles oButtonReAttach.OnExecute

        Try

            Dim StandartPath As String = GetPathFolder(System.Reflection.Assembly.GetExecutingAssembly.Location)

            'Поиск точки вставки
            Dim oReInsertWeldPoint As New clsInsertWeldPoint

            ' Declared with upper bound 6, so it has seven elements; indices 0 to 5 receive
            ' attribute values 1 to 6 of the "WeldSymbol" set.
            Dim SaveParam(6) As String

            'Запись параметров маркера в файл "Work.dat"
            oDraw = CType(oApp.ActiveDocument, DrawingDocument)

            Dim aSynbol As SketchedSymbol

            aSynbol = CType(oDraw.SelectSet.Item(1), SketchedSymbol)

            SaveParam(0) = CStr(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                Item(1).Value)

            SaveParam(1) = CStr(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                Item(2).Value)

            SaveParam(2) = CStr(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                Item(3).Value)

            SaveParam(3) = CStr(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                Item(4).Value)

            SaveParam(4) = CStr(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                Item(5).Value)

            SaveParam(5) = CStr(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                Item(6).Value)

            ' The file goes into the add-in's own assembly folder and is written before
            ' InsertWeldPoint runs, so the parameters are on disk before its dialog opens.
            SaveData(StandartPath, "Work.dat", SaveParam)

            'Вставка точки связи маркера
            oReInsertWeldPoint.InsertWeldPoint()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub oButtonEditExistSymbol_OnExecute(ByVal Context As NameValueMap) Handles oButtonEditExistSymbol.OnExecute

        Try

            Dim StandartPath As String = GetPathFolder(System.Reflection.Assembly.GetExecutingAssembly.Location)

            Dim SaveParam(6) As String

            Dim oReEditSymbol As clsEditExistSymbol

            'Запись параметров маркера в файл "Work.dat"
            oDraw = CType(oApp.ActiveDocument, DrawingDocument)

            Dim aSynbol As SketchedSymbol

            aSynbol = CType(oDraw.SelectSet.Item(1), SketchedSymbol)

            SaveParam(0) = CStr(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                Item(1).Value)

            SaveParam(1) = CStr(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                Item(2).Value)

            SaveParam(2) = CStr(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                Item(3).Value)

            SaveParam(3) = CStr(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                Item(4).Value)

            SaveParam(4) = CStr(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                Item(5).Value)

            SaveParam(5) = CStr(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                Item(6).Value)

            SaveData(StandartPath, "Work.dat", SaveParam)

            oReEditSymbol = New clsEditExistSymbol()

            ' Attribute 7 is not saved to the file; it is converted with CInt and passed as
            ' ReverseLine, which must be set before ActivateEdit is called.
            oReEditSymbol.ReverseLine = CInt(aSynbol.Definition.Sketch.AttributeSets.Item("WeldSymbol"). _
                                             Item(7).Value)

            'Запуск редактирования символа
            oReEditSymbol.ActivateEdit()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub oButtonOriginVeiw_OnExecute(ByVal Context As NameValueMap) Handles oButtonOriginVeiw.OnExecute

        Dim aSynbol As SketchedSymbol

        oDraw = CType(oApp.ActiveDocument, DrawingDocument)

        'Сброс параметров символа масштаба и угла поворота
        aSynbol = CType(oDraw.SelectSet.Item(1), SketchedSymbol)

        ' These are the same defaults the context-menu handler tests, so after a reset the button
        ' is disabled the next time the menu opens for this symbol.
        aSynbol.Rotation = 0

        aSynbol.Scale = 1

    End Sub

    Sub New()

        ' GetObject with no path attaches to an already running Inventor instance and raises an
        ' error if none is running.
        oApp = CType(GetObject(, "Inventor.Application"), Inventor.Application)

        ' Assigning to the WithEvents field is what routes OnContextMenu to the handler above;
        ' without it the menu is never changed.
        oMenuEdit = oApp.CommandManager.UserInputEvents

    End Sub

End Class

Imports Inventor

''' <summary>
''' Holds the state of one interactive placement. Leader points are stored flat in oPointCoords as
''' x, y, z triples. IndexPoints is the last index, so the triple at IndexPoints-2 to IndexPoints is
''' the one that follows the mouse.
''' </summary>
<System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Public Class clsClientPosition

    'declaration variables
    Dim oApp As Inventor.Application
    'variables which contains the data from file option.dat
    Dim a As Double
    Dim b As Double
    Dim c As Double
    Dim d As Double
    Dim e As Double
    Dim f As Double
    Dim g As Double
    Dim h As Double
    Dim Alpha As Double
    Dim LineWidth As Double
    Dim TypeArrow As Boolean
    Dim InsertX As Double
    Dim InsertY As Double
    Dim Gamma As Double
    Dim ReverseLine As Integer
    Dim ReverseArrow As Integer
    Dim LengthTextData(3) As Double
    'variable which contains the data return from file work.dat
    Dim SpecialSymData(1) As Boolean
    'variable which contains the coordinates of points of graphic
    Dim Click As Boolean
    Dim IndexPoints As Integer
    Dim oPointCoords() As Double
    Dim oPointText() As Double
    Dim MousePosition(1) As Double
    Private WithEvents oInteraction As InteractionEvents
    Private WithEvents oMouseEvents As MouseEvents
    Dim oIG As InteractionGraphics
    Private WithEvents oCancelOk As KeyboardEvents
    Private WithEvents eMenu As UserInputEvents
    Private WithEvents oButtonReverseLine As ButtonDefinition
    Private WithEvents oButtonReverseArrow As ButtonDefinition
    Private WithEvents oButtonBack As ButtonDefinition
    Private WithEvents oButtonEdit As ButtonDefinition
    Private WithEvents oButtonOk As ButtonDefinition
    Private WithEvents oButtonCancel As ButtonDefinition
    Private oCoordSet(7) As GraphicsCoordinateSet
    Dim i As Integer

    'procedure which controls the mouse moving over the graphic window
    Public Sub clsCreatePosition(ByVal InsertPointX As Double, ByVal InsertPointY As Double)
        oApp = GetObject(, "Inventor.Application")
        'starts the data load from the file and the variables are initialized
        Call LoadDataFromFile()
        ' LoadDataFromFile must run first, because TypeArrow decides the starting layout: three
        ' points without an arrow, four with one.
        InsertX = InsertPointX
        InsertY = InsertPointY
        'defines the initial number of points
        If TypeArrow Then
            ' Upper bound 11 gives 12 values for four points. ReDim Preserve on the empty array
            ' fills them with zeros.
            IndexPoints = 11
        Else
            IndexPoints = 8
        End If
        'resizing the points array
        ReDim Preserve oPointCoords(IndexPoints)
        'defines the initial value
        ReverseLine = 1
        ReverseArrow = 1


        oInteraction = oApp.CommandManager.CreateInteractionEvents

        ' Disabling selection keeps clicks from picking drawing entities.
        oInteraction.SelectionActive = False

        oMouseEvents = oInteraction.MouseEvents
        ' Without this flag OnMouseMove never fires and the preview does not follow the mouse.
        oMouseEvents.MouseMoveEnabled = True

        oCancelOk = oInteraction.KeyboardEvents


        oIG = oInteraction.InteractionGraphics

        'sets the color and width of all lines to be drawn
        Call GetCollectionsClientGraphic(0, 0, 0)
        ' The graphics are created before Start so the first mouse move has sets to fill.
        oInteraction.Start()
        eMenu = oApp.CommandManager.UserInputEvents
        If Not oButtonOk Is Nothing Then
            oButtonOk.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Builds eight line strips, one per coordinate set id, all sharing one single-colour set.
    ''' Index 0 is the leader, 1 to 4 are the text boxes, 5 is the horizontal line, 6 the circle and
    ''' 7 the assembly flag. The strips are overlay graphics, so they sit on top of the drawing.
    ''' </summary>
    Private Sub GetCollectionsClientGraphic(ByVal Red As Byte, ByVal Green As Byte, ByVal Blue As Byte)

        Dim oCG As ClientGraphics
        Dim oColorSet As GraphicsColorSet
        Dim oNode() As GraphicsNode
        Dim oLS() As LineStripGraphics
        Dim oDataSets As GraphicsDataSets

        oColorSet = oIG.GraphicsDataSets.CreateColorSet(1)
        oColorSet.Add(1, Red, Green, Blue)
        oDataSets = oIG.GraphicsDataSets

        For i = 0 To 7
            oCoordSet(i) = oDataSets.CreateCoordinateSet(i)
        Next

        oCG = oIG.OverlayClientGraphics

        ReDim oNode(7)
        ReDim oLS(7)

        For i = 0 To 7
            oNode(i) = oCG.AddNode(i)
            oLS(i) = oNode(i).AddLineStripGraphics()
            oLS(i).CoordinateSet = oCoordSet(i)
            oLS(i).ColorSet = oColorSet
        Next

    End Sub

    ''' <summary>
    ''' The position is kept so the Edit button can redraw after its dialog closes.
    ''' </summary>
    Private Sub oMouseEvents_OnMouseMove(ByVal Button As Inventor.MouseButtonEnum, ByVal ShiftKeys As Inventor.ShiftStateEnum, ByVal ModelPosition As Inventor.Point, ByVal ViewPosition As Inventor.Point2d, ByVal View As Inventor.View) Handles oMouseEvents.OnMouseMove

        MousePosition(0) = ModelPosition.X
        MousePosition(1) = ModelPosition.Y

        Call DrawClientGraphic(MousePosition(0), MousePosition(1))

    End Sub

    ''' <summary>
    ''' Gamma is the direction from the preceding point to the mouse. Click is cleared when the
    ''' mouse is closer than h to the insert point; the last point is then held at distance h along
    ''' Gamma and clicks are ignored. This keeps the first segment at least as long as the arrow.
    ''' </summary>
    Private Sub DrawClientGraphic(ByVal MousePositionX As Double, ByVal MousePositionY As Double)

        Dim Angle As Double
        Dim DistancePointToInsert As Double

        'initialize the variable click to true
        Click = True

        'calculates the angle between the line from the insert point to the preceding point and the line from the intert point to the mouse position
        Gamma = GetAngle(MousePositionX, MousePositionY, oPointCoords(IndexPoints - 5), oPointCoords(IndexPoints - 4))

        'calculates the array points coordinates for the line
        If IndexPoints = 8 And TypeArrow = False Then
            Angle = Gamma + Alpha * ReverseArrow
            oPointCoords(0) = InsertX + h * Math.Cos(Angle)
            oPointCoords(1) = InsertY + h * Math.Sin(Angle)
            oPointCoords(2) = 0
            oPointCoords(3) = InsertX
            oPointCoords(4) = InsertY
            oPointCoords(5) = 0
            oPointCoords(6) = MousePositionX
            oPointCoords(7) = MousePositionY
            oPointCoords(8) = 0

            DistancePointToInsert = Math.Sqrt(Math.Pow((MousePositionX - InsertX), 2) + Math.Pow((MousePositionY - InsertY), 2))

            If h > DistancePointToInsert Then
                oPointCoords(6) = InsertX + h * Math.Cos(Gamma)
                oPointCoords(7) = InsertY + h * Math.Sin(Gamma)
                Click = False
            End If

        ElseIf IndexPoints = 11 And TypeArrow = True Then

            Dim length As Double

            Angle = Gamma + Alpha * ReverseArrow

            ' Distance along the leader where the arrow strip starts. Example: Alpha 30 degrees, h
            ' 5 gives 5 * (0.866 - 0.5) = 1.83.
            length = h * (Math.Cos(Alpha) - Math.Sin(Alpha))
            oPointCoords(0) = InsertX + length * Math.Cos(Gamma)
            oPointCoords(1) = InsertY + length * Math.Sin(Gamma)
            oPointCoords(2) = 0

            oPointCoords(3) = InsertX + h * Math.Cos(Angle)
            oPointCoords(4) = InsertY + h * Math.Sin(Angle)
            oPointCoords(5) = 0

            oPointCoords(6) = InsertX
            oPointCoords(7) = InsertY
            oPointCoords(8) = 0

            oPointCoords(9) = MousePositionX
            oPointCoords(10) = MousePositionY
            oPointCoords(11) = 0

            DistancePointToInsert = Math.Sqrt(Math.Pow((MousePositionX - InsertX), 2) + Math.Pow((MousePositionY - InsertY), 2))

            If h > DistancePointToInsert Then
                oPointCoords(9) = InsertX + h * Math.Cos(Gamma)
                oPointCoords(10) = InsertY + h * Math.Sin(Gamma)
                Click = False
            End If
        Else
            ' After the first click only the mouse-following triple moves; the clicked points
            ' before it stay fixed.
            oPointCoords(IndexPoints - 2) = MousePositionX
            oPointCoords(IndexPoints - 1) = MousePositionY
            oPointCoords(IndexPoints) = 0
        End If

        'sets the coordinates of the line to the shared data
        oCoordSet(0).PutCoordinates(oPointCoords)

        'draws the horizontal line
        Call DrawHorizontLine(MousePositionX, MousePositionY)

        'draws the graphic symbol only for the fist line
        If IndexPoints = 8 Or IndexPoints = 11 Then
            'draws the text plus
            Call DrawUpTextLine(MousePositionX, MousePositionY)
            'draws the text tail
            Call DrawDownTextLine(MousePositionX, MousePositionY)
            'draws the text plus
            Call DrawAddUpTextLine(MousePositionX, MousePositionY)
            'draws the text tail
            Call DrawAddDownTextLine(MousePositionX, MousePositionY)
            'draws the circle simbol
            Call DrawCircleSymbol(MousePositionX, MousePositionY, 10)
            'draws the assembly symbol
            Call DrawAssemblySymbol(MousePositionX, MousePositionY)
        End If

        oIG.UpdateOverlayGraphics(oApp.ActiveView)

    End Sub

    ''' <summary>
    ''' A left click while Click is true fixes the moving triple at the click position and appends a
    ''' new triple. The new triple stays zero until the next mouse move fills it.
    ''' </summary>
    Private Sub oMouseEvents_OnMouseClick(ByVal Button As Inventor.MouseButtonEnum, ByVal ShiftKeys As Inventor.ShiftStateEnum, ByVal ModelPosition As Inventor.Point, ByVal ViewPosition As Inventor.Point2d, ByVal View As Inventor.View) Handles oMouseEvents.OnMouseClick

        'if the variable Click is true and the mouse clicks with left mouse button
        If Click = True And Button = MouseButtonEnum.kLeftMouseButton Then
            'defines the next point for the new line
            oPointCoords(IndexPoints - 2) = ModelPosition.X
            oPointCoords(IndexPoints - 1) = ModelPosition.Y
            oPointCoords(IndexPoints) = 0

            IndexPoints = IndexPoints + 3
            'resizing the points array for drawing line 
            ReDim Preserve oPointCoords(IndexPoints)

            'sets the coordinates of the line to the shared data
            oCoordSet(0).PutCoordinates(oPointCoords)

        End If

        ' oButtonOk is assigned only when the context menu first opens, so it can still be Nothing
        ' here.
        If Not oButtonOk Is Nothing Then
            ' Ok needs more than nine values, that is at least four points. With TypeArrow the
            ' starting layout already has twelve values.
            If oPointCoords.Length > 9 Then
                oButtonOk.Enabled = True
            Else
                oButtonOk.Enabled = False
            End If
        End If

    End Sub

    Private Sub eMenu_OnContextMenu(ByVal SelectionDevice As Inventor.SelectionDeviceEnum, ByVal AdditionalInfo As Inventor.NameValueMap, ByVal CommandBar As Inventor.CommandBar) Handles eMenu.OnContextMenu

        Dim oControlDef As ControlDefinitions

        oControlDef = oApp.CommandManager.ControlDefinitions

        ' Index 1 is deleted four times because each deletion shifts the remaining controls down.
        CommandBar.Controls(1).Delete()
        CommandBar.Controls(1).Delete()
        CommandBar.Controls(1).Delete()
        CommandBar.Controls(1).Delete()

        ' The weld buttons are offered only while the mouse is outside the arrow length (Click
        ' true).
        If Click = True Then
            'adds the buttons and attachs the command
            oButtonReverseLine = oControlDef.Item("WeldReverseLine")
            oButtonReverseArrow = oControlDef.Item("WeldReverseArrow")
            oButtonBack = oControlDef.Item("WeldBack")
            oButtonEdit = oControlDef.Item("WeldEdit")
            oButtonOk = oControlDef.Item("WeldOk")
            oButtonCancel = oControlDef.Item("WeldCancel")

            'enable or not the back button
            If TypeArrow Then
                ' At the starting layout no clicked point exists to remove.
                If IndexPoints = 11 Then
                    oButtonBack.Enabled = False
                Else
                    oButtonBack.Enabled = True
                End If
            Else
                If IndexPoints = 8 Then
                    oButtonBack.Enabled = False
                Else
                    oButtonBack.Enabled = True
                End If
            End If

            'enable or not the ok
            If oPointCoords.Length > 9 Then
                oButtonOk.Enabled = True
            Else
                oButtonOk.Enabled = False
            End If

            'adds the buttons to menu
            CommandBar.Controls.AddButton(oButtonReverseLine, 0)
            CommandBar.Controls.AddButton(oButtonReverseArrow, 0)
            CommandBar.Controls.AddButton(oButtonBack, 0)
            CommandBar.Controls.AddButton(oButtonEdit, 0)
            CommandBar.Controls.AddButton(oButtonOk, 0)
            CommandBar.Controls.AddButton(oButtonCancel, 0)

        End If
    End Sub

    ''' <summary>
    ''' Mirrors the text boxes, horizontal line and assembly flag to the other side. The preview
    ''' changes on the next mouse move.
    ''' </summary>
    Private Sub oButtonReverseLine_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonReverseLine.OnExecute

        'reverses the line
        If ReverseLine = 1 Then
            ReverseLine = -1
        Else
            ReverseLine = 1
        End If

    End Sub

    ''' <summary>
    ''' Only oPointCoords changes here; the overlay shows the result when the next mouse move calls
    ''' DrawClientGraphic. During the first segment that mouse move also recomputes the arrow from
    ''' ReverseArrow.
    ''' </summary>
    Private Sub oButtonReverseArrow_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonReverseArrow.OnExecute

        Dim Angle As Double
        'reverses the arrow
        If ReverseArrow = 1 Then
            ReverseArrow = -1
        Else
            ReverseArrow = 1
        End If

        'updates the line coordinates
        If TypeArrow = True And IndexPoints > 11 Then
            Dim Angle1 As Double
            Dim length As Double

            ' Direction from the second point to the insert point, matching the argument order
            ' used for Gamma.
            Angle1 = GetAngle(oPointCoords(9), oPointCoords(10), oPointCoords(6), oPointCoords(7))
            Angle = Angle1 + Alpha * ReverseArrow

            length = h * (Math.Cos(Alpha) - Math.Sin(Alpha))
            oPointCoords(0) = InsertX + length * Math.Cos(Angle1)
            oPointCoords(1) = InsertY + length * Math.Sin(Angle1)
            oPointCoords(2) = 0

            If Angle <= 90 And Angle >= 0 Then
                oPointCoords(3) = InsertX + h * Math.Cos(Angle)
                oPointCoords(4) = InsertY + h * Math.Sin(Angle)
                oPointCoords(5) = 0
            ElseIf Angle > 90 And Angle <= 180 Then
                oPointCoords(3) = InsertX - h * Math.Cos(Angle)
                oPointCoords(4) = InsertY - h * Math.Sin(Angle)
                oPointCoords(5) = 0
            ElseIf Angle < 360 And Angle > 270 Then
                oPointCoords(3) = InsertX + h * Math.Cos(Angle)
                oPointCoords(4) = InsertY + h * Math.Sin(Angle)
                oPointCoords(5) = 0
            Else
                oPointCoords(3) = InsertX + h * Math.Cos(Angle)
                oPointCoords(4) = InsertY + h * Math.Sin(Angle)
                oPointCoords(5) = 0
            End If

        ElseIf (TypeArrow = False And IndexPoints > 8) Then

            Dim Angle1 As Double

            Angle1 = GetAngle(oPointCoords(6), oPointCoords(7), oPointCoords(3), oPointCoords(4))
            Angle = Angle1 + Alpha * ReverseArrow

            If Angle <= 90 And Angle >= 0 Then
                oPointCoords(0) = InsertX + h * Math.Cos(Angle)
                oPointCoords(1) = InsertY + h * Math.Sin(Angle)
            ElseIf Angle > 90 And Angle <= 180 Then
                oPointCoords(0) = InsertX - h * Math.Cos(Angle)
                oPointCoords(1) = InsertY - h * Math.Sin(Angle)
            ElseIf Angle < 360 And Angle > 270 Then
                oPointCoords(0) = InsertX + h * Math.Cos(Angle)
                oPointCoords(1) = InsertY + h * Math.Sin(Angle)
            Else
                oPointCoords(0) = InsertX + h * Math.Cos(Angle)
                oPointCoords(1) = InsertY + h * Math.Sin(Angle)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Removes the last triple, which undoes the most recent click. The previously clicked point
    ''' becomes the moving point on the next mouse move. Back is disabled at the starting layout, so
    ''' IndexPoints never drops below 8 or 11. Example: 14 becomes 11.
    ''' </summary>
    Private Sub oButtonBack_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonBack.OnExecute

        'deletes a point
        IndexPoints = IndexPoints - 3
        'resizing the points array
        ReDim Preserve oPointCoords(IndexPoints)
        'sets the coordinates of the line to the shared data
        oCoordSet(0).PutCoordinates(oPointCoords)

    End Sub

    ''' <summary>
    ''' Settings may change in the dialog, so the data is reloaded. The graphics are then rebuilt,
    ''' because GetCollectionsClientGraphic creates sets with the same ids 0 to 7.
    ''' </summary>
    Private Sub oButtonEdit_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonEdit.OnExecute

        Dim i As Integer
        'opens the dialog for the modify of value
        Dim oDialogData As frmWeldEdit
        oDialogData = New frmWeldEdit
        oDialogData.tbpOption.Enabled = False
        oDialogData.ShowDialog()
        oDialogData.Dispose()

        Call LoadDataFromFile()

        'removes the graphic items, from the last, as the collections shrink
        For i = oIG.GraphicsDataSets.Count To 1 Step -1
            oIG.GraphicsDataSets.Item(i).Delete()
        Next
        For i = oIG.OverlayClientGraphics.Count To 1 Step -1
            oIG.OverlayClientGraphics.Item(i).Delete()
        Next

        'updates the color and width of the symbol in according with the modifications
        Call GetCollectionsClientGraphic(0, 0, 0)

        ' Redraws at the last mouse position kept by OnMouseMove, because no mouse event arrives
        ' after the dialog closes.
        Call DrawClientGraphic(MousePosition(0), MousePosition(1))

    End Sub

    ''' <summary>
    ''' The order matters. Interaction and menu events stop first, and the document is updated. Then
    ''' the sketched symbol is filled, and only then is the transaction ended.
    ''' </summary>
    Private Sub oButtonOk_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonOk.OnExecute

        Dim oSketchSym As SketchedSymbol
        Dim oWeld As clsDrawWeldSymbol
        Dim oDefinition As SketchedSymbolDefinition
        Dim oDrawDoc As DrawingDocument
        oInteraction.Stop()
        ' Assigning Nothing to a WithEvents field unhooks its handlers, so OnActivateCommand can
        ' no longer abort the transaction while the symbol is drawn.
        eMenu = Nothing

        'update the changes
        oApp.ActiveDocument.Update()

        oDrawDoc = oApp.ActiveDocument
        ' Inventor collections are 1-based, so Count is the last sketched symbol on the active
        ' sheet; its definition receives the geometry.
        oSketchSym = oDrawDoc.ActiveSheet.SketchedSymbols.Item(oDrawDoc.ActiveSheet.SketchedSymbols.Count)
        oDefinition = oSketchSym.Definition

        oWeld = New clsDrawWeldSymbol
        'deletes the last point created for insert the symbol inside the model tree
        ReDim Preserve oPointCoords(oPointCoords.Length - 3 - 1)
        ' The mouse-following triple has been removed above. Example: 15 values (five points)
        ' become 12, upper bound 11.
        oWeld.PointArray = oPointCoords
        oWeld.ReverseProperty = ReverseLine
        'creates the sketch symbol
        oWeld.DrawSymbol(oDefinition, True)

        Call ExitCommand(True)

        oWeld = Nothing

    End Sub

    Private Sub oButtonCancel_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oButtonCancel.OnExecute

        oInteraction.Stop()
        Call ExitCommand(False)

    End Sub

    Private Sub oCancelOk_OnKeyPress(ByVal KeyASCII As Integer) Handles oCancelOk.OnKeyPress
        'escape the command if the esc button is press
        If KeyASCII = 27 Then
            oInteraction.Stop()
            Call ExitCommand(False)
        End If

    End Sub

    ''' <summary>
    ''' Starting any other command aborts this one and undoes its transaction.
    ''' </summary>
    Private Sub eMenu_OnActivateCommand(ByVal CommandName As String, ByVal Context As Inventor.NameValueMap) Handles eMenu.OnActivateCommand
        'Terminates the command if another command is invoked.
        oInteraction.Stop()
        Call ExitCommand(False)

    End Sub

    'procedure which controls the drawing of the Up Text Line
    Private Sub DrawUpTextLine(ByVal X As Double, ByVal Y As Double)

        Dim length As Double

        ' Closed rectangle of five points, the last repeating the first. It is length wide and g
        ' high, starts c from the mouse on the ReverseLine side, and its bottom lies e above the
        ' leader.
        If LengthTextData(0) <> 0 Then
            ReDim oPointText(14)

            length = LengthTextData(0)
            oPointText(0) = X + c * ReverseLine
            oPointText(1) = Y + g + e
            oPointText(2) = 0

            oPointText(3) = oPointText(0) + length * ReverseLine
            oPointText(4) = oPointText(1)

            oPointText(5) = 0
            oPointText(6) = oPointText(3)
            oPointText(7) = oPointText(4) - g
            oPointText(8) = 0

            oPointText(9) = oPointText(0)
            oPointText(10) = oPointText(7)
            oPointText(11) = 0

            oPointText(12) = oPointText(0)
            oPointText(13) = oPointText(1)
            oPointText(14) = 0
        Else
            ' A single value holds no complete point, so this strip draws nothing.
            ReDim Preserve oPointText(0)
        End If
        'sets the coordinates of the line to the shared data
        oCoordSet(1).PutCoordinates(oPointText)

    End Sub

    'procedure which controls the drawing of the Down Text Line
    Private Sub DrawDownTextLine(ByVal X As Double, ByVal Y As Double)

        Dim length As Double

        If LengthTextData(1) <> 0 Then

            ReDim oPointText(14)

            length = LengthTextData(1)
            oPointText(0) = X + c * ReverseLine
            ' Same box mirrored below the line: top at e below, bottom at e + g below.
            oPointText(1) = Y - e
            oPointText(2) = 0

            oPointText(3) = oPointText(0) + length * ReverseLine
            oPointText(4) = oPointText(1)
            oPointText(5) = 0

            oPointText(6) = oPointText(3)
            oPointText(7) = oPointText(4) - g
            oPointText(8) = 0

            oPointText(9) = oPointText(0)
            oPointText(10) = oPointText(7)
            oPointText(11) = 0

            oPointText(12) = oPointText(0)
            oPointText(13) = oPointText(1)
            oPointText(14) = 0
        Else
            ReDim Preserve oPointText(0)
        End If

        'sets the coordinates of the line to the shared data
        oCoordSet(2).PutCoordinates(oPointText)

    End Sub

    'procedure which controls the drawing of the Additional Up Text Line
    Private Sub DrawAddUpTextLine(ByVal X As Double, ByVal Y As Double)

        Dim length As Double

        If LengthTextData(2) <> 0 Then
            ReDim oPointText(14)

            length = LengthTextData(2)
            ' Box rotated along Gamma, ending f before the mouse. ReverseLine chooses on which
            ' side of the leader it lies. Example: Gamma 0, f 1, length 3, e 0.5, g 0.4 gives
            ' corners (X-4, Y+0.9), (X-1, Y+0.9), (X-1, Y+0.5), (X-4, Y+0.5).
            If ReverseLine = 1 Then
                oPointText(0) = X - ((f + length) * Math.Cos(Gamma) + (e + g) * Math.Sin(Gamma))
                oPointText(1) = Y - ((f + length) * Math.Sin(Gamma) - (e + g) * Math.Cos(Gamma))
            Else
                oPointText(0) = X - ((f + length) * Math.Cos(Gamma) - e * Math.Sin(Gamma))
                oPointText(1) = Y - ((f + length) * Math.Sin(Gamma) + e * Math.Cos(Gamma))
            End If
            oPointText(2) = 0

            oPointText(3) = oPointText(0) + length * Math.Cos(Gamma)
            oPointText(4) = oPointText(1) + length * Math.Sin(Gamma)
            oPointText(5) = 0

            oPointText(6) = oPointText(3) + g * Math.Sin(Gamma)
            oPointText(7) = oPointText(4) - g * Math.Cos(Gamma)
            oPointText(8) = 0

            oPointText(9) = oPointText(6) - length * Math.Cos(Gamma)
            oPointText(10) = oPointText(7) - length * Math.Sin(Gamma)
            oPointText(11) = 0

            oPointText(12) = oPointText(0)
            oPointText(13) = oPointText(1)
            oPointText(14) = 0
        Else
            ReDim Preserve oPointText(0)
        End If

        'sets the coordinates of the line to the shared data
        oCoordSet(3).PutCoordinates(oPointText)

    End Sub

    'procedure which controls the drawing of the Additional Down Text Line
    Private Sub DrawAddDownTextLine(ByVal X As Double, ByVal Y As Double)

        Dim length As Double

        If LengthTextData(3) <> 0 Then
            ReDim oPointText(14)
            length = LengthTextData(3)
            ' Sides are swapped relative to DrawAddUpTextLine, so the two additional boxes lie on
            ' opposite sides of the leader.
            If ReverseLine = 1 Then
                oPointText(0) = X - ((f + length) * Math.Cos(Gamma) - e * Math.Sin(Gamma))
                oPointText(1) = Y - ((f + length) * Math.Sin(Gamma) + e * Math.Cos(Gamma))
            Else
                oPointText(0) = X - ((f + length) * Math.Cos(Gamma) + (e + g) * Math.Sin(Gamma))
                oPointText(1) = Y - ((f + length) * Math.Sin(Gamma) - (e + g) * Math.Cos(Gamma))
            End If
            oPointText(2) = 0

            oPointText(3) = oPointText(0) + length * Math.Cos(Gamma)
            oPointText(4) = oPointText(1) + length * Math.Sin(Gamma)
            oPointText(5) = 0

            oPointText(6) = oPointText(3) + g * Math.Sin(Gamma)
            oPointText(7) = oPointText(4) - g * Math.Cos(Gamma)
            oPointText(8) = 0

            oPointText(9) = oPointText(6) - length * Math.Cos(Gamma)
            oPointText(10) = oPointText(7) - length * Math.Sin(Gamma)
            oPointText(11) = 0

            oPointText(12) = oPointText(0)
            oPointText(13) = oPointText(1)
            oPointText(14) = 0
        Else
            ReDim Preserve oPointText(0)
        End If
        'sets the coordinates of the line to the shared data
        oCoordSet(4).PutCoordinates(oPointText)

    End Sub

    'procedure which controls the drawing of the horizonta line
    Private Sub DrawHorizontLine(ByVal X As Double, ByVal Y As Double)

        Dim point() As Double

        If LengthTextData(0) <> 0 Or LengthTextData(1) <> 0 Then
            ReDim point(5)

            point(0) = X
            point(1) = Y
            point(2) = 0
            ' The line covers the longer text plus the offset c. Example: lengths 3 and 5 with c 1
            ' reach X + 6, or X - 6 when reversed.
            If LengthTextData(0) > LengthTextData(1) Then
                point(3) = X + (LengthTextData(0) + c) * ReverseLine
                point(4) = Y
                point(5) = 0
            Else
                point(3) = X + (LengthTextData(1) + c) * ReverseLine
                point(4) = Y
                point(5) = 0
            End If
        Else
            ReDim Preserve point(0)
        End If

        'sets the coordinates of the line to the shared data
        oCoordSet(5).PutCoordinates(point)

    End Sub

    'procedure which controls the drawing of the circle symbol
    Private Sub DrawCircleSymbol(ByVal X As Double, ByVal Y As Double, ByVal QtyLine As Integer)

        Dim point() As Double
        Dim Angle As Double
        Dim i As Integer

        If SpecialSymData(0) = True Then
            'calculates the points coordinates
            ReDim point((QtyLine + 1) * 3 - 1)

            Angle = 2 * Pi / QtyLine

            ' i / 3 is the point number; the loop stops at the last x index.
            For i = 0 To point.Length - 2 Step 3
                point(i) = X + (d / 2) * Math.Cos(Angle * i / 3)
                point(i + 1) = Y + (d / 2) * Math.Sin(Angle * i / 3)
                point(i + 2) = 0
            Next
        Else
            ReDim Preserve point(0)
        End If

        'sets the coordinates of the line to the shared data
        oCoordSet(6).PutCoordinates(point)

    End Sub

    'procedure which controls the drawing of the assembly symbol
    Private Sub DrawAssemblySymbol(ByVal X As Double, ByVal Y As Double)

        Dim point() As Double

        If SpecialSymData(1) = True Then
            'calculates the points coordinates
            ReDim point(8)
            point(0) = X
            point(1) = Y
            point(2) = 0
            point(3) = X
            point(4) = Y + a
            point(5) = 0
            ' The flag goes up by a, then by b opposite to the text side.
            point(6) = X - b * ReverseLine
            point(7) = Y + a
            point(8) = 0
        Else
            ReDim Preserve point(0)
        End If

        'sets the coordinates of the line to the shared data
        oCoordSet(7).PutCoordinates(point)

    End Sub

    'procedure which loads the data from the option.dat file
    Private Sub LoadDataFromFile()

        Dim DataOption As Array
        Dim DataWork As Array

        ' loads the data from the files
        DataOption = LoadStringData(PathFolderDLL, "Option.dat")

        'converts the array index 0,1,2,3,4,5,6,7 in millimeter
        'converts the array index 8 in radiant
        'converts the array index 9 in the pixel
        a = DataOption(0) / 10
        b = DataOption(1) / 10
        c = DataOption(2) / 10
        d = DataOption(3) / 10
        e = DataOption(4) / 10
        f = DataOption(5) / 10
        g = DataOption(6) / 10
        h = DataOption(7) / 10
        ' Example: 45 gives 45 * Pi / 180 = 0.785 radians.
        Alpha = DataOption(8) * Pi / 180
        LineWidth = DataOption(9) / 10
        TypeArrow = DataOption(10)
        ' g must already be loaded, because it is passed as the text height when the widths are
        ' computed.
        DataWork = LoadStringData(PathFolderDLL, "Work.dat")
        'converts the following data to the lenght in milimeter
        '(textplus)+(textminus)
        LengthTextData(0) = GetTextLength(DataWork(0), g)
        '(textdown)+(textplus)
        LengthTextData(1) = GetTextLength(DataWork(1), g)
        '(addtextup)
        LengthTextData(2) = GetTextLength(DataWork(2), g)
        '(addtextdown)
        LengthTextData(3) = GetTextLength(DataWork(3), g)
        'converts the following data to the logical variables
        '(circleofsymbol)
        SpecialSymData(0) = DataWork(4)
        '(assemblysymbol)
        SpecialSymData(1) = DataWork(5)

    End Sub

    'close the environment activated by the command weld
    Private Sub ExitCommand(ByVal EndTransaction As Boolean)

        Dim oTrans As Transaction
        Dim oTransManager As TransactionManager

        oTransManager = oApp.TransactionManager
        oTrans = oTransManager.CurrentTransaction

        ' A transaction must be current here. End keeps the changes made during the command and
        ' Abort undoes them.
        If EndTransaction Then
            oTrans.End()
        Else
            Call oTrans.Abort()
        End If
        ' Clearing the WithEvents fields unhooks every button and keyboard handler from this
        ' instance.
        oButtonReverseLine = Nothing
        oButtonReverseArrow = Nothing
        oButtonBack = Nothing
        oButtonEdit = Nothing
        oButtonOk = Nothing
        oButtonCancel = Nothing
        oCancelOk = Nothing
        eMenu = Nothing
        oInteraction = Nothing
        oIG = Nothing
        oApp.ActiveDocument.Update()

        oApp = Nothing
        oPointCoords = Nothing
        MousePosition = Nothing

    End Sub

End Class

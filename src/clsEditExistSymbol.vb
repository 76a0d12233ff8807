' Runs an interactive edit of a sketched symbol already selected in the active drawing, inside a
' transaction named "CreateWeldSymbol" that is committed or aborted at the end. ActivateEdit reads
' the symbol's line points into oPointCoords, loads sizes from Option.dat and Work.dat, and builds
' eight overlay line strips. Each mouse move either drags a caught point or hit-tests for one,
' then DrawClientGraphic recomputes every strip from the last point of oPointCoords. Context-menu
' buttons flip directions, reopen the edit form, or finish. Ok hands the points to
' clsDrawWeldSymbol before committing, while Cancel, Esc or any other command aborts.
Option Strict Off
Option Explicit On

Imports Inventor
Imports System.Math
Imports VB = Microsoft.VisualBasic
<System.Runtime.InteropServices.ComVisible(False)> Public Class clsEditExistSymbol

    Dim oApp As Inventor.Application

    ''' <summary>
    ''' Sizes from Option.dat, each divided by 10 when loaded; Alpha is converted from degrees to
    ''' radians. They are reloaded after the edit form closes.
    ''' </summary>
    Dim a, b, c, d, e, f, g, h, Alpha, LineWidth As Double
    Dim TypeArrow As Boolean
    ''' <summary>
    ''' Flat x, y, z triplets of the symbol's polyline. It holds three points (9 doubles) when the
    ''' sketch has no fill regions and four points (12 doubles) otherwise. The last point is the
    ''' reference for every other strip.
    ''' </summary>
    Dim oPointCoords() As Double
    ''' <summary>
    ''' One coordinate set per overlay strip: 0 polyline, 1 and 2 upper and lower text boxes, 3 and
    ''' 4 the added text boxes, 5 horizontal line, 6 circle, 7 the three-point symbol.
    ''' </summary>
    Dim oCoordSet(7) As GraphicsCoordinateSet
    Dim oIG As InteractionGraphics
    ''' <summary>
    ''' Scratch buffer shared by the four text-box routines. Each routine re-dimensions it before
    ''' use, so nothing carries over between them.
    ''' </summary>
    Dim oPointText() As Double
    Dim oLine As SketchLine
    Dim oSketch As DrawingSketch
    Dim oDraw As DrawingDocument
    ''' <summary>
    ''' Class-level loop counter shared by several routines. None of them runs nested inside
    ''' another's loop.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Pick distance in model units: a point counts as hit when the cursor lies closer than this.
    ''' </summary>
    Dim R As Double = 0.3
    ''' <summary>
    ''' True from a left press that hits a point until the button is released; while True, mouse
    ''' moves drag the point at CatchCoord.
    ''' </summary>
    Dim CatchNode As Boolean
    ''' <summary>
    ''' CatchCoord is the array index of the x value of the caught point. Gamma is shared scratch
    ''' angle space that several routines overwrite.
    ''' </summary>
    Dim CatchCoord, Gamma As Double
    ''' <summary>
    ''' Sign multiplier for horizontal offsets, toggled between 1 and -1 by the reverse-line button
    ''' and passed to clsDrawWeldSymbol on Ok.
    ''' </summary>
    Public ReverseLine As Integer
    ''' <summary>
    ''' Sign, 1 or -1, applied to Alpha to choose which side of the line the arrow stroke falls on.
    ''' </summary>
    Dim ReverseArrow As Integer
    ''' <summary>
    ''' Cleared only when a drag is clamped to the minimum length h; while False, the context menu
    ''' shows none of the five command buttons.
    ''' </summary>
    Dim Click As Boolean
    Dim oSketchSym As SketchedSymbol
    ''' <summary>
    ''' Lengths returned by GetTextLength for the four Work.dat texts. A zero length hides the
    ''' matching box, and the first two also size the horizontal line.
    ''' </summary>
    Dim LengthTextData(3) As Double
    ''' <summary>
    ''' Flags from Work.dat that switch the circle (0) and the three-point symbol (1) on or off.
    ''' </summary>
    Dim SpecialSymData(1) As Boolean

    Dim oSketchSymDef As SketchedSymbolDefinition
    ''' <summary>
    ''' Last model position seen on mouse move, kept so the Edit button can redraw without waiting
    ''' for new mouse input.
    ''' </summary>
    Dim MousePosition(1) As Double
#Region "Declare Commandbar"
    Private WithEvents eMenu As UserInputEvents

    'Create CommandBar
    Private WithEvents oButtonReverseLine As ButtonDefinition
    Private WithEvents oButtonReverseArrow As ButtonDefinition
    Private WithEvents oButtonEdit As ButtonDefinition
    Private WithEvents oButtonOk As ButtonDefinition
    Private WithEvents oButtonCancel As ButtonDefinition

    'Declare KeyEvents for Press ESC.
    Private WithEvents oCancelOk As KeyboardEvents

    'Declare MouseEvents.
    Private WithEvents oInteraction As InteractionEvents
    Private WithEvents oMouseEvents As MouseEvents
#End Region

    ''' <summary>
    ''' Entry point. It assumes item 1 of the selection is a sketched symbol. The transaction starts
    ''' before any edit so that ExitCommand can commit or abort it as one unit.
    ''' </summary>
    Sub ActivateEdit()
        oApp = GetObject(, "Inventor.Application")
        oDraw = oApp.ActiveDocument
        oSketchSym = oDraw.SelectSet.Item(1)
        oPointCoords = ConvertSketchLinesToCoordinateSet(oSketchSym)

        Dim oTrans As Transaction
        oTrans = oApp.TransactionManager.StartTransaction(oDraw, "CreateWeldSymbol")
        oSketchSymDef = oSketchSym.Definition
        oSketch = oSketchSymDef.Sketch
        'Get Original Optione Value in file data.
        LoadDataFromFile()
        'Get ReverseArrow
        ReverseArrow = GetReverseArrow()

        'Create InteractionEvents.
        oInteraction = oApp.CommandManager.CreateInteractionEvents
        'Tell InteractionEvents that selection of elements should be ignored.
        oInteraction.SelectionActive = False
        'Get MouseEvents from InteractionEvents.
        oMouseEvents = oInteraction.MouseEvents
        oMouseEvents.MouseMoveEnabled = True

        'Get CancelOk Key Event 
        oCancelOk = oInteraction.KeyboardEvents
        oIG = oInteraction.InteractionGraphics
        ' oIG has to be set before this call because the data sets and nodes are created in it.
        GetCollectionsClientGraphic(255, 0, 0)

        'Start InteractionEvents.
        oInteraction.Start()
        'Link to User's events
        eMenu = oApp.CommandManager.UserInputEvents()
        CatchNode = False
        CatchCoord = 0

    End Sub
#Region "Draw DocumentClientGraphic Collections"
    ''' <summary>
    ''' Builds one colour set (id 1) and eight coordinate sets with ids 0 to 7. Each set feeds its
    ''' own node and line strip, and all strips share the colour. The draw routines later only
    ''' replace coordinates, so these objects must exist before the first mouse move.
    ''' </summary>
    Private Sub GetCollectionsClientGraphic(ByVal Red As Byte, ByVal Green As Byte, ByVal Blue As Byte)
        Dim oOverlayGraphics As ClientGraphics

        'Create Color Set Define
        Dim oColorSet As GraphicsColorSet
        oColorSet = oIG.GraphicsDataSets.CreateColorSet(1)
        oColorSet.Add(1, Red, Green, Blue)

        'Create Coordinate Set
        With oIG.GraphicsDataSets
            For i = 0 To 7
                oCoordSet(i) = .CreateCoordinateSet(i)
            Next
        End With
        oOverlayGraphics = oIG.OverlayClientGraphics
        '-----------------------------------------------
        Dim oNode(7) As GraphicsNode
        Dim oLsg(7) As LineStripGraphics

        For i = 0 To 7
            ' Create Node.
            oNode(i) = oOverlayGraphics.AddNode(i)
            oLsg(i) = oNode(i).AddLineStripGraphics()
            oLsg(i).CoordinateSet = oCoordSet(i)
            oLsg(i).ColorSet = oColorSet
        Next

    End Sub

#End Region
#Region "Mouse Event"
    'MouseEvents
    Private Sub oMouseEvents_OnMouseMove(ByVal Button As MouseButtonEnum, ByVal ShiftKeys As ShiftStateEnum, ByVal ModelPosition As Point, ByVal ViewPosition As Point2d, ByVal View As View) Handles oMouseEvents.OnMouseMove
        ' Stores the position first so that the Edit button can later redraw at the same place.
        MousePosition(0) = ModelPosition.X
        MousePosition(1) = ModelPosition.Y
        DrawClientGraphic(MousePosition(0), MousePosition(1))
    End Sub
    ''' <summary>
    ''' Either drags the caught point or, when nothing is caught, only updates the cursor. It then
    ''' rebuilds all eight strips around the last polyline point and refreshes the overlay.
    ''' </summary>
    Private Sub DrawClientGraphic(ByVal MousePositionX As Double, ByVal MousePositionY As Double)

        Click = True
        If CatchNode = True Then
            ' The fill-region count picks the layout. With none, the polyline is stroke end, arrow
            ' tip, end point at indices 0, 3, 6; otherwise it has four points and the end point
            ' sits at 9.
            If oSketch.SketchFillRegions.Count = 0 Then
                If CatchCoord = 6 Then
                    ' Gamma is taken before index 6 is overwritten, so it follows the previous end
                    ' point. The stroke end is then placed h from the tip at angle Gamma plus or
                    ' minus Alpha.
                    Gamma = GetAngle(oPointCoords(CatchCoord), oPointCoords(CatchCoord + 1), oPointCoords(CatchCoord - 3), oPointCoords(CatchCoord - 2))
                    Dim GammaL, DistML As Double

                    GammaL = Gamma + Alpha * ReverseArrow

                    oPointCoords(0) = oPointCoords(3) + h * Cos(GammaL)
                    oPointCoords(1) = oPointCoords(4) + h * Sin(GammaL)
                    oPointCoords(2) = 0
                    oPointCoords(3) = oPointCoords(3)
                    oPointCoords(4) = oPointCoords(4)
                    oPointCoords(5) = 0
                    oPointCoords(6) = MousePositionX
                    oPointCoords(7) = MousePositionY
                    oPointCoords(8) = 0
                    'Check Different
                    DistML = System.Math.Sqrt((MousePositionX - oPointCoords(CatchCoord - 3)) ^ 2 + (MousePositionY - oPointCoords(CatchCoord - 2)) ^ 2)

                    ' The drag cannot bring the end closer than h to the tip. Example: tip (0,0),
                    ' mouse (0.3,0.4) gives DistML 0.5; with h 0.6 the end is put back 0.6 from
                    ' the tip along the old direction and Click is cleared.
                    If h > DistML Then
                        oPointCoords(6) = oPointCoords(CatchCoord - 3) + h * Cos(Gamma)
                        oPointCoords(7) = oPointCoords(CatchCoord - 2) + h * Sin(Gamma)
                        Click = False
                    End If
                Else
                    ' Caught points other than the last one simply follow the cursor, with z
                    ' forced to 0.
                    oPointCoords(CatchCoord) = MousePositionX
                    oPointCoords(CatchCoord + 1) = MousePositionY
                    oPointCoords(CatchCoord + 2) = 0
                End If
            Else
                If CatchCoord = 9 Then
                    Gamma = GetAngle(oPointCoords(CatchCoord), oPointCoords(CatchCoord + 1), oPointCoords(CatchCoord - 3), oPointCoords(CatchCoord - 2))
                    Dim GammaL, LA, DistML As Double
                    GammaL = Gamma + Alpha * ReverseArrow
                    ' Distance along the line from the tip to point 0. Example: h 1 and Alpha 30
                    ' degrees give 0.866 − 0.5 = 0.366.
                    LA = h * (Cos(Alpha) - Sin(Alpha))

                    ' In the four-point layout the arrow is rebuilt from the tip at index 6. Point
                    ' 0 lies on the line at LA, point 3 lies h off at angle Gamma plus or minus
                    ' Alpha, and index 6 keeps the tip.
                    oPointCoords(0) = oPointCoords(CatchCoord - 3) + LA * Cos(Gamma)
                    oPointCoords(1) = oPointCoords(CatchCoord - 2) + LA * Sin(Gamma)
                    oPointCoords(2) = 0

                    oPointCoords(3) = oPointCoords(CatchCoord - 3) + h * Cos(GammaL)
                    oPointCoords(4) = oPointCoords(CatchCoord - 2) + h * Sin(GammaL)
                    oPointCoords(5) = 0

                    oPointCoords(6) = oPointCoords(CatchCoord - 3)
                    oPointCoords(7) = oPointCoords(CatchCoord - 2)
                    oPointCoords(8) = 0

                    oPointCoords(9) = MousePositionX
                    oPointCoords(10) = MousePositionY
                    oPointCoords(11) = 0

                    DistML = System.Math.Sqrt((MousePositionX - oPointCoords(CatchCoord - 3)) ^ 2 + (MousePositionY - oPointCoords(CatchCoord - 2)) ^ 2)

                    ' Same minimum-length clamp as the three-point case, applied to the end point
                    ' at index 9.
                    If h > DistML Then
                        oPointCoords(9) = oPointCoords(CatchCoord - 3) + h * Cos(Gamma)
                        oPointCoords(10) = oPointCoords(CatchCoord - 2) + h * Sin(Gamma)
                        Click = False
                    End If
                Else
                    oPointCoords(CatchCoord) = MousePositionX
                    oPointCoords(CatchCoord + 1) = MousePositionY
                    oPointCoords(CatchCoord + 2) = 0
                End If
            End If
        Else
            Dim j As Integer
            ' Hit-test only, used for cursor feedback; nothing is caught until the mouse button is
            ' pressed.
            Dim CatchCoordEnable As Double = 0
            Dim Dist As Double
            If oSketch.SketchFillRegions.Count = 0 Then
                j = 2
            Else
                j = 3
            End If
            ' Only points from index j*3 onward can be picked. The i = i + 2 inside the loop plus
            ' Next's step of 1 advances three doubles per point, for example 6, 9, 12.
            For i = j * 3 To ((oPointCoords.Length - 1))
                Dist = System.Math.Sqrt((oPointCoords(i) - MousePositionX) ^ 2 + (oPointCoords(i + 1) - MousePositionY) ^ 2)
                If R > Dist Then
                    CatchCoordEnable = i
                End If
                i = i + 2
            Next

            ' The index of a hit is at least 6, so any value above zero means the cursor is over a
            ' point.
            If CatchCoordEnable > 0 Then
                oInteraction.SetCursor(CursorTypeEnum.kCrosshairsForSelect)
            Else
                oInteraction.SetCursor(CursorTypeEnum.kDefaultCursor)
            End If
        End If
        '------------------------------------------------------------------------------------------------
        DrawHorizontLine(oPointCoords((oPointCoords.Length) - 3), oPointCoords((oPointCoords.Length) - 2))
        DrawUpTextLine(oPointCoords((oPointCoords.Length) - 3), oPointCoords((oPointCoords.Length) - 2))
        DrawDownTextLine(oPointCoords((oPointCoords.Length) - 3), oPointCoords((oPointCoords.Length) - 2))
        DrawAddUpTextLine(oPointCoords((oPointCoords.Length) - 3), oPointCoords((oPointCoords.Length) - 2))
        DrawAddDownTextLine(oPointCoords((oPointCoords.Length) - 3), oPointCoords((oPointCoords.Length) - 2))
        DrawCircleSymbol(oPointCoords((oPointCoords.Length) - 3), oPointCoords((oPointCoords.Length) - 2), 10)
        DrawAssemblySymbol(oPointCoords((oPointCoords.Length) - 3), oPointCoords((oPointCoords.Length) - 2))
        ' The polyline set is written last, after the helper strips have been rebuilt from the
        ' same reference point.
        oCoordSet(0).PutCoordinates(oPointCoords)

        oIG.UpdateOverlayGraphics(oApp.ActiveView)

    End Sub

    Private Sub oMouseEvents_OnMouseDown(ByVal Button As MouseButtonEnum, ByVal ShiftKeys As ShiftStateEnum, ByVal ModelPosition As Point, ByVal ViewPosition As Point2d, ByVal View As View) Handles oMouseEvents.OnMouseDown
        ' Only the left button can catch a point. CatchCoord is reset on every press; if several
        ' points lie within R, the one with the highest index wins.
        If Button = MouseButtonEnum.kLeftMouseButton Then
            CatchCoord = 0
            Dim j As Integer
            Dim Dist As Double
            If oSketch.SketchFillRegions.Count = 0 Then
                j = 2
            Else
                j = 3
            End If

            For i = j * 3 To ((oPointCoords.Length - 1))
                Dist = System.Math.Sqrt((oPointCoords(i) - ModelPosition.X) ^ 2 + (oPointCoords(i + 1) - ModelPosition.Y) ^ 2)
                If R > Dist Then
                    CatchNode = True
                    CatchCoord = i

                End If
                i = i + 2
            Next
        End If
    End Sub

    Private Sub oMouseEvents_OnMouseUp(ByVal Button As MouseButtonEnum, ByVal ShiftKeys As ShiftStateEnum, ByVal ModelPosition As Point, ByVal ViewPosition As Point2d, ByVal View As View) Handles oMouseEvents.OnMouseUp
        ' Releasing any button ends the drag; the point keeps its last position.
        CatchNode = False
    End Sub
#End Region
#Region "Event Menu"
    ''' <summary>
    ''' Assigning the named control definitions to the WithEvents fields wires their OnExecute
    ''' handlers to this instance.
    ''' </summary>
    Private Sub eMenu_OnContextMenu(ByVal SelectionDevice As SelectionDeviceEnum, ByVal AdditionalInfo As NameValueMap, ByVal CommandBar As CommandBar) Handles eMenu.OnContextMenu
        Dim oControlDefs As ControlDefinitions
        oControlDefs = oApp.CommandManager.ControlDefinitions

        CommandBar.Controls.Item(1).Delete() 'Remove Pan
        CommandBar.Controls.Item(1).Delete() 'Remove Zoom All
        CommandBar.Controls.Item(1).Delete() 'Remove Zoom Window
        CommandBar.Controls.Item(1).Delete() 'Remove Spin

        ' After a clamped drag, the menu shows only what remains of the default controls.
        If Click = True Then

            oButtonReverseLine = oControlDefs.Item("WeldReverseLine")
            oButtonReverseArrow = oControlDefs.Item("WeldReverseArrow")
            oButtonEdit = oControlDefs.Item("WeldEdit")
            oButtonOk = oControlDefs.Item("WeldOk")
            oButtonCancel = oControlDefs.Item("WeldCancel")

            CommandBar.Controls.AddButton(oButtonReverseLine)
            CommandBar.Controls.AddButton(oButtonReverseArrow)
            CommandBar.Controls.AddButton(oButtonEdit)
            CommandBar.Controls.AddButton(oButtonOk)
            CommandBar.Controls.AddButton(oButtonCancel)
        End If
    End Sub

#End Region
#Region "Event Application Command "
    Private Sub oButtonReverseLine_OnExecute(ByVal Context As NameValueMap) Handles oButtonReverseLine.OnExecute
        ' Any value other than 1, including an unset 0, becomes 1.
        If ReverseLine = 1 Then
            ReverseLine = -1 'Line go to Right.
        Else
            ReverseLine = 1 'Line go to Left.
        End If
    End Sub

    ''' <summary>
    ''' Flips the stroke side and moves only the stroke end. The change appears on screen at the
    ''' next DrawClientGraphic. It assumes TypeArrow agrees with the three- or four-point layout
    ''' that DrawClientGraphic picks from the fill regions.
    ''' </summary>
    Private Sub oButtonReverseArrow_OnExecute(ByVal Context As NameValueMap) Handles oButtonReverseArrow.OnExecute
        Dim GammaL, LA As Double
        If ReverseArrow = 1 Then
            ReverseArrow = -1 'Arrow go to Right.
        Else
            ReverseArrow = 1 'Arrow go to Left.
        End If
        If TypeArrow = False Then
            ' Three-point layout: the angle is taken from the end point (6, 7) to the tip (3, 4),
            ' and the stroke end at index 0 is recomputed.
            Gamma = GetAngle(oPointCoords(6), oPointCoords(7), oPointCoords(3), oPointCoords(4))

            GammaL = Gamma + Alpha * ReverseArrow

            oPointCoords(0) = oPointCoords(3) + h * Cos(GammaL)
            oPointCoords(1) = oPointCoords(4) + h * Sin(GammaL)
            oPointCoords(2) = 0
        Else
            ' Four-point layout: the tip is at index 6 and the stroke end at index 3.
            Gamma = GetAngle(oPointCoords(9), oPointCoords(10), oPointCoords(6), oPointCoords(7))
            GammaL = Gamma + Alpha * ReverseArrow
            LA = h * (Cos(Alpha) - Sin(Alpha))

            oPointCoords(3) = oPointCoords(6) + h * Cos(GammaL)
            oPointCoords(4) = oPointCoords(7) + h * Sin(GammaL)
            oPointCoords(5) = 0
        End If
    End Sub

    ''' <summary>
    ''' The form is modal, so the file data it may change are complete when LoadDataFromFile runs.
    ''' All data sets and overlay nodes are then rebuilt with the new sizes.
    ''' </summary>
    Private Sub oButtonEdit_OnExecute(ByVal Context As NameValueMap) Handles oButtonEdit.OnExecute

        Dim fdlg As New frmWeldEdit
        fdlg.tbpOption.Enabled = False
        fdlg.ShowDialog()
        fdlg.Dispose()
        'Get Original Option Value in file data.
        LoadDataFromFile()

        'Destroy Graphics Data Sets
        Dim k As Integer
        ' Deleting from the highest index down keeps the lower indexes valid while items are
        ' removed.
        For k = oIG.GraphicsDataSets.Count To 1 Step -1
            oIG.GraphicsDataSets.Item(k).Delete()
        Next
        For k = oIG.OverlayClientGraphics.Count To 1 Step -1
            oIG.OverlayClientGraphics.Item(k).Delete()
        Next
        GetCollectionsClientGraphic(255, 0, 0)
        DrawClientGraphic(MousePosition(0), MousePosition(1))
    End Sub

    ''' <summary>
    ''' The interaction is stopped before clsDrawWeldSymbol rewrites the definition, and
    ''' ExitCommand(True) commits that rewrite with the rest of the transaction.
    ''' </summary>
    Private Sub oButtonOk_OnExecute(ByVal Context As NameValueMap) Handles oButtonOk.OnExecute
        oInteraction.Stop()
        oApp.ActiveDocument.Update()

        Dim oDrawWeldSymbol As New clsDrawWeldSymbol
        oDrawWeldSymbol.PointArray = oPointCoords
        oDrawWeldSymbol.ReverseProperty = ReverseLine
        oDrawWeldSymbol.DrawSymbol(oSketchSymDef, False)
        ExitCommand(True)
    End Sub

    ''' <summary>
    ''' Aborting the transaction discards every change made since ActivateEdit.
    ''' </summary>
    Private Sub oButtonCancel_OnExecute(ByVal Context As NameValueMap) Handles oButtonCancel.OnExecute
        oInteraction.Stop()
        ExitCommand(False)
    End Sub
#End Region
#Region "Event ESC Key Press"
    Private Sub oCancelOk_OnKeyPress(ByVal KeyASCII As Integer) Handles oCancelOk.OnKeyPress
        If KeyASCII = System.Windows.Forms.Keys.Escape Then
            oInteraction.Stop()
            ExitCommand(False)
        End If
    End Sub
    ''' <summary>
    ''' Starting any other command ends this edit and discards its changes, the same as Cancel.
    ''' </summary>
    Private Sub eMenu_OnActivateCommand(ByVal CommandName As String, ByVal Context As NameValueMap) Handles eMenu.OnActivateCommand
        oInteraction.Stop()
        ExitCommand(False)
    End Sub
#End Region
    ''' <summary>
    ''' Draws a closed five-point rectangle l1 long and g high, starting c past the reference point
    ''' in the ReverseLine direction. Example: X, Y at 0, c 0.2, e 0.1, g 0.3, l1 1, ReverseLine 1
    ''' gives corners (0.2,0.4), (1.2,0.4), (1.2,0.1), (0.2,0.1).
    ''' </summary>
    Private Sub DrawUpTextLine(ByVal X As Double, ByVal Y As Double)
        Dim l1 As Double

        l1 = LengthTextData(0)

        If l1 <> 0 Then
            ReDim oPointText(14)

            oPointText(0) = X + c * ReverseLine
            oPointText(1) = Y + g + e
            oPointText(2) = 0
            oPointText(3) = oPointText(0) + l1 * ReverseLine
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
            ' With no text, the set receives a one-element array instead of the rectangle.
            ReDim Preserve oPointText(0)
        End If

        oCoordSet(1).PutCoordinates(oPointText)
    End Sub

    ''' <summary>
    ''' Same rectangle as the upper box, but its top edge sits e below the reference point.
    ''' </summary>
    Private Sub DrawDownTextLine(ByVal X As Double, ByVal Y As Double)

        Dim l2 As Double
        l2 = LengthTextData(1)

        If l2 <> 0 Then
            ReDim oPointText(14)
            oPointText(0) = X + c * ReverseLine
            oPointText(1) = Y - e
            oPointText(2) = 0
            oPointText(3) = oPointText(0) + l2 * ReverseLine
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
        oCoordSet(2).PutCoordinates(oPointText)
    End Sub

    ''' <summary>
    ''' Builds a rectangle turned to the angle of the last line segment, from the reference point
    ''' back toward the previous point. Example with Gamma 0 and ReverseLine 1: the box spans X−f−l3
    ''' to X−f horizontally and Y+e to Y+e+g vertically.
    ''' </summary>
    Private Sub DrawAddUpTextLine(ByVal X As Double, ByVal Y As Double)
        Dim l3 As Double
        l3 = LengthTextData(2)
        If l3 <> 0 Then
            ReDim oPointText(14)
            Gamma = GetAngle(X, Y, oPointCoords((oPointCoords.Length) - 6), oPointCoords((oPointCoords.Length) - 5))
            If ReverseLine = 1 Then
                oPointText(0) = X - ((f + l3) * Cos(Gamma) + (e + g) * Sin(Gamma))
                oPointText(1) = Y - ((f + l3) * Sin(Gamma) - (e + g) * Cos(Gamma))
            Else
                ' With ReverseLine not 1, the box moves to the other side of the segment, from Y−e
                ' down to Y−e−g in the Gamma 0 case.
                oPointText(0) = X - ((f + l3) * Cos(Gamma) - e * Sin(Gamma))
                oPointText(1) = Y - ((f + l3) * Sin(Gamma) + e * Cos(Gamma))
            End If

            oPointText(2) = 0
            oPointText(3) = oPointText(0) + l3 * Cos(Gamma)
            oPointText(4) = oPointText(1) + l3 * Sin(Gamma)
            oPointText(5) = 0
            oPointText(6) = oPointText(3) + g * Sin(Gamma)
            oPointText(7) = oPointText(4) - g * Cos(Gamma)
            oPointText(8) = 0
            oPointText(9) = oPointText(6) - l3 * Cos(Gamma)
            oPointText(10) = oPointText(7) - l3 * Sin(Gamma)
            oPointText(11) = 0
            oPointText(12) = oPointText(0)
            oPointText(13) = oPointText(1)
            oPointText(14) = 0
        Else
            ReDim Preserve oPointText(0)
        End If
        oCoordSet(3).PutCoordinates(oPointText)
    End Sub

    ''' <summary>
    ''' Mirror of the added upper box: the two ReverseLine cases swap, so the two added boxes always
    ''' lie on opposite sides of the segment.
    ''' </summary>
    Private Sub DrawAddDownTextLine(ByVal X As Double, ByVal Y As Double)

        Dim l4 As Double
        l4 = LengthTextData(3)

        If l4 <> 0 Then
            ReDim oPointText(14)

            Gamma = GetAngle(X, Y, oPointCoords((oPointCoords.Length) - 6), oPointCoords((oPointCoords.Length) - 5))
            If ReverseLine = 1 Then
                oPointText(0) = X - ((f + l4) * Cos(Gamma) - e * Sin(Gamma))
                oPointText(1) = Y - ((f + l4) * Sin(Gamma) + e * Cos(Gamma))
            Else
                oPointText(0) = X - ((f + l4) * Cos(Gamma) + (e + g) * Sin(Gamma))
                oPointText(1) = Y - ((f + l4) * Sin(Gamma) - (e + g) * Cos(Gamma))
            End If
            oPointText(2) = 0
            oPointText(3) = oPointText(0) + l4 * Cos(Gamma)
            oPointText(4) = oPointText(1) + l4 * Sin(Gamma)
            oPointText(5) = 0
            oPointText(6) = oPointText(3) + g * Sin(Gamma)
            oPointText(7) = oPointText(4) - g * Cos(Gamma)
            oPointText(8) = 0
            oPointText(9) = oPointText(6) - l4 * Cos(Gamma)
            oPointText(10) = oPointText(7) - l4 * Sin(Gamma)
            oPointText(11) = 0
            oPointText(12) = oPointText(0)
            oPointText(13) = oPointText(1)
            oPointText(14) = 0
        Else
            ReDim Preserve oPointText(0)
        End If
        oCoordSet(4).PutCoordinates(oPointText)
    End Sub

    ''' <summary>
    ''' The line runs from the reference point the length of the longer upper or lower text plus c.
    ''' Example: lengths 1 and 0.5 with c 0.2 end it 1.2 away in the ReverseLine direction.
    ''' </summary>
    Private Sub DrawHorizontLine(ByVal X As Double, ByVal Y As Double)
        Dim Symbol1() As Double

        ' Special Symbol Not Line.
        If LengthTextData(0) <> 0 Or LengthTextData(1) <> 0 Then
            ReDim Symbol1(5)
            Symbol1(0) = X
            Symbol1(1) = Y
            Symbol1(2) = 0
            If LengthTextData(0) > LengthTextData(1) Then
                Symbol1(3) = X + (LengthTextData(0) + c) * ReverseLine
                Symbol1(4) = Y
                Symbol1(5) = 0
            Else
                Symbol1(3) = X + (LengthTextData(1) + c) * ReverseLine
                Symbol1(4) = Y
                Symbol1(5) = 0
            End If
        Else
            ReDim Symbol1(0)
        End If
        oCoordSet(5).PutCoordinates(Symbol1)
    End Sub
    ''' <summary>
    ''' Draws the circle only when its flag from Work.dat is set; otherwise the set gets a
    ''' one-element array.
    ''' </summary>
    Private Sub DrawCircleSymbol(ByVal X As Double, ByVal Y As Double, ByVal QtyLine As Integer)
        Dim Symbol1() As Double
        Dim Angle As Double
        Dim i As Integer

        ' QtyLine segments need QtyLine+1 points, so the last point, at angle 2*Pi, closes the
        ' circle. With 10 segments that is 33 doubles in steps of 36 degrees, on diameter d around
        ' the reference point. Angle*i/3 turns the array index into the point number.
        If SpecialSymData(0) = True Then
            ReDim Symbol1((QtyLine + 1) * 3 - 1)
            Angle = (2 * Pi) / QtyLine

            For i = 0 To (Symbol1.Length - 2) Step 3
                Symbol1(i) = X + d / 2 * Cos(Angle * i / 3)
                Symbol1(i + 1) = Y + d / 2 * Sin(Angle * i / 3)
                Symbol1(i + 2) = 0
            Next i
        Else
            ReDim Symbol1(0)
        End If
        oCoordSet(6).PutCoordinates(Symbol1)
    End Sub

    ''' <summary>
    ''' Three points: up a from the reference point, then b to the side opposite ReverseLine.
    ''' Example: a 0.5, b 0.3, ReverseLine 1 gives (X,Y), (X,Y+0.5), (X−0.3,Y+0.5).
    ''' </summary>
    Private Sub DrawAssemblySymbol(ByVal X As Double, ByVal Y As Double)
        Dim Symbol1() As Double
        If SpecialSymData(1) = True Then
            ReDim Symbol1(8)
            Symbol1(0) = X
            Symbol1(1) = Y
            Symbol1(2) = 0
            Symbol1(3) = X
            Symbol1(4) = Y + a
            Symbol1(5) = 0
            Symbol1(6) = X - b * ReverseLine
            Symbol1(7) = Y + a
            Symbol1(8) = 0
        Else
            ReDim Symbol1(0)
        End If
        oCoordSet(7).PutCoordinates(Symbol1)
    End Sub
    ''' <summary>
    ''' Fixed positions: Option.dat items 0 to 10 and Work.dat items 0 to 5. Text lengths depend on
    ''' g, so g must be loaded before GetTextLength is called.
    ''' </summary>
    Private Sub LoadDataFromFile()
        'Read Data From File Options.
        Dim dbData As Array = LoadStringData(PathFolderDLL, "Option.dat")
        a = dbData(0) / 10
        b = dbData(1) / 10
        c = dbData(2) / 10
        d = dbData(3) / 10
        e = dbData(4) / 10
        f = dbData(5) / 10
        g = dbData(6) / 10
        h = dbData(7) / 10
        ' A stored 30 gives 30*Pi/180, about 0.5236 radians.
        Alpha = (dbData(8) * Pi) / 180
        LineWidth = dbData(9) / 10
        ' Selects which sketch lines GetReverseArrow compares.
        TypeArrow = CBool(dbData(10))
        '-----------------------------------------------------------------------
        'Read Data From File Work.
        Dim dbDataWork As Array = LoadStringData(PathFolderDLL, "Work.dat")
        LengthTextData(0) = GetTextLength(dbDataWork(0), g)
        LengthTextData(1) = GetTextLength(dbDataWork(1), g)
        LengthTextData(2) = GetTextLength(dbDataWork(2), g)
        LengthTextData(3) = GetTextLength(dbDataWork(3), g)
        SpecialSymData(0) = CBool(dbDataWork(4))
        SpecialSymData(1) = CBool(dbDataWork(5))

    End Sub
    ''' <summary>
    ''' Compares the angle of one sketch line with the angle of the next, which is measured end to
    ''' start. A positive difference gives 1; zero or a negative difference gives -1. It also stores
    ''' the result in the field, so the later assignment in ActivateEdit repeats the same value.
    ''' </summary>
    Private Function GetReverseArrow() As Integer
        Dim GammaL, Gamma1L As Double
        If TypeArrow = False Then
            GammaL = GetAngle(oSketch.SketchLines(1).StartSketchPoint.Geometry.X, oSketch.SketchLines(1).StartSketchPoint.Geometry.Y, oSketch.SketchLines(1).EndSketchPoint.Geometry.X, oSketch.SketchLines(1).EndSketchPoint.Geometry.Y)
            Gamma1L = GetAngle(oSketch.SketchLines(2).EndSketchPoint.Geometry.X, oSketch.SketchLines(2).EndSketchPoint.Geometry.Y, oSketch.SketchLines(2).StartSketchPoint.Geometry.X, oSketch.SketchLines(2).StartSketchPoint.Geometry.Y)
        Else
            GammaL = GetAngle(oSketch.SketchLines(2).StartSketchPoint.Geometry.X, oSketch.SketchLines(2).StartSketchPoint.Geometry.Y, oSketch.SketchLines(2).EndSketchPoint.Geometry.X, oSketch.SketchLines(2).EndSketchPoint.Geometry.Y)
            Gamma1L = GetAngle(oSketch.SketchLines(3).EndSketchPoint.Geometry.X, oSketch.SketchLines(3).EndSketchPoint.Geometry.Y, oSketch.SketchLines(3).StartSketchPoint.Geometry.X, oSketch.SketchLines(3).StartSketchPoint.Geometry.Y)
        End If

        If GammaL - Gamma1L > 0 Then
            ReverseArrow = 1
        Else
            ReverseArrow = -1
        End If
        GetReverseArrow = ReverseArrow
    End Function
    ''' <summary>
    ''' Uses the current transaction, the one ActivateEdit started. Callers stop the interaction
    ''' first. Setting the WithEvents fields to Nothing unhooks their handlers so no further events
    ''' reach this instance.
    ''' </summary>
    Private Sub ExitCommand(ByVal EndTransaction As Boolean)
        Dim oTrans As Transaction

        oTrans = oApp.TransactionManager.CurrentTransaction
        If EndTransaction = True Then
            oTrans.End()
        Else
            oTrans.Abort()
        End If

        oButtonReverseLine = Nothing 'Remove Button Work
        oButtonReverseArrow = Nothing
        oButtonEdit = Nothing
        oButtonOk = Nothing
        oButtonCancel = Nothing
        oCancelOk = Nothing
        eMenu = Nothing

        oInteraction = Nothing
        oPointCoords = Nothing
        oApp.ActiveDocument.Update()
        oApp = Nothing
        MousePosition = Nothing
    End Sub

End Class

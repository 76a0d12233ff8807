' Stand-in for Inventor's application (Inventor can't run here): commands, buttons, menus,
' interaction events, and the routing of the host session's input (mouse, keys, right click,
' placing symbols) to them.

Public Class Application
    ''' <summary>The host's own right-click menus: for no symbol, one sketched symbol, several.</summary>
    Friend Shared ReadOnly ViewMenu As String() = {"HostPan", "HostZoomAll", "HostZoomWindow", "HostSpin"}
    Friend Shared ReadOnly OneSymbolMenu As String() = {"HostRepeat", "HostDelete", "HostEditSymbol", "HostCopy", "HostProperties",
        "HostRotate", "HostScale", "HostEditDefinition"}.Concat(ViewMenu).Concat({"HostHelp"}).ToArray()
    Friend Shared ReadOnly SymbolsMenu As String() = {"HostRepeat", "HostEditSymbol", "HostEditDefinition", "HostDelete"}.Concat(ViewMenu).ToArray()
    ''' <summary>The one GetObject hands out: the Application created last.</summary>
    Friend Shared Running As Application
    Public Property ActiveDocument As Document
    Public ReadOnly Property ActiveView As New View
    Public ReadOnly Property CommandManager As CommandManager
    Public ReadOnly Property TransactionManager As New TransactionManager
    Public ReadOnly Property TransientGeometry As New TransientGeometry
    Public ReadOnly Property TransientObjects As New TransientObjects
    Public ReadOnly Property UserInterfaceManager As New UserInterfaceManager
    ''' <summary>The host command that runs (Nothing when none) and the add-in's interaction.</summary>
    Public Property RunningCommand As String
    Public Property RunningInteraction As InteractionEvents

    ''' <summary>Starts with one open drawing and becomes the running instance.</summary>
    Public Sub New()
        CommandManager = New CommandManager(Me)
        ActiveDocument = New DrawingDocument
        Running = Me
    End Sub

    Friend Sub ClearSelection()
        If TypeOf ActiveDocument Is DrawingDocument Then CType(ActiveDocument, DrawingDocument).SelectSet.Clear()
    End Sub

    ''' <summary>The running mark is cleared first: a handler may start the command again.</summary>
    Friend Sub EndCommand()
        If RunningCommand Is Nothing Then Return
        Dim Name = RunningCommand
        RunningCommand = Nothing
        CommandManager.UserInputEvents.RaiseTerminate(Name)
    End Sub

    ''' <summary>While the symbols command runs: places Definition (default: the newest) at X, Y.</summary>
    Public Function PlaceSymbol(ByVal X As Double, ByVal Y As Double, Optional ByVal Definition As String = Nothing) As SketchedSymbol
        If RunningCommand <> "DrawingSymbolsCmd" Then Throw New InvalidOperationException("the symbols command is not running")
        Dim Drawing As DrawingDocument = ActiveDocument
        With Drawing.SketchedSymbolDefinitions
            Return Drawing.ActiveSheet.SketchedSymbols.Add(.Item(If(Definition, CObj(.Count))), New Point2d(X, Y))
        End With
    End Function

    ''' <summary>A key goes to the running interaction; with none, Esc ends the running command.</summary>
    Public Sub PressKey(ByVal KeyAscii As Integer)
        If RunningInteraction IsNot Nothing Then
            RunningInteraction.KeyboardEvents.Raise(KeyAscii)
        ElseIf KeyAscii = 27 Then
            EndCommand()
        End If
    End Sub

    ''' <summary>Action is move, pick (left click), down or up, at sheet point X, Y.</summary>
    Public Sub MouseInput(ByVal Action As String, ByVal X As Double, ByVal Y As Double)
        If RunningInteraction IsNot Nothing Then RunningInteraction.MouseEvents.Raise(Action, X, Y, ActiveView)
    End Sub

    ''' <summary>
    ''' Builds the host's own menu for the selection (13 controls for one sketched symbol, 8 for
    ''' several, otherwise Pan, Zoom All, Zoom Window and Spin) and hands it to the add-in's handlers.
    ''' </summary>
    Public Function RightClick() As CommandBar
        Dim Names = ViewMenu
        Dim Drawing = TryCast(ActiveDocument, DrawingDocument)
        If Drawing IsNot Nothing AndAlso Drawing.SelectSet.Type = SelectionTypeEnum.kDrawingSketchedSymbolSelectionSet Then
            Names = If(Drawing.SelectSet.Count = 1, OneSymbolMenu, SymbolsMenu)
        End If
        Dim Bar As New CommandBar("ContextMenu")
        For Each Name In Names
            Bar.Controls.AddButton(CommandManager.ControlDefinitions(Name))
        Next
        CommandManager.UserInputEvents.RaiseContextMenu(Bar)
        Return Bar
    End Function
End Class

Public Class CommandManager
    Public ReadOnly Property ControlDefinitions As ControlDefinitions
    Public ReadOnly Property UserInputEvents As New UserInputEvents
    Private ReadOnly App As Application

    Friend Sub New(ByVal App As Application)
        Me.App = App
        ControlDefinitions = New ControlDefinitions With {.App = App}
        ' Only these built-in definitions exist here, so looking up any other host command name in
        ' ControlDefinitions throws, while Inventor's own collection holds all of its commands.
        For Each Name In {"DrawingSymbolsCmd", "SketchInsertionPtCmd"}.Concat(Application.OneSymbolMenu)
            ControlDefinitions.Items.Add(New ControlDefinition With {.App = App, .InternalName = Name, .DisplayName = Name.Replace("Host", "")})
        Next
    End Sub

    Public Function CreateInteractionEvents() As InteractionEvents
        Return New InteractionEvents With {.App = App}
    End Function
End Class

Public Class ControlDefinitions
    Inherits ItemList(Of ControlDefinition)
    Friend App As Application

    Friend Sub New()
        MyBase.New(Function(d) d.InternalName)
    End Sub

    ''' <summary>A name already there throws.</summary>
    Public Function AddButtonDefinition(ByVal DisplayName As String, ByVal InternalName As String, ByVal Classification As CommandTypesEnum,
                                        ByVal ClientId As Object, Optional ByVal DescriptionText As String = "", Optional ByVal ToolTipText As String = "",
                                        Optional ByVal StandardIcon As Object = Nothing, Optional ByVal LargeIcon As Object = Nothing) As ButtonDefinition
        If Items.Exists(Function(d) d.InternalName = InternalName) Then Throw New ArgumentException(InternalName & " exists")
        Return Added(New ButtonDefinition With {.App = App, .InternalName = InternalName, .DisplayName = DisplayName})
    End Function
End Class

''' <summary>
''' A built-in host command: executing it ends the running one, clears the selection and raises
''' OnActivateCommand. Only DrawingSymbolsCmd stays running (until Esc); the others end at once.
''' </summary>
Public Class ControlDefinition
    Friend App As Application
    Public Property InternalName As String
    Public Property DisplayName As String
    Public Property Enabled As Boolean = True

    Public Overridable Sub Execute()
        If Not Enabled Then Return
        App.EndCommand()
        App.ClearSelection()
        App.RunningCommand = InternalName
        App.CommandManager.UserInputEvents.RaiseActivate(InternalName)
        If InternalName <> "DrawingSymbolsCmd" Then App.EndCommand()
    End Sub
End Class

''' <summary>An add-in button raises OnExecute only, and only while enabled.</summary>
Public Class ButtonDefinition
    Inherits ControlDefinition
    Public Event OnExecute(ByVal Context As NameValueMap)

    Public Overrides Sub Execute()
        If Enabled Then RaiseEvent OnExecute(New NameValueMap)
    End Sub

    Public Sub Delete()
        App.CommandManager.ControlDefinitions.Items.Remove(Me)
        For Each Bar In App.UserInterfaceManager.CommandBars
            Bar.Controls.Items.RemoveAll(Function(c) c.ControlDefinition Is Me)
        Next
    End Sub
End Class

Public Class UserInputEvents
    Public Event OnActivateCommand(ByVal CommandName As String, ByVal Context As NameValueMap)
    Public Event OnTerminateCommand(ByVal CommandName As String, ByVal Context As NameValueMap)
    Public Event OnContextMenu(ByVal SelectionDevice As SelectionDeviceEnum, ByVal AdditionalInfo As NameValueMap, ByVal CommandBar As CommandBar)

    Friend Sub RaiseActivate(ByVal Name As String)
        RaiseEvent OnActivateCommand(Name, New NameValueMap)
    End Sub

    Friend Sub RaiseTerminate(ByVal Name As String)
        RaiseEvent OnTerminateCommand(Name, New NameValueMap)
    End Sub

    Friend Sub RaiseContextMenu(ByVal Bar As CommandBar)
        RaiseEvent OnContextMenu(SelectionDeviceEnum.kGraphicsWindowSelection, New NameValueMap, Bar)
    End Sub
End Class

Public Class UserInterfaceManager
    Public ReadOnly Property CommandBars As New CommandBars
End Class

Public Class CommandBars
    Inherits ItemList(Of CommandBar)

    Friend Sub New()
        MyBase.New(Function(b) b.InternalName)
        ' This is the only command bar here, so asking CommandBars for any other name throws,
        ' while Inventor has many bars of its own.
        Items.Add(New CommandBar("DLxDrawingAnnotationPanelCmdBar"))
    End Sub
End Class

Public Class CommandBar
    Public ReadOnly Property InternalName As String
    Public ReadOnly Property Controls As New CommandBarControls

    Public Sub New(ByVal InternalName As String)
        Me.InternalName = InternalName
    End Sub
End Class

Public Class CommandBarControls
    Inherits ItemList(Of CommandBarControl)

    Friend Sub New()
        MyBase.New(Function(c) c.InternalName)
    End Sub

    ''' <summary>No Before appends; 0 puts the button first; k puts it before control k.</summary>
    Public Function AddButton(ByVal ButtonDefinition As ControlDefinition, Optional ByVal Before As Object = Nothing) As CommandBarControl
        Dim Control As New CommandBarControl With {.Parent = Me, .ControlDefinition = ButtonDefinition}
        Items.Insert(If(Before Is Nothing, Count, Math.Max(CInt(Before) - 1, 0)), Control)
        Return Control
    End Function
End Class

Public Class CommandBarControl
    Friend Parent As CommandBarControls
    Public Property ControlDefinition As ControlDefinition

    Public ReadOnly Property InternalName As String
        Get
            Return ControlDefinition.InternalName
        End Get
    End Property

    Public Sub Delete()
        Parent.Items.Remove(Me)
    End Sub
End Class

''' <summary>
''' Start makes it the application's running interaction (held by the application alone) and clears
''' the selection, as a starting command does; Stop ends that.
''' </summary>
Public Class InteractionEvents
    Friend App As Application
    Public Property SelectionActive As Boolean = True
    Public ReadOnly Property MouseEvents As New MouseEvents
    Public ReadOnly Property KeyboardEvents As New KeyboardEvents
    Public ReadOnly Property InteractionGraphics As New InteractionGraphics
    Public Property Cursor As CursorTypeEnum

    Public Sub Start()
        App.RunningInteraction = Me
        App.ClearSelection()
    End Sub

    Public Sub [Stop]()
        If App.RunningInteraction Is Me Then App.RunningInteraction = Nothing
    End Sub

    Public Sub SetCursor(ByVal CursorType As CursorTypeEnum)
        Cursor = CursorType
    End Sub
End Class

Public Class MouseEvents
    Public Property MouseMoveEnabled As Boolean
    Public Event OnMouseMove(ByVal Button As MouseButtonEnum, ByVal ShiftKeys As ShiftStateEnum, ByVal ModelPosition As Point, ByVal ViewPosition As Point2d, ByVal View As View)
    Public Event OnMouseClick(ByVal Button As MouseButtonEnum, ByVal ShiftKeys As ShiftStateEnum, ByVal ModelPosition As Point, ByVal ViewPosition As Point2d, ByVal View As View)
    Public Event OnMouseDown(ByVal Button As MouseButtonEnum, ByVal ShiftKeys As ShiftStateEnum, ByVal ModelPosition As Point, ByVal ViewPosition As Point2d, ByVal View As View)
    Public Event OnMouseUp(ByVal Button As MouseButtonEnum, ByVal ShiftKeys As ShiftStateEnum, ByVal ModelPosition As Point, ByVal ViewPosition As Point2d, ByVal View As View)

    Friend Sub Raise(ByVal Action As String, ByVal X As Double, ByVal Y As Double, ByVal View As View)
        ' Both positions come from the same sheet point here, with Z left at 0, and the button is
        ' always the left one with no shift key; in Inventor ViewPosition is given in the view's
        ' own coordinates, not the model's.
        Dim Model As New Point With {.X = X, .Y = Y}, ViewPoint As New Point2d(X, Y)
        Dim Left = MouseButtonEnum.kLeftMouseButton, NoShift = ShiftStateEnum.kNoShift
        Select Case Action
            Case "move"
                If MouseMoveEnabled Then RaiseEvent OnMouseMove(MouseButtonEnum.kNoMouseButton, NoShift, Model, ViewPoint, View)
            Case "pick"
                RaiseEvent OnMouseClick(Left, NoShift, Model, ViewPoint, View)
            Case "down"
                RaiseEvent OnMouseDown(Left, NoShift, Model, ViewPoint, View)
            Case "up"
                RaiseEvent OnMouseUp(Left, NoShift, Model, ViewPoint, View)
        End Select
    End Sub
End Class

Public Class KeyboardEvents
    Public Event OnKeyPress(ByVal KeyASCII As Integer)

    Friend Sub Raise(ByVal KeyAscii As Integer)
        RaiseEvent OnKeyPress(KeyAscii)
    End Sub
End Class

''' <summary>The preview the user sees is the running interaction's line strips.</summary>
Public Class InteractionGraphics
    Public ReadOnly Property GraphicsDataSets As New GraphicsDataSets
    Public ReadOnly Property OverlayClientGraphics As New ClientGraphics

    ''' <summary>
    ''' The body is empty, so nothing is redrawn here; in Inventor this call refreshes the overlay
    ''' graphics in the given view.
    ''' </summary>
    Public Sub UpdateOverlayGraphics(ByVal View As View)
    End Sub
End Class

Public Class GraphicsDataSet
    Friend Parent As GraphicsDataSets
    Public Property Id As Integer

    Public Sub Delete()
        Parent.Items.Remove(Me)
    End Sub
End Class

Public Class GraphicsColorSet
    Inherits GraphicsDataSet
    Public ReadOnly Property Colors As New List(Of Color)

    ''' <summary>
    ''' Index is ignored and each color is appended with full opacity; in Inventor the index gives
    ''' the color's place in the set.
    ''' </summary>
    Public Sub Add(ByVal Index As Integer, ByVal Red As Byte, ByVal Green As Byte, ByVal Blue As Byte)
        Colors.Add(New Color With {.Red = Red, .Green = Green, .Blue = Blue, .Opacity = 1})
    End Sub
End Class

''' <summary>Keeps whole x, y, z triples: a lone value draws nothing.</summary>
Public Class GraphicsCoordinateSet
    Inherits GraphicsDataSet
    Public Property Coordinates As Double() = {}

    Public Sub PutCoordinates(ByVal Coordinates() As Double)
        Me.Coordinates = Coordinates.Take((Coordinates.Length \ 3) * 3).ToArray()
    End Sub
End Class

Public Class GraphicsDataSets
    Inherits ItemList(Of GraphicsDataSet)

    Public Function CreateColorSet(ByVal DataSetId As Integer) As GraphicsColorSet
        Return Added(New GraphicsColorSet With {.Parent = Me, .Id = DataSetId})
    End Function

    Public Function CreateCoordinateSet(ByVal DataSetId As Integer) As GraphicsCoordinateSet
        Return Added(New GraphicsCoordinateSet With {.Parent = Me, .Id = DataSetId})
    End Function
End Class

Public Class ClientGraphics
    Inherits ItemList(Of GraphicsNode)

    ''' <summary>
    ''' NodeId is ignored, so the node keeps no id here; in Inventor the node is created with that
    ''' id.
    ''' </summary>
    Public Function AddNode(ByVal NodeId As Integer) As GraphicsNode
        Return Added(New GraphicsNode With {.Parent = Me})
    End Function
End Class

Public Class GraphicsNode
    Friend Parent As ClientGraphics
    Public ReadOnly Property LineStrips As New List(Of LineStripGraphics)

    Public Function AddLineStripGraphics() As LineStripGraphics
        LineStrips.Add(New LineStripGraphics)
        Return LineStrips.Last()
    End Function

    Public Sub Delete()
        Parent.Items.Remove(Me)
    End Sub
End Class

Public Class LineStripGraphics
    Public Property CoordinateSet As GraphicsCoordinateSet
    Public Property ColorSet As GraphicsColorSet
End Class

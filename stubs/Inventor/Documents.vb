' Stand-in for Inventor's documents (Inventor can't run here): a drawing with one sheet, its
' sketched symbols, selection, notes, styles and browser tree.

Public Class Document
    Public ReadOnly Property DocumentType As DocumentTypeEnum
    Public ReadOnly Property BrowserPanes As BrowserPanes
    Public ReadOnly Property StylesManager As New DrawingStylesManager

    Public Sub New(ByVal DocumentType As DocumentTypeEnum)
        Me.DocumentType = DocumentType
        BrowserPanes = New BrowserPanes(Me)
    End Sub

    ''' <summary>Nothing to recompute here.</summary>
    Public Sub Update()
    End Sub
End Class

Public Class DrawingDocument
    Inherits Document

    Public ReadOnly Property ActiveSheet As New Sheet
    Public ReadOnly Property SketchedSymbolDefinitions As New SketchedSymbolDefinitions
    Public ReadOnly Property SelectSet As New SelectSet

    Public Sub New()
        MyBase.New(DocumentTypeEnum.kDrawingDocumentObject)
    End Sub
End Class

Public Class Sheet
    Public ReadOnly Property SketchedSymbols As New SketchedSymbols
    Public ReadOnly Property DrawingNotes As New DrawingNotes
End Class

Public Class DrawingNotes
    Public ReadOnly Property GeneralNotes As New GeneralNotes
End Class

Public Class GeneralNotes
    Inherits ItemList(Of GeneralNote)

    ''' <summary>The note is as wide as its text, measured at the StyleOverride's FontSize.</summary>
    Public Function AddFitted(ByVal Position As Point2d, ByVal FormattedText As String) As GeneralNote
        ' Position is ignored, so the note has no place on the sheet here; Inventor's AddFitted
        ' places the note at that point.
        Return Added(New GeneralNote With {.Parent = Me, .Width = TextMeasure.Width(FormattedText, Nothing)})
    End Function
End Class

Public Class GeneralNote
    Friend Parent As GeneralNotes
    Public Property Width As Double
    Public Property WidthScale As Double = 1

    Public Sub Delete()
        Parent.Items.Remove(Me)
    End Sub
End Class

Public Class SketchedSymbolDefinitions
    Inherits ItemList(Of SketchedSymbolDefinition)

    Friend Sub New()
        MyBase.New(Function(d) d.Name)
    End Sub

    Public Function Add(ByVal Name As String) As SketchedSymbolDefinition
        If Items.Exists(Function(d) d.Name = Name) Then Throw New ArgumentException(Name & " exists")
        Return Added(New SketchedSymbolDefinition(Name))
    End Function
End Class

Public Class SketchedSymbolDefinition
    Public ReadOnly Property Name As String
    Public ReadOnly Property Sketch As New DrawingSketch
    ''' <summary>What the browser shows for this definition's node.</summary>
    Friend Visible As Boolean = True

    Friend Sub New(ByVal Name As String)
        Me.Name = Name
    End Sub

    Public Sub Edit(ByRef DrawingSketch As DrawingSketch)
        DrawingSketch = Sketch
    End Sub

    ''' <summary>
    ''' The body is empty because changes made through the sketch that Edit hands out are already in
    ''' the definition; Inventor's ExitEdit ends the edit session.
    ''' </summary>
    Public Sub ExitEdit()
    End Sub
End Class

Public Class SketchedSymbols
    Inherits ItemList(Of SketchedSymbol)

    ''' <summary>Inventor's own Add also takes rotation, scale and prompt strings; none is needed.</summary>
    Public Function Add(ByVal SketchedSymbolDefinition As SketchedSymbolDefinition, ByVal Position As Point2d) As SketchedSymbol
        Return Added(New SketchedSymbol With {.Parent = Me, .Definition = SketchedSymbolDefinition, .Position = Position})
    End Function
End Class

Public Class SketchedSymbol
    Friend Parent As SketchedSymbols
    Public Property Definition As SketchedSymbolDefinition
    Public Property Position As Point2d
    Public Property Rotation As Double
    Public Property Scale As Double = 1

    Public Sub Delete()
        Parent.Items.Remove(Me)
    End Sub
End Class

Public Class SelectSet
    Inherits ItemList(Of Object)

    Public Sub [Select](ByVal Entity As Object)
        Items.Add(Entity)
    End Sub

    Public Sub Clear()
        Items.Clear()
    End Sub

    Public ReadOnly Property Type As SelectionTypeEnum
        Get
            If Count > 0 AndAlso Items.TrueForAll(Function(x) TypeOf x Is SketchedSymbol) Then
                Return SelectionTypeEnum.kDrawingSketchedSymbolSelectionSet
            End If
            Return SelectionTypeEnum.kOtherSelectionSet
        End Get
    End Property
End Class

Public Class DrawingStylesManager
    Public ReadOnly Property ActiveStandardStyle As New DrawingStandardStyle
End Class

Public Class DrawingStandardStyle
    Public ReadOnly Property ActiveObjectDefaults As New ObjectDefaultsStyle
End Class

Public Class ObjectDefaultsStyle
    Public ReadOnly Property SketchTextStyle As New TextStyle
End Class

Public Class TextStyle
    Public Property Font As String = "Arial"
    Public Property Bold As Boolean
    Public Property Italic As Boolean
End Class

Public Class BrowserPanes
    Inherits ItemList(Of BrowserPaneObject)

    Friend Sub New(ByVal Document As Document)
        MyBase.New(Function(p) p.Name)
        Items.Add(New BrowserPaneObject With {.Name = "DlHierarchy", .Document = Document})
    End Sub
End Class

''' <summary>
''' The tree is built from the document each time: the top node's first child is "Drawing
''' Resources", whose fourth child is "Sketched Symbols", with a node per symbol definition.
''' </summary>
Public Class BrowserPaneObject
    Friend Name As String
    Friend Document As Document

    Public ReadOnly Property TopNode As BrowserNode
        Get
            ' A new tree is built on each call, so Visible set on a node with no symbol definition
            ' is lost at the next TopNode; Inventor's browser nodes keep their state.
            Dim Top As New BrowserNode("Drawing")
            Dim Resources = Top.Add(New BrowserNode("Drawing Resources"))
            Top.Add(New BrowserNode("Sheet:1"))
            Resources.Add(New BrowserNode("Sheet Formats"))
            Resources.Add(New BrowserNode("Borders"))
            Resources.Add(New BrowserNode("Title Blocks"))
            Dim Symbols = Resources.Add(New BrowserNode("Sketched Symbols"))
            If TypeOf Document Is DrawingDocument Then
                For Each Definition In CType(Document, DrawingDocument).SketchedSymbolDefinitions
                    Symbols.Add(New BrowserNode(Definition.Name) With {.Definition = Definition})
                Next
            End If
            Return Top
        End Get
    End Property
End Class

Public Class BrowserNodesEnumerator
    Inherits ItemList(Of BrowserNode)

    Friend Sub New()
        MyBase.New(Function(n) n.BrowserNodeDefinition.Label)
    End Sub
End Class

Public Class BrowserNodeDefinition
    Public Property Label As String
End Class

Public Class BrowserNode
    Public ReadOnly Property BrowserNodes As New BrowserNodesEnumerator
    Public ReadOnly Property BrowserNodeDefinition As New BrowserNodeDefinition
    Friend Definition As SketchedSymbolDefinition
    Private Shown As Boolean = True

    Friend Sub New(ByVal Label As String)
        BrowserNodeDefinition.Label = Label
    End Sub

    Friend Function Add(ByVal Node As BrowserNode) As BrowserNode
        Return BrowserNodes.Added(Node)
    End Function

    ''' <summary>A definition's node keeps its visibility on the definition.</summary>
    Public Property Visible As Boolean
        Get
            Return If(Definition Is Nothing, Shown, Definition.Visible)
        End Get
        Set(ByVal Value As Boolean)
            If Definition Is Nothing Then Shown = Value Else Definition.Visible = Value
        End Set
    End Property
End Class

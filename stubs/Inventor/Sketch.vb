' Stand-in for Inventor's drawing sketch (Inventor can't run here): points, lines, circles, arcs,
' text boxes, attributes, fill regions and recorded (not solved) constraints.

Imports System.Text.RegularExpressions

Public Class DrawingSketch
    Public ReadOnly Property SketchPoints As New SketchPoints(Me)
    Public ReadOnly Property SketchLines As New SketchLines(Me)
    Public ReadOnly Property SketchCircles As New SketchCircles(Me)
    Public ReadOnly Property SketchArcs As New SketchArcs(Me)
    Public ReadOnly Property TextBoxes As New TextBoxes(Me)
    Public ReadOnly Property AttributeSets As New AttributeSets
    Public ReadOnly Property GeometricConstraints As New GeometricConstraints
    Public ReadOnly Property Profiles As New Profiles
    Public ReadOnly Property SketchFillRegions As New SketchFillRegions

    ''' <summary>A SketchPoint is used as it is; a Point2d becomes a new sketch point.</summary>
    Friend Function PointOf(ByVal Point As Object) As SketchPoint
        If TypeOf Point Is SketchPoint Then Return Point
        Return SketchPoints.Added(New SketchPoint With {.Sketch = Me, .X = Point.X, .Y = Point.Y})
    End Function

    Friend Function Entities() As IEnumerable(Of SketchEntity)
        Return SketchLines.Items.Cast(Of SketchEntity).Concat(SketchCircles.Items).Concat(SketchArcs.Items)
    End Function

    ''' <summary>
    ''' Removes the entity, every fill region and constraint that holds it, and the sketch points it
    ''' created that nothing left uses (a point added with SketchPoints.Add stays).
    ''' </summary>
    Friend Sub Remove(ByVal Entity As SketchEntity)
        SketchLines.Items.Remove(TryCast(Entity, SketchLine))
        SketchCircles.Items.Remove(TryCast(Entity, SketchCircle))
        SketchArcs.Items.Remove(TryCast(Entity, SketchArc))
        SketchFillRegions.Items.RemoveAll(Function(r) r.Profile.Entities.Items.Contains(Entity))
        GeometricConstraints.Remove(Entity)
        For Each Point In Entity.Points()
            If Not Point.Added AndAlso Not Entities().Any(Function(x) x.Points().Contains(Point)) Then
                SketchPoints.Items.Remove(Point)
            End If
        Next
    End Sub

    ''' <summary>Turns every distinct sketch point of the entities once, counter-clockwise.</summary>
    Public Sub RotateSketchObjects(ByVal Objects As ObjectCollection, ByVal CenterPoint As Point2d, ByVal Angle As Double)
        Dim Points As New List(Of SketchPoint)
        For Each Entity As SketchEntity In Objects
            Points.AddRange(Entity.Points().Except(Points))
        Next
        For Each Point In Points
            Dim dX = Point.X - CenterPoint.X, dY = Point.Y - CenterPoint.Y
            Point.X = CenterPoint.X + dX * Math.Cos(Angle) - dY * Math.Sin(Angle)
            Point.Y = CenterPoint.Y + dX * Math.Sin(Angle) + dY * Math.Cos(Angle)
        Next
    End Sub
End Class

Public Class SketchPoint
    Friend Sketch As DrawingSketch
    Friend X, Y As Double
    ''' <summary>Added with SketchPoints.Add, not created by an entity.</summary>
    Friend Added As Boolean

    Public ReadOnly Property Geometry As Point2d
        Get
            Return New Point2d(X, Y)
        End Get
    End Property

    Public Sub MoveTo(ByVal Point As Point2d)
        X = Point.X
        Y = Point.Y
    End Sub

    Public Sub Delete()
        Sketch.SketchPoints.Items.Remove(Me)
    End Sub
End Class

Public Class SketchPoints
    Inherits ItemList(Of SketchPoint)
    Private ReadOnly Sketch As DrawingSketch

    Friend Sub New(ByVal Sketch As DrawingSketch)
        Me.Sketch = Sketch
    End Sub

    ''' <summary>
    ''' HoleCenter is ignored, so no point is ever marked as a hole center here, as Inventor's Add
    ''' does when it is True.
    ''' </summary>
    Public Function Add(ByVal Point As Point2d, Optional ByVal HoleCenter As Boolean = False) As SketchPoint
        Dim NewPoint = Sketch.PointOf(Point)
        NewPoint.Added = True
        Return NewPoint
    End Function
End Class

Public MustInherit Class SketchEntity
    Friend Sketch As DrawingSketch
    Public ReadOnly Property AttributeSets As New AttributeSets
    Public Property LineType As LineTypeEnum
    Public Property LineWeight As Double

    Friend MustOverride Function Points() As SketchPoint()

    Public Sub Delete()
        Sketch.Remove(Me)
    End Sub
End Class

Public Class SketchLine
    Inherits SketchEntity
    Public Property StartSketchPoint As SketchPoint
    Public Property EndSketchPoint As SketchPoint

    Friend Overrides Function Points() As SketchPoint()
        Return {StartSketchPoint, EndSketchPoint}
    End Function

    Public ReadOnly Property RangeBox As Box2d
        Get
            Return New Box2d With {
                .MinPoint = New Point2d(Math.Min(StartSketchPoint.X, EndSketchPoint.X), Math.Min(StartSketchPoint.Y, EndSketchPoint.Y)),
                .MaxPoint = New Point2d(Math.Max(StartSketchPoint.X, EndSketchPoint.X), Math.Max(StartSketchPoint.Y, EndSketchPoint.Y))}
        End Get
    End Property
End Class

Public Class SketchCircle
    Inherits SketchEntity
    Public Property CenterSketchPoint As SketchPoint
    Public Property Radius As Double
    Public Property OverrideColor As Color

    Friend Overrides Function Points() As SketchPoint()
        Return {CenterSketchPoint}
    End Function
End Class

Public Class SketchArc
    Inherits SketchEntity
    Public Property CenterSketchPoint As SketchPoint
    Public Property Radius As Double
    Public Property StartAngle As Double
    Public Property SweepAngle As Double

    Friend Overrides Function Points() As SketchPoint()
        Return {CenterSketchPoint}
    End Function
End Class

Public Class SketchLines
    Inherits ItemList(Of SketchLine)
    Private ReadOnly Sketch As DrawingSketch

    Friend Sub New(ByVal Sketch As DrawingSketch)
        Me.Sketch = Sketch
    End Sub

    ''' <summary>Each end is a SketchPoint (shared) or a Point2d (a new sketch point).</summary>
    Public Function AddByTwoPoints(ByVal StartPoint As Object, ByVal EndPoint As Object) As SketchLine
        Return Added(New SketchLine With {.Sketch = Sketch, .StartSketchPoint = Sketch.PointOf(StartPoint), .EndSketchPoint = Sketch.PointOf(EndPoint)})
    End Function
End Class

Public Class SketchCircles
    Inherits ItemList(Of SketchCircle)
    Private ReadOnly Sketch As DrawingSketch

    Friend Sub New(ByVal Sketch As DrawingSketch)
        Me.Sketch = Sketch
    End Sub

    Public Function AddByCenterRadius(ByVal CenterPoint As Object, ByVal Radius As Double) As SketchCircle
        Return Added(New SketchCircle With {.Sketch = Sketch, .CenterSketchPoint = Sketch.PointOf(CenterPoint), .Radius = Radius})
    End Function
End Class

Public Class SketchArcs
    Inherits ItemList(Of SketchArc)
    Private ReadOnly Sketch As DrawingSketch

    Friend Sub New(ByVal Sketch As DrawingSketch)
        Me.Sketch = Sketch
    End Sub

    Public Function AddByCenterStartSweepAngle(ByVal CenterPoint As Object, ByVal Radius As Double, ByVal StartAngle As Double, ByVal SweepAngle As Double) As SketchArc
        Return Added(New SketchArc With {.Sketch = Sketch, .CenterSketchPoint = Sketch.PointOf(CenterPoint), .Radius = Radius, .StartAngle = StartAngle, .SweepAngle = SweepAngle})
    End Function
End Class

''' <summary>Measures text at the FontSize of its StyleOverride, written in the current culture.</summary>
Friend Module TextMeasure
    Friend Function Width(ByVal FormattedText As String, ByRef Height As Double, Optional ByRef Text As String = Nothing) As Double
        Dim Parts = Regex.Match(FormattedText, "FontSize='([^']*)'[^>]*>(.*)</StyleOverride>", RegexOptions.Singleline)
        Height = Double.Parse(Parts.Groups(1).Value)
        Text = Parts.Groups(2).Value
        Using Canvas As New Bitmap(1, 1), Graphic = Graphics.FromImage(Canvas), Font As New Font(FontFamily.GenericSansSerif, 100, GraphicsUnit.Pixel)
            Return Graphic.MeasureString(Text, Font, PointF.Empty, StringFormat.GenericTypographic).Width / 100 * Height
        End Using
    End Function
End Module

Public Class TextBoxes
    Inherits ItemList(Of TextBox)
    Private ReadOnly Sketch As DrawingSketch

    Friend Sub New(ByVal Sketch As DrawingSketch)
        Me.Sketch = Sketch
    End Sub

    ''' <summary>
    ''' The boundary is four sketch lines sharing their corners: 1 upper-left to lower-left, 2
    ''' lower-left to lower-right, 3 lower-right to upper-right, 4 upper-right to upper-left.
    ''' </summary>
    Public Function AddFitted(ByVal Position As Point2d, ByVal FormattedText As String) As TextBox
        Dim Box As New TextBox With {.Sketch = Sketch, .Position = Position}
        Box.Width = TextMeasure.Width(FormattedText, Box.Height, Box.Text)
        Dim Lines = Sketch.SketchLines
        Lines.AddByTwoPoints(Position, Position)
        Lines.AddByTwoPoints(Lines(Lines.Count).EndSketchPoint, Position)
        Lines.AddByTwoPoints(Lines(Lines.Count).EndSketchPoint, Position)
        Lines.AddByTwoPoints(Lines(Lines.Count).EndSketchPoint, Lines(Lines.Count - 2).StartSketchPoint)
        Box.BoundaryGeometry.Items.AddRange(Lines.Items.Skip(Lines.Count - 4))
        Box.Place()
        Return Added(Box)
    End Function
End Class

''' <summary>
''' The insertion point is the left or right edge as justified, and the top, middle or bottom;
''' setting a justification re-places the corners.
''' </summary>
Public Class TextBox
    Friend Sketch As DrawingSketch
    Friend Position As Point2d
    Friend Width, Height As Double
    Public Property Text As String
    Public Property ShowBoundaries As Boolean
    Public ReadOnly Property BoundaryGeometry As New ItemList(Of SketchLine)
    Private Horizontal As HorizontalTextAlignmentEnum = HorizontalTextAlignmentEnum.kAlignTextLeft
    Private Vertical As VerticalTextAlignmentEnum = VerticalTextAlignmentEnum.kAlignTextUpper

    Public Property HorizontalJustification As HorizontalTextAlignmentEnum
        Get
            Return Horizontal
        End Get
        Set(ByVal Value As HorizontalTextAlignmentEnum)
            Horizontal = Value
            Place()
        End Set
    End Property

    Public Property VerticalJustification As VerticalTextAlignmentEnum
        Get
            Return Vertical
        End Get
        Set(ByVal Value As VerticalTextAlignmentEnum)
            Vertical = Value
            Place()
        End Set
    End Property

    Friend Sub Place()
        Dim Left = If(Horizontal = HorizontalTextAlignmentEnum.kAlignTextRight, Position.X - Width, Position.X)
        Dim Top = Position.Y + Height * Vertical / 2
        BoundaryGeometry(1).StartSketchPoint.MoveTo(New Point2d(Left, Top))
        BoundaryGeometry(2).StartSketchPoint.MoveTo(New Point2d(Left, Top - Height))
        BoundaryGeometry(3).StartSketchPoint.MoveTo(New Point2d(Left + Width, Top - Height))
        BoundaryGeometry(4).StartSketchPoint.MoveTo(New Point2d(Left + Width, Top))
    End Sub

    Public Sub Delete()
        Sketch.TextBoxes.Items.Remove(Me)
        For Each Line In BoundaryGeometry
            Line.Delete()
        Next
    End Sub
End Class

Public Class AttributeSets
    Inherits ItemList(Of AttributeSet)

    Friend Sub New()
        MyBase.New(Function(s) s.Name)
    End Sub

    Public Function Add(ByVal AttributeSetName As String) As AttributeSet
        Return Added(New AttributeSet With {.Name = AttributeSetName, .Parent = Me})
    End Function

    Public Function NameIsUsed(ByVal AttributeSetName As String) As Boolean
        Return Items.Exists(Function(s) s.Name = AttributeSetName)
    End Function
End Class

Public Class AttributeSet
    Inherits ItemList(Of Attribute)
    Friend Parent As AttributeSets
    Public Property Name As String

    Friend Sub New()
        MyBase.New(Function(a) a.Name)
    End Sub

    Public Function Add(ByVal AttributeName As String, ByVal ValueType As ValueTypeEnum, ByVal Value As Object) As Attribute
        ' ValueType is ignored and Value is stored as given, unchecked; Inventor gives the
        ' attribute that value type.
        Return Added(New Attribute With {.Name = AttributeName, .Value = Value})
    End Function

    Public Sub Delete()
        Parent.Items.Remove(Me)
    End Sub
End Class

Public Class Attribute
    Public Property Name As String
    Public Property Value As Object
End Class

''' <summary>Recorded by kind with the entities they hold, not solved.</summary>
Public Class GeometricConstraints
    Inherits ItemList(Of String)
    Private ReadOnly Held As New List(Of Object())

    Private Sub Add(ByVal Kind As String, ByVal ParamArray Entities() As Object)
        Items.Add(Kind)
        Held.Add(Entities)
    End Sub

    ''' <summary>A constraint goes with any entity it holds.</summary>
    Friend Sub Remove(ByVal Entity As Object)
        For k = Items.Count - 1 To 0 Step -1
            If Held(k).Contains(Entity) Then
                Items.RemoveAt(k)
                Held.RemoveAt(k)
            End If
        Next
    End Sub

    Public Sub AddCoincident(ByVal EntityOne As Object, ByVal EntityTwo As Object)
        Add("Coincident", EntityOne, EntityTwo)
    End Sub

    Public Sub AddGround(ByVal Entity As Object)
        Add("Ground", Entity)
    End Sub

    Public Sub AddParallel(ByVal EntityOne As Object, ByVal EntityTwo As Object)
        Add("Parallel", EntityOne, EntityTwo)
    End Sub
End Class

Public Class Profile
    Public ReadOnly Property Entities As New ObjectCollection
End Class

Public Class Profiles
    Inherits ItemList(Of Profile)

    ''' <summary>
    ''' Combine is ignored and Entities must be given here, since Nothing makes the next line throw;
    ''' Inventor builds the profile from the sketch's closed loops when Entities is left out.
    ''' </summary>
    Public Function AddForSolid(Optional ByVal Combine As Boolean = True, Optional ByVal Entities As ObjectCollection = Nothing) As Profile
        Dim NewProfile As New Profile
        NewProfile.Entities.Items.AddRange(Entities.Items)
        Return Added(NewProfile)
    End Function
End Class

Public Class SketchFillRegion
    Public Property Profile As Profile
End Class

Public Class SketchFillRegions
    Inherits ItemList(Of SketchFillRegion)

    Public Function Add(ByVal Profile As Profile) As SketchFillRegion
        Return Added(New SketchFillRegion With {.Profile = Profile})
    End Function
End Class

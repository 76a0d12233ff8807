' Stand-in for Inventor's API (Inventor can't run here): collections, transient geometry, the
' running instance and the add-in contract.

''' <summary>
''' Base of the stand-in's collections: 1-based, Item by number or by name (throwing when there is
''' no such item), For Each over a snapshot so that deleting inside the loop is safe.
''' </summary>
Public Class ItemList(Of T)
    Implements IEnumerable(Of T)
    Friend ReadOnly Items As New List(Of T)
    Private ReadOnly KeyOf As Func(Of T, String)

    Friend Sub New(Optional ByVal KeyOf As Func(Of T, String) = Nothing)
        Me.KeyOf = KeyOf
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Object) As T
        Get
            If TypeOf Index Is String Then
                For Each x In Items
                    If KeyOf IsNot Nothing AndAlso KeyOf(x) = CStr(Index) Then Return x
                Next
            ElseIf CInt(Index) >= 1 And CInt(Index) <= Items.Count Then
                Return Items(CInt(Index) - 1)
            End If
            Throw New ArgumentException("No item " & CStr(Index))
        End Get
    End Property

    Friend Function Added(ByVal Item As T) As T
        Items.Add(Item)
        Return Item
    End Function

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return New List(Of T)(Items).GetEnumerator()
    End Function

    Private Function GetObjectEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class

Public Class ObjectCollection
    Inherits ItemList(Of Object)

    Public Sub Add(ByVal Item As Object)
        Items.Add(Item)
    End Sub
End Class

Public Class Point2d
    Public Property X As Double
    Public Property Y As Double

    Public Sub New(ByVal X As Double, ByVal Y As Double)
        Me.X = X
        Me.Y = Y
    End Sub
End Class

Public Class Point
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double
End Class

Public Class Box2d
    Public Property MinPoint As Point2d
    Public Property MaxPoint As Point2d
End Class

Public Class Color
    Public Red, Green, Blue As Byte
    Public Opacity As Double
End Class

Public Class TransientGeometry
    Public Function CreatePoint2d(Optional ByVal XCoord As Double = 0, Optional ByVal YCoord As Double = 0) As Point2d
        Return New Point2d(XCoord, YCoord)
    End Function
End Class

Public Class TransientObjects
    Public Function CreateObjectCollection() As ObjectCollection
        Return New ObjectCollection
    End Function

    Public Function CreateColor(ByVal Red As Byte, ByVal Green As Byte, ByVal Blue As Byte, Optional ByVal Opacity As Double = 1) As Color
        Return New Color With {.Red = Red, .Green = Green, .Blue = Blue, .Opacity = Opacity}
    End Function
End Class

Public Class NameValueMap
End Class

Public Class View
End Class

Public Interface ApplicationAddInServer
    Sub Activate(ByVal AddInSiteObject As ApplicationAddInSite, ByVal FirstTime As Boolean)
    Sub Deactivate()
    ReadOnly Property Automation As Object
    Sub ExecuteCommand(ByVal CommandID As Integer)
End Interface

Public Class ApplicationAddInSite
    Public ReadOnly Property Application As Application

    Public Sub New(ByVal Application As Application)
        Me.Application = Application
    End Sub
End Class

''' <summary>
''' VB's own GetObject asks Windows for a running program and fails here with error 429. The add-in's
''' files import Inventor, so they call this one: it returns the running stand-in Application.
''' </summary>
Public Module RunningObjects
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If [Class] = "Inventor.Application" AndAlso Application.Running IsNot Nothing Then Return Application.Running
        Err.Raise(429, , "Cannot create ActiveX component.")
        Return Nothing
    End Function
End Module

Public Class TransactionManager
    Public Property CurrentTransaction As Transaction

    Public Function StartTransaction(ByVal Document As Document, ByVal DisplayName As String) As Transaction
        CurrentTransaction = New Transaction(Me, CType(Document, DrawingDocument), DisplayName)
        Return CurrentTransaction
    End Function
End Class

''' <summary>
''' Abort puts the drawing's symbol definitions and placed symbols back as they were when the
''' transaction started, and nothing deeper.
''' </summary>
Public Class Transaction
    Public ReadOnly Property DisplayName As String
    Private ReadOnly Manager As TransactionManager
    Private ReadOnly Drawing As DrawingDocument
    Private ReadOnly Definitions As List(Of SketchedSymbolDefinition)
    Private ReadOnly Symbols As List(Of SketchedSymbol)

    Friend Sub New(ByVal Manager As TransactionManager, ByVal Drawing As DrawingDocument, ByVal DisplayName As String)
        Me.Manager = Manager
        Me.Drawing = Drawing
        Me.DisplayName = DisplayName
        Definitions = New List(Of SketchedSymbolDefinition)(Drawing.SketchedSymbolDefinitions.Items)
        Symbols = New List(Of SketchedSymbol)(Drawing.ActiveSheet.SketchedSymbols.Items)
    End Sub

    Public Sub [End]()
        Manager.CurrentTransaction = Nothing
    End Sub

    Public Sub Abort()
        Drawing.SketchedSymbolDefinitions.Items.Clear()
        Drawing.SketchedSymbolDefinitions.Items.AddRange(Definitions)
        Drawing.ActiveSheet.SketchedSymbols.Items.Clear()
        Drawing.ActiveSheet.SketchedSymbols.Items.AddRange(Symbols)
        Manager.CurrentTransaction = Nothing
    End Sub
End Class

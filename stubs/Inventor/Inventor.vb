' Stand-in for the host CAD system's API (Autodesk Inventor's interop assembly), which can't be
' had here. It is plain in-memory state with only the members the add-in calls, plus the few
' calls the host itself makes, marked "Host side": opening a drawing, adding a view to it,
' clicking the sheet and starting a later session. A button definition is executed through its
' own Execute. It draws nothing.
Imports System.Collections.Generic
Imports System.Drawing

Public Enum DocumentTypeEnum
    kPartDocumentObject = 12290
    kDrawingDocumentObject = 12292
End Enum

Public Enum InterfaceStyleEnum
    kClassicInterface
    kRibbonInterface
End Enum

Public Enum CommandTypesEnum
    kShapeEditCmdType
End Enum

Public Enum ButtonDisplayEnum
    kNoTextWithIcon
End Enum

Public Enum MouseButtonEnum
    kLeftMouseButton
End Enum

Public Enum ShiftStateEnum
    kNoShiftState
End Enum

''' <summary>The host's collections count from 1; named items are looked up by InternalName or Name.</summary>
Public Class ItemList(Of T)
    Implements IEnumerable(Of T)

    Protected ReadOnly Items As New List(Of T)
    Private ReadOnly nameOfItem As Func(Of T, String)

    Protected Sub New(Optional ByVal nameOfItem As Func(Of T, String) = Nothing)
        Me.nameOfItem = nameOfItem
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As T
        Get
            Return Items(Index - 1)
        End Get
    End Property

    ''' <summary>Throws ArgumentException when no item has that name.</summary>
    Default Public ReadOnly Property Item(ByVal Name As String) As T
        Get
            For Each entry As T In Items
                If nameOfItem(entry) = Name Then Return entry
            Next
            Throw New ArgumentException("No item named " & Name)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    Protected Function Added(ByVal entry As T) As T
        Items.Add(entry)
        Return entry
    End Function

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return Items.GetEnumerator()
    End Function

    Private Function GetObjectEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.GetEnumerator()
    End Function
End Class

Public Interface ApplicationAddInServer
    Sub Activate(ByVal AddInSiteObject As ApplicationAddInSite, ByVal FirstTime As Boolean)
    Sub Deactivate()
    Sub ExecuteCommand(ByVal CommandID As Integer)
    ReadOnly Property Automation As Object
End Interface

Public Class ApplicationAddInSite
    Public Property Application As Application
End Class

Public Class Application
    Public Property Visible As Boolean
    Public ReadOnly Property Documents As New Documents
    Public ReadOnly Property TransientGeometry As New TransientGeometry
    Public ReadOnly Property UserInterfaceManager As New UserInterfaceManager
    Public ReadOnly Property CommandManager As New CommandManager

    Public ReadOnly Property ActiveDocument As Document
        Get
            Return Documents.Active
        End Get
    End Property

    ''' <summary>
    ''' Host side: a later session. The ribbon stays as it was saved, while the button definitions
    ''' are gone until the add-ins make them again.
    ''' </summary>
    Public Sub Restart()
        CommandManager.ControlDefinitions.Clear()
    End Sub
End Class

Public Class Documents
    Inherits ItemList(Of Document)

    Friend Active As Document

    ''' <summary>Host side: opens the document and makes it the active one.</summary>
    Public Function Open(ByVal Document As Document) As Document
        Active = Added(Document)
        Return Document
    End Function
End Class

Public Class TransientGeometry
    Public Function CreatePoint2d(ByVal XCoord As Double, ByVal YCoord As Double) As Point2d
        Return New Point2d With {.X = XCoord, .Y = YCoord}
    End Function
End Class

Public Class Point2d
    Public Property X As Double
    Public Property Y As Double
End Class

Public Class Point
    Public Property X As Double
    Public Property Y As Double
End Class

Public Class View
End Class

Public Class NameValueMap
End Class

Public Class UserInterfaceManager
    Public Property InterfaceStyle As InterfaceStyleEnum = InterfaceStyleEnum.kRibbonInterface
    Public ReadOnly Property Ribbons As New Ribbons
End Class

Public Class Ribbons
    Inherits ItemList(Of Ribbon)

    Public Sub New()
        MyBase.New(Function(item) item.InternalName)
        ' Only the Drawing ribbon exists here, with one tab, id_TabTools, and no panels, whereas
        ' Inventor has several ribbons with many tabs and panels of its own.
        Added(New Ribbon With {.InternalName = "Drawing"}).RibbonTabs.Add("id_TabTools")
    End Sub
End Class

Public Class Ribbon
    Public Property InternalName As String
    Public ReadOnly Property RibbonTabs As New RibbonTabs
End Class

Public Class RibbonTabs
    Inherits ItemList(Of RibbonTab)

    Public Sub New()
        MyBase.New(Function(item) item.InternalName)
    End Sub

    Friend Sub Add(ByVal internalName As String)
        Added(New RibbonTab With {.InternalName = internalName})
    End Sub
End Class

Public Class RibbonTab
    Public Property InternalName As String
    Public ReadOnly Property RibbonPanels As New RibbonPanels
End Class

Public Class RibbonPanels
    Inherits ItemList(Of RibbonPanel)

    ''' <summary>The stand-in appends the panel; it does not place it by the target.</summary>
    Public Function Add(ByVal DisplayName As String, ByVal InternalName As String, ByVal ClientId As String, ByVal TargetPanelInternalName As String, ByVal InsertBeforeTargetPanel As Boolean) As RibbonPanel
        ' InternalName and ClientId are dropped, and this list has no name lookup, so unlike
        ' Inventor a panel here can't be found by its internal name.
        Return Added(New RibbonPanel With {.DisplayName = DisplayName})
    End Function
End Class

Public Class RibbonPanel
    Public Property DisplayName As String
    Public ReadOnly Property CommandControls As New CommandControls
End Class

Public Class CommandControls
    Inherits ItemList(Of CommandControl)

    Public Function AddButton(ByVal ButtonDefinition As ButtonDefinition, ByVal UseLargeIcon As Boolean, ByVal ShowText As Boolean, ByVal TargetControlInternalName As String, ByVal InsertBeforeTargetControl As Boolean) As CommandControl
        ' UseLargeIcon, ShowText and the target are ignored and the control is appended at the
        ' end, whereas Inventor shows the button as asked and places it by the target control.
        Return Added(New CommandControl With {.Definitions = ButtonDefinition.Definitions, .InternalName = ButtonDefinition.InternalName})
    End Function
End Class

''' <summary>A control is saved with its definition's internal name, and finds the definition by it.</summary>
Public Class CommandControl
    Friend Definitions As ControlDefinitions
    Friend InternalName As String

    Public ReadOnly Property ControlDefinition As ButtonDefinition
        Get
            Return Definitions.Item(InternalName)
        End Get
    End Property
End Class

Public Class CommandManager
    Public ReadOnly Property ControlDefinitions As New ControlDefinitions
    Friend Interaction As InteractionEvents

    Public Function CreateInteractionEvents() As InteractionEvents
        Return New InteractionEvents(Me)
    End Function

    ''' <summary>Host side: the user clicks the sheet at X, Y while an interaction runs.</summary>
    Public Sub ClickSheet(ByVal X As Double, ByVal Y As Double)
        If Interaction IsNot Nothing Then
            Interaction.MouseEvents.Click(New Point With {.X = X, .Y = Y})
        End If
    End Sub
End Class

Public Class ControlDefinitions
    Inherits ItemList(Of ButtonDefinition)

    Public Sub New()
        MyBase.New(Function(item) item.InternalName)
    End Sub

    Friend Sub Clear()
        Items.Clear()
    End Sub

    Public Function AddButtonDefinition(ByVal DisplayName As String, ByVal InternalName As String, ByVal Classification As CommandTypesEnum, ByVal ClientId As String, ByVal DescriptionText As String, ByVal ToolTipText As String, ByVal StandardIcon As Object, ByVal LargeIcon As Object, ByVal ButtonDisplay As ButtonDisplayEnum) As ButtonDefinition
        ' The classification, ClientId, texts, icons and display style are not kept here; only the
        ' two names and the owning list are.
        Return Added(New ButtonDefinition With {.DisplayName = DisplayName, .InternalName = InternalName, .Definitions = Me})
    End Function
End Class

Public Class ButtonDefinition
    Public Property DisplayName As String
    Public Property InternalName As String
    Friend Definitions As ControlDefinitions

    Public Event OnExecute(ByVal Context As NameValueMap)

    Public Sub Execute()
        RaiseEvent OnExecute(New NameValueMap)
    End Sub
End Class

Public Class InteractionEvents
    Private ReadOnly manager As CommandManager
    Public ReadOnly Property MouseEvents As New MouseEvents

    Friend Sub New(ByVal manager As CommandManager)
        Me.manager = manager
    End Sub

    Public Sub Start()
        manager.Interaction = Me
    End Sub

    Public Sub [Stop]()
        If manager.Interaction Is Me Then manager.Interaction = Nothing
    End Sub
End Class

Public Class MouseEvents
    Public Event OnMouseClick(ByVal Button As MouseButtonEnum, ByVal ShiftKeys As ShiftStateEnum, ByVal ModelPosition As Point, ByVal ViewPosition As Point2d, ByVal View As View)

    Friend Sub Click(ByVal position As Point)
        ' Every click here is a left click with no shift keys, a zero ViewPosition and no View,
        ' unlike Inventor, which reports the actual button, the keys and the view under the
        ' cursor.
        RaiseEvent OnMouseClick(MouseButtonEnum.kLeftMouseButton, ShiftStateEnum.kNoShiftState, position, New Point2d, Nothing)
    End Sub
End Class

Public Class Document
    Public ReadOnly Property DocumentType As DocumentTypeEnum
    Public ReadOnly Property PropertySets As New PropertySets
    ' The add-in reaches these drawing members through Document, so the stand-in has them here.
    Public ReadOnly Property SketchedSymbolDefinitions As SketchedSymbolDefinitions
    Public ReadOnly Property ActiveSheet As Sheet

    Public Sub New(ByVal DocumentType As DocumentTypeEnum)
        Me.DocumentType = DocumentType
        If DocumentType = DocumentTypeEnum.kDrawingDocumentObject Then
            SketchedSymbolDefinitions = New SketchedSymbolDefinitions
            ActiveSheet = New Sheet(SketchedSymbolDefinitions)
        End If
    End Sub
End Class

''' <summary>A drawing with one sheet.</summary>
Public Class DrawingDocument
    Inherits Document

    Public Sub New()
        MyBase.New(DocumentTypeEnum.kDrawingDocumentObject)
    End Sub
End Class

Public Class PropertySets
    Inherits ItemList(Of PropertySet)

    Public Sub New()
        MyBase.New(Function(item) item.InternalName)
        ' These sets carry fewer predefined properties than Inventor's: 6, 2 and 10 names here,
        ' each holding an empty string, and the user-defined set starts empty.
        Added(New PropertySet("{F29F85E0-4FF9-1068-AB91-08002B27B3D9}", "Title", "Subject", "Author", "Keywords", "Comments", "Revision Number"))
        Added(New PropertySet("{D5CDD502-2E9C-101B-9397-08002B2CF9AE}", "Category", "Company"))
        Added(New PropertySet("{32853F0F-3444-11D1-9E93-0060B03C1CA6}", "Authority", "Description", "Designer", "Engineer", "Manufacturer", "Part Number", "Project", "Stock Number", "Vendor", "Catalog Web Link"))
        Added(New PropertySet("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}"))
    End Sub
End Class

Public Class PropertySet
    Inherits ItemList(Of [Property])

    Public ReadOnly Property InternalName As String

    Friend Sub New(ByVal internalName As String, ByVal ParamArray names() As String)
        MyBase.New(Function(item) item.Name)
        Me.InternalName = internalName
        For Each name As String In names
            Add("", name)
        Next
    End Sub

    Public Function Add(ByVal PropValue As Object, ByVal Name As String) As [Property]
        Return Added(New [Property] With {.Name = Name, .Value = PropValue})
    End Function
End Class

Public Class [Property]
    Public Property Name As String
    Public Property Value As Object
End Class

Public Class Sheet
    Public ReadOnly Property DrawingViews As New DrawingViews
    Public ReadOnly Property SketchedSymbols As SketchedSymbols

    Friend Sub New(ByVal definitions As SketchedSymbolDefinitions)
        SketchedSymbols = New SketchedSymbols(definitions)
    End Sub
End Class

Public Class DrawingViews
    Inherits ItemList(Of DrawingView)

    ''' <summary>Host side: places a base view of the model on the sheet.</summary>
    Public Function AddBaseView(ByVal Model As Document) As DrawingView
        Return Added(New DrawingView With {.ReferencedDocumentDescriptor = New DocumentDescriptor With {.ReferencedDocument = Model}})
    End Function
End Class

Public Class DrawingView
    Public Property ReferencedDocumentDescriptor As DocumentDescriptor
End Class

Public Class DocumentDescriptor
    Public Property ReferencedDocument As Object
End Class

Public Class SketchedSymbolDefinitions
    Inherits ItemList(Of SketchedSymbolDefinition)

    Public Sub New()
        MyBase.New(Function(item) item.Name)
    End Sub

    ''' <summary>Throws ArgumentException when a definition has that name already.</summary>
    Public Function Add(ByVal Name As String) As SketchedSymbolDefinition
        If Items.Exists(Function(item) item.Name = Name) Then Throw New ArgumentException("A definition is named " & Name)
        Return Added(New SketchedSymbolDefinition With {.Name = Name})
    End Function
End Class

Public Class SketchedSymbolDefinition
    Public Property Name As String
    Public ReadOnly Property Sketch As New DrawingSketch

    Public Sub Edit(ByRef DrawingSketch As DrawingSketch)
        DrawingSketch = Sketch
    End Sub

    ''' <summary>The stand-in's sketch holds its changes at once.</summary>
    Public Sub ExitEdit(ByVal SaveChanges As Boolean)
    End Sub
End Class

Public Class DrawingSketch
    Public ReadOnly Property SketchImages As New SketchImages
End Class

Public Class SketchImages
    Inherits ItemList(Of SketchImage)

    ''' <summary>The image is always read in at once, never linked to the file.</summary>
    Public Function Add(ByVal FullFileName As String, ByVal Position As Point2d, ByVal Link As Boolean) As SketchImage
        ' Position is not kept, so the image has no place in the sketch, as it would have in
        ' Inventor.
        Using source As New Bitmap(FullFileName)
            Return Added(New SketchImage With {.Image = New Bitmap(source)})
        End Using
    End Function
End Class

Public Class SketchImage
    Public Property Image As Bitmap
End Class

Public Class SketchedSymbols
    Inherits ItemList(Of SketchedSymbol)

    Private ReadOnly definitions As SketchedSymbolDefinitions

    Friend Sub New(ByVal definitions As SketchedSymbolDefinitions)
        Me.definitions = definitions
    End Sub

    ''' <summary>The stand-in takes the definition by its name.</summary>
    Public Function Add(ByVal SketchedSymbolDefinition As Object, ByVal Position As Point2d) As SketchedSymbol
        Return Added(New SketchedSymbol With {.Definition = definitions.Item(CStr(SketchedSymbolDefinition)), .Position = Position})
    End Function
End Class

Public Class SketchedSymbol
    Public Property Definition As SketchedSymbolDefinition
    Public Property Position As Point2d
    Public Property [Static] As Boolean

    Public ReadOnly Property Name As String
        Get
            Return Definition.Name
        End Get
    End Property
End Class

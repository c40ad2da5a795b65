Imports System.ComponentModel
Imports ZENLELIX.Common.Units
Imports ZENLELIX.GlobalConverter
Imports ZENLELIX.Windows

''' <summary>
''' Notes collection stored with a graph. Add gives each new note a default name and places it
''' near the centre of the owning graph's saved plot rectangle.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class cGraphAnnotationCollection
    Inherits cModelBaseCollection(Of cGraphAnnotation)

#Region "Class Setup Information"

    'Specify class version
    Private Const s_ClassVersion As Integer = 1

    'True while Read adds the stored annotations, so that Add keeps their own text and place
    Private m_Reading As Boolean

#End Region 'Class Setup Information

#Region "New"

    Sub New()

        'Call main class
        Me.New(True)

    End Sub

    ''' <summary>
    ''' MyBase.New(False) stops the base from setting defaults, so Initialize runs at most once,
    ''' and only when DoInitialize is True.
    ''' </summary>
    Sub New(ByVal DoInitialize As Boolean)

        'Pass setting to ancestor
        MyBase.New(False)

        If DoInitialize Then

            'Set defaults, if any
            Initialize()

        End If

    End Sub

    ''' <summary>
    ''' Copy constructor. It skips default setup, and InitializeMeFrom then fills the new
    ''' collection from value.
    ''' </summary>
    Public Sub New(ByVal value As cGraphAnnotationCollection)

        'Create object without default initialization
        MyBase.New(False)

        'Transfer all values from 'value'
        InitializeMeFrom(value)

    End Sub

#End Region 'New

#Region "Clone, InitializeMe, InitializeMeFrom"

    Public Overrides Function Clone() As cModelBase

        'Return reference to new copy of myself
        Return New cGraphAnnotationCollection(Me)

    End Function

    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)

        'Transfer base class values
        MyBase.InitializeMeFrom(value)

        'If we have an object to copy...
        If Not value Is Nothing Then

            'Get reference to object we are copying
            Dim Source As cModelNamed = TryCast(value, cModelNamed)

        End If 'IsNot Nothing

    End Sub

#End Region 'Clone, InitializeMe, InitializeMeFrom

#Region "Stream Input/Output"

    ''' <summary>
    ''' Only class version 1 can be read. A newer version, an older one, or a zero or negative
    ''' value all throw UnknownVersion before any item is read.
    ''' </summary>
    Public Overrides Sub Read(ByVal stream As IStreamRead)

        'If we have nothing then throw exception
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        Dim ClassVersion As Integer

        With stream

            .ReadStart()

            'Read class version (used for futural class variations)
            .Read("s_ClassVersion", ClassVersion)

            'Check that file version is not too new
            If ClassVersion > s_ClassVersion Then Throw New cException(cException.eType.UnknownVersion)

            'File version is known, see if it is version we can read
            If ClassVersion = s_ClassVersion Then

                'Read all of common properties
                m_Reading = True
                MyBase.Read(stream)
                m_Reading = False

            Else

                'Unexpected, no known file version to read from
                Throw New cException(cException.eType.UnknownVersion)

            End If 'Version check

            .ReadEnd()

        End With 'stream

    End Sub

    Public Overrides Sub Write(ByVal stream As IStreamWrite)

        'If we have nothing then throw exception
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        With stream

            .WriteStart(Me.GetType.ToString)

            'Write class version (used for futural class variations)
            .Write("s_ClassVersion", s_ClassVersion)

            'Write common properties, after dropping deleted annotations, which Read would bring back alive
            Clean()
            MyBase.Write(stream)

            .WriteEnd()

        End With 'stream

    End Sub

#End Region 'Stream Input/Output

#Region "Add Stuff"

    ''' <summary>
    ''' Returns the index from the base Add. If the collection has no containing cGraph, only
    ''' Alive and Text are set and the note's coordinates are left as given.
    ''' </summary>
    Public Overrides Function Add(ByVal value As cGraphAnnotation) As Integer

        Dim Index As Integer
        Dim Graph As cGraph

        Dim strDumX1 As String = ""
        Dim strDumY1 As String = ""

        ' Me(Index) is taken from the index the base returns, so the With block edits the
        ' stored item.
        Index = MyBase.Add(value)
        If m_Reading Then Return Index
        Graph = ContainerOfType(Of cGraph)()

        With Me(Index)

            .Alive = True
            ' The name comes from the item's index, so the note added at index 2 is named
            ' "Annotation2".
            .Text = "Annotation" & Index

            ' The centre uses "/", which gives a Double, and the result is rounded into an
            ' Integer. Example: X = 10 and Width = 101 give 60.5, which rounds to 60.
            If Not Graph Is Nothing Then

                'Get X mouse ordinate in middle of plot rectangle.
                Dim GraphCenterX As Integer = Graph.SavedPlotRectangle.X + Graph.SavedPlotRectangle.Width / 2
                Dim GraphCenterY As Integer = Graph.SavedPlotRectangle.Y + Graph.SavedPlotRectangle.Height / 2
                Dim XReturned As Double
                Dim YReturned As Double

                'Get mouse ordinates at text location
                Graph.GetMouseCoordinates(GraphCenterX, GraphCenterY, XReturned, YReturned, strDumX1, strDumY1, False)

                'Save the mouse coordinate in graph data
                .TextAnchorHorizontalCoordinate = XReturned
                .TextAnchorVerticalCoordinate = YReturned

                'Get X left mouse coordinate of the the line free end
                Dim LineFreeEndX As Integer = GraphCenterX - 30
                'If X is less than the border of the graph, then make equal to that border
                If LineFreeEndX < Graph.SavedPlotRectangle.X Then LineFreeEndX = Graph.SavedPlotRectangle.X
                'Get Y mouse ordinate of the the line free end
                Dim LineFreeEndY As Integer = GraphCenterY + 20
                ' The pointer line's free end sits 30 pixels left of and 20 pixels below the
                ' centre, clamped to the plot's left and bottom edges. Example: plot X = 50
                ' and Width = 40 give a centre of 70, so 40 becomes 50.
                If LineFreeEndY > Graph.SavedPlotRectangle.Y + Graph.SavedPlotRectangle.Height Then LineFreeEndY = Graph.SavedPlotRectangle.Y + Graph.SavedPlotRectangle.Height
                'Get mouse ordinates at text location
                Graph.GetMouseCoordinates(LineFreeEndX, LineFreeEndY, XReturned, YReturned, strDumX1, strDumY1, False)

                'Save the free end line mouse coordinates in graph data
                .AttachLineFreeEndHorizontalCoordinate = XReturned
                .AttachLineFreeEndVerticalCoordinate = YReturned

            End If

        End With

        Return Index

    End Function

#End Region 'Add Stuff

#Region "Clean Methods"

    Protected Overrides Sub Clean(ByRef newPointers() As Integer)

        'Clean out undefined loads
        MyBase.Clean(newPointers)

    End Sub 'Clean

    ''' <summary>
    ''' An empty collection returns at once. Otherwise a one-element array is passed only to
    ''' satisfy the ByRef parameter of the protected Clean.
    ''' </summary>
    Public Overloads Sub Clean()

        Dim Pointers() As Integer

        If Count = 0 Then Exit Sub

        ReDim Pointers(0)
        Clean(Pointers)

    End Sub

#End Region 'Clean Methods

End Class

' Holds the display settings of a graph legend: whether it shows, the fonts and colors of its
' header and item text, whether its width is fixed and at what pixel width, and whether it
' overlaps the graph. Every constructor calls the base constructor with initialization suppressed,
' then either runs Initialize or copies from another legend through InitializeMeFrom, which
' supplies defaults when there is nothing to copy. Read and Write stream a class version, then the
' base class, then the fields in one fixed order that both methods must share. The attributes on
' each property group, label and convert it in a property grid, and LegendConverter handles text
' conversion for the object as a whole.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel

<TypeConverter(GetType(cGraphLegend.LegendConverter))> _
Partial Public Class cGraphLegend
    Inherits cModelBase

    ''' <summary>
    ''' Write puts this at the head of every stream and Read checks it. When the stored field list
    ''' changes, raise it and add a new branch to Read, keeping the Version = 1 branch so existing
    ''' streams still load.
    ''' </summary>
    Private Const s_ClassVersion As Integer = 1  'The class version number used for serialization

    ''' <summary>
    ''' Same as New(True), so a plain New cGraphLegend comes back fully initialized.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub

    Public Sub New(ByVal DoInitialize As Boolean)
        ' Passing False keeps the base from running initialization while this object's own fields
        ' are still unset. The DoInitialize flag passes that same choice on to callers of this
        ' constructor.
        MyBase.new(False) 'Call the base constructor but DONT call its initialize method so that this objects initialize method will be the one that gets called.
        'To prevent base classes from calling Initialize() which will cause problems when this object is only partially constructed, include the parameter DoInitialize in this classes constructors.
        If DoInitialize Then Me.Initialize()
    End Sub

    ''' <summary>
    ''' Copy constructor used by Clone. If the argument is Nothing or not a legend, InitializeMeFrom
    ''' falls back to the defaults, so this class's fields are never left unset.
    ''' </summary>
    Public Sub New(ByVal value As cGraphLegend)
        MyBase.New(False)
        Me.InitializeMeFrom(value)
    End Sub

    ''' <summary>
    ''' Returns a separate legend built by the copy constructor. Its fonts are cloned there, so the
    ''' copy can change or dispose its fonts without touching the source.
    ''' </summary>
    Public Overrides Function Clone() As cModelBase
        Return New cGraphLegend(Me)
    End Function

    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
        ' Base fields are copied or defaulted before this class's own, matching the base-first
        ' order used by Read and Write.
        MyBase.InitializeMeFrom(value) 'Initialize base class first

        ' A Nothing argument skips the copy block and drops to the defaults below.
        If Not value Is Nothing Then
            'Get the object to copy from, but just return if the copy from object can't be obtained
            Dim CopyFrom As cGraphLegend = TryCast(value, cGraphLegend)
            ' TryCast yields Nothing for a cModelBase of another type, which also skips the copy
            ' and leads to the defaults.
            If Not CopyFrom Is Nothing Then

                Me.m_Visible = CopyFrom.m_Visible
                Me.m_HeaderFont = CopyFrom.m_HeaderFont
                ' Font is a reference type holding a GDI+ handle, so each font is cloned;
                ' otherwise disposing it in one legend would break the other. Colors and the
                ' remaining fields are value types and copy by plain assignment.
                If Not Me.m_HeaderFont Is Nothing Then Me.m_HeaderFont = CType(Me.m_HeaderFont.Clone(), Font)
                Me.m_HeaderColor = CopyFrom.m_HeaderColor
                Me.m_HeaderVisible = CopyFrom.m_HeaderVisible

                Me.m_TextFont = CopyFrom.m_TextFont
                If Not Me.m_TextFont Is Nothing Then Me.m_TextFont = CType(Me.m_TextFont.Clone(), Font)
                Me.m_TextColor = CopyFrom.m_TextColor

                Me.m_IsFixedWidth = CopyFrom.m_IsFixedWidth
                Me.m_FixedWidthInPixels = CopyFrom.m_FixedWidthInPixels

                Me.m_IsOverlappingGraph = CopyFrom.m_IsOverlappingGraph


                ' Leaving here skips the defaults below. Any field added to the class must be
                ' copied above and also defaulted below.
                Return
            End If
        End If

        ' Defaults: legend hidden, a bold underlined 10 pt Arial header in black that is shown, 8
        ' pt Arial item text in black, width not fixed, and legend not overlapping the graph.
        Me.m_Visible = False
        Me.m_HeaderFont = New Font("Arial", 10, FontStyle.Bold Or FontStyle.Underline)
        Me.m_HeaderColor = Color.Black
        Me.m_HeaderVisible = True

        Me.m_TextFont = New Font("Arial", 8)
        Me.m_TextColor = Color.Black

        Me.m_IsFixedWidth = False
        ' This 120-pixel value only matters once IsFixedWidth is switched on; until then the width
        ' is not fixed.
        Me.m_FixedWidthInPixels = 120 ' Set to a default any which way since it is certainly not calculatable maybe one not expected at the time. This default should be overwritten.

        Me.m_IsOverlappingGraph = False
    End Sub

    Private m_Visible As Boolean
    <cCategory(CategoryLegend),
    TypeConverter(GetType(cYesNoTypeConverter)),
    cDisplayName("Visible"), Browsable(True),
    cDescription("Toggles legend visibility"),
    cUnit(cDisplayUnit.eType.TextYesNo)>
    Public Property Visible() As Boolean
        Get
            Return Me.m_Visible
        End Get
        Set(ByVal value As Boolean)
            Me.m_Visible = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the caller's Font reference as given, without cloning, so the caller and
    ''' this legend then share that instance. Only InitializeMeFrom clones fonts.
    ''' </summary>
    Private m_HeaderFont As Font
    <cCategory(CategoryLegend),
    cDisplayName("Header Font"), Browsable(True),
    cDescription("Sets legend header text font properties"),
    cUnit(cDisplayUnit.eType.TextRegular)>
    Public Property HeaderFont() As Font
        Get
            Return Me.m_HeaderFont
        End Get
        Set(ByVal value As Font)
            Me.m_HeaderFont = value
        End Set
    End Property

    Private m_HeaderColor As Color
    <cCategory(CategoryLegend),
    cDisplayName("Header Text Color"), Browsable(True),
    cDescription("Sets legend header text color"),
    cUnit(cDisplayUnit.eType.TextRegular)>
    Public Property HeaderColor() As Color
        Get
            Return Me.m_HeaderColor
        End Get
        Set(ByVal value As Color)
            Me.m_HeaderColor = value
        End Set
    End Property

    Private m_HeaderVisible As Boolean
    <cCategory(CategoryLegend),
    TypeConverter(GetType(cYesNoTypeConverter)),
    cDisplayName("Legend Header Visible"), Browsable(True),
    cDescription("Toggles legend header visibility"),
    cUnit(cDisplayUnit.eType.TextYesNo)>
    Public Property HeaderVisible() As Boolean
        Get
            Return Me.m_HeaderVisible
        End Get
        Set(ByVal value As Boolean)
            Me.m_HeaderVisible = value
        End Set
    End Property

    Private m_TextFont As Font
    <cCategory(CategoryLegend),
    cDisplayName("Text Font"), Browsable(True),
    cDescription("Sets legend text font properties"),
    cUnit(cDisplayUnit.eType.TextRegular)>
    Public Property TextFont() As Font
        Get
            Return Me.m_TextFont
        End Get
        Set(ByVal value As Font)
            Me.m_TextFont = value
        End Set
    End Property

    Private m_TextColor As Color
    <cCategory(CategoryLegend),
    cDisplayName("Text Color"), Browsable(True),
    cDescription("Sets legend text color"),
    cUnit(cDisplayUnit.eType.TextRegular)>
    Public Property TextColor() As Color
        Get
            Return Me.m_TextColor
        End Get
        Set(ByVal value As Color)
            Me.m_TextColor = value
        End Set
    End Property

    Private m_IsFixedWidth As Boolean

    <cCategory(CategoryLegend),
    cDisplayName("Legend Is Fixed Width"), Browsable(True),
    cDescription("Indicates whether the legend width is a user specified fixed value or is program calculated to fit the legend text."),
   cUnit(cDisplayUnit.eType.TextYesNo),
   TypeConverter(GetType(cYesNoTypeConverter))>
    Public Property IsFixedWidth() As Boolean
        Get
            Return Me.m_IsFixedWidth
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsFixedWidth = value
        End Set
    End Property

    Private m_FixedWidthInPixels As Integer
    ''' <summary>
    ''' The cUnit arguments declare a lower bound of 0 for editing. The setter itself stores any
    ''' Integer without a check.
    ''' </summary>
    <cCategory(CategoryLegend),
    cDisplayName("Legend Width"), Browsable(True),
    cDescription("The user-specified fixed width of the legend in pixels"),
    cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.CanNotBeLessThan, cUnitAttribute.eCheckMax.None, 0, 0, 0)>
    Public Property FixedWidthInPixels() As Integer
        Get
            Return Me.m_FixedWidthInPixels
        End Get
        Set(ByVal value As Integer)
            Me.m_FixedWidthInPixels = value
        End Set
    End Property

    Private m_IsOverlappingGraph As Boolean
    <cCategory(CategoryLegend),
    cDisplayName("Legend Overlaps Graph"), Browsable(True),
    cDescription("Indicates whether the overlaps the graph or is located to the right of the graph."),
    cUnit(cDisplayUnit.eType.TextYesNo),
    TypeConverter(GetType(cYesNoTypeConverter))>
    Public Property IsOverlappingGraph() As Boolean
        Get
            Return Me.m_IsOverlappingGraph
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsOverlappingGraph = value
        End Set
    End Property

    ''' <summary>
    ''' Reads in exactly the order Write writes: version, base class, then the nine fields, with
    ''' m_HeaderVisible last even though it is declared fourth. For example, a stream holding
    ''' version 2 fails the first check. Version 0 or a negative value passes that check but lands
    ''' in the Else branch, so only version 1 is ever loaded.
    ''' </summary>
    Public Overrides Sub Read(ByVal stream As IStreamRead)

        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        Dim Version As Integer
        With stream
            .ReadStart()
            .Read("s_ClassVersion", Version)
            If Version > s_ClassVersion Then Throw New cException(cException.eType.UnknownVersion)

            If Version = 1 Then
                MyBase.Read(stream) 'Read the base class

                .Read("m_Visible", Me.m_Visible)
                .Read("m_HeaderFont", Me.m_HeaderFont)
                .Read("m_HeaderColor", Me.m_HeaderColor)
                .Read("m_TextFont", Me.m_TextFont)
                .Read("m_TextColor", Me.m_TextColor)
                .Read("m_IsFixedWidth", Me.m_IsFixedWidth)
                .Read("m_FixedWidthInPixels", Me.m_FixedWidthInPixels)
                .Read("m_IsOverlappingGraph", Me.m_IsOverlappingGraph)
                .Read("m_HeaderVisible", Me.m_HeaderVisible)
            Else
                Throw New cException(cException.eType.UnknownVersion)
            End If

            ' ReadEnd closes the block opened by ReadStart. It is reached only when no version
            ' error was thrown.
            .ReadEnd()
        End With

    End Sub

    ''' <summary>
    ''' Produces the layout Read expects: a start marker named after the runtime type, the class
    ''' version, the base class data, then the fields. Changing this order without a new version and
    ''' a matching Read branch would misalign existing streams.
    ''' </summary>
    Public Overrides Sub Write(ByVal stream As IStreamWrite)

        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        With stream
            ' Uses Me.GetType rather than a fixed name, so a derived type writes its own type name
            ' here.
            .WriteStart(Me.GetType.ToString)
            .Write("s_ClassVersion", s_ClassVersion)

            MyBase.Write(stream) 'Write the base class

            .Write("m_Visible", Me.m_Visible)
            .Write("m_HeaderFont", Me.m_HeaderFont)
            .Write("m_HeaderColor", Me.m_HeaderColor)
            .Write("m_TextFont", Me.m_TextFont)
            .Write("m_TextColor", Me.m_TextColor)
            .Write("m_IsFixedWidth", Me.m_IsFixedWidth)
            .Write("m_FixedWidthInPixels", Me.m_FixedWidthInPixels)
            .Write("m_IsOverlappingGraph", Me.m_IsOverlappingGraph)
            .Write("m_HeaderVisible", Me.m_HeaderVisible)
            .WriteEnd()
        End With

    End Sub

    ''' <summary>
    ''' Returns an empty string, so nothing appears wherever the object itself is shown as text. The
    ''' property-grid text comes instead from LegendConverter.ConvertTo, which formats the Visible
    ''' flag through xForm.DBYesNo.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ""
    End Function

    ''' <summary>
    ''' Category key passed to cCategory on every property of this class, which places them all in
    ''' the same group.
    ''' </summary>
    Private Const CategoryLegend As String = "Legend\0"

    ''' <summary>
    ''' These nested attribute classes share names with the common ones, so the cDescription,
    ''' cCategory, cDisplayName and cTable attributes written inside this class resolve to them.
    ''' Each one passes its text straight to the base and overrides MyType to return cGraphAxis.
    ''' </summary>
    Public Class cDescriptionAttribute : Inherits ZENLELIX.Common.cDescriptionAttribute
        Public Sub New(ByVal Description As String)
            MyBase.New(Description)
        End Sub
        Protected Overrides ReadOnly Property MyType() As Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class

    Public Class cCategoryAttribute : Inherits ZENLELIX.Common.cCategoryAttribute
        Public Sub New(ByVal CategoryData As String)
            MyBase.New(CategoryData)
        End Sub
        Protected Overrides ReadOnly Property MyType() As Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class

    Public Class cDisplayNameAttribute : Inherits ZENLELIX.Common.cDisplayNameAttribute
        Public Sub New(ByVal DisplayText As String)
            MyBase.New(DisplayText)
        End Sub
        Protected Overrides ReadOnly Property MyType() As Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class

    Public Class cTableAttribute : Inherits ZENLELIX.Common.cTableAttribute
        Public Sub New(ByVal DefaultUserFieldName As String, Optional ByVal RepeatFieldAtTableBreaks As Boolean = False)
            MyBase.New(DefaultUserFieldName, RepeatFieldAtTableBreaks)
        End Sub
        Protected Overrides ReadOnly Property MyType() As Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class
End Class

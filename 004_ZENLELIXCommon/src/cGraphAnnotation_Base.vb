' Models one graph annotation: a text box with font, colours and alignment, an optional border,
' and an attachment line from an anchor on the box to a free end point. Every constructor, and
' Clone, goes through InitializeMeFrom. That method either copies another annotation, cloning its
' Font, or fills in fixed defaults. In both cases it resets the two cached pixel rectangles. Read
' and Write handle every field except those rectangles, in one shared order behind a class version
' number. The rectangles are runtime-only layout caches that are never persisted.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.ComponentModel.TypeConverter

<TypeConverterAttribute(GetType(cGraphAnnotation.PropertyNameSorter)), DefaultPropertyAttribute("Text")> Partial Public Class cGraphAnnotation
    Inherits cModelBase

#Region " Class Data Members "

    Private m_Visible As Boolean
    Private m_Text As String
    Private m_TextColor As Color
    Private m_Font As Font
    Private m_BackColor As Color
    Private m_Alignment As StringAlignment
    Private m_TextMaxWidth As Integer
    ''' <summary>
    ''' The ContentAlignment fields are persisted as Int32 and cast back to the enum on Read.
    ''' </summary>
    Private m_TextAnchorLocation As ContentAlignment
    ''' <summary>
    ''' The text anchor and free-end coordinates are unitless Doubles, edited through
    ''' cGlobalConverter and cCalculatorEditor. The anchor offsets, by contrast, are whole pixels.
    ''' </summary>
    Private m_TextAnchorHorizontalCoordinate As Double
    Private m_TextAnchorVerticalCoordinate As Double
    Private m_BorderLineVisible As Boolean
    Private m_BorderLineColor As Color
    Private m_BorderLineWidth As Integer
    Private m_AttachLineVisible As Boolean
    Private m_AttachLineColor As Color
    Private m_AttachLineWidth As Integer
    Private m_AttachLineAnchorLocation As ContentAlignment
    Private m_AttachLineAnchorHorizontalOffset As Integer
    Private m_AttachLineAnchorVerticalOffset As Integer
    Private m_AttachLineFreeEndHorizontalCoordinate As Double
    Private m_AttachLineFreeEndVerticalCoordinate As Double
    ''' <summary>
    ''' The two Saved rectangles are reset to empty by InitializeMeFrom, are never copied or
    ''' serialized, and can be set only from inside this assembly.
    ''' </summary>
    Private m_SavedTextRectangle As Rectangle ' Not persisted. Current pixel bounding box for annotation text
    Private m_SavedAttachmentLineFreeEndRectangle As Rectangle ' Not persisted. Current pixel bounding box for attachment line free end

#End Region ' Class Data Members

#Region " Constructors "

    ''' <summary>
    ''' Chains to New(True), so a plain New always yields a fully defaulted annotation.
    ''' </summary>
    Public Sub New()
        MyClass.New(True) ' default to initialize the object
    End Sub

    ''' <summary>
    ''' MyBase.New(False) stops the base from initializing on its own, so initialization happens at
    ''' most once, here. With DoInitialize False, every field keeps its type default until Read or
    ''' other code fills it: Nothing for m_Text and m_Font, 0 for the numbers, and empty colours.
    ''' MyClass binds the call to this class's Initialize even if a derived class overrides it.
    ''' </summary>
    Public Sub New(ByVal DoInitialize As Boolean)

        MyBase.New(False) ' do not auto initialize

        If (DoInitialize) Then
            MyClass.Initialize()
        End If

    End Sub ' New

    ''' <summary>
    ''' This is the copy constructor used by Clone. MyClass binds to this class's InitializeMeFrom.
    ''' A value that is Nothing, or not a cGraphAnnotation, yields the defaults rather than an
    ''' error.
    ''' </summary>
    Public Sub New(ByVal value As cGraphAnnotation)

        MyBase.New(False) ' do not auto initialize

        MyClass.InitializeMeFrom(value)

    End Sub ' New

#End Region ' Constructors

#Region " Public Methods "

    ''' <summary>
    ''' Creates a copy of this class object.
    ''' </summary>
    Public Overrides Function Clone() As ZENLELIX.Common.cModelBase

        ' Because this goes through the copy constructor, the clone gets its own Font object and
        ' empty Saved rectangles.
        Return New cGraphAnnotation(Me)

    End Function ' Clone

#End Region ' Public Methods

#Region " Protected Methods "

    ''' <summary>
    ''' Base state is copied first. Then bDefault stays True unless value is a non-null
    ''' cGraphAnnotation, so Nothing or any other cModelBase subtype falls through to the default
    ''' block below.
    ''' </summary>
    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)

        MyBase.InitializeMeFrom(value)

        Dim bDefault As Boolean = True
        If (value IsNot Nothing) Then
            Dim source As cGraphAnnotation = TryCast(value, cGraphAnnotation)
            If (source IsNot Nothing) Then
                bDefault = False
                m_Visible = source.m_Visible
                m_Text = source.m_Text
                m_TextColor = source.m_TextColor
                ' Colours, enums and numbers are structures and copy by value, but Font is a
                ' reference type. It is cloned so the two annotations do not share one Font, and
                ' disposing either one leaves the other usable. Font.Clone returns Object, so the
                ' CType is required under Option Strict.
                m_Font = source.m_Font
                If m_Font IsNot Nothing Then
                    m_Font = CType(m_Font.Clone, System.Drawing.Font)
                End If
                m_BackColor = source.m_BackColor
                m_Alignment = source.m_Alignment
                m_TextMaxWidth = source.m_TextMaxWidth
                m_TextAnchorLocation = source.m_TextAnchorLocation
                m_TextAnchorHorizontalCoordinate = source.m_TextAnchorHorizontalCoordinate
                m_TextAnchorVerticalCoordinate = source.m_TextAnchorVerticalCoordinate
                m_BorderLineVisible = source.m_BorderLineVisible
                m_BorderLineColor = source.m_BorderLineColor
                m_BorderLineWidth = source.m_BorderLineWidth
                m_AttachLineVisible = source.m_AttachLineVisible
                m_AttachLineColor = source.m_AttachLineColor
                m_AttachLineWidth = source.m_AttachLineWidth
                m_AttachLineAnchorLocation = source.m_AttachLineAnchorLocation
                m_AttachLineAnchorHorizontalOffset = source.m_AttachLineAnchorHorizontalOffset
                m_AttachLineAnchorVerticalOffset = source.m_AttachLineAnchorVerticalOffset
                m_AttachLineFreeEndHorizontalCoordinate = source.m_AttachLineFreeEndHorizontalCoordinate
                m_AttachLineFreeEndVerticalCoordinate = source.m_AttachLineFreeEndVerticalCoordinate
            End If
        End If

        ' These defaults give a visible 8-point Arial "Annotation" label, black on transparent,
        ' 100 pixels wide at most, anchored top-left at 0,0. The attachment line is shown,
        ' starting from the middle-left of the box. The border is hidden.
        If (bDefault) Then
            ' initialize the object with default data
            m_Visible = True
            m_Text = "Annotation"
            m_TextColor = Color.Black
            m_Font = New Font("Arial", 8.0!)
            m_BackColor = Color.Transparent
            m_Alignment = StringAlignment.Near
            m_TextMaxWidth = 100
            m_TextAnchorLocation = ContentAlignment.TopLeft
            m_TextAnchorHorizontalCoordinate = 0.0
            m_TextAnchorVerticalCoordinate = 0.0
            m_BorderLineVisible = False
            m_BorderLineColor = Color.Black
            m_BorderLineWidth = 1
            m_AttachLineVisible = True
            m_AttachLineColor = Color.Black
            m_AttachLineWidth = 1
            m_AttachLineAnchorLocation = ContentAlignment.MiddleLeft
            m_AttachLineAnchorHorizontalOffset = 0
            m_AttachLineAnchorVerticalOffset = 0
            m_AttachLineFreeEndHorizontalCoordinate = 0.0
            m_AttachLineFreeEndVerticalCoordinate = 0.0
        End If

        ' Reset in both branches: the cached pixel boxes belong to the current layout, not to the
        ' copied settings.
        m_SavedTextRectangle = New Rectangle
        m_SavedAttachmentLineFreeEndRectangle = New Rectangle

    End Sub ' InitializeMeFrom

#End Region ' Protected Methods

#Region " Public Properties "

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Visibility"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextYesNo), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Toggles visibility of the entire annotation object"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Annotation Visible"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.TypeConverterAttribute(GetType(cYesNoTypeConverter))> _
    Public Property Visible() As Boolean
        Get
            Return (m_Visible)
        End Get
        Set(ByVal Value As Boolean)
            m_Visible = Value
        End Set
    End Property 'Visible

    <ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Annotation text"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextRegular), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Text"), _
    ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Annotation Text"), _
    System.ComponentModel.Browsable(True)> _
    Public Property Text() As String
        Get
            Return (m_Text)
        End Get
        Set(ByVal Value As String)
            m_Text = Value
        End Set
    End Property ' Text

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Annotation Text"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextRegular), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets text color"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Text Color"), _
    System.ComponentModel.Browsable(True)> _
    Public Property TextColor() As System.Drawing.Color
        Get
            Return (m_TextColor)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_TextColor = Value
        End Set
    End Property ' TextColor

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Annotation Text"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextRegular), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets text font properties"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Text Font"), _
    System.ComponentModel.Browsable(True)> _
    Public Property Font() As System.Drawing.Font
        Get
            ' Both getter and setter hand over the Font reference itself, so the caller and the
            ' annotation share that object; only InitializeMeFrom makes a separate copy.
            Return (m_Font)
        End Get
        Set(ByVal Value As System.Drawing.Font)
            m_Font = Value
        End Set
    End Property ' Font

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Annotation Text"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextRegular), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets background color of text rectangle"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Background Color"), _
    System.ComponentModel.Browsable(True)> _
    Public Property BackColor() As System.Drawing.Color
        Get
            Return (m_BackColor)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColor = Value
        End Set
    End Property ' BackColor

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Annotation Text"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextRegular), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets the annotation text alignment"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Text Alignment"), _
    System.ComponentModel.Browsable(True)> _
    Public Property Alignment() As StringAlignment
        Get
            Return (m_Alignment)
        End Get
        Set(ByVal Value As StringAlignment)
            m_Alignment = Value
        End Set
    End Property ' Alignment

    ''' <summary>
    ''' The setter accepts any Integer. The cUnit attribute only declares that values must be
    ''' greater than 0; the setter enforces nothing.
    ''' </summary>
    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Annotation Text"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.CanNotBeLessThanOrEqualTo, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets the maximum width of the text rectangle in pixels"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Text Maximum Width"), _
    System.ComponentModel.Browsable(True)> _
    Public Property TextMaxWidth() As Integer
        Get
            Return (m_TextMaxWidth)
        End Get
        Set(ByVal Value As Integer)
            m_TextMaxWidth = Value
        End Set
    End Property ' TextMaxWidth

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Annotation Text"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextRegular), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets the anchor location for the text rectangle"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Text Anchor Location"), _
    System.ComponentModel.Browsable(True)> _
    Public Property TextAnchorLocation() As ContentAlignment
        Get
            Return (m_TextAnchorLocation)
        End Get
        Set(ByVal Value As ContentAlignment)
            m_TextAnchorLocation = Value
        End Set
    End Property ' TextAnchorLocation

    ''' <summary>
    ''' cGlobalConverter handles the text shown in the grid, and cCalculatorEditor supplies the
    ''' drop-down editor, registered as a UITypeEditor.
    ''' </summary>
    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Annotation Text"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.UnitlessDouble), _
    System.ComponentModel.TypeConverter(GetType(cGlobalConverter)), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets the text rectangle anchor point horizontal coordinate"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Text Anchor Horizontal Coordinate"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Editor(GetType(cCalculatorEditor), _
    GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TextAnchorHorizontalCoordinate() As Double
        Get
            Return (m_TextAnchorHorizontalCoordinate)
        End Get
        Set(ByVal Value As Double)
            m_TextAnchorHorizontalCoordinate = Value
        End Set
    End Property ' TextAnchorHorizontalCoordinate

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Annotation Text"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.UnitlessDouble), _
    System.ComponentModel.TypeConverter(GetType(cGlobalConverter)), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets the text rectangle anchor point vertical coordinate"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Text Anchor Vertical Coordinate"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Editor(GetType(cCalculatorEditor), _
    GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TextAnchorVerticalCoordinate() As Double
        Get
            Return (m_TextAnchorVerticalCoordinate)
        End Get
        Set(ByVal Value As Double)
            m_TextAnchorVerticalCoordinate = Value
        End Set
    End Property ' TextAnchorVerticalCoordinate

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Border Line"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextYesNo), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Toggles visibility of the text rectangle border line"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Border Line Visible"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.TypeConverterAttribute(GetType(cYesNoTypeConverter))> _
    Public Property BorderLineVisible() As Boolean
        Get
            Return (m_BorderLineVisible)
        End Get
        Set(ByVal Value As Boolean)
            m_BorderLineVisible = Value
        End Set
    End Property ' BorderLineVisible

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Border Line"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextRegular), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets text rectangle border line color"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Border Line Color"), _
    System.ComponentModel.Browsable(True)> _
    Public Property BorderLineColor() As System.Drawing.Color
        Get
            Return (m_BorderLineColor)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BorderLineColor = Value
        End Set
    End Property ' BorderLineColor

    ''' <summary>
    ''' As with TextMaxWidth, a value at or below 0 is flagged only through the cUnit attribute, not
    ''' by this setter.
    ''' </summary>
    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Border Line"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.CanNotBeLessThanOrEqualTo, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets text rectangle border line width in pixels"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Border Line Width"), _
    System.ComponentModel.Browsable(True)> _
    Public Property BorderLineWidth() As Integer
        Get
            Return (m_BorderLineWidth)
        End Get
        Set(ByVal Value As Integer)
            m_BorderLineWidth = Value
        End Set
    End Property ' BorderLineWidth

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Attachment Line"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextYesNo), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Toggles visibility of the text rectangle attachment line"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Attachment Line Visible"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.TypeConverterAttribute(GetType(cYesNoTypeConverter))> _
    Public Property AttachLineVisible() As Boolean
        Get
            Return (m_AttachLineVisible)
        End Get
        Set(ByVal Value As Boolean)
            m_AttachLineVisible = Value
        End Set
    End Property ' AttachLineVisible

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Attachment Line"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextRegular), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets attachment line color"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Attachment Line Color"), _
    System.ComponentModel.Browsable(True)> _
    Public Property AttachLineColor() As System.Drawing.Color
        Get
            Return (m_AttachLineColor)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_AttachLineColor = Value
        End Set
    End Property ' AttachLineColor

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Attachment Line"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.CanNotBeLessThanOrEqualTo, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets attachment line width in pixels"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Attachment Line Width"), _
    System.ComponentModel.Browsable(True)> _
    Public Property AttachLineWidth() As Integer
        Get
            Return (m_AttachLineWidth)
        End Get
        Set(ByVal Value As Integer)
            m_AttachLineWidth = Value
        End Set
    End Property ' AttachLineWidth

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Attachment Line"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.TextRegular), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets the anchor location for the text rectangle"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Attachment Line Anchor Location"), _
    System.ComponentModel.Browsable(True)> _
    Public Property AttachLineAnchorLocation() As ContentAlignment
        Get
            Return (m_AttachLineAnchorLocation)
        End Get
        Set(ByVal Value As ContentAlignment)
            m_AttachLineAnchorLocation = Value
        End Set
    End Property ' AttachLineAnchorLocation

    ''' <summary>
    ''' These offsets are whole pixels from the point picked by AttachLineAnchorLocation. For
    ''' example, MiddleLeft with offsets 5 and -3 moves the line's attachment 5 pixels along x and
    ''' -3 along y from the box's middle-left point.
    ''' </summary>
    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Attachment Line"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.UnitlessLong), _
    System.ComponentModel.TypeConverter(GetType(cGlobalConverter)), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets the horizontal offset in pixels of the attachment line connection to the text rectangle from its specified anchor location"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Attachment Line Anchor Point Horizontal Offset"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Editor(GetType(cCalculatorEditor), _
    GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property AttachLineAnchorHorizontalOffset() As Integer
        Get
            Return (m_AttachLineAnchorHorizontalOffset)
        End Get
        Set(ByVal Value As Integer)
            m_AttachLineAnchorHorizontalOffset = Value
        End Set
    End Property ' AttachLineAnchorHorizontalOffset

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Attachment Line"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.UnitlessLong), _
    System.ComponentModel.TypeConverter(GetType(cGlobalConverter)), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets the vertical offset in pixels of the attachment line connection to the text rectangle from its specified anchor location"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Attachment Line Anchor Point Vertical Offset"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Editor(GetType(cCalculatorEditor), _
    GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property AttachLineAnchorVerticalOffset() As Integer
        Get
            Return (m_AttachLineAnchorVerticalOffset)
        End Get
        Set(ByVal Value As Integer)
            m_AttachLineAnchorVerticalOffset = Value
        End Set
    End Property ' AttachLineAnchorVerticalOffset

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Attachment Line"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.UnitlessDouble), _
    System.ComponentModel.TypeConverter(GetType(cGlobalConverter)), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets the attachment line free end anchor point horizontal coordinate"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Attachment Line Free End Horizontal Coordinate"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Editor(GetType(cCalculatorEditor), _
    GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property AttachLineFreeEndHorizontalCoordinate() As Double
        Get
            Return (m_AttachLineFreeEndHorizontalCoordinate)
        End Get
        Set(ByVal Value As Double)
            m_AttachLineFreeEndHorizontalCoordinate = Value
        End Set
    End Property ' AttachLineFreeEndHorizontalCoordinate

    <ZENLELIX.Common.cGraphAnnotation.cCategoryAttribute("Attachment Line"), _
    ZENLELIX.Common.cUnit(cDisplayUnit.eType.UnitlessDouble), _
    System.ComponentModel.TypeConverter(GetType(cGlobalConverter)), _
    ZENLELIX.Common.cGraphAnnotation.cDescriptionAttribute("Sets the attachment line free end anchor point vertical coordinate"), _
    ZENLELIX.Common.cGraphAnnotation.cDisplayNameAttribute("Attachment Line Free End Vertical Coordinate"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Editor(GetType(cCalculatorEditor), _
    GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property AttachLineFreeEndVerticalCoordinate() As Double
        Get
            Return (m_AttachLineFreeEndVerticalCoordinate)
        End Get
        Set(ByVal Value As Double)
            m_AttachLineFreeEndVerticalCoordinate = Value
        End Set
    End Property ' AttachLineFreeEndVerticalCoordinate

    ''' <summary>
    ''' Current pixel bounding box for annotation text. Does NOT contribute to persisted data.
    ''' </summary>
    ''' <value>A <see cref="Rectangle">Rectangle</see> that represents the bounding box for the text.</value>
    <System.ComponentModel.Browsable(False)> _
    Friend Property SavedTextRectangle() As Rectangle
        Get
            Return (m_SavedTextRectangle)
        End Get
        Set(ByVal Value As Rectangle)
            m_SavedTextRectangle = Value
        End Set
    End Property 'SavedTextRectangle

    ''' <summary>
    ''' Current pixel bounding box for annotation attachment free end. Does NOT contribute to persisted data.
    ''' </summary>
    ''' <value>A <see cref="Rectangle">Rectangle</see> that represents the bounding box for the attachment free end.</value>
    <System.ComponentModel.Browsable(False)> _
    Friend Property SavedAttachmentLineFreeEndRectangle() As Rectangle
        Get
            Return (m_SavedAttachmentLineFreeEndRectangle)
        End Get
        Set(ByVal Value As Rectangle)
            m_SavedAttachmentLineFreeEndRectangle = Value
        End Set
    End Property 'SavedAttachmentLineFreeEndRectangle

#End Region ' Public Properties

#Region " ISerialize Implementation "

    ''' <summary>
    ''' Reads an object of this class from a data stream
    ''' </summary>
    ''' <param name="stream">Source data stream</param>
    Public Overrides Sub Read(ByVal stream As ZENLELIX.Common.IStreamRead)

        ' A missing stream is reported as a cException of type NullPointer before anything is
        ' read.
        If (stream Is Nothing) Then
            Throw New cException(cException.eType.NullPointer)
        End If

        Dim my_ClassVersion As Integer
        Dim MyEnumReaderInt32 As Int32
        With stream
            .ReadStart()
            ' The version is read before the base data because Write puts it first. Version 1 is
            ' read field by field, and any other value throws UnknownVersion: above 1 through the
            ' check below, and 0 or negative through the Else branch.
            .Read("s_ClassVersion", my_ClassVersion)
            If (my_ClassVersion > cGraphAnnotation.s_ClassVersion) Then
                Throw New cException(cException.eType.UnknownVersion)
            End If

            If (my_ClassVersion = 1) Then
                ' The field order below must match Write exactly, since each Read consumes the
                ' next named item. The Saved rectangles are not read, so they keep whatever value
                ' they had.
                MyBase.Read(stream)
                .Read("m_Visible", m_Visible)
                .Read("m_Text", m_Text)
                .Read("m_TextColor", m_TextColor)
                .Read("m_Font", m_Font)
                .Read("m_BackColor", m_BackColor)
                ' Enums arrive as Int32 through the shared temporary and are cast back. CType does
                ' not range-check, so an undefined number is stored as it is.
                .Read("m_Alignment", MyEnumReaderInt32)
                m_Alignment = CType(MyEnumReaderInt32, StringAlignment)
                .Read("m_TextMaxWidth", m_TextMaxWidth)
                .Read("m_TextAnchorLocation", MyEnumReaderInt32)
                m_TextAnchorLocation = CType(MyEnumReaderInt32, ContentAlignment)
                .Read("m_TextAnchorHorizontalCoordinate", m_TextAnchorHorizontalCoordinate)
                .Read("m_TextAnchorVerticalCoordinate", m_TextAnchorVerticalCoordinate)
                .Read("m_BorderLineVisible", m_BorderLineVisible)
                .Read("m_BorderLineColor", m_BorderLineColor)
                .Read("m_BorderLineWidth", m_BorderLineWidth)
                .Read("m_AttachLineVisible", m_AttachLineVisible)
                .Read("m_AttachLineColor", m_AttachLineColor)
                .Read("m_AttachLineWidth", m_AttachLineWidth)
                .Read("m_AttachLineAnchorLocation", MyEnumReaderInt32)
                m_AttachLineAnchorLocation = CType(MyEnumReaderInt32, ContentAlignment)
                .Read("m_AttachLineAnchorHorizontalOffset", m_AttachLineAnchorHorizontalOffset)
                .Read("m_AttachLineAnchorVerticalOffset", m_AttachLineAnchorVerticalOffset)
                .Read("m_AttachLineFreeEndHorizontalCoordinate", m_AttachLineFreeEndHorizontalCoordinate)
                .Read("m_AttachLineFreeEndVerticalCoordinate", m_AttachLineFreeEndVerticalCoordinate)
            Else
                Throw New cException(cException.eType.UnknownVersion)
            End If

            ' ReadEnd closes the block that ReadStart opened, and runs only on the successful
            ' version 1 path.
            .ReadEnd()
        End With
    End Sub

    ''' <summary>
    ''' Writes an object to a data stream
    ''' </summary>
    ''' <param name="stream">Destination data stream</param>
    Public Overrides Sub Write(ByVal stream As ZENLELIX.Common.IStreamWrite)

        ' Same null guard as Read, which keeps the two paths symmetric.
        If (stream Is Nothing) Then
            Throw New cException(cException.eType.NullPointer)
        End If

        With stream
            ' The block is tagged with the runtime type's full name, e.g.
            ' "ZENLELIX.Common.cGraphAnnotation", so a derived class writes its own name here.
            .WriteStart(Me.GetType().ToString())
            ' The version goes first, ahead of the base data, so Read can reject an unsupported
            ' record before it reads anything else.
            .Write("s_ClassVersion", cGraphAnnotation.s_ClassVersion)
            MyBase.Write(stream)
            .Write("m_Visible", m_Visible)
            .Write("m_Text", m_Text)
            .Write("m_TextColor", m_TextColor)
            .Write("m_Font", m_Font)
            .Write("m_BackColor", m_BackColor)
            ' Enums are written as Int32 so Read can pull them back through its Int32 temporary.
            .Write("m_Alignment", CType(m_Alignment, Int32))
            .Write("m_TextMaxWidth", m_TextMaxWidth)
            .Write("m_TextAnchorLocation", CType(m_TextAnchorLocation, Int32))
            .Write("m_TextAnchorHorizontalCoordinate", m_TextAnchorHorizontalCoordinate)
            .Write("m_TextAnchorVerticalCoordinate", m_TextAnchorVerticalCoordinate)
            .Write("m_BorderLineVisible", m_BorderLineVisible)
            .Write("m_BorderLineColor", m_BorderLineColor)
            .Write("m_BorderLineWidth", m_BorderLineWidth)
            .Write("m_AttachLineVisible", m_AttachLineVisible)
            .Write("m_AttachLineColor", m_AttachLineColor)
            .Write("m_AttachLineWidth", m_AttachLineWidth)
            .Write("m_AttachLineAnchorLocation", CType(m_AttachLineAnchorLocation, Int32))
            .Write("m_AttachLineAnchorHorizontalOffset", m_AttachLineAnchorHorizontalOffset)
            .Write("m_AttachLineAnchorVerticalOffset", m_AttachLineAnchorVerticalOffset)
            .Write("m_AttachLineFreeEndHorizontalCoordinate", m_AttachLineFreeEndHorizontalCoordinate)
            ' Nothing is written after the last coordinate. SavedTextRectangle and
            ' SavedAttachmentLineFreeEndRectangle are deliberately left out, because they are
            ' recalculated at run time.
            .Write("m_AttachLineFreeEndVerticalCoordinate", m_AttachLineFreeEndVerticalCoordinate)
            .WriteEnd()
        End With
    End Sub

#End Region ' ISerializable Implementation

#Region " Public Overrides "

    ''' <summary>
    ''' In Visual Basic, Nothing compares equal to "", so both an empty text and a Nothing text
    ''' return "Annotation", the same as the default text.
    ''' </summary>
    Public Overrides Function ToString() As String

        If m_Text <> "" Then
            Return m_Text
        Else
            Return "Annotation"
        End If 'Text

    End Function ' ToString

#End Region ' Public Overrides

End Class ' GraphAnnotation_Base

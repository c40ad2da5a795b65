Imports System.ComponentModel
Imports ZENLELIX.Common.Units
Imports ZENLELIX.Windows

''' <summary>
''' Frame line settings for a graph. In the grid the row shows only the yes/no visibility, and
''' it expands to show colour and width.
''' </summary>
<TypeConverter(GetType(cGraphBorder.BorderConverter))> _
Public Class cGraphBorder
    Inherits cModelBase

#Region "Class Setup Information"

    'Specify class version
    Private Const s_ClassVersion As Integer = 1

#End Region 'Class Setup Information

#Region "Private Variables"

    ''' <summary>
    ''' Defaults are hidden, black and 2 pixels wide. These apply only when nothing is copied.
    ''' </summary>
    Private m_Visible As Boolean
    Private m_LineColor As Color
    Private m_LineWidth As Integer

#End Region 'Private Variables

#Region "New"

    Public Sub New()

        'Call main class
        Me.New(True)

    End Sub

    ''' <summary>
    ''' MyBase.New(False) stops the base from setting defaults, so Initialize runs at most once,
    ''' and only when DoInitialize is True.
    ''' </summary>
    Public Sub New(ByVal DoInitialize As Boolean)

        'Pass setting to ancestor
        MyBase.New(False)

        If DoInitialize Then

            'Perform complete setup of this object
            Initialize()

        End If

    End Sub

    Public Sub New(ByVal value As cGraphBorder)

        'Create object without default initialization
        MyBase.New(False)

        'Transfer all values from 'value'
        InitializeMeFrom(value)

    End Sub

#End Region 'New

#Region "Clone, InitializeMe, InitializeMeFrom"

    Public Overrides Function Clone() As cModelBase

        'Return reference to new copy of myself
        Return New cGraphBorder(Me)

    End Function

    ''' <summary>
    ''' Exit Sub after a successful copy keeps the defaults below from overwriting the copied
    ''' values. Defaults apply when value is Nothing or not a cGraphBorder.
    ''' </summary>
    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)

        'Transfer base class values
        MyBase.InitializeMeFrom(value)

        'If we have an object to copy...
        If Not value Is Nothing Then

            'Get reference to object we are copying
            Dim Source As cGraphBorder = TryCast(value, cGraphBorder)

            'If we copied a border...
            If Not Source Is Nothing Then

                'Copy values
                m_Visible = Source.m_Visible
                m_LineColor = Source.m_LineColor
                m_LineWidth = Source.m_LineWidth

                Exit Sub

            End If 'Source IsNot Nothing

        End If 'IsNot Nothing

        'Set default values
        m_Visible = False
        m_LineColor = Color.Black
        m_LineWidth = 2

    End Sub

#End Region 'Clone, InitializeMe, InitializeMeFrom

#Region "Properties"

    <Browsable(True) _
     , cGraphBorder.cDisplayName("Visible") _
     , cGraphBorder.cDescription("Toggles border visibility") _
     , cGraphBorder.cCategory("Default") _
     , TypeConverter(GetType(cYesNoTypeConverter)) _
     , cUnit(cDisplayUnit.eType.TextYesNo) _
    > _
    Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            m_Visible = value
        End Set
    End Property

    <Browsable(True) _
     , cGraphBorder.cDisplayName("Line Color") _
     , cGraphBorder.cCategory("Default") _
     , cGraphBorder.cDescription("Sets border line color") _
     , cUnit(cDisplayUnit.eType.TextRegular) _
    > _
    Public Property LineColor() As Color
        Get
            Return m_LineColor
        End Get
        Set(ByVal value As Color)
            m_LineColor = value
        End Set
    End Property

    <Browsable(True) _
                , cGraphBorder.cDisplayName("Line Width") _
                , cGraphBorder.cCategory("Default") _
                , cGraphBorder.cDescription("Sets border line width in pixels") _
    > _
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.CanNotBeLessThanOrEqualTo)> Public Property LineWidth() As Integer
        Get
            Return m_LineWidth
        End Get
        Set(ByVal value As Integer)
            m_LineWidth = value
        End Set
    End Property

#End Region 'Properties

#Region "Stream Input/Output"

    ''' <summary>
    ''' Only class version 1 can be read. Any other value throws UnknownVersion. The field keys
    ''' and order match Write.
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
                MyBase.Read(stream)

                'Read all variables
                .Read("m_Visible", m_Visible)
                .Read("m_LineColor", m_LineColor)
                .Read("m_LineWidth", m_LineWidth)

            Else

                'Unexpected, no known file version to read from
                Throw New cException(cException.eType.UnknownVersion)

            End If 'Version check

            .ReadEnd()

        End With 'stream

    End Sub

    ''' <summary>
    ''' Writes the type name, the version, the base properties and then the three fields. Read
    ''' expects exactly this sequence.
    ''' </summary>
    Public Overrides Sub Write(ByVal stream As IStreamWrite)

        'If we have nothing then throw exception
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        With stream

            .WriteStart(Me.GetType.ToString)

            'Write class version (used for futural class variations)
            .Write("s_ClassVersion", s_ClassVersion)

            'Write common properties
            MyBase.Write(stream)

            'Write all variables
            .Write("m_Visible", m_Visible)
            .Write("m_LineColor", m_LineColor)
            .Write("m_LineWidth", m_LineWidth)

            .WriteEnd()

        End With 'stream

    End Sub

#End Region 'Stream Input/Output

#Region "Methods"

    ''' <summary>
    ''' Returns empty text. The grid row text comes from BorderConverter.ConvertTo.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ""
    End Function

#End Region 'Methods

#Region "BorderConverter Class"

    ''' <summary>
    ''' Lets the grid row of a border be typed as text. The text only switches Visible, on the
    ''' graph's own Border, PlotBorder or LegendBorder object.
    ''' </summary>
    Friend Class BorderConverter
        Inherits ExpandableObjectConverter

        'Can convert to some string
        Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
            If sourceType Is GetType(String) Then Return True
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        'Converts from some string
        Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object

            Dim pString As String
            Dim newGraph As cGraph
            Dim newBorder As cGraphBorder

            'If we can convert this string
            If TypeOf value Is String Then
                'Test our context
                If context Is Nothing Then

                    'if there is no context then return the original value
                    Return value

                End If

                'Cast value as string
                pString = DirectCast(value, String)
                newGraph = New cGraph()
                newGraph = DirectCast((context.Instance), cGraph)
                ' For a property name other than the three handled here, newBorder stays this
                ' new default border. Visible is then set on it, and it is returned without
                ' being attached to the graph.
                newBorder = New cGraphBorder()
                'try to find the border
                Select Case context.PropertyDescriptor.Name
                    Case "Border"
                        newBorder = newGraph.Border
                    Case "PlotBorder"
                        newBorder = newGraph.PlotBorder
                    Case "LegendBorder"
                        newBorder = newGraph.LegendBorder
                End Select

                'set the border visibility from the user text
                If pString.Length > 0 AndAlso StrComp("T", pString.Substring(0, 1), CompareMethod.Text) = 0 Then
                    ' Only the first character is compared, ignoring case. Any text starting
                    ' with "T" or "t" turns the border on, and anything else turns it off.
                    newBorder.Visible = True
                Else
                    newBorder.Visible = False
                End If

                'return the border object
                Return newBorder

            End If

            'call base for anything else and return the result
            Return MyBase.ConvertFrom(context, culture, value)

        End Function

        'Convert to string,
        Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            'just return text for our class
            If context Is Nothing Then Return value
            Dim y As cGraphBorder = DirectCast(value, cGraphBorder)
            ' With no context, value is returned unchanged. Otherwise only the visibility is
            ' shown, formatted by xForm.DBYesNo.
            Return xForm.DBYesNo(y.Visible)
        End Function

        Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
            If destinationType Is GetType(cGraphBorder) Then Return True
            'call base for anything else
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

    End Class

#End Region

#Region "Attributes"

    '''<exclude/>
    Public Class cDescriptionAttribute
        Inherits ZENLELIX.Common.cDescriptionAttribute
        Public Sub New(ByVal Description As String)
            MyBase.New(Description)
        End Sub
        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class 'cDescriptionAttribute

    '''<exclude/>
    Public Class cCategoryAttribute
        Inherits ZENLELIX.Common.cCategoryAttribute
        Public Sub New(ByVal CategoryData As String)
            MyBase.New(CategoryData)
        End Sub
        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class 'cCategoryAttribute

    '''<exclude/>
    Public Class cDisplayNameAttribute
        Inherits ZENLELIX.Common.cDisplayNameAttribute
        Public Sub New(ByVal DisplayText As String)
            MyBase.New(DisplayText)
        End Sub
        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class 'cDisplayNameAttribute


    '''<exclude/>
    Public Class cTableAttribute
        Inherits ZENLELIX.Common.cTableAttribute

        'Used to describe the table produced for items that use this Attribute.
        Public Sub New(ByVal DefaultUserFieldName As String, Optional ByVal RepeatFieldAtTableBreaks As Boolean = False)
            MyBase.New(DefaultUserFieldName, RepeatFieldAtTableBreaks)
        End Sub

        'Indicates which object declared this attribute.  Attributes are often inherited.
        'Add this Property to all declarations so we can see which class a given attribut
        'object was associated with.
        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property

    End Class 'cTableAttribute

#End Region

End Class

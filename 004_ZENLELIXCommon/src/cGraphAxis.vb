' Holds the settings of one graph axis (label, scale font and colour, secondary axis, linear or
' log type, fixed and zoom limits, visibility, grid lines, tic length, desired increments and
' label units) and shows them in the property grid through nested attributes and converters.
' Copying runs Clone, then the copy constructor, then InitializeMeFrom, which deep-copies the
' child objects or falls back to defaults. Read and Write stream the same fields in one fixed
' order behind a class-version number. After a copy or a read, the child label and secondary axis
' always get their Container pointed back at this axis.
Imports System.ComponentModel
Imports ZENLELIX.Common.Units
Imports ZENLELIX.GlobalConverter
Imports System.Drawing.Design

''' <summary>
''' PropertyNameSorter is the converter for every cGraphAxis, so any grid row holding an axis uses
''' its property order and its string conversions.
''' </summary>
<TypeConverter(GetType(cGraphAxis.PropertyNameSorter))> _
Public Class cGraphAxis
    Inherits cModelBase

#Region "Setup Information"

    'Specify class version
    Private Const s_ClassVersion As Integer = 1

    Private Const CategoryAxis As String = "Graph Axis\0"

    ''' <summary>
    ''' Write stores this as CInt and Read casts it back, so 1 and 2 must keep their numbers in
    ''' saved data. 0 is not a member, and it is what an axis built with New(False) holds until it
    ''' is filled.
    ''' </summary>
    Public Enum eAxisType
        Linear = 1
        Log = 2
    End Enum 'eAxisType

#End Region 'Setup Information

#Region "Private Variables"

    ''' <summary>
    ''' Owned child object: a copy gets its own instance, Read replaces it, and both paths then set
    ''' its Container to this axis.
    ''' </summary>
    Private m_Label As cGraphLabel
    ''' <summary>
    ''' Copies clone the font rather than share it, so changing one axis's font object leaves the
    ''' other axis alone.
    ''' </summary>
    Private m_AxisScaleFont As Font
    Private m_AxisScaleTextColor As Color
    Private m_SecondaryAxis As cGraphSecondaryAxis
    Private m_AxisType As eAxisType
    Private m_Min As Double 'Double - used to store the min value for the axis
    Private m_Max As Double 'Double - used to store the max value for the axis
    ''' <summary>
    ''' The zoom limits are copied and streamed like Min and Max, and all four default to 0.
    ''' </summary>
    Private m_ZoomMin As Double
    Private m_ZoomMax As Double
    Private m_Visible As Boolean
    Private m_GridVisible As Boolean
    Private m_TicLength As Integer
    Private m_NumberIncrementsDesired As Integer 'Integer - used to store the number of axis increments desired with automatic axis scaling
    Private m_UnitsTypeForLabels As cDisplayUnit.eType

#End Region 'Private Variables

#Region "New"

    Public Sub New()

        'Call main class
        Me.New(True)

    End Sub

    ''' <summary>
    ''' Passing False skips Initialize, so every field keeps its language default (Nothing, 0 or
    ''' False) until InitializeMeFrom or Read fills it.
    ''' </summary>
    Public Sub New(ByVal DoInitialize As Boolean)

        'Pass setting to ancestor
        MyBase.New(False)

        If DoInitialize Then

            'Perform complete setup of this object
            Initialize()

        End If

    End Sub

    ''' <summary>
    ''' Copy constructor used by Clone. A Nothing argument falls through InitializeMeFrom to the
    ''' default values.
    ''' </summary>
    Public Sub New(ByVal value As cGraphAxis)

        'Create object without default initialization
        MyBase.New(False)

        'Transfer all values from 'value'
        InitializeMeFrom(value)

    End Sub

#End Region 'New

#Region "Clone, InitializeMe, InitializeMeFrom"

    Public Overrides Function Clone() As cModelBase

        'Return reference to new copy of myself
        Return New cGraphAxis(Me)

    End Function

    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)

        'Transfer base class values
        MyBase.InitializeMeFrom(value)

        ' Stays True unless value really is a cGraphAxis, so Nothing or another cModelBase type
        ' gets the defaults below once the base values are transferred.
        Dim NewAxis As Boolean = True

        'If we have an object to copy...
        If Not value Is Nothing Then

            'Get reference to object we are copying
            Dim Source As cGraphAxis = TryCast(value, cGraphAxis)

            'If we copied an axis...
            If Not Source Is Nothing Then

                NewAxis = False

                'Copy values
                m_Label = Source.m_Label
                If Not m_Label Is Nothing Then
                    ' The copy constructor gives the new axis its own label, so editing the copy's
                    ' label text does not change the source's.
                    m_Label = New cGraphLabel(m_Label)
                End If
                m_AxisScaleFont = Source.m_AxisScaleFont
                If Not m_AxisScaleFont Is Nothing Then
                    ' Font.Clone returns Object, hence the DirectCast back to Font.
                    m_AxisScaleFont = DirectCast(m_AxisScaleFont.Clone, Font)
                End If
                ' Color is a structure, so plain assignment already copies it.
                m_AxisScaleTextColor = Source.m_AxisScaleTextColor
                m_SecondaryAxis = Source.m_SecondaryAxis
                If Not m_SecondaryAxis Is Nothing Then
                    ' Deep copy, like the label, so the two axes do not share one secondary axis.
                    m_SecondaryAxis = New cGraphSecondaryAxis(m_SecondaryAxis)
                End If
                m_AxisType = Source.m_AxisType
                m_Min = Source.m_Min
                m_Max = Source.m_Max
                m_ZoomMin = Source.m_ZoomMin
                m_ZoomMax = Source.m_ZoomMax
                m_Visible = Source.m_Visible
                m_GridVisible = Source.m_GridVisible
                m_TicLength = Source.m_TicLength
                m_NumberIncrementsDesired = Source.m_NumberIncrementsDesired
                m_UnitsTypeForLabels = Source.m_UnitsTypeForLabels

            End If 'Source IsNot Nothing

        End If 'IsNot Nothing

        If NewAxis Then

            'Set default values
            m_Label = New cGraphLabel()
            m_AxisScaleFont = New Font("Arial", 8)
            m_AxisScaleTextColor = Color.Black
            ' Set through the property, whose setter only stores the value, so the effect equals
            ' assigning m_SecondaryAxis directly.
            SecondaryAxis = New cGraphSecondaryAxis()
            m_AxisType = eAxisType.Linear
            ' Min and Max both start at 0, with no range check here or in their setters against
            ' each other.
            m_Min = 0
            m_Max = 0
            m_ZoomMin = 0
            m_ZoomMax = 0
            m_Visible = True
            m_GridVisible = True
            m_TicLength = 5
            m_NumberIncrementsDesired = 10
            m_UnitsTypeForLabels = cDisplayUnit.eType.UnitlessDouble

        End If

        'Fix all containers
        If Not m_Label Is Nothing Then
            ' Without this, a copied label would keep pointing at the source axis, because its own
            ' copy constructor knows nothing of the new owner.
            m_Label.Container = Me
        End If

        If Not m_SecondaryAxis Is Nothing Then
            m_SecondaryAxis.Container = Me
        End If

    End Sub

#End Region 'Clone, InitializeMe, InitializeMeFrom

#Region "Properties"

    <Browsable(True) _
     , cGraphAxis.cDisplayName("Label") _
     , cGraphAxis.cCategory("Graph Axis\0") _
     , cGraphAxis.cDescription("Sets axis label properties") _
    > _
    Public Property Label() As cGraphLabel
        Get
            ' The getter hands out the live object; the setter stores whatever it is given, and
            ' only InitializeMeFrom and Read set the Container.
            Return m_Label
        End Get
        Set(ByVal value As cGraphLabel)
            m_Label = value
        End Set
    End Property

    <cUnit(cDisplayUnit.eType.TextRegular) _
      , cGraphAxis.cCategory("Graph Axis\0") _
      , cGraphAxis.cDescription("Sets axis scale data font properties") _
      , Browsable(True) _
      , cGraphAxis.cDisplayName("Axis Scale Data Font") _
    > _
    Public Property AxisScaleFont() As Font
        Get
            Return m_AxisScaleFont
        End Get
        Set(ByVal value As Font)
            m_AxisScaleFont = value
        End Set
    End Property

    <cUnit(cDisplayUnit.eType.TextRegular) _
      , cGraphAxis.cDescription("Sets axis scale data text color") _
      , Browsable(True) _
      , cGraphAxis.cDisplayName("Axis Scale Data Color") _
      , cGraphAxis.cCategory("Graph Axis\0") _
    > _
    Public Property AxisScaleTextColor() As Color
        Get
            Return m_AxisScaleTextColor
        End Get
        Set(ByVal value As Color)
            m_AxisScaleTextColor = value
        End Set
    End Property

    <Browsable(True) _
     , cGraphAxis.cDisplayName("Secondary Axis") _
     , cGraphAxis.cDescription("Sets secondary horizontal axis properties") _
     , cGraphAxis.cCategory("Graph Axis\0") _
    > _
    Public Property SecondaryAxis() As cGraphSecondaryAxis
        Get
            Return m_SecondaryAxis
        End Get
        Set(ByVal value As cGraphSecondaryAxis)
            m_SecondaryAxis = value
        End Set
    End Property

    <Browsable(True) _
      , cUnit(cDisplayUnit.eType.TextRegular) _
      , cGraphAxis.cCategory("Graph Axis\0") _
      , cGraphAxis.cDescription("Sets the axis type to Linear or Log") _
      , cGraphAxis.cDisplayName("Axis Type") _
    > _
    Public Property AxisType() As eAxisType
        Get
            Return m_AxisType
        End Get
        Set(ByVal value As eAxisType)
            m_AxisType = value
        End Set
    End Property

    ''' <summary>
    ''' The calculator editor and global converter govern how the grid shows and edits this Double;
    ''' the setter itself accepts any value.
    ''' </summary>
    <cGraphAxis.cCategory("Graph Axis\0") _
        , Browsable(True) _
        , cGraphAxis.cDescription("Sets the minimum value displayed on the axis") _
        , TypeConverter(GetType(cGlobalConverter)) _
        , Editor(GetType(cCalculatorEditor), GetType(UITypeEditor)) _
    > _
    <cUnit(cDisplayUnit.eType.UnitlessDouble)> _
    <cGraphAxis.cDisplayName("Minimum Axis Value")> Public Property Min() As Double
        Get
            Return m_Min
        End Get
        Set(ByVal value As Double)
            m_Min = value
        End Set
    End Property

    <Browsable(True) _
        , TypeConverter(GetType(cGlobalConverter)) _
        , Editor(GetType(cCalculatorEditor), GetType(UITypeEditor)) _
        , cGraphAxis.cDescription("Sets the maximum value displayed on the axis") _
        , cGraphAxis.cCategory("Graph Axis\0") _
        , cGraphAxis.cDisplayName("Maximum Axis Value") _
    > _
    <cUnit(cDisplayUnit.eType.UnitlessDouble)> _
    Public Property Max() As Double
        Get
            Return m_Max
        End Get
        Set(ByVal value As Double)
            m_Max = value
        End Set
    End Property

    ''' <summary>
    ''' Friend and Browsable(False), so this never appears in the grid, yet it is still copied and
    ''' saved with the axis.
    ''' </summary>
    <Browsable(False)> Friend Property ZoomMin() As Double
        Get
            Return m_ZoomMin
        End Get
        Set(ByVal value As Double)
            m_ZoomMin = value
        End Set
    End Property

    <Browsable(False)> Friend Property ZoomMax() As Double
        Get
            Return m_ZoomMax
        End Get
        Set(ByVal value As Double)
            m_ZoomMax = value
        End Set
    End Property

    <Browsable(True) _
       , cGraphAxis.cCategory("Graph Axis\0") _
       , cGraphAxis.cDescription("Sets axis scale data visibility") _
       , cGraphAxis.cDisplayName("Axis Scale Data Visible") _
       , TypeConverter(GetType(cYesNoTypeConverter)) _
    > _
    <cUnit(cDisplayUnit.eType.TextYesNo)> Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            m_Visible = value
        End Set
    End Property

    <Browsable(True) _
     , cGraphAxis.cDisplayName("Grid Lines Visible") _
     , cGraphAxis.cCategory("Graph Axis\0") _
     , cGraphAxis.cDescription("Sets the the visibility of the axis grid lines") _
     , TypeConverter(GetType(cYesNoTypeConverter)) _
    > _
    <cUnit(cDisplayUnit.eType.TextYesNo)> Public Property GridVisible() As Boolean
        Get
            Return m_GridVisible
        End Get
        Set(ByVal value As Boolean)
            m_GridVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Its cUnit attribute carries a CanNotBeLessThan minimum check; the setter itself stores any
    ''' integer.
    ''' </summary>
    <Browsable(True) _
    , cGraphAxis.cDisplayName("Tic Length") _
    , cGraphAxis.cCategory("Graph Axis\0") _
    , cGraphAxis.cDescription("Sets the axis tic length in pixels") _
    , TypeConverter(GetType(cGlobalConverter)) _
        , Editor(GetType(cCalculatorEditor), GetType(UITypeEditor)) _
    > _
    <cUnit(cDisplayUnit.eType.UnitlessLong, cUnitAttribute.eCheckMin.CanNotBeLessThan)> Public Property TicLength() As Integer
        Get
            Return m_TicLength
        End Get
        Set(ByVal value As Integer)
            m_TicLength = value
        End Set
    End Property

    ''' <summary>
    ''' Its cUnit uses the stricter CanNotBeLessThanOrEqualTo check. The default from
    ''' InitializeMeFrom is 10.
    ''' </summary>
    <Browsable(True) _
      , cGraphAxis.cDisplayName("Number Tic Increments Desired") _
      , cGraphAxis.cCategory("Graph Axis\0") _
      , cGraphAxis.cDescription("Sets the number of axis increments desired when the axis type is Linear.  The program will internally reduce this if the spacing is too tight.") _
      , TypeConverter(GetType(cGlobalConverter)) _
      , Editor(GetType(cCalculatorEditor), GetType(UITypeEditor)) _
    > _
    <cUnit(cDisplayUnit.eType.UnitlessLong, cUnitAttribute.eCheckMin.CanNotBeLessThanOrEqualTo)> Public Property NumberIncrementsDesired() As Integer
        Get
            Return m_NumberIncrementsDesired
        End Get
        Set(ByVal value As Integer)
            m_NumberIncrementsDesired = value
        End Set
    End Property

    ''' <summary>
    ''' Friend, unlike the other grid properties, and it sits in the "General" category rather than
    ''' the axis category.
    ''' </summary>
    <Browsable(True) _
      , cGraphAxis.cCategory("General") _
      , cGraphAxis.cDescription("Sets the units type for labels") _
      , cGraphAxis.cDisplayName("Units Type For Labels") _
    > _
    Friend Property UnitsTypeForLabels() As cDisplayUnit.eType
        Get
            Return m_UnitsTypeForLabels
        End Get
        Set(ByVal value As cDisplayUnit.eType)
            m_UnitsTypeForLabels = value
        End Set
    End Property

#End Region 'Properties

#Region "Stream Input/Output"

    ''' <summary>
    ''' Only data whose class version equals s_ClassVersion is read; a newer or older number throws
    ''' UnknownVersion before any field changes.
    ''' </summary>
    Public Overrides Sub Read(ByVal stream As IStreamRead)

        'If we have nothing then throw exception
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        Dim ClassVersion As Integer
        ' Enum fields go through this Int32 because they are stored as plain integers.
        Dim Temp As Int32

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
                .Read("m_Label", m_Label)
                ' The fields must be read in exactly the order Write writes them, since the stream
                ' is walked field by field.
                .Read("m_AxisScaleFont", m_AxisScaleFont)
                .Read("m_AxisScaleTextColor", m_AxisScaleTextColor)
                .Read("m_SecondaryAxis", m_SecondaryAxis)
                .Read("m_AxisType", Temp)
                ' An integer outside the enum is cast without complaint, so a bad stored value
                ' ends up in m_AxisType as is.
                m_AxisType = CType(Temp, eAxisType)
                .Read("m_Min", m_Min)
                .Read("m_Max", m_Max)
                .Read("m_ZoomMin", m_ZoomMin)
                .Read("m_ZoomMax", m_ZoomMax)
                .Read("m_Visible", m_Visible)
                .Read("m_GridVisible", m_GridVisible)
                .Read("m_TicLength", m_TicLength)
                .Read("m_NumberIncrementsDesired", m_NumberIncrementsDesired)
                .Read("m_UnitsTypeForLabels", Temp)
                m_UnitsTypeForLabels = CType(Temp, cDisplayUnit.eType)

            Else

                'Unexpected, no known file version to read from
                Throw New cException(cException.eType.UnknownVersion)

            End If 'Version check

            ' Closes the block that ReadStart opened, matching WriteStart and WriteEnd in Write.
            .ReadEnd()

        End With 'stream

        ' The label and secondary axis read above are new objects; point them back at this axis.
        If Not m_Label Is Nothing Then m_Label.Container = Me
        If Not m_SecondaryAxis Is Nothing Then m_SecondaryAxis.Container = Me

    End Sub

    ''' <summary>
    ''' Writes the type name, version, base data and then every field in the order Read expects; any
    ''' field added here must be added to Read at the same place.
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
            .Write("m_Label", CType(m_Label, cModelBase))
            ' Labels and secondary axes are cast to cModelBase so the Write overload for model
            ' objects is chosen.
            .Write("m_AxisScaleFont", m_AxisScaleFont)
            .Write("m_AxisScaleTextColor", m_AxisScaleTextColor)
            .Write("m_SecondaryAxis", CType(m_SecondaryAxis, cModelBase))
            .Write("m_AxisType", CInt(m_AxisType))
            .Write("m_Min", m_Min)
            .Write("m_Max", m_Max)
            .Write("m_ZoomMin", m_ZoomMin)
            .Write("m_ZoomMax", m_ZoomMax)
            .Write("m_Visible", m_Visible)
            .Write("m_GridVisible", m_GridVisible)
            .Write("m_TicLength", m_TicLength)
            .Write("m_NumberIncrementsDesired", m_NumberIncrementsDesired)
            ' Stored through CInt, mirroring the Temp read and cast in Read.
            .Write("m_UnitsTypeForLabels", CInt(m_UnitsTypeForLabels))

            .WriteEnd()

        End With 'stream

    End Sub

#End Region 'Stream Input/Output

#Region "Public Methods"

    ''' <summary>
    ''' An empty string keeps the axis object itself from showing text wherever ToString is used;
    ''' the grid row text comes from PropertyNameSorter.ConvertTo.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ""
    End Function

#End Region 'Public Methods

#Region "PropertyNameSorter Class"

    ''' <summary>
    ''' Sets SortOrder to the property names in the order handed to cPropertyNameSorterBase, and
    ''' adds string conversions so the axis row shows and accepts its label text.
    ''' </summary>
    Public Class PropertyNameSorter
        Inherits cPropertyNameSorterBase

        'Constructor, set order here
        Public Sub New()

            'Set the properties to sort
            SortOrder = New String() _
            {"AxisType" _
             , "Label" _
             , "UnitsTypeForLabels" _
             , "Visible" _
             , "GridVisible" _
             , "Max" _
             , "Min" _
             , "AxisScaleFont" _
             , "AxisScaleTextColor" _
             , "NumberIncrementsDesired" _
             , "TicLength" _
             , "SecondaryAxis" _
            }

        End Sub

        Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
            'can convert strings
            If sourceType Is GetType(String) Then Return True
            ' Other source types go to the base sorter.
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object

            Dim pString As String
            Dim newGraph As cGraph
            Dim axis As cGraphAxis = Nothing

            ' Only strings are handled here; any other value falls through to the base ConvertFrom
            ' at the end.
            If TypeOf value Is String Then
                'Test our context
                If context Is Nothing Then

                    'if there is no context then return the original value
                    Return value

                End If

                'Cast value as string
                pString = DirectCast(value, String)
                newGraph = New cGraph()
                'try to find the graph
                newGraph = TryCast(context.Instance, cGraph)
                If Not newGraph Is Nothing Then
                    ' context.Instance is the object that owns the edited property. Only when it
                    ' is a cGraph and the row is XAxis or YAxis is an axis found; any other name
                    ' leaves axis as Nothing.
                    Select Case context.PropertyDescriptor.Name
                        Case "XAxis"
                            axis = newGraph.XAxis
                        Case "YAxis"
                            axis = newGraph.YAxis
                    End Select
                End If

                'if we got an axis return the axis
                If Not axis Is Nothing Then
                    ' For example, typing Time in a graph's XAxis row sets that graph's X axis
                    ' label text to Time and returns the same axis object, so the grid writes back
                    ' the instance it already held.
                    axis.Label.Text = pString
                    Return axis
                End If

            End If

            ' Reached for non-strings, for owners that are not a cGraph, and for property names
            ' other than XAxis and YAxis.
            Return MyBase.ConvertFrom(context, culture, value)

        End Function

        Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            ' Without a context the value comes back unchanged; with one, the label text is
            ' returned whatever destinationType was asked for.
            If context Is Nothing Then Return value
            'return text for our class
            Dim Ax As cGraphAxis = DirectCast(value, cGraphAxis)
            ' Requires value to be a cGraphAxis with a non-Nothing Label, which InitializeMeFrom's
            ' defaults and copies provide.
            Return Ax.Label.Text
        End Function

        Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
            'can convert to axis
            If destinationType Is GetType(cGraphAxis) Then Return True
            ' Any destination other than cGraphAxis is left to the base sorter.
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

    End Class

#End Region

#Region "LabelConverter Class"

    ''' <summary>
    ''' Turns typed text into label text. When the owner is a cGraph, the label is that graph's
    ''' Title; when it is a cGraphAxis, the label is that axis's Label.
    ''' </summary>
    Friend Class LabelConverter
        Inherits ExpandableObjectConverter

        'Can convert to some string
        Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
            If sourceType Is GetType(String) Then Return True
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        'Converts from some string
        Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object

            Dim pString As String
            Dim myGraph As cGraph
            Dim myLabel As cGraphLabel

            'If we can convert this string
            If TypeOf value Is String Then
                'Test our context
                If context Is Nothing Then

                    'if there is no context then return the original value
                    Return value

                End If

                'Cast value as string
                pString = DirectCast(value, String)
                myGraph = New cGraph()
                myLabel = New cGraphLabel()
                'try to find the label
                myGraph = TryCast(context.Instance, cGraph)
                If Not myGraph Is Nothing Then
                    myLabel = myGraph.Title
                Else
                    Dim myAxis As New cGraphAxis()
                    ' If the owner is neither a graph nor an axis, myLabel keeps the fresh label
                    ' created above, so that detached label receives the text and is returned.
                    myAxis = TryCast(context.Instance, cGraphAxis)
                    If Not myAxis Is Nothing Then
                        myLabel = myAxis.Label
                    End If
                End If


                'if we got a label then change the user text
                If Not myLabel Is Nothing Then

                    ' The existing label is changed in place and returned, so the owner keeps its
                    ' same label instance.
                    myLabel.Text = pString
                    'return the label object
                    Return myLabel

                End If

            End If

            'call base for anything else and return the result
            Return MyBase.ConvertFrom(context, culture, value)

        End Function

        'Convert to string,
        Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            'just return text for our class
            If context Is Nothing Then Return value
            ' Assumes value is a cGraphLabel; its Text becomes the row text.
            Dim y As cGraphLabel = DirectCast(value, cGraphLabel)
            Return y.Text
        End Function

        Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
            ' Other destination types are decided by ExpandableObjectConverter.
            If destinationType Is GetType(cGraphLabel) Then Return True
            'call base for anything else
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

    End Class

#End Region

#Region "Attributes"

    '''<exclude/>
    Public Class cDescriptionAttribute
        Inherits ZENLELIX.Common.cDescriptionAttribute
        ''' <summary>
        ''' Lets properties here write cGraphAxis.cDescription("..."); VB drops the Attribute suffix
        ''' when the attribute is used.
        ''' </summary>
        Public Sub New(ByVal Description As String)
            MyBase.New(Description)
        End Sub
        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                ' MyType reports cGraphAxis so the base attribute knows which class declared it.
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class 'cDescriptionAttribute

    '''<exclude/>
    Public Class cCategoryAttribute
        Inherits ZENLELIX.Common.cCategoryAttribute
        ''' <summary>
        ''' Backs the cGraphAxis.cCategory("Graph Axis\0") entries on the properties above.
        ''' </summary>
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
        ''' <summary>
        ''' Backs the cGraphAxis.cDisplayName entries, which give each grid row its shown name.
        ''' </summary>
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
            ' Passes both arguments straight to the common table attribute;
            ' RepeatFieldAtTableBreaks defaults to False when left out.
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

' Base class for model objects that are edited in a property grid and saved through stream
' interfaces. Each instance carries a GUID, an Alive flag and a Container link to its parent. The
' constructors, Initialize and InitializeFrom all go through the overridable InitializeMeFrom;
' derived classes extend it by calling the base first and then setting their own fields. Read and
' Write each wrap one versioned block, and derived classes nest this block inside their own, so
' the field order in Write must match Read. The attribute helpers find a property's cUnit
' attribute by name, which decides how values are converted for display and back.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ZENLELIX.xForm

Public MustInherit Class cModelBase 'Inherits System.ComponentModel.ExpandableObjectConverter
    Inherits ExpandableObjectConverter
    Implements ICloneable
    ''' <summary>
    ''' Version stamp that Write puts in the block. Read accepts exactly this value and throws for
    ''' any other, whether older or newer.
    ''' </summary>
    Private Const s_ClassVersion As Int32 = 1
    '
    Private m_Guid As String
    ''' <summary>
    ''' Read sets this to True and fresh initialization sets it to False. The collection's ToString,
    ''' CheckAnyAlive and Clean use it to decide which items count and which are kept.
    ''' </summary>
    Private m_Alive As Boolean
    ''' <summary>
    ''' Parent link that ContainerOfType and cModelNamed walk up. InitializeMeFrom does not copy it,
    ''' so a copy starts unattached until its new owner sets it.
    ''' </summary>
    Private m_Container As cModelBase
    '
    'Category Types
    Protected Const CategoryMisc As String = "Miscellaneous\0"
    '==================================================================================================================

#Region " Constructor "
    ''' <summary>
    ''' Each derived class returns a full copy. ICloneable.Clone and the collection's deep copy both
    ''' call this.
    ''' </summary>
    Public MustOverride Function Clone() As cModelBase
    Public Sub New()
        Me.New(True)
    End Sub
    '
    Public Sub New(ByVal DoInitialize As Boolean)
        MyBase.New()
        '
        m_Container = Nothing
        '
        If DoInitialize Then
            ' Derived constructors pass False here and call Initialize after their own setup.
            ' Otherwise this virtual call would reach their override first, and their constructor
            ' would then reset what it had set; the collection, for example, sets m_Data to
            ' Nothing after this call.
            Initialize()
        End If
    End Sub
    '
    Public Sub New(ByVal value As cModelBase)
        ' Copy constructor. InitializeMeFrom is overridable, so every level of the override chain
        ' copies its own fields. A Nothing value gives fresh state with a new GUID.
        MyBase.New()
        '
        InitializeMeFrom(value)
    End Sub
    '
    Private Function Clone1() As Object Implements System.ICloneable.Clone
        ' Sends ICloneable.Clone to the typed Clone that each derived class must supply.
        Return Clone()
    End Function
    '
    Public Sub Initialize()
        ' Passing Nothing selects the fresh-object branch at every level of the override chain.
        InitializeMeFrom(Nothing)
    End Sub
    '
    Public Sub InitializeFrom(ByVal value As cModelBase)
        InitializeMeFrom(value)
    End Sub
    '
    Protected Overridable Sub InitializeMeFrom(ByVal value As cModelBase)
        ' Copy branch: takes the GUID and the Alive flag from any cModelBase. The Container is
        ' left as it is.
        If value IsNot Nothing Then
            m_Guid = value.m_Guid
            m_Alive = value.m_Alive
        Else
            'Constructing
            If m_Guid Is Nothing Then
                ' A GUID that already exists and is not empty is kept, so a second Initialize
                ' resets the other fields without changing identity. Nothing or an empty string
                ' gets a new GUID.
                m_Guid = System.Guid.NewGuid.ToString
            ElseIf m_Guid = "" Then
                m_Guid = System.Guid.NewGuid.ToString
            End If
            ' A freshly initialized object is not alive until Read or a caller sets Alive.
            m_Alive = False
        End If
    End Sub

#End Region

#Region " Properties "
    ''' <summary>
    ''' Nested attribute types that override MyType to return cModelBase. The properties of this
    ''' class use them in place of the shared attribute bases.
    ''' </summary>
    Public Class cDescriptionAttribute
        Inherits ZENLELIX.Common.cDescriptionAttribute
        '
        Public Sub New(ByVal Description As String)
            MyBase.New(Description)
        End Sub
        '
        Protected Overrides ReadOnly Property MyType As Type
            Get
                Return GetType(cModelBase)
            End Get
        End Property
    End Class
    '
    Public Class cCategoryAttribute
        Inherits ZENLELIX.Common.cCategoryAttribute
        '
        Public Sub New(ByVal CategoryData As String)
            MyBase.New(CategoryData)
        End Sub
        '
        Protected Overrides ReadOnly Property MyType As Type
            Get
                Return GetType(cModelBase)
            End Get
        End Property
    End Class
    '
    Public Class cDisplayNameAttribute
        Inherits ZENLELIX.Common.cDisplayNameAttribute
        '
        Public Sub New(ByVal DisplayText As String)
            MyBase.New(DisplayText)
        End Sub
        '
        Protected Overrides ReadOnly Property MyType As Type
            Get
                Return GetType(cModelBase)
            End Get
        End Property
    End Class
    '
    Public Class cTableAttribute
        Inherits ZENLELIX.Common.cTableAttribute
        '
        Public Sub New(ByVal DefaultUserFieldName As String, Optional ByVal RepeatFieldAtTableBreaks As Boolean = False)
            MyBase.New(DefaultUserFieldName, RepeatFieldAtTableBreaks)
        End Sub
        '
        Protected Overrides ReadOnly Property MyType As Type
            Get
                Return GetType(cModelBase)
            End Get
        End Property
    End Class
    '
    <cModelBase.cDisplayName("GUID")> _
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.ReadOnly(False)>
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None)>
    <cModelBase.cCategory(CategoryMisc)>
    <cModelBase.cDescription("Unique identifier for the item.")>
    Public Property Guid() As String
        Get
            Return (m_Guid)
        End Get
        Set(ByVal value As String)
            m_Guid = value
        End Set
    End Property
    '
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property Alive() As Boolean
        Get
            Return (m_Alive)
        End Get
        Set(ByVal value As Boolean)
            m_Alive = value
        End Set
    End Property
    '
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.Browsable(False)> _
    Public Overridable Property Container() As cModelBase
        Get
            Return (m_Container)
        End Get
        Set(ByVal value As cModelBase)
            ' Every branch except the same-instance one stores the value, so the net effect is a
            ' plain assignment. cModelNamed overrides this property so that it also finds its
            ' IUpdate ancestor.
            If value Is Nothing Then
                m_Container = Nothing
            ElseIf m_Container Is Nothing Then
                m_Container = value
            ElseIf Object.ReferenceEquals(value, m_Container) Then
                Exit Property
            Else
                m_Container = value
            End If
        End Set
    End Property
    '
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    Friend ReadOnly Property Model() As cStructuralModel
        Get
            ' Returns the application-wide object model from xApplication, not anything held by
            ' this instance.
            Return xApplication.ObjectModel
        End Get
    End Property
    '
    Protected Function ContainerOfType(Of T As cModelBase)() As T
        Dim P As cModelBase
        '
        P = Me.Container
        ' The search starts from the parent, so the object itself is never returned. It climbs
        ' until an ancestor is a T and returns Nothing if the chain ends first.
        If P Is Nothing Then Return Nothing
        '
        Do While Not TypeOf P Is T
            P = P.Container
            If P Is Nothing Then Return Nothing
        Loop
        '
        Return CType(P, T)
    End Function
#End Region

#Region " Read/Write "
    Public Overridable Sub Read(ByVal stream As IStreamRead)
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)
        '
        Dim scriptVersion As Int32
        '
        With stream
            .ReadStart()
            '
            .Read("s_ClassVersion", scriptVersion)
            ' Only a block written with exactly this version is read. Both higher and lower
            ' versions throw UnknownVersion.
            If scriptVersion > s_ClassVersion Then
                Throw New cException(cException.eType.UnknownVersion)
            ElseIf scriptVersion = s_ClassVersion Then
                .Read("m_Guid", m_Guid)
                ' Anything loaded from a stream counts as alive, unlike a freshly initialized
                ' object.
                m_Alive = True
            Else
                Throw New cException(cException.eType.UnknownVersion)
            End If
            ' Closes the block that ReadStart opened. Derived Read methods call this method inside
            ' their own block, so the nesting must mirror Write.
            .ReadEnd()
        End With
    End Sub
    '
    Public Overridable Sub Write(ByVal stream As IStreamWrite)
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)
        '
        With stream
            ' Tags the block with the runtime type name. The version and the GUID follow in the
            ' same order that Read takes them.
            .WriteStart(Me.GetType.ToString)
            .Write("s_ClassVersion", s_ClassVersion)
            .Write("m_Guid", m_Guid)
            .WriteEnd()
        End With
    End Sub
#End Region

#Region " Attributes "
    ''' <summary>
    ''' The signature matches the property grid's PropertyValueChanged event, so it can be hooked up
    ''' directly. It passes the changed property's name and its old value to UpdateValues.
    ''' </summary>
    Public Overridable Sub PropertyValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        If e Is Nothing Then Exit Sub
        'Apply custom attributes and initialize the new value
        Me.UpdateValues(e.ChangedItem.PropertyDescriptor.Name, e.OldValue)
    End Sub
    '
    Protected Sub SetAttributes(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
        ' When there are no event args, sender is taken as the property name itself through CStr.
        ' This lets code call the method without a grid event.
        If e Is Nothing Then
            SetAttributes(CStr(sender))
        Else
            SetAttributes(e.ChangedItem.PropertyDescriptor.Name)
        End If
    End Sub
    '
    Protected Enum eSetAttributesFor
        ''' <summary>
        ''' Tells SetAttributes whether attributes are being set for the property grid or for a
        ''' table. SetAttributesForPropertyGrid and SetAttributesForTable each pass one of these
        ''' values.
        ''' </summary>
        PropertyGrid = 1
        Table = 2
    End Enum
    '
    Protected Overridable Sub SetAttributes(Optional ByVal PropertyName As String = "", Optional ByVal setAttributesFor As eSetAttributesFor = eSetAttributesFor.PropertyGrid)
    End Sub
    '
    'NOTE: There will be times when property values are set by something other than a control (form load)
    'NOTE: SPECIFIC ITEMS SHOULD BE UPDATED
    Public Overridable Sub UpdateValues(Optional ByVal PropertyName As String = "", Optional ByVal oldValue As Object = Nothing)
        '
        'Should anything else chage based on the current change???
        '
        'Typically this will be overriden (Not calling MyBase.UpdateValues) for certain
        'non-handled values.
    End Sub
    '
    Public Overridable Function ConvertTo(ByVal PropertyName As String, ByVal PropertyValue As Object, ByVal ConvertUnits As Boolean, ByVal ShowFormatted As Boolean, Optional ByVal MyUnitsType As cDisplayUnit.eType = Nothing) As Object
        ' An eType of Nothing is its zero value and is taken as not supplied, so the type is then
        ' read from the property's cUnit attribute. The checks run in this order: Yes/No text, any
        ' enum value (shown by its description), text types and UnitlessLong (returned unchanged),
        ' and then numeric values through CDbl.
        Dim MyEnumType As Type
        '
        If MyUnitsType = Nothing Then
            Me.GetUnitsType(PropertyName, MyUnitsType, MyEnumType)
        End If
        'TextYesNo
        If MyUnitsType = cDisplayUnit.eType.TextYesNo Then
            'This handles conversion
            Return (xForm.DBYesNo(PropertyValue))
        ElseIf TypeOf (PropertyValue) Is [Enum] Then
            Return cEnumTypeConverter.GetEnumDescription(PropertyValue)
        ElseIf cDisplayUnit.UnitsTypeIsText(MyUnitsType) Then
            Return (PropertyValue)
        ElseIf MyUnitsType = cDisplayUnit.eType.UnitlessLong Then
            Return (PropertyValue)
        ElseIf ConvertUnits And ShowFormatted Then
            ' Both flags True gives unit conversion plus formatting. ConvertUnits alone converts
            ' without formatting, ShowFormatted alone formats in stored units, and neither flag
            ' returns the raw value. CDbl throws if the value is not numeric.
            Return (cDisplayUnit.GetDisplayValue(CDbl(PropertyValue), MyUnitsType))
        ElseIf ConvertUnits Then
            Return (cDisplayUnit.GetDisplayValueWithNoFormatting(CDbl(PropertyValue), MyUnitsType))
        ElseIf ShowFormatted Then
            Return (cDisplayUnit.GetDisplayValueWithNoConversion(CDbl(PropertyValue), MyUnitsType))
        Else
            Return (PropertyValue)
        End If
    End Function
    '
    Public Overridable Function ConvertFrom(ByVal PropertyName As String, ByVal Value As Object, ByVal ConvertUnits As Boolean, Optional ByVal MyUnitsType As cDisplayUnit.eType = Nothing, Optional ByVal MyEnumType As Type = Nothing) As Object
        ' This is the reverse of ConvertTo. If either type is missing and the property is found,
        ' the lookup overwrites both, so a supplied units type is replaced whenever MyEnumType is
        ' Nothing.
        If MyUnitsType = Nothing Or MyEnumType Is Nothing Then
            Me.GetUnitsType(PropertyName, MyUnitsType, MyEnumType)
        End If
        If MyUnitsType = cDisplayUnit.eType.TextYesNo Then
            'This handles conversion
            If StrComp(CStr(Value), xForm.DBYesNo(True), vbTextCompare) = 0 Then
                ' Case-insensitive match against the Yes text from DBYesNo(True). Any other text,
                ' including an empty string, gives False.
                Return (True)
            Else
                Return (False)
            End If
        ElseIf MyEnumType IsNot Nothing Then
            ' The enum type comes from the property's own type, so an enum property is parsed from
            ' its description before the units type is looked at.
            Return (cEnumTypeConverter.GetEnumIntegerValueFromDescription(MyEnumType, CStr(Value)))
        ElseIf cDisplayUnit.UnitsTypeIsText(MyUnitsType) Then
            ' For text properties, Nothing and DBNull both become an empty string.
            If Value Is Nothing Then Return ("")
            If TypeOf (Value) Is DBNull Then Return ("")
            Return (Value)
        ElseIf MyUnitsType = cDisplayUnit.eType.UnitlessLong Then
            Return (Value)
        ElseIf ConvertUnits Then
            ' Parses the display text and converts it from display units back to stored units.
            Return (cDisplayUnit.SetDisplayValue(CStr(Value), MyUnitsType))
        Else
            Return (Value)
        End If
    End Function
    '
    Public Overridable Sub GetDescriptionList(ByVal PropertyName As String, ByRef DescriptionList() As String, Optional ByRef SortType As cComboBoxEditor.eSortType = cComboBoxEditor.eSortType.None)
    End Sub
    '
    Public Sub SetAttributesForPropertyGrid(Optional ByVal PropertyName As String = "")
        Me.SetAttributes(PropertyName, eSetAttributesFor.PropertyGrid)
    End Sub
    Public Sub SetAttributesForTable(Optional ByVal PropertyName As String = "")
        Me.SetAttributes(PropertyName, eSetAttributesFor.Table)
    End Sub
#End Region

#Region " Attribute Helper Methods "
    ''' <summary>
    ''' Looks up the property by name on the runtime type through TypeDescriptor. A missing cUnit
    ''' attribute means TextRegular, and the enum type is set only for enum-typed properties. If no
    ''' property has that name, both ByRef arguments keep what the caller passed.
    ''' </summary>
    Private Sub GetUnitsType(ByVal PropertyName As String, ByRef MyUnitsType As cDisplayUnit.eType, ByRef MyEnumType As Type)
        Dim MyPropertyDescriptor As PropertyDescriptor
        '
        MyPropertyDescriptor = TypeDescriptor.GetProperties(Me.GetType)(PropertyName)
        If MyPropertyDescriptor IsNot Nothing Then
            Dim MyUnitAttribute As cUnitAttribute
            '
            MyUnitAttribute = TryCast(MyPropertyDescriptor.Attributes(GetType(cUnitAttribute)), cUnitAttribute)
            If MyUnitAttribute IsNot Nothing Then
                MyUnitsType = MyUnitAttribute.CurrentUnitsType
            Else
                MyUnitsType = cDisplayUnit.eType.TextRegular
            End If
            If MyPropertyDescriptor.PropertyType.IsEnum Then
                MyEnumType = MyPropertyDescriptor.PropertyType
            Else
                MyEnumType = Nothing
            End If
        End If
    End Sub
    '
    Protected Function ContainsProperty(Of TObject, T)(ByVal PropertyName As String, ByVal p As System.Linq.Expressions.Expression(Of Func(Of TObject, T))) As Boolean
        ' Compares the name, ignoring case, with the property that the lambda expression selects.
        Return (StrComp(PropertyName, GetPropertyName(p), vbTextCompare) = 0)
    End Function
    '
    Private Function GetPropertyName(Of TObject, T)(ByVal p As System.Linq.Expressions.Expression(Of Func(Of TObject, T))) As String
        Return cReflectionHelper.GetPropertyName(p)
    End Function
    '
    Protected Function ModifyAttributeBrowsable(Of TObject, T)(ByVal p As System.Linq.Expressions.Expression(Of Func(Of TObject, T)), ByVal Value As Boolean) As Boolean
        ' Changes a property's Browsable value at run time by writing, through reflection, a
        ' non-public field of the BrowsableAttribute instance that its descriptor holds. Returns
        ' True only when a field was found and written, and False when the property, the
        ' descriptor or an own attribute instance is missing.
        Dim MyBrowsableAttribute As BrowsableAttribute
        Dim MyField As System.Reflection.FieldInfo
        Dim MyWorkingType As Type
        Dim MyPropertyInfo As System.Reflection.PropertyInfo
        Dim MyPropertyDescriptor As PropertyDescriptor
        Dim MyPropertyName As String

        'Get the type of the class
        MyWorkingType = Me.GetType

        'Get the property information
        MyPropertyName = GetPropertyName(p)
        MyPropertyInfo = MyWorkingType.GetProperty(MyPropertyName)
        If MyPropertyInfo IsNot Nothing Then
            'Get the property descriptor
            MyPropertyDescriptor = TypeDescriptor.GetProperties(MyWorkingType)(MyPropertyInfo.Name)
            If MyPropertyDescriptor IsNot Nothing Then
                'Get the browsable attribute
                MyBrowsableAttribute = TryCast(MyPropertyDescriptor.Attributes(GetType(BrowsableAttribute)), BrowsableAttribute)
                ' Default, Yes and No are shared static instances, and writing into one would
                ' change it wherever it is used. So only an attribute instance belonging to this
                ' property is changed.
                If MyBrowsableAttribute IsNot Nothing AndAlso Not Object.ReferenceEquals(MyBrowsableAttribute, BrowsableAttribute.Default) AndAlso Not Object.ReferenceEquals(MyBrowsableAttribute, BrowsableAttribute.Yes) AndAlso Not Object.ReferenceEquals(MyBrowsableAttribute, BrowsableAttribute.No) Then
                    'Access the value field holding browsable ("browsable" on .NET Framework, the
                    'auto-property's backing field on Mono)
                    MyField = MyBrowsableAttribute.GetType.GetField("Browsable", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.IgnoreCase)
                    If MyField Is Nothing Then MyField = MyBrowsableAttribute.GetType.GetField("<Browsable>k__BackingField", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
                    If MyField IsNot Nothing Then
                        'Set the value
                        MyField.SetValue(MyBrowsableAttribute, Value)
                        Return (True)
                    End If
                End If
            End If
        End If
        '
        Return (False)
    End Function
#End Region

End Class

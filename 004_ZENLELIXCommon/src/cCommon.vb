Imports System.Windows.Forms
Imports System.Text

' ********************************************************************************************************
' *** These are common classes and enumerations that might be or should be used by multiple projects. ***
' ******************************************************************************************************** 

#Region "cCategoryAttribute"
''' <summary>
''' Category text has the form "Name" or "Name\Level". The part before the first backslash is
''' translated using the derived class's MyType, and Level sets the sort level.
''' </summary>
Public MustInherit Class cCategoryAttribute : Inherits System.ComponentModel.CategoryAttribute

  Private m_Category As String
  Private m_SortLevel As Integer

  Public Sub New(ByVal CategoryData As String)
    MyBase.New(CategoryData)

    ' InStr is 1-based. For "Loads\2", pos is 6, so the name is "Loads" and the level text is
    ' "2". With no backslash the sort level stays 0.
    Dim pos As Integer = InStr(1, CategoryData, "\")
    If pos = 0 Then
      m_Category = CategoryData
    Else
      m_Category = CategoryData.Substring(0, pos - 1)
      ' Math.Abs turns a negative level into a positive one, so "Loads\-2" gives the same level
      ' as "Loads\2".
      m_SortLevel = Math.Abs(xMath.CLngX(CategoryData.Substring(pos, CategoryData.Length - pos)))
    End If
  End Sub

  Protected MustOverride ReadOnly Property MyType() As System.Type

  Protected Overrides Function GetLocalizedString(ByVal value As String) As String
    'This sort of works... but the indenting is not seen because the tool/category isn't indented
    'Telerik has a solution at http://www.telerik.com/help/winforms/propertygrid-customizing-the-grid-functionality.html#getting_and_setting_the_dropstate_of_the_property's_category_folder

    Dim sFill As String = ChrW(31) & " "
    ' Each sort level adds ChrW(31) and a space before the translated name. Level 0 adds
    ' nothing.
    Dim sb As New StringBuilder, i As Integer
    For i = 1 To m_SortLevel
      sb.Append(sFill)
    Next
    sb.Append(xForm.GetTranslation(m_Category, Me.MyType.FullName))
    ' Each level also adds two trailing spaces. At level 2, "Loads" becomes two ChrW(31)+space
    ' pairs, then "Loads", then four spaces.
    For i = 1 To m_SortLevel
      sb.Append(Space(2))
    Next
    Return sb.ToString
  End Function

End Class
#End Region 'cCategoryAttribute

#Region "cComboBoxConverter"
''' <summary>
''' When the instance being edited is a cModelBase, conversions go to it by property name. Any
''' other instance uses the base TypeConverter.
''' </summary>
Friend Class cComboBoxConverter : Inherits System.ComponentModel.TypeConverter

  Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                ByVal sourceType As System.Type) As Boolean

    'This method overrides CanConvertFrom.  It is called when a value is being 
    ' changed. If the type being passed in is a string then this method returns 
    ' true, otherwise it calls the base class.
    ' When CanConvertFrom returns True,ConvertFrom is called with the value to convert.
    If sourceType Is GetType(String) Then
      Return True
    Else
      Return MyBase.CanConvertFrom(context, sourceType)
    End If

  End Function 'CanConvertFrom

  'Overrides the ConvertFrom method of TypeConverter.
  Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
             ByVal value As Object) As Object

    If context IsNot Nothing Then
      If context.Instance IsNot Nothing Then
        Dim MyProjectBaseObject As cModelBase = TryCast(context.Instance, cModelBase)
        If MyProjectBaseObject IsNot Nothing Then
          ' This assumes context.PropertyDescriptor is set whenever the instance is a
          ' cModelBase.
          Return MyProjectBaseObject.ConvertFrom(context.PropertyDescriptor.Name, value, True, Nothing, Nothing)
        End If
      End If
    End If

    ' The base TypeConverter throws NotSupportedException for values it cannot convert.
    Return MyBase.ConvertFrom(context, culture, value)
  End Function 'ConvertFrom

  Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
          ByVal culture As System.Globalization.CultureInfo, _
          ByVal value As Object, _
          ByVal destinationType As System.Type) As Object

    If context IsNot Nothing Then
      If context.Instance IsNot Nothing Then
        Dim MyProjectBaseObject As cModelBase = TryCast(context.Instance, cModelBase)
        If MyProjectBaseObject IsNot Nothing Then
          Return MyProjectBaseObject.ConvertTo(context.PropertyDescriptor.Name, value, True, True, Nothing)
        End If
      End If
    End If

    ' For a String target the base returns value.ToString(), or an empty string for Nothing. It
    ' throws for other targets.
    Return MyBase.ConvertTo(context, culture, value, destinationType)
  End Function 'ConvertTo

  Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
          ByVal destinationType As System.Type) As Boolean

    'This is called when changing a property value on the PropertyGrid.  Here options. VB.Net inists that
    ' we must return a value

    If destinationType Is GetType(String) Or destinationType Is GetType(Integer) Then
      Return True
    End If

    Return MyBase.CanConvertTo(context, destinationType)
  End Function 'CanConvertTo

  ''' <summary>
  ''' Builds the Description texts of the enum's fields in GetNames order. It drops fields with no
  ''' DescriptionAttribute and fields whose description equals a skip string, ignoring case.
  ''' DescriptionList is always replaced and sized to fit.
  ''' </summary>
  Public Shared Sub FillDescriptionListFromEnum(ByVal MyEnumType As Type, _
          ByRef TranslatedDescriptionStringsToSkip() As String, _
          ByRef DescriptionList() As String)

    Dim EnumItemNames() As String = System.Enum.GetNames(MyEnumType)

    ReDim DescriptionList(EnumItemNames.Length - 1)

    ' iCount is the last filled index. -1 means nothing has been kept yet.
    Dim iCount As Integer = -1
    Dim MyDescriptionAttribute As System.ComponentModel.DescriptionAttribute

    For Each MyName As String In EnumItemNames
      Dim FieldInfo As System.Reflection.FieldInfo = MyEnumType.GetField(MyName)
      Dim MyAttributes() As Object = FieldInfo.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False)
      If MyAttributes.Length > 0 Then
        MyDescriptionAttribute = CType(MyAttributes(0), System.ComponentModel.DescriptionAttribute)
      Else
        MyDescriptionAttribute = Nothing
      End If
      If MyDescriptionAttribute IsNot Nothing Then
        iCount += 1
        ' A skipped description is written here and then un-counted, so the next kept entry
        ' overwrites it and the final trim removes it.
        DescriptionList(iCount) = MyDescriptionAttribute.Description
        If TranslatedDescriptionStringsToSkip IsNot Nothing Then
          For j As Integer = 0 To TranslatedDescriptionStringsToSkip.Length - 1
            ' If the attribute derives from cDescriptionAttribute, Description returns
            ' translated text, so skip strings must be given in translated form.
            If StrComp(TranslatedDescriptionStringsToSkip(j), DescriptionList(iCount), CompareMethod.Text) = 0 Then
              iCount -= 1
              Exit For
            End If
          Next
        End If
      End If
    Next

    ' Example: 5 names with 3 kept leaves iCount at 2 and a 3-item list. If none are kept,
    ' iCount is -1 and the list becomes empty.
    If iCount <> EnumItemNames.Length - 1 Then
      ReDim Preserve DescriptionList(iCount)
    End If

  End Sub

End Class
#End Region 'cComboBoxConverter

#Region "cComboBoxDataBinding"

''' <summary>Used to data bind a combo box to a property. The property can be an enum property accessed
''' through the difference cComboBoxDataBindingToEnum class or can be any other type using the cComboBoxDataBindingToList
''' class.</summary>
''' <remarks>This class was created because the ComboBox property DataBindings is supposed to automatically 
''' rebind the combo box when the property is changed by code outside the form but this does not always 
''' work.  For example a combo box which has the List style (drop down list not allowing typing) is not
''' updated after the form is loaded even though the property changes.  After the form is loaded the 
''' DataBindings for the combo box still work for the initial property change. However after that some 
''' other timing issue must cause the problem the combo boxes to not be automatically updated.
''' You have to code your own handler for the SelectedIndexChanged event so that the combo box gets bound correctly
''' the DataBinding.Add seems to not be reliable. If you give the combo box a FlatStyle.Popup instead
''' of DropDownList then it uses another DataBinding event (which I also use).</remarks>

Public Class cComboBoxDataBindingToEnum

  Private m_ComboBoxEnumDelegate As ComboBoxEnumDelegateHandler
  Private m_DataSource As Object
  Private m_DataMember As String
  Private m_CboBox As ComboBox
  Private m_EnumItem() As Object
  Private m_EnumItemsUBound As Integer
  Private m_EnumItemText() As String
  Private m_FormName As String

  Public Delegate Sub ComboBoxEnumDelegateHandler()

  ''' <summary>
  ''' Call this once per combo box, because a second call appends the items again and adds a
  ''' second handler. Any exception returns False and keeps whatever was already added.
  ''' </summary>
  Public Function Initialize(ByVal cboBox As ComboBox, _
          ByVal EnumItem() As Object, _
          ByVal MyLabel As System.Windows.Forms.Label, _
          ByVal DataSource As Object, _
          ByVal DataMember As String, _
          ByVal FormName As String) As Boolean
    Try
      m_CboBox = cboBox
      m_DataSource = DataSource
      m_DataMember = DataMember
      m_FormName = FormName

      ' An empty EnumItem array gives UBound -1, so no items are added.
      m_EnumItemsUBound = UBound(EnumItem)
      ReDim m_EnumItem(m_EnumItemsUBound), m_EnumItemText(m_EnumItemsUBound)
      For i As Integer = 0 To m_EnumItemsUBound
        m_EnumItem(i) = EnumItem(i)
        m_EnumItemText(i) = cEnumTypeConverter.GetEnumDescription(m_EnumItem(i))
        m_CboBox.Items.Add(m_EnumItemText(i))
      Next

      ' The handler is attached before the current value is selected. Setting SelectedIndex
      ' below therefore fires it and writes the same value back to the property.
      AddHandler m_CboBox.SelectedIndexChanged, AddressOf Me.cboBox_SelectedIndexChanged

      ' DataMember must name a property of DataSource. Otherwise the lookup yields Nothing,
      ' GetValue throws and Initialize returns False.
      Dim MyPropertyInfo As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(m_DataSource)(m_DataMember)
      Dim AvalableEnumItem As Object = MyPropertyInfo.GetValue(DataSource)
      For i As Integer = 0 To m_CboBox.Items.Count - 1
        ' Matching is by description text, so values that share a description always select the
        ' first of them.
        If m_CboBox.Items(i).ToString = cEnumTypeConverter.GetEnumDescription(AvalableEnumItem) Then
          m_CboBox.SelectedIndex = i
          Exit For
        End If
      Next

      If MyLabel IsNot Nothing Then
        Dim UnitsType As cDisplayUnit.eType, DisplayText As String = "", UnitsText As String = ""
        ' The label gets DisplayText, and only when PropertyDisplayName returns a non-empty
        ' result.
        If xForm.PropertyDisplayName(m_DataSource, m_DataMember, UnitsType, DisplayText, UnitsText) <> "" Then
          MyLabel.Text = DisplayText
        End If
      End If

      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' The shown text is mapped back to its enum value by exact, case-sensitive comparison. With no
  ''' match, for example empty text, the property is left unchanged.
  ''' </summary>
  Public Sub cboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    Dim NewObjectValue As Object = Nothing
    For i As Integer = 0 To m_EnumItemsUBound
      If m_CboBox.Text = m_EnumItemText(i) Then
        NewObjectValue = m_EnumItem(i)
        Exit For
      End If
    Next

    If NewObjectValue IsNot Nothing Then
      Dim MyPropertyInfo As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(m_DataSource)(m_DataMember)
      MyPropertyInfo.SetValue(m_DataSource, NewObjectValue)
      If m_ComboBoxEnumDelegate IsNot Nothing Then
        m_ComboBoxEnumDelegate()
      End If
    End If

  End Sub

  Public Sub OnComboBoxSelectedIndexChanged(ByVal ClientMethod As ComboBoxEnumDelegateHandler)
    m_ComboBoxEnumDelegate = ClientMethod
  End Sub

End Class

''' <summary>Used to data bind a combo box to a property. The property can be of any general type
''' selects a string but binds to the property by using the property value.</summary>
''' <remarks>This class is used when the property value is not an enum.  The
''' property is specified and a list of string to put into the combo box is given to this class.  Also given
''' is a list with the same number of items as the string list and contains the values for the property
''' that will be selected by the corresponding property of the string list.</remarks>

Public Class cComboBoxDataBindingToList

  Private m_ComboBoxListDelegate As ComboBoxListDelegateHandler
  Private m_DataSource As Object
  Private m_DataMember As String
  Private m_CboBox As ComboBox
  Private m_cboBoxDisplayItem() As String
  Private m_cboBoxItemPropertyValue() As Object
  Private m_cboBoxItemsUBound As Integer
  Private m_FormName As String

  Public Delegate Sub ComboBoxListDelegateHandler()

  ''' <summary>
  ''' cboBoxItemPropertyValue must have at least as many entries as cboBoxDisplayItem. If it is
  ''' shorter it throws partway through and returns False, and extra entries are ignored.
  ''' </summary>
  Public Function Initialize(ByVal cboBox As ComboBox, _
          ByVal cboBoxDisplayItem() As String, _
          ByVal cboBoxItemPropertyValue() As Object, _
          ByVal MyLabel As System.Windows.Forms.Label, _
          ByVal DataSource As Object, _
          ByVal DataMember As String, _
          ByVal FormName As String) As Boolean
    Try
      m_CboBox = cboBox
      m_DataSource = DataSource
      m_DataMember = DataMember
      m_FormName = FormName

      m_cboBoxItemsUBound = UBound(cboBoxDisplayItem)
      ReDim m_cboBoxDisplayItem(m_cboBoxItemsUBound), m_cboBoxItemPropertyValue(m_cboBoxItemsUBound)
      For i As Integer = 0 To m_cboBoxItemsUBound
        m_cboBoxDisplayItem(i) = cboBoxDisplayItem(i)
        m_cboBoxItemPropertyValue(i) = cboBoxItemPropertyValue(i)
        m_CboBox.Items.Add(m_cboBoxDisplayItem(i))
      Next

      AddHandler m_CboBox.SelectedIndexChanged, AddressOf Me.cboBox_SelectedIndexChanged

      Dim MyPropertyInfo As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(m_DataSource)(m_DataMember)
      Dim AvalablePropertyValue As Object = MyPropertyInfo.GetValue(DataSource)
      Dim DisplayItemToSelect As String = ""
      For i As Integer = 0 To m_cboBoxItemsUBound
        ' Values are compared by their ToString text, so 1 and "1" match. The current value must
        ' not be Nothing, because ToString on it throws and Initialize returns False.
        If m_cboBoxItemPropertyValue(i) IsNot Nothing AndAlso AvalablePropertyValue.ToString = m_cboBoxItemPropertyValue(i).ToString Then
          DisplayItemToSelect = m_cboBoxDisplayItem(i)
          Exit For
        End If
      Next

      ' An empty display text counts as no match. This selection ignores case, but the handler's
      ' lookup is case-sensitive.
      If DisplayItemToSelect <> "" Then
        For i As Integer = 0 To m_CboBox.Items.Count - 1
          If StrComp(m_CboBox.Items(i).ToString, DisplayItemToSelect, CompareMethod.Text) = 0 Then
            m_CboBox.SelectedIndex = i
            Exit For
          End If
        Next
      End If

      If MyLabel IsNot Nothing Then
        Dim UnitsType As cDisplayUnit.eType, DisplayText As String = "", UnitsText As String = ""
        If xForm.PropertyDisplayName(m_DataSource, m_DataMember, UnitsType, DisplayText, UnitsText) <> "" Then
          MyLabel.Text = DisplayText
        End If
      End If

      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  Public Sub cboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    Dim NewObjectValue As Object = Nothing
    For i As Integer = 0 To m_cboBoxItemsUBound
      If m_CboBox.Text = m_cboBoxDisplayItem(i) Then
        NewObjectValue = m_cboBoxItemPropertyValue(i)
        Exit For
      End If
    Next

    ' An item whose property value is Nothing is never written to the property.
    If NewObjectValue IsNot Nothing Then
      Dim MyPropertyInfo As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(m_DataSource)(m_DataMember)
      MyPropertyInfo.SetValue(m_DataSource, NewObjectValue)
      If m_ComboBoxListDelegate IsNot Nothing Then
        m_ComboBoxListDelegate()
      End If
    End If

  End Sub

  Public Sub OnComboBoxSelectedIndexChanged(ByVal ClientMethod As ComboBoxListDelegateHandler)
    m_ComboBoxListDelegate = ClientMethod
  End Sub

End Class

#End Region 'cComboBoxDataBinding

Imports System.ComponentModel

''' <summary>
''' Wraps one Binding. Format converts the stored value into display units. Parse validates the
''' typed text against the property's cUnitAttribute limits and writes it back.
''' </summary>
Public Class cTextBoxDataBinding

  ' General class for binding a textbox to any property
  ' Cell-by-cell validation based on unit type
#Region " State Variables "

  Public Delegate Sub TextBoxDelegateHandler(ByVal ComponentName As String, ByVal PropertyName As String)
  Private m_TextBoxDelegate As TextBoxDelegateHandler

#End Region

#Region " Properties "

  ''' <summary>
  ''' WithEvents makes the Handles clauses follow whatever Binding is assigned, including one set
  ''' through the Binding property.
  ''' </summary>
  Private WithEvents m_Binding As System.Windows.Forms.Binding

#End Region

  Public Function Initialize(ByVal propertyName As String, _
                             ByVal dataSource As Object, _
                             ByVal dataMember As String) As Boolean

    m_Binding = New Binding(propertyName, dataSource, dataMember)

    Return True

  End Function
  Public Property Binding() As Binding
    Get
      Return m_Binding
    End Get
    Set(ByVal value As Binding)
      m_Binding = value
    End Set
  End Property

  '  Possible Delegates to use 
  ' http://msdn.microsoft.com/en-us/library/xfhwa508%28v=vs.110%29.aspx

  Public Sub oBinding_Format(ByVal sender As Object, _
                             ByVal e As System.Windows.Forms.ConvertEventArgs) _
       Handles m_Binding.Format

    'Typically when formatting, you use the Parse event of Binding:

    Dim MyProperties As System.ComponentModel.PropertyDescriptorCollection
    ' The descriptor is looked up again on every call. A bound member with no matching property
    ' leaves MyProperty as Nothing, and the attribute loop then throws.
    MyProperties = TypeDescriptor.GetProperties(m_Binding.DataSource)
    Dim MyBindingMemberInfo As BindingMemberInfo = m_Binding.BindingMemberInfo
    Dim MyProperty As System.ComponentModel.PropertyDescriptor = MyProperties(MyBindingMemberInfo.BindingMember)

    Dim Units As cDisplayUnit.eType
    For Each MyAttribute As Attribute In MyProperty.Attributes
      If TypeOf MyAttribute Is cUnitAttribute Then
        Dim CurrentAttribute As cUnitAttribute = CType(MyAttribute, cUnitAttribute)
        Units = CurrentAttribute.CurrentUnitsType
        Exit For
      End If
    Next
    ' Text units are displayed exactly as stored.
    If cDisplayUnit.UnitsTypeIsText(Units) Then Return
    ' For non-text units the stored value must convert with CDbl.
    e.Value = cDisplayUnit.GetDisplayValue(CDbl(e.Value), Units)

  End Sub


  Public Sub OBinding_Parse(ByVal sender As Object, _
                            ByVal e As System.Windows.Forms.ConvertEventArgs) _
      Handles m_Binding.Parse


    ' From the Value property of the binding, you get a reference to the actual 
    '	data object member that the binding is connected to. Value converts to 
    '	e.DesiredType (System.String in this code), which is a string then use 
    '	CStr() to convert the value to a string if the type is CDbl or CInt.
    '   For formatting (e.g. to show only 2 decimals), convert the string 
    '	e.Value to a formatted string using FormatString() and return the string 
    '	to e.Value.

    ' If the Value of the ConvertEventArgs is a string, convert it.
    If TypeOf e.Value Is String Then

      ' TypeDescriptors are used to extract Attribute for the current property being edited
      ' http://www.codeproject.com/Articles/24998/Associating-IDs-with-itemized-objects#Typedesc

      Dim MyProperties As System.ComponentModel.PropertyDescriptorCollection
      MyProperties = TypeDescriptor.GetProperties(m_Binding.DataSource)
      Dim MyBindingMemberInfo As BindingMemberInfo = m_Binding.BindingMemberInfo
      Dim MyProperty As System.ComponentModel.PropertyDescriptor = MyProperties(MyBindingMemberInfo.BindingMember)

      Dim Units As cDisplayUnit.eType
      ' Limits come only from the first cUnitAttribute found. Without one, both checks keep
      ' their enumerations' default values.
      Dim MinimumValueCheck As cUnitAttribute.eCheckMin
      Dim MinimumValue As Double
      Dim MaximumValueCheck As cUnitAttribute.eCheckMax
      Dim MaximumValue As Double
      Dim UnitsFactor As Double

      For Each MyAttribute As Attribute In MyProperty.Attributes
        If TypeOf MyAttribute Is cUnitAttribute Then
          Dim CurrentAttribute As cUnitAttribute = CType(MyAttribute, cUnitAttribute)
          Units = CurrentAttribute.CurrentUnitsType
          MinimumValueCheck = CurrentAttribute.MinimumValueCheck
          MinimumValue = CurrentAttribute.MinimumValue
          MaximumValueCheck = CurrentAttribute.MaximumValueCheck
          MaximumValue = CurrentAttribute.MaximumValue
          Exit For
        End If
      Next

      If cDisplayUnit.UnitsTypeIsText(Units) Then Return
      'Need text box to follow unit system (cText, cField,,,)
      xApplication.Calculator.Settings.CalculatorUnitType = Units

      Dim MyString As String
      Try
        MyString = CStr(e.Value)
      Catch er As Exception
        Throw New ArgumentException("Can not convert '" & e.Value.ToString & _
              "' to a string")
      End Try

      If IsNothing(MyString) Then
        Return
      End If

      ' Only UnitlessLong is parsed as a whole number. Every other unit is parsed as Double.
      Dim IsInteger As Boolean = (Units = cDisplayUnit.eType.UnitlessLong)
      If Not cDisplayUnit.CheckNum(MyString, IsInteger, False) Then
        xGlobal.PgmMsgBox(MyString & Space(1) & "is an illegal value!" & _
                          "  Value was ignored.", MsgBoxStyle.Exclamation, "", False)
        ' A rejected entry shows a message and replaces e.Value with non-numeric text. The
        ' return skips the SetValue below, so the data source is not written.
        e.Value = "SomeText"
        Return
      End If

      Dim MyValue As Object

      If Units = cDisplayUnit.eType.UnitlessLong Then
        MyValue = CLng(MyString)
      Else
        MyValue = CDbl(MyString)
      End If

      'Add dynamic limitations based on UnitAttributes.
      Select Case MinimumValueCheck
        Case cUnitAttribute.eCheckMin.None

        Case cUnitAttribute.eCheckMin.CanNotBeLessThanOrEqualTo
          If xMath.CDblX(CStr(MyValue)) <= MinimumValue Then
            xGlobal.PgmMsgBox("Value must be greater than" & Space(1) & MinimumValue & _
                              "!  Value" & Space(1) & CStr(MyValue) & Space(1) & "was ignored.", _
                              MsgBoxStyle.Exclamation, "", False)
            e.Value = "SomeText"
            Return
          End If
        Case cUnitAttribute.eCheckMin.CanNotBeLessThan
          If xMath.CDblX(CStr(MyValue)) < MinimumValue Then
            xGlobal.PgmMsgBox("Value must be greater than or equal to" & Space(1) & _
                               MinimumValue & "!  Value" & Space(1) & CStr(MyValue) & _
                               Space(1) & "was ignored.", MsgBoxStyle.Exclamation, "", False)
            e.Value = "SomeText"
            Return
          End If
      End Select

      ' The maximum is checked only after the minimum check has passed.
      Select Case MaximumValueCheck
        Case cUnitAttribute.eCheckMax.None

        Case cUnitAttribute.eCheckMax.CanNotBeGreaterThanOrEqualTo
          If xMath.CDblX(CStr(MyValue)) >= MaximumValue Then
            xGlobal.PgmMsgBox("Value must be less than" & Space(1) & MaximumValue & _
                                  "!  Value" & Space(1) & CStr(MyValue) & Space(1) & _
                                  "was ignored.", MsgBoxStyle.Exclamation, "", False)
            e.Value = "SomeText"
            Return
          End If
        Case cUnitAttribute.eCheckMax.CanNotBeGreaterThan
          If xMath.CDblX(CStr(MyValue)) > MaximumValue Then
            xGlobal.PgmMsgBox("Value must be less than or equal to" & Space(1) & MaximumValue & _
                  "!  Value" & Space(1) & CStr(MyValue) & Space(1) & "was ignored.", _
                  MsgBoxStyle.Exclamation, "", False)
            e.Value = "SomeText"
            Return
          End If
      End Select

      ' Display units to database units, as cGlobalConverter does: with a ConversionFactor of
      ' 1000 (m shown as mm), an entry of 2500 is stored as 2.5. A factor of zero or less means
      ' no scaling.
      UnitsFactor = 1 / xApplication.ObjectModel.CurrentDisplayUnitSet(Units).ConversionFactor
      If UnitsFactor <= 0 Then
        UnitsFactor = 1
      End If

      If Units = cDisplayUnit.eType.UnitlessLong Then
        e.Value = xMath.CLngX(CStr(xMath.CLngX(MyString) * UnitsFactor))
      Else
        e.Value = xMath.CDblX(MyString) * UnitsFactor
      End If
      ' Written straight through the descriptor. e.Value also carries the converted number back
      ' to the binding.
      MyProperty.SetValue(m_Binding.DataSource, e.Value)

      ' Called only after a successful write, with the component's type name and the property
      ' name.
      If Not m_TextBoxDelegate Is Nothing Then m_TextBoxDelegate(MyProperty.ComponentType.Name, MyProperty.Name)

    End If

  End Sub

#Region "Static Convienience Methods"

  ''' <summary>
  ''' One-call setup for a label, text box, units label and tooltip. A Nothing
  ''' MyTextBoxDataBinding is created here and returned to the caller through ByRef.
  ''' </summary>
  Public Shared Function BindOneTextBox(ByRef MyTextBoxDataBinding As cTextBoxDataBinding, _
                                        ByRef MyLabel As Label, _
                                        ByRef MyTextBox As TextBox, _
                                        ByRef MylblUnits As Label, _
                                        ByRef MyToolTip As ToolTip, _
                                        ByVal MyDataSource As Object, _
                                        ByVal PropertyName As String, _
                                        Optional ByVal FormName As String = "") As Boolean

    xForm.SetPropertyDisplayName(MyDataSource, PropertyName, _
                                 MyLabel, MylblUnits, MyToolTip, _
                                 FormName)

    If MyTextBoxDataBinding Is Nothing Then
      MyTextBoxDataBinding = New cTextBoxDataBinding
    End If

    MyTextBoxDataBinding.Initialize("Text", MyDataSource, PropertyName)
    MyTextBox.DataBindings.Add(MyTextBoxDataBinding.Binding)
    ' Double-clicking the box is handed to xForm.TextBox_DoubleClick.
    AddHandler MyTextBox.DoubleClick, AddressOf xForm.TextBox_DoubleClick

    Return True

  End Function

#End Region

  ''' <summary>
  ''' Holds a single callback. A later call replaces it.
  ''' </summary>
  Public Sub OnTextBoxChanged(ByVal ClientMethod As TextBoxDelegateHandler)
    m_TextBoxDelegate = ClientMethod
  End Sub

End Class

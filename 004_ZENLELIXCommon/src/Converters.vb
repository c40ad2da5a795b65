' Supplies the TypeConverters that control how property grids and grid cells show and accept
' values. Numeric properties tagged with a cUnitAttribute are formatted through
' cDisplayUnit.GetDisplayValue. Typed text for those properties is checked with
' cDisplayUnit.CheckNum, tested against the attribute's minimum and maximum rules, and scaled by
' the reciprocal of the current display set's ConversionFactor. A rejected entry shows a message
' and returns the property's current value. Both numeric converters write shared calculator
' settings in xApplication before checking text. cEnumTypeConverter and its shared helpers use
' reflection to map enum members to and from their description attributes.
Imports System.ComponentModel

''' <summary>
''' A display-only converter: it refuses conversion from any source type and renders a value as its
''' ToString text for any destination type.
''' </summary>
Friend Class cCustomCollectionConverter
  Inherits TypeConverter

  Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
    Return False
  End Function

  ''' <summary>
  ''' destinationType is ignored, and a Nothing value throws here because ToString is called on it.
  ''' </summary>
  Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
    Return value.ToString()
  End Function

  Public Overloads Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
    Return True
  End Function

End Class

'------------------------------------------------------------------------
'  Converter Classes
'------------------------------------------------------------------------

Public Class cDataGridViewConverter
  Inherits System.ComponentModel.TypeConverter

  ''' <summary>
  ''' Flipped on each rejected entry, and the message box is shown only when the flip leaves it
  ''' True. Consecutive rejections therefore alternate between showing a message and returning
  ''' silently. The flag belongs to this converter instance.
  ''' </summary>
  Dim bPgmMsgBoxActive As Boolean

  Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
    If sourceType Is GetType(String) Then Return True
    Return MyBase.CanConvertFrom(context, sourceType)
  End Function

  ''' <summary>
  ''' Turns typed cell text into the stored number. It finds the unit attribute, leaves text types
  ''' alone, validates the text, applies the min and max rules to the number as typed, then scales
  ''' it into stored units. Every rejection returns the property's current value, so the edit has no
  ''' effect.
  ''' </summary>
  Public Overloads Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
    Const DefaultFactor As Double = 1

    Dim pAttribute As Attribute
    Dim fConversionFactor As Double

    If TypeOf value Is String Then
      ' Without a descriptor there is no unit attribute to read, so the text is parsed as a plain
      ' double with no bounds check or unit scaling.
      If context Is Nothing Then Return xMath.CDblX(CStr(value))

      Dim pUnitAttribute As cUnitAttribute
      Dim DblMinValue As Double
      Dim DblMaxValue As Double
      Dim MinCheck As cUnitAttribute.eCheckMin
      Dim MaxCheck As cUnitAttribute.eCheckMax
      Dim UnitsType As cDisplayUnit.eType

      ' Only the first cUnitAttribute counts. If the property has none, every local keeps its
      ' default value, and the default unit type is used.
      For Each pAttribute In context.PropertyDescriptor.Attributes
        If TypeOf pAttribute Is cUnitAttribute Then
          pUnitAttribute = CType(pAttribute, cUnitAttribute)
          UnitsType = pUnitAttribute.CurrentUnitsType
          MinCheck = pUnitAttribute.MinimumValueCheck
          DblMinValue = pUnitAttribute.MinimumValue
          MaxCheck = pUnitAttribute.MaximumValueCheck
          DblMaxValue = pUnitAttribute.MaximumValue
          Exit For
        End If
      Next

      ' The original string object is returned, so text properties skip validation and scaling
      ' entirely.
      If cDisplayUnit.UnitsTypeIsText(UnitsType) Then Return value 'no Strings to convert
      xApplication.Calculator.Settings.CalculatorUnitType = UnitsType 'text with units is read against this cell's unit type

      Dim s As String
      Dim IsUnitless As Boolean
      Dim vNumber As Object
      Try
        s = CStr(value)
      Catch ex As Exception
        Throw New ArgumentException("Can not convert '" &
          value.ToString() & "' to a string")
      End Try

      If Not IsNothing(s) Then
        IsUnitless = (UnitsType = cDisplayUnit.eType.UnitlessLong)
        ' IsUnitless tells the check whether the column takes whole numbers only. A failure shows
        ' the offending text and keeps the old value.
        If cDisplayUnit.CheckNum(s, IsUnitless) = False Then
          bPgmMsgBoxActive = Not bPgmMsgBoxActive
          If bPgmMsgBoxActive Then xGlobal.PgmMsgBox(s & Space(1) & "is an illegal value!  Value was ignored.")
          ' The value is read back through the descriptor, so the grid stores what it already had.
          ' Every rejection below discards input the same way.
          Return context.PropertyDescriptor.GetValue(context.Instance)
        End If
        'test for bound value
        If UnitsType = cDisplayUnit.eType.UnitlessLong Then
          ' CLng rounds to the nearest whole number, with ties to even, so the bound checks see
          ' the rounded number.
          vNumber = CLng(s)
        Else
          vNumber = CDbl(s)
        End If
        ' Bounds apply to the number as typed, before the unit factor. Example: with
        ' CanNotBeLessThanOrEqualTo and MinimumValue 0, typing 0 is rejected. CanNotBeLessThan
        ' accepts 0 and rejects only values below it.
        Select Case MinCheck
          Case cUnitAttribute.eCheckMin.CanNotBeLessThanOrEqualTo
            ' The number goes back through a string and xMath.CDblX, so Long and Double entries
            ' are compared against the Double bound the same way.
            If xMath.CDblX(CStr(vNumber)) <= DblMinValue Then
              bPgmMsgBoxActive = Not bPgmMsgBoxActive
              If bPgmMsgBoxActive Then xGlobal.PgmMsgBox("Value must be greater than" & Space(1) & DblMinValue & "!  Value" & Space(1) & vNumber & Space(1) & "was ignored.")
              Return context.PropertyDescriptor.GetValue(context.Instance)
            End If
          Case cUnitAttribute.eCheckMin.CanNotBeLessThan
            If xMath.CDblX(CStr(vNumber)) < DblMinValue Then
              bPgmMsgBoxActive = Not bPgmMsgBoxActive
              If bPgmMsgBoxActive Then xGlobal.PgmMsgBox("Value must be greater than or equal to" & Space(1) & DblMinValue & "!  Value" & Space(1) & vNumber & Space(1) & "was ignored.")
              Return context.PropertyDescriptor.GetValue(context.Instance)
            End If
          Case cUnitAttribute.eCheckMin.None
        End Select
        ' The maximum rule mirrors the minimum: with MaximumValue 100,
        ' CanNotBeGreaterThanOrEqualTo rejects 100, while CanNotBeGreaterThan rejects only values
        ' above 100. The minimum is tested first, so an entry that breaks both rules shows only
        ' the minimum message.
        Select Case MaxCheck
          Case cUnitAttribute.eCheckMax.CanNotBeGreaterThanOrEqualTo
            If xMath.CDblX(CStr(vNumber)) >= DblMaxValue Then
              bPgmMsgBoxActive = Not bPgmMsgBoxActive
              If bPgmMsgBoxActive Then xGlobal.PgmMsgBox("Value must be less than" & Space(1) & DblMaxValue & "!  Value" & Space(1) & vNumber & Space(1) & "was ignored.")
              Return context.PropertyDescriptor.GetValue(context.Instance)
            End If
          Case cUnitAttribute.eCheckMax.CanNotBeGreaterThan
            If xMath.CDblX(CStr(vNumber)) > DblMaxValue Then
              bPgmMsgBoxActive = Not bPgmMsgBoxActive
              If bPgmMsgBoxActive Then xGlobal.PgmMsgBox("Value must be less than or equal to" & Space(1) & DblMaxValue & "!  Value" & Space(1) & vNumber & Space(1) & "was ignored.")
              Return context.PropertyDescriptor.GetValue(context.Instance)
            End If
          Case cUnitAttribute.eCheckMax.None
        End Select
        'calc factor
        fConversionFactor = 1 / xApplication.ObjectModel.CurrentDisplayUnitSet(UnitsType).ConversionFactor
        ' A negative display factor gives a negative reciprocal, which is replaced by 1, so the
        ' entry is stored as typed.
        If fConversionFactor <= 0 Then fConversionFactor = DefaultFactor 'dont let user enter a 0 conversion factor, or a negative one either
        If UnitsType = cDisplayUnit.eType.UnitlessLong Then
          'unitless factor can only have an integer factor (no fractions allowed)
          Return CLngX(CStr(CLngX(s) * fConversionFactor)) 'ensure error msg if overflow
        Else
          ' Returns a Double parsed again from the text s rather than taken from vNumber.
          Return (xMath.CDblX(s) * fConversionFactor)
        End If
      End If
    End If

    ' Reached for non-string values, where the base TypeConverter either handles the conversion or
    ' rejects it.
    Return MyBase.ConvertFrom(context, culture, value)

  End Function

  ''' <summary>
  ''' Formats a stored number for display, using the same unit attribute lookup as ConvertFrom. The
  ''' min and max values read here play no part in formatting.
  ''' </summary>
  Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
    Dim UnitsType As cDisplayUnit.eType
    Dim pAttribute As Attribute

    ' With no descriptor, the value is shown as its plain CStr text without unit formatting.
    If context Is Nothing Then Return CStr(value)

    Dim pUnitAttribute As cUnitAttribute
    Dim DblMinValue As Double
    Dim DblMaxValue As Double
    Dim MinCheck As cUnitAttribute.eCheckMin
    Dim MaxCheck As cUnitAttribute.eCheckMax

    For Each pAttribute In context.PropertyDescriptor.Attributes
      If TypeOf pAttribute Is cUnitAttribute Then
        pUnitAttribute = CType(pAttribute, cUnitAttribute)
        UnitsType = pUnitAttribute.CurrentUnitsType
        MinCheck = pUnitAttribute.MinimumValueCheck
        DblMinValue = pUnitAttribute.MinimumValue
        MaxCheck = pUnitAttribute.MaximumValueCheck
        DblMaxValue = pUnitAttribute.MaximumValue
        Exit For
      End If
    Next

    ' Text unit types are found by an enum range, which depends on StringSRS through
    ' StringCodeCheckVersion being declared next to each other. Values of these types are returned
    ' unchanged.
    If UnitsType >= cDisplayUnit.eType.StringSRS And UnitsType <= cDisplayUnit.eType.StringCodeCheckVersion Then Return value

    ' Only Double and Integer values are formatted through GetDisplayValue, with an Integer
    ' widened to Double first. Other types, such as Long, fall through to the base converter.
    If (destinationType Is GetType(String)) AndAlso (TypeOf value Is Double) Then
      Return cDisplayUnit.GetDisplayValue(CDbl(value), UnitsType)
    ElseIf destinationType Is GetType(String) AndAlso (TypeOf value Is Integer) Then
      Return cDisplayUnit.GetDisplayValue(CDbl(value), UnitsType)
    End If

    Return MyBase.ConvertTo(context, culture, value, destinationType)

  End Function

  Public Overloads Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean

    ' Lists Double, Integer and String as targets, but ConvertTo itself formats only to String and
    ' passes every other destination to the base.
    If (destinationType Is GetType(Double)) Or (destinationType Is GetType(Integer)) _
    Or (destinationType Is GetType(String)) Then Return True
    Return MyBase.CanConvertTo(context, destinationType)

  End Function

End Class

''' <summary>
''' Shows enum values as the text of their cDescriptionAttribute and parses that text back. The
''' shared helpers offer the same lookups for callers outside the property grid.
''' </summary>
Friend Class cEnumTypeConverter
  Inherits System.ComponentModel.EnumConverter

  ''' <summary>
  ''' Kept for the reflection lookups in ConvertTo and ConvertFrom.
  ''' </summary>
  Private myEnumType As Type

  Public Sub New(ByVal inType As Type)
    MyBase.New(inType)
    myEnumType = inType
  End Sub

  Public Overloads Overrides Function CanConvertTo(inContext As ITypeDescriptorContext, inDestType As Type) As Boolean
    Return inDestType Is GetType(String)
  End Function

  ''' <summary>
  ''' Finds the field named by the value and returns its description, or the member name when the
  ''' field has no cDescriptionAttribute. The description is returned as stored, without
  ''' translation. Any exception, such as a value that names no member, is swallowed, and the
  ''' function then returns Nothing.
  ''' </summary>
  Public Overloads Overrides Function ConvertTo(inContext As ITypeDescriptorContext, inCulture As System.Globalization.CultureInfo,
                          inValue As Object, inDestType As Type) As Object
    Try
      Dim fieldInfo As System.Reflection.FieldInfo = myEnumType.GetField([Enum].GetName(myEnumType, inValue))
      Dim myCustomAttribute As System.ComponentModel.DescriptionAttribute =
   CType(System.Attribute.GetCustomAttribute(fieldInfo, GetType(cDescriptionAttribute)), cDescriptionAttribute)
      If Not myCustomAttribute Is Nothing Then Return myCustomAttribute.Description 'get description of each enumerated item
      Return inValue.ToString
    Catch ex As Exception
    End Try

  End Function

  Public Overloads Overrides Function CanConvertFrom(inContext As ITypeDescriptorContext, inSrcType As Type) As Boolean
    Return inSrcType Is GetType(String)
  End Function

  ''' <summary>
  ''' Compares the text with each field's description after xForm.GetTranslation and returns the
  ''' first member whose translated description matches exactly, with case counting. Fields without
  ''' the attribute are skipped. If nothing matches, the text is parsed as a member name, and
  ''' Enum.Parse throws for an unknown name.
  ''' </summary>
  Public Overloads Overrides Function ConvertFrom(inContext As ITypeDescriptorContext, inCulture As System.Globalization.CultureInfo, value As Object) As Object
    Dim myFieldArray As System.Reflection.FieldInfo() = myEnumType.GetFields
    Dim myFieldInfo As System.Reflection.FieldInfo
    Dim attrib As System.ComponentModel.DescriptionAttribute

    For Each myFieldInfo In myFieldArray
      attrib = CType(System.Attribute.GetCustomAttribute(myFieldInfo, GetType(cDescriptionAttribute)), cDescriptionAttribute)
      If Not attrib Is Nothing Then
        If DirectCast(value, String) = xForm.GetTranslation((attrib.Description), myEnumType.GetType.FullName) Then Return System.Enum.Parse(myEnumType, myFieldInfo.Name)
      End If
    Next
    Return System.Enum.Parse(myEnumType, DirectCast(value, String))

  End Function

  ''' <summary>
  ''' Returns the translated DescriptionAttribute text of an enum value, reading
  ''' System.ComponentModel.DescriptionAttribute directly. A member without that attribute makes the
  ''' (0) index throw, and the catch then yields an empty string; a Nothing argument ends the same
  ''' way.
  ''' </summary>
  Public Shared Function GetEnumDescription(ByVal MyEnumItem As Object) As String
    Try
      Dim Prop As String
      Dim MyType As System.Type = MyEnumItem.GetType()
      Prop = MyEnumItem.ToString

      Dim fieldInfo As System.Reflection.FieldInfo =
        MyType.GetField([Enum].GetName(MyType, MyEnumItem))
      Dim myCustomAttribute As System.ComponentModel.DescriptionAttribute =
       fieldInfo.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False)(0)
      If Not myCustomAttribute Is Nothing Then
        Return xForm.GetTranslation(myCustomAttribute.Description, MyType.GetType.FullName)
      Else
        Return MyEnumItem.ToString
      End If
    Catch ex As Exception
    End Try
    Return ""
  End Function

  ''' <summary>
  ''' The reverse of GetEnumDescription: it compares the text, ignoring case through
  ''' CompareMethod.Text, with each member's translated description and returns the integer value of
  ''' the first match. When nothing matches, the unassigned MyEnumItem returns 0. Every member must
  ''' carry a DescriptionAttribute, because the (0) index here has no catch around it.
  ''' </summary>
  Public Shared Function GetEnumIntegerValueFromDescription(ByVal MyEnumType As Type, ByVal MyDescription As String) As Integer
    Dim MyEnumItems As String() = [Enum].GetNames(MyEnumType)
    Dim MyEnumItem As Integer
    Dim fieldInfo As System.Reflection.FieldInfo

    For Each str As String In MyEnumItems
      fieldInfo = MyEnumType.GetField(str)
      Dim myCustomAttribute As System.ComponentModel.DescriptionAttribute =
       fieldInfo.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False)(0)
      If Not myCustomAttribute Is Nothing Then
        If StrComp(MyDescription, xForm.GetTranslation((myCustomAttribute.Description), MyEnumType.GetType.FullName), CompareMethod.Text) = 0 Then Return CInt([Enum].Parse(MyEnumType, str))
      End If
    Next

    Return MyEnumItem

  End Function
End Class
''' <summary>
''' Uses the same parse, validate and scale steps as cDataGridViewConverter. Before checking text,
''' it also copies the unit choices of the current display set into the calculator settings. A
''' missing context goes to the base converter instead of being parsed.
''' </summary>
Friend Class cGlobalConverter
  Inherits System.ComponentModel.TypeConverter

  ''' <summary>
  ''' Alternation flag for the message box, working as in cDataGridViewConverter and kept per
  ''' instance.
  ''' </summary>
  Dim bPgmMsgBoxActive As Boolean

  'Implement the Conversion Methods
  Public Function ConvertToString(ByVal value As Object) As String
    Return CStr(value)
  End Function

  Public Function ConvertFromString(ByVal text As String) As Object
    Return text
  End Function

  Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
    If sourceType Is GetType(String) Then Return True
    Return MyBase.CanConvertFrom(context, sourceType)
  End Function

  Public Overloads Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
    Const DefaultFactor As Double = 1
    Dim pAttribute As Attribute
    Dim fConversionFactor As Double

    If TypeOf value Is String Then
      ' Without a descriptor the string is not parsed here; it falls through to the base converter
      ' at Exit_Function.
      If context Is Nothing Then GoTo Exit_Function

      Dim pUnitAttribute As cUnitAttribute
      Dim DblMinValue As Double
      Dim DblMaxValue As Double
      Dim MinCheck As cUnitAttribute.eCheckMin
      Dim MaxCheck As cUnitAttribute.eCheckMax
      Dim UnitsType As cDisplayUnit.eType

      For Each pAttribute In context.PropertyDescriptor.Attributes
        If TypeOf pAttribute Is cUnitAttribute Then
          pUnitAttribute = CType(pAttribute, cUnitAttribute)
          UnitsType = pUnitAttribute.CurrentUnitsType
          MinCheck = pUnitAttribute.MinimumValueCheck
          DblMinValue = pUnitAttribute.MinimumValue
          MaxCheck = pUnitAttribute.MaximumValueCheck
          DblMaxValue = pUnitAttribute.MaximumValue
          Exit For
        End If
      Next

      If cDisplayUnit.UnitsTypeIsText(UnitsType) Then Return value 'no Strings to convert

      xApplication.Calculator.Settings.CalculatorUnitType = UnitsType 'in case data was pasted into  cell, and we want to show it in preferred units
      ' Length, force, temperature and the special length unit are all copied from the same
      ' CurrentDisplayUnitSet(UnitsType) entry, so the calculator settings match this cell's unit
      ' type before the text is checked.
      xApplication.Calculator.Settings.DBInteractiveColumnUnits.Length = xApplication.ObjectModel.CurrentDisplayUnitSet(UnitsType).Length
      xApplication.Calculator.Settings.DBInteractiveColumnUnits.Force = xApplication.ObjectModel.CurrentDisplayUnitSet(UnitsType).Force
      xApplication.Calculator.Settings.DBInteractiveColumnUnits.Temperature = xApplication.ObjectModel.CurrentDisplayUnitSet(UnitsType).Temperature
      xApplication.Calculator.Settings.LengthUnitSpecial = xApplication.ObjectModel.CurrentDisplayUnitSet(UnitsType).LengthUnitSpecial
      Dim s As String
      Dim IsUnitless As Boolean
      Dim vNumber As Object
      Try
        s = CStr(value)
      Catch ex As Exception
        Throw New ArgumentException("Can not convert '" & _
          value.ToString() & "' to a string")
      End Try

      If Not IsNothing(s) Then
        IsUnitless = (UnitsType = cDisplayUnit.eType.UnitlessLong)
        If cDisplayUnit.CheckNum(s, IsUnitless) = False Then
          bPgmMsgBoxActive = Not bPgmMsgBoxActive
          If bPgmMsgBoxActive Then xGlobal.PgmMsgBox(s & Space(1) & "is an illegal value!  Value was ignored.")
          Return context.PropertyDescriptor.GetValue(context.Instance)
        End If
        'test for bound value
        If UnitsType = cDisplayUnit.eType.UnitlessLong Then
          vNumber = CLng(s)
        Else
          vNumber = CDbl(s)
        End If
        ' The bound rules match cDataGridViewConverter: the minimum is tested first, both tests
        ' use the number before unit scaling, and each failure keeps the property's current value.
        Select Case MinCheck
          Case cUnitAttribute.eCheckMin.CanNotBeLessThanOrEqualTo
            If xMath.CDblX(CStr(vNumber)) <= DblMinValue Then
              bPgmMsgBoxActive = Not bPgmMsgBoxActive
              If bPgmMsgBoxActive Then xGlobal.PgmMsgBox("Value must be greater than" & Space(1) & DblMinValue & "!  Value" & Space(1) & vNumber & Space(1) & "was ignored.")
              Return context.PropertyDescriptor.GetValue(context.Instance)
            End If
          Case cUnitAttribute.eCheckMin.CanNotBeLessThan
            If xMath.CDblX(CStr(vNumber)) < DblMinValue Then
              bPgmMsgBoxActive = Not bPgmMsgBoxActive
              If bPgmMsgBoxActive Then xGlobal.PgmMsgBox("Value must be greater than or equal to" & Space(1) & DblMinValue & "!  Value" & Space(1) & vNumber & Space(1) & "was ignored.")
              Return context.PropertyDescriptor.GetValue(context.Instance)
            End If
          Case cUnitAttribute.eCheckMin.None
        End Select
        Select Case MaxCheck
          Case cUnitAttribute.eCheckMax.CanNotBeGreaterThanOrEqualTo
            If xMath.CDblX(CStr(vNumber)) >= DblMaxValue Then
              bPgmMsgBoxActive = Not bPgmMsgBoxActive
              If bPgmMsgBoxActive Then xGlobal.PgmMsgBox("Value must be less than" & Space(1) & DblMaxValue & "!  Value" & Space(1) & vNumber & Space(1) & "was ignored.")
              Return context.PropertyDescriptor.GetValue(context.Instance)
            End If
          Case cUnitAttribute.eCheckMax.CanNotBeGreaterThan
            If xMath.CDblX(CStr(vNumber)) > DblMaxValue Then
              bPgmMsgBoxActive = Not bPgmMsgBoxActive
              If bPgmMsgBoxActive Then xGlobal.PgmMsgBox("Value must be less than or equal to" & Space(1) & DblMaxValue & "!  Value" & Space(1) & vNumber & Space(1) & "was ignored.")
              Return context.PropertyDescriptor.GetValue(context.Instance)
            End If
          Case cUnitAttribute.eCheckMax.None
        End Select
        'calc factor
        With xApplication.ObjectModel.CurrentDisplayUnitSet(UnitsType)
          ' Example: a ConversionFactor of 4 gives 0.25, so typing 10 stores 2.5.
          fConversionFactor = 1 / .ConversionFactor
        End With
        If fConversionFactor <= 0 Then fConversionFactor = DefaultFactor 'dont let user enter a 0 conversion factor, or a negative one either
        If UnitsType = cDisplayUnit.eType.UnitlessLong Then
          'unitless factor can only have an integer factor (no fractions allowed)
          Return CLngX(CStr(CLngX(s) * fConversionFactor)) 'ensure error msg if overflow
        Else
          Return (xMath.CDblX(s) * fConversionFactor)
        End If
      End If

    End If

' Shared exit for a missing context and for non-string input.
Exit_Function:
    Return MyBase.ConvertFrom(context, culture, value)

  End Function

  Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
    Dim UnitsType As cDisplayUnit.eType
    Dim pAttribute As Attribute

    ' Without a descriptor no unit formatting is possible, so the base converter formats the
    ' value.
    If context Is Nothing Then GoTo Exit_Function

    Dim pUnitAttribute As cUnitAttribute
    Dim DblMinValue As Double
    Dim DblMaxValue As Double
    Dim MinCheck As cUnitAttribute.eCheckMin
    Dim MaxCheck As cUnitAttribute.eCheckMax

    For Each pAttribute In context.PropertyDescriptor.Attributes
      If TypeOf pAttribute Is cUnitAttribute Then
        pUnitAttribute = CType(pAttribute, cUnitAttribute)
        UnitsType = pUnitAttribute.CurrentUnitsType
        MinCheck = pUnitAttribute.MinimumValueCheck
        DblMinValue = pUnitAttribute.MinimumValue
        MaxCheck = pUnitAttribute.MaximumValueCheck
        DblMaxValue = pUnitAttribute.MaximumValue
        Exit For
      End If
    Next

    ' Text unit types are returned unchanged, using the same declared enum range as the grid
    ' converter.
    If UnitsType >= cDisplayUnit.eType.StringSRS And UnitsType <= cDisplayUnit.eType.StringCodeCheckVersion Then Return value

    If (destinationType Is GetType(String)) AndAlso (TypeOf value Is Double) Then
      Return cDisplayUnit.GetDisplayValue(CDbl(value), UnitsType)
    ElseIf destinationType Is GetType(String) AndAlso (TypeOf value Is Integer) Then
      Return cDisplayUnit.GetDisplayValue(CDbl(value), UnitsType)
    Else
      ' Any other value type or destination goes to the base converter.
      GoTo Exit_Function
    End If

Exit_Function:
    Return MyBase.ConvertTo(context, culture, value, destinationType)

  End Function

  Public Overloads Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
    ' Only Double and Integer are listed here. String is still accepted, because the base
    ' TypeConverter.CanConvertTo returns True for String.
    If (destinationType Is GetType(Double)) Or (destinationType Is GetType(Integer)) Then
      Return True
    Else
      Return MyBase.CanConvertTo(context, destinationType)
    End If

  End Function

End Class

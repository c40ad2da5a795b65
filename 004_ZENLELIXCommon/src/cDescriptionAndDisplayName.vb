' Translates property descriptions and display names through xForm.GetTranslation, keyed by the
' FullName of the type each derived class returns from MyType. Display names can also get the name
' of the unit currently chosen for the property. GetUnitsType finds which property of MyType
' carries this exact attribute instance and reads the cUnitAttribute on that same property. The
' unit type is then looked up in xApplication.ObjectModel.CurrentDisplayUnitSet and turned into a
' name by cDisplayUnit.Name. When that name is empty, no units suffix is added.
Imports Microsoft.VisualBasic

#Region "cDescriptionAttribute"
Public MustInherit Class cDescriptionAttribute : Inherits System.ComponentModel.DescriptionAttribute

  Public Sub New(ByVal Description As String)
    MyBase.New(Description)
  End Sub

  Public Overrides ReadOnly Property Description() As String
    Get
      Return xForm.GetTranslation(MyBase.Description, Me.MyType.FullName)
    End Get
  End Property

  Protected MustOverride ReadOnly Property MyType() As System.Type

End Class
#End Region 'cDescriptionAttribute

#Region "cDisplayNameAttribute"
Public MustInherit Class cDisplayNameAttribute : Inherits System.ComponentModel.DisplayNameAttribute

  ''' <summary>
  ''' Re-entry guard for DisplayName: while a units lookup is running, a nested read returns the
  ''' untranslated base text instead of starting another lookup through TypeDescriptor.
  ''' </summary>
  Private m_GettingUnits As Boolean

  Public Sub New(ByVal DisplayText As String)
    MyBase.New(DisplayText)
  End Sub

  Public Overrides ReadOnly Property DisplayName() As String
    Get
      If m_GettingUnits Then
        Return MyBase.DisplayName
      Else
        ' Set before GetUnitsType, which walks TypeDescriptor property attributes and may read
        ' this DisplayName again.
        m_GettingUnits = True
        Dim UnitsType As cDisplayUnit.eType = Me.GetUnitsType()
        Dim UnitsName As String, MyDisplayUnit As cDisplayUnit
        MyDisplayUnit = xApplication.ObjectModel.CurrentDisplayUnitSet(UnitsType)
        UnitsName = cDisplayUnit.Name(UnitsType, MyDisplayUnit.Length, MyDisplayUnit.Force, MyDisplayUnit.Temperature, MyDisplayUnit.LengthUnitSpecial, MyDisplayUnit.SpecialUnitName, True)
        MyDisplayUnit = Nothing
        m_GettingUnits = False
        If UnitsName = "" Then
          Return xForm.GetTranslation(MyBase.DisplayName, Me.MyType.FullName)
        Else
          ' Example: a base name "Length" whose current unit name is "mm" yields the translated
          ' "Length" followed by " (mm)".
          Return xForm.GetTranslation(MyBase.DisplayName, Me.MyType.FullName) & Space(1) & "(" & UnitsName & ")"
        End If
      End If
    End Get
  End Property

  ''' <summary>
  ''' Lets callers turn translation and the units suffix on or off separately. Unlike DisplayName it
  ''' never sets the guard flag before the lookup; it only clears it.
  ''' </summary>
  Public Function DisplayNameSpecial(Optional ByVal Translate As Boolean = True, Optional ByVal IncludeUnitsText As Boolean = True) As String
    If IncludeUnitsText Then
      Dim UnitsType As cDisplayUnit.eType = Me.GetUnitsType()
      Dim UnitsName As String, MyDisplayUnit As cDisplayUnit
      MyDisplayUnit = xApplication.ObjectModel.CurrentDisplayUnitSet(UnitsType)
      UnitsName = cDisplayUnit.Name(UnitsType, MyDisplayUnit.Length, MyDisplayUnit.Force, MyDisplayUnit.Temperature, MyDisplayUnit.LengthUnitSpecial, MyDisplayUnit.SpecialUnitName, True)
      MyDisplayUnit = Nothing
      m_GettingUnits = False
      If UnitsName = "" Then
        If Translate Then
          Return xForm.GetTranslation(MyBase.DisplayName, Me.MyType.FullName)
        Else
          Return MyBase.DisplayName
        End If
      Else
        UnitsName = Space(1) & "(" & UnitsName & ")"
        If Translate Then
          Return xForm.GetTranslation(MyBase.DisplayName, Me.MyType.FullName) & UnitsName
        Else
          Return MyBase.DisplayName & UnitsName
        End If
      End If
    Else
      If Translate Then
        Return xForm.GetTranslation(MyBase.DisplayName, Me.MyType.FullName)
      Else
        Return MyBase.DisplayName
      End If
    End If
  End Function

  ''' <summary>
  ''' Returns an empty string when the property has no unit name. Otherwise, for unit name U and
  ''' unit-type description D, it returns "U  [D]" with two spaces before the brackets.
  ''' </summary>
  Public Function UnitsToolTip() As String
    Dim UnitsType As cDisplayUnit.eType = Me.GetUnitsType()
    Dim UnitsName As String, MyDisplayUnit As cDisplayUnit
    MyDisplayUnit = xApplication.ObjectModel.CurrentDisplayUnitSet(UnitsType)
    UnitsName = cDisplayUnit.Name(UnitsType, MyDisplayUnit.Length, MyDisplayUnit.Force, MyDisplayUnit.Temperature, MyDisplayUnit.LengthUnitSpecial, MyDisplayUnit.SpecialUnitName, True)
    MyDisplayUnit = Nothing
    If UnitsName = "" Then
      Return UnitsName
    Else
      Return UnitsName & Space(2) & "[" & cEnumTypeConverter.GetEnumDescription(UnitsType) & "]"
    End If
  End Function

  ''' <summary>
  ''' Scans the public properties of MyType and returns TextRegular when no property carries this
  ''' instance, or when the matching property has no cUnitAttribute.
  ''' </summary>
  Private Function GetUnitsType() As cDisplayUnit.eType

    Dim UnitsType As cDisplayUnit.eType = cDisplayUnit.eType.TextRegular

    For Each MyPropertyInfo As System.Reflection.PropertyInfo In Me.MyType.GetProperties

      Dim MyPropertyDescriptor As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(Me.MyType).Item(MyPropertyInfo.Name)
      If MyPropertyDescriptor IsNot Nothing Then
        Dim MyDisplayNameAttribute As cDisplayNameAttribute _
          = TryCast(MyPropertyDescriptor.Attributes(GetType(cDisplayNameAttribute)), cDisplayNameAttribute)
        If MyDisplayNameAttribute IsNot Nothing Then
          ' A reference check, not equality, so only the property decorated with this very
          ' instance counts. The loop stops at the first match.
          If Object.ReferenceEquals(Me, MyDisplayNameAttribute) Then
            Dim MyUnitsAttribute As cUnitAttribute _
                        = TryCast(MyPropertyDescriptor.Attributes(GetType(cUnitAttribute)), cUnitAttribute)
            If MyUnitsAttribute Is Nothing Then
              Exit For
            Else
              UnitsType = MyUnitsAttribute.CurrentUnitsType
              Exit For
            End If
          End If
        End If
      End If

    Next

    Return UnitsType

  End Function

  Protected MustOverride ReadOnly Property MyType() As System.Type

End Class
#End Region 'cDisplayNameAttribute

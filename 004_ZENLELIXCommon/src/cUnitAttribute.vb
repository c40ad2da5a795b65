' Attribute that records a property's display unit type together with optional lower and upper
' bound rules and an integer special-case value. The class only stores these values; nothing here
' applies the checks. cDisplayNameAttribute reads CurrentUnitsType to choose the unit name shown
' beside a property.
Imports Microsoft.VisualBasic

#Region "cUnitAttribute"
''' <summary>
''' Specifies the type(s) of units that can be selected for this property and if they are limited in the
''' manner in which they can be applied or set.
''' </summary>
''' <remarks></remarks>
Public Class cUnitAttribute : Inherits System.Attribute

  ''' <summary>
  ''' None means no lower bound; the other two distinguish strict exclusion from exclusion of the
  ''' bound itself.
  ''' </summary>
  Public Enum eCheckMin
    None
    CanNotBeLessThan
    CanNotBeLessThanOrEqualTo
  End Enum

  Public Enum eCheckMax
    None
    CanNotBeGreaterThan
    CanNotBeGreaterThanOrEqualTo
  End Enum

  Private m_UnitsType As cDisplayUnit.eType
  Private m_MinimumValueCheck As eCheckMin
  Private m_MinimumValue As Double
  Private m_MaximumValueCheck As eCheckMax
  Private m_MaximumValue As Double
  Private m_SpecialCase As Integer

  ''' <summary>
  ''' Copies all six settings by passing them to the main constructor in its positional order: unit
  ''' type, minimum check, maximum check, minimum, maximum, special case.
  ''' </summary>
  Public Sub New(ByVal value As cUnitAttribute)
    Me.New(value.CurrentUnitsType, value.MinimumValueCheck, value.MaximumValueCheck, value.MinimumValue, value.MaximumValue, value.SpecialCase)
  End Sub

  ''' <summary>
  ''' LessThanCheck and LessThan are stored as the maximum check and maximum value. Omitted
  ''' arguments leave both checks at None and both bounds at 0.
  ''' </summary>
  Public Sub New(ByVal CurrentUnitsType As cDisplayUnit.eType, _
                Optional ByVal MinimumValueCheck As eCheckMin = eCheckMin.None, _
                Optional ByVal LessThanCheck As eCheckMax = eCheckMax.None, _
                Optional ByVal MinimumValue As Double = 0.0#, _
                Optional ByVal LessThan As Double = 0.0#, _
                Optional SpecialCase As Integer = 0)
    m_UnitsType = CurrentUnitsType
    m_MinimumValueCheck = MinimumValueCheck
    m_MinimumValue = MinimumValue
    m_MaximumValueCheck = LessThanCheck
    m_MaximumValue = LessThan
    m_SpecialCase = SpecialCase
  End Sub

  Public Property CurrentUnitsType() As cDisplayUnit.eType
    Get
      Return m_UnitsType
    End Get
    Set(ByVal value As cDisplayUnit.eType)
      m_UnitsType = value
    End Set
  End Property

  Public Property MinimumValueCheck() As eCheckMin
    Get
      Return m_MinimumValueCheck
    End Get
    Set(ByVal value As eCheckMin)
      m_MinimumValueCheck = value
    End Set
  End Property

  Public Property MinimumValue() As Double
    Get
      Return m_MinimumValue
    End Get
    Set(ByVal value As Double)
      m_MinimumValue = value
    End Set
  End Property

  Public Property MaximumValueCheck() As eCheckMax
    Get
      Return m_MaximumValueCheck
    End Get
    Set(ByVal value As eCheckMax)
      m_MaximumValueCheck = value
    End Set
  End Property

  Public Property MaximumValue() As Double
    Get
      Return m_MaximumValue
    End Get
    Set(ByVal value As Double)
      m_MaximumValue = value
    End Set
  End Property

  Public Property SpecialCase() As Integer
    Get
      Return m_SpecialCase
    End Get
    Set(ByVal value As Integer)
      m_SpecialCase = value
    End Set
  End Property


End Class
#End Region '#Region "cUnitAttribute"

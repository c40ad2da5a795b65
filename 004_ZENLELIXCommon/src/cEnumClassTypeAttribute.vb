#Region "cEnumClassTypeAttribute"
''' <summary>
''' Specifies the type (class or structure) for this enumeration type and value
''' </summary>
''' <remarks></remarks>
Friend Class cEnumClassTypeAttribute : Inherits Attribute


  ''' <summary>
  ''' Identifies which class or structure these enumerations are specifying as input for.
  ''' </summary>
  ''' <remarks></remarks>
  Public ReadOnly Property ClassType() As System.Type
    Get
      Return m_ClassType
    End Get
  End Property

  Dim m_ClassType As System.Type

  ''' <summary>
  ''' ClassType is stored as given, and Nothing is accepted.
  ''' </summary>
  Public Sub New(ByVal ClassType As System.Type)
    Me.m_ClassType = ClassType
  End Sub


End Class
#End Region 'cEnumClassTypeAttribute

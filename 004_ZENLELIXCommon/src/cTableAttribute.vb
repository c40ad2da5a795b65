Imports Microsoft.VisualBasic

''' <summary>This class is used to specify table information for a property.</summary>
''' <remarks>This class must be inherited by a class which passes its class type to this class.
''' This way resources can be found for all classes which inherit this class.</remarks>
Public MustInherit Class cTableAttribute : Inherits Attribute

  Private m_DefaultUserFieldName As String
  Private m_RepeatFieldAtTableBreaks As Boolean

  ''' <summary>Sub constructor allows setting the default report field name for a table, which can be translated using the
  ''' resources of the derived class and translated default definitions of the base class for things like Freedom or Other.
  ''' It also allows identification of does the property define a repeated row of information. This is typically set to True
  ''' when a property objects is actually a collection of data which can be placed as additional columns specifying multiple
  ''' collection elements in one table row. But this could be set to True for other situations.</summary>
  ''' <param name="DefaultUserFieldName">This is the default report field name for a table. It can be translated using the
  ''' resources of the derived class and translated default definitions of the base class for things like Freedom or Other.</param>
  ''' <param name="RepeatFieldAtTableBreaks">A True value indicates this column should be repeated in a continuation table
  ''' of the first call of this column in a table. See the class cReportOutput.cReportTables derived from cTableAttribute
  ''' for one use of the indicator property of this class.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal DefaultUserFieldName As String, Optional ByVal RepeatFieldAtTableBreaks As Boolean = False)
    ' The field name is stored untranslated and translated on each read of DefaultUserFieldName.
    m_DefaultUserFieldName = DefaultUserFieldName
    m_RepeatFieldAtTableBreaks = RepeatFieldAtTableBreaks
  End Sub

  ''' <summary>
  ''' Only the field name is copied, so RepeatFieldAtTableBreaks in the copy is always False.
  ''' </summary>
  Public Sub New(ByVal value As cTableAttribute)
    Me.New(value.m_DefaultUserFieldName)
  End Sub

  Public ReadOnly Property DefaultUserFieldName() As String
    Get
      ' Translation uses the resources of the derived class's MyType, so each derived class must
      ' return its own type.
      Return xForm.GetTranslation(m_DefaultUserFieldName, Me.MyType.FullName)
    End Get
  End Property

  Public ReadOnly Property RepeatFieldAtTableBreaks() As Boolean
    Get
      Return m_RepeatFieldAtTableBreaks
    End Get
  End Property

  Protected MustOverride ReadOnly Property MyType() As System.Type

End Class

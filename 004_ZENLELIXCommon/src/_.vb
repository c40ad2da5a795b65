' A property-grid converter that always reports sub-properties and lists them in the order given
' in SortOrder. PropertyDescriptorCollection.Sort puts the named properties first, in that order,
' and the rest after them alphabetically.
Imports System.Linq.Expressions
Public Class _
    cPropertyNameSorterBase

    Inherits _
        System.ComponentModel.ExpandableObjectConverter

#Region " GetPropertiesSupported(..) "

    Public Overrides Function _
        GetPropertiesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

        Return True

    End Function

#End Region

#Region " GetProperties(..) "

    Public Overrides Function _
        GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

        Dim pdc As System.ComponentModel.PropertyDescriptorCollection
        pdc = System.ComponentModel.TypeDescriptor.GetProperties(value, attributes)

        Return pdc.Sort(SortOrder)

    End Function

#End Region

    Public SortOrder() As String

    ''' <summary>
    ''' Lets a derived converter fill SortOrder from a property expression, such as Function(x)
    ''' x.Name, instead of a string literal.
    ''' </summary>
    Protected Function _
        GetPropertyName(Of TObject, T)(ByVal p As Expression(Of Func(Of TObject, T))) _
        As String
        Return cReflectionHelper.GetPropertyName(p)
    End Function

End Class

' Converts between a property's stored values and its display strings, using lists held in
' xForm.ListBoxEditorDatas. A record matches when its class name equals the instance's ToString
' and its property name equals the descriptor's name, compared case-insensitively. The
' DisplayStringList and PropertyValueList entries pair up by index from 0 to ListUBound. If
' nothing matches, the base TypeConverter handles the call.
Imports System.ComponentModel
Imports System.Globalization
Friend Class cListBoxConverter : Inherits TypeConverter
  Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
    If sourceType Is GetType(String) Then
      Return True
    End If
    Return MyBase.CanConvertFrom(context, sourceType)
  End Function

  ' Overrides the ConvertFrom method of TypeConverter.
  Public Overloads Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
    Dim ListBoxEditorDatas As List(Of cListBoxEditorData) = xForm.ListBoxEditorDatas

    ' Only the first record with a matching class and property is searched. Exit For stops the
    ' scan even when no item matched.
    For Each Data As cListBoxEditorData In ListBoxEditorDatas
      If StrComp(Data.ClassName, context.Instance.ToString, CompareMethod.Text) = 0 _
        AndAlso StrComp(Data.PropertyName, context.PropertyDescriptor.Name, CompareMethod.Text) = 0 Then
        For Ind As Integer = 0 To Data.ListUBound
          ' For example, an input of "medium" matching DisplayStringList(2) "Medium" returns
          ' PropertyValueList(2).
          If StrComp(CStr(value), Data.DisplayStringList(Ind), CompareMethod.Text) = 0 Then
            Return Data.PropertyValueList(Ind)
          End If
        Next
        Exit For
      End If

    Next

    Return MyBase.ConvertFrom(context, culture, value)

  End Function

  ' Overrides the ConvertTo method of TypeConverter.
  Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object

    ' Integer requests bypass the lists and convert directly with the given culture.
    If destinationType Is GetType(Integer) Then
      Return Convert.ToInt32(value, culture)
    End If

    Dim ListBoxEditorDatas As List(Of cListBoxEditorData) = xForm.ListBoxEditorDatas

    For Each Data As cListBoxEditorData In ListBoxEditorDatas
      If StrComp(Data.ClassName, context.Instance.ToString, CompareMethod.Text) = 0 _
        AndAlso StrComp(Data.PropertyName, context.PropertyDescriptor.Name, CompareMethod.Text) = 0 Then
        For Ind As Integer = 0 To Data.ListUBound
          ' Values are compared by their string forms, so a stored 3 matches an input of 3 or "3".
          If StrComp(CStr(value), CStr(Data.PropertyValueList(Ind)), CompareMethod.Text) = 0 Then
            Return Data.DisplayStringList(Ind)
          End If
        Next
        Exit For
      End If
    Next

    Return MyBase.ConvertTo(context, culture, value, destinationType)

  End Function

  Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
    If destinationType Is GetType(String) Or destinationType Is GetType(Integer) Then
      Return True
    End If
    Return MyBase.CanConvertTo(context, destinationType)
  End Function

End Class

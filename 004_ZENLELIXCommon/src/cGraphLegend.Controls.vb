Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Globalization



Partial Public Class cGraphLegend

    ''' <summary>
    ''' Shows the legend in the property grid as a single yes/no text for Visible, and keeps the
    ''' expanded properties in SortOrder. Each entry must match a property name exactly.
    ''' </summary>
    Friend Class LegendConverter
        Inherits cPropertyNameSorterBase

        Public Sub New()
            SortOrder = _
                New String() {
                "Visible",
                "HeaderFont",
                "HeaderColor",
                "HeaderVisible",
                "TextFont",
                "TextColor",
                "IsFixedWidth",
                "FixedWidthInPixels"}
        End Sub

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            If sourceType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then
                ' With no context there is no owning graph to fetch the legend from, so the
                ' text is returned unchanged.
                If context Is Nothing Then
                    Return value
                End If

                ' parse the string and verify format ...
                Dim stringVal As String = CType(value, String) 'Pick up string and convert it to a string object.
                Dim tempCopy As New cGraph  'was written as a generalization but   as of 16.2 the temp copy is not needed... Was placed temporarily to avoid unexpected problems. 
                ' context.Instance must be a cGraph; any other instance makes CType throw
                ' InvalidCastException.
                tempCopy = CType(context.Instance, cGraph) 'Make the cGraph object the source. Generalize as needed. 

                Dim lvalue As New cGraphLegend
                ' The graph's existing legend is edited in place and returned, so only Visible
                ' changes and all other legend settings are kept.
                lvalue = tempCopy.Legend


                ' ... and return something ...
                Select Case StrComp("T", If(stringVal.Length > 0, stringVal.Substring(0, 1), ""), CompareMethod.Text)  'Visible By Default "T","t". If not assume false. Trust that procedures in the above cGraph and cGraphAxis classes will pass a string that isn't garbage.
                    Case Is = 0
                        lvalue.Visible = True
                    Case Else
                        lvalue.Visible = False
                End Select
                ' ... which is needed to initialize the property.
                Return lvalue
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            ' With no context the value is returned as is, whatever destinationType is asked
            ' for.
            If (context Is Nothing) Then
                Return value
            End If

            Dim CallingObject As cGraphLegend
            ' value must be a cGraphLegend. destinationType is not checked, so the result is
            ' always this text, which ConvertFrom reads back by its first character only.
            CallingObject = CType(value, cGraphLegend) 'Cast parameter into the source object.

            Return xForm.DBYesNo(CallingObject.Visible) 'Make the first letter in the string.

        End Function

        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            'Check if the TO TYPE being converted to is the proper type and return true
            ' if it is. The type convert library will know how to call this class
            ' instead of the built in VB.NET conversion routines
            If destinationType Is GetType(cGraphLegend) Then
                Return True
            End If
            ' Always call base, in case of ITypeDescriptorContext reasons.
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

    End Class 'LegendConverter

End Class

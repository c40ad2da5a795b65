Imports System.Reflection
Imports System.Collections.Generic
Imports System.Linq.Expressions

Public Class cReflectionHelper

    ' Property Info
    Overloads Public Shared Function GetProperty(Of TObject, T)(ByVal p As Expression(Of Func(Of TObject, T))) _
    As PropertyInfo
        Return GetPropertyImpl(p)
    End Function
    ''' <summary>
    ''' Overload for parameterless lambdas that read a property through a captured object, e.g.
    ''' Function() axis.Label.
    ''' </summary>
    Overloads Public Shared Function GetProperty(Of T)(ByVal p As Expression(Of Func(Of T))) _
    As PropertyInfo
        Return GetPropertyImpl(p)
    End Function

    ''' <summary>
    ''' The lambda body must be a direct property access such as Function(x) x.Label. A field
    ''' access, a method call, or a conversion wrapped around the access (for example when T is
    ''' Object and the property is a value type) makes one of the casts throw InvalidCastException.
    ''' </summary>
    Private Shared Function GetPropertyImpl(ByVal p As LambdaExpression) As PropertyInfo
        Return CType(CType(p.Body, MemberExpression).Member, PropertyInfo)
    End Function

    ' Property Name
    Overloads Public Shared Function GetPropertyName(Of TObject, T)(ByVal p As Expression(Of Func(Of TObject, T))) _
    As String
        Return GetPropertyNameImpl(p)
    End Function
    Overloads Public Shared Function GetPropertyName(Of T)(ByVal p As Expression(Of Func(Of T))) _
    As String
        Return GetPropertyNameImpl(p)
    End Function

    ''' <summary>
    ''' Has the same requirement on the lambda body as GetPropertyImpl. A body of another shape
    ''' fails in the cast before the name is reached.
    ''' </summary>
    Public Shared Function GetPropertyNameImpl(ByVal p As LambdaExpression) As String
        Dim prop As PropertyInfo = CType(CType(p.Body, MemberExpression).Member, PropertyInfo)

        If prop Is Nothing Then
            Return ""
        End If

        Return prop.Name
    End Function
    ' Property Name
    Overloads Public Shared Function GetPropertyNameFull(Of TObject, T)(ByVal p As Expression(Of Func(Of TObject, T))) _
    As String
        Return GetPropertyNameFullImpl(p)
    End Function
    Overloads Public Shared Function GetPropertyNameFull(Of T)(ByVal p As Expression(Of Func(Of T))) _
    As String
        Return GetPropertyNameFullImpl(p)
    End Function

    ''' <summary>
    ''' For a lambda with a parameter, takes the text of the lambda after its first '.'. For a
    ''' parameterless lambda, gives the property path after the captured object. For a lambda shown as "a =&gt;
    ''' a.Label.Font" the result is "Label.Font". A lambda text with no '.' gives "".
    ''' </summary>
    Public Shared Function GetPropertyNameFullImpl(ByVal p As LambdaExpression) As String
        Dim prop As String = p.ToString

        If p.Parameters.Count = 0 Then
            Dim names As New List(Of String)
            Dim m As MemberExpression = TryCast(p.Body, MemberExpression)
            While m IsNot Nothing AndAlso TypeOf m.Expression Is MemberExpression
                names.Insert(0, m.Member.Name)
                m = CType(m.Expression, MemberExpression)
            End While
            Return String.Join(".", names.ToArray())
        End If

        For i As Integer = 0 To prop.Length - 1
            If prop.Substring(i, 1) = "." Then
                Return prop.Substring(i + 1, prop.Length - i - 1)
            End If
        Next i

        Return ""
    End Function
End Class

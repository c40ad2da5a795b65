' Builds application exceptions whose message stacks up to three lines: the description text of an
' eType value, the "Type::Method" of the code that created the exception, and an optional caller
' message or inner exception message. Each constructor picks the eType, with UnknownError or
' GenericError as defaults, and calls GetTypeAndMethod while the base constructor runs. The nested
' attribute classes tag the eType members and report cException as their MyType.
Option Explicit On
Option Strict On

Imports System.Reflection

Public Class cException
    Inherits System.ApplicationException

    Public Sub New()
        MyBase.New(cEnumTypeConverter.GetEnumDescription(cException.eType.UnknownError) + vbNewLine & GetTypeAndMethod(2))
    End Sub

    ''' <summary>
    ''' Adds the caller's text as a third line under GenericError; msg is ByRef but only read here.
    ''' </summary>
    Public Sub New(ByRef msg As String)
        MyBase.New(cEnumTypeConverter.GetEnumDescription(cException.eType.GenericError) + vbNewLine & GetTypeAndMethod(2) & vbNewLine & msg)
    End Sub

    ''' <summary>
    ''' Keeps e as the InnerException so its own stack trace stays reachable, and copies its Message
    ''' as the third line.
    ''' </summary>
    Public Sub New(ByRef e As System.Exception)
        ' e=Nothing may cause problems
        MyBase.New(cEnumTypeConverter.GetEnumDescription(cException.eType.UnknownError) + vbNewLine & GetTypeAndMethod(2) & vbNewLine & e.Message, e)
    End Sub

    Public Sub New(ByVal myType As cException.eType)
        MyBase.New(cEnumTypeConverter.GetEnumDescription(myType) + vbNewLine & GetTypeAndMethod(2))
    End Sub

    ''' <summary>
    ''' For example, New(eType.NullPointer, "x") gives "Null pointer encountered", then the creating
    ''' method's "Type::Method", then "x", each on its own line.
    ''' </summary>
    Public Sub New(ByVal myType As cException.eType, ByRef msg As String)
        MyBase.New(cEnumTypeConverter.GetEnumDescription(myType) + vbNewLine & GetTypeAndMethod(2) & vbNewLine & msg)
    End Sub

    ''' <summary>
    ''' Frame 0 of the captured trace is this function and frame 1 the cException constructor, so
    ''' stack 2 names the method that called New; a derived class's constructor adds a frame and
    ''' would be named instead.
    ''' </summary>
    Protected Shared Function GetTypeAndMethod(ByVal stack As Integer) As String
        Dim trace As New System.Diagnostics.StackTrace(True)
        Dim method As System.Reflection.MethodBase = trace.GetFrame(stack).GetMethod()

        GetTypeAndMethod = method.ReflectedType.ToString() + "::" + method.Name
    End Function

    ''' <summary>
    ''' Each nested attribute only forwards its argument to its Common base class and overrides
    ''' MyType to return cException.
    ''' </summary>
    Class cDescriptionAttribute
        Inherits ZENLELIX.Common.cDescriptionAttribute
        Public Sub New(ByVal Description As String)
            MyBase.New(Description)
        End Sub

        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                MyType = GetType(cException)
            End Get
        End Property
    End Class

    Class cCategoryAttribute
        Inherits ZENLELIX.Common.cCategoryAttribute

        Public Sub New(ByVal CategoryData As String)
            MyBase.New(CategoryData)
        End Sub

        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                MyType = GetType(cException)
            End Get
        End Property
    End Class

    Class cDisplayNameAttribute
        Inherits ZENLELIX.Common.cDisplayNameAttribute

        Public Sub New(ByVal DisplayText As String)
            MyBase.New(DisplayText)
        End Sub

        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                MyType = GetType(cException)
            End Get
        End Property
    End Class

    Class cTableAttribute
        Inherits ZENLELIX.Common.cTableAttribute

        Public Sub New(ByVal DefaultUserFieldName As String, Optional ByVal RepeatFieldAtTableBreaks As Boolean = False)
            MyBase.New(DefaultUserFieldName, RepeatFieldAtTableBreaks)
        End Sub

        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                MyType = GetType(cException)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The first line of every message comes from a member's cDescriptionAttribute text, so editing
    ''' that string changes all messages of that type.
    ''' </summary>
    Public Enum eType As Integer
        <cException.cDescriptionAttribute("Error")> GenericError = 0
        <cException.cDescriptionAttribute("Null pointer encountered")> NullPointer = 1
        <cException.cDescriptionAttribute("Feature not implemented")> NotImplemented = 2
        <cException.cDescriptionAttribute("Unknown version encountered")> UnknownVersion = 3
        <cException.cDescriptionAttribute("Item not contained in the collection")> NotContainedInCollection = 4
        <cException.cDescriptionAttribute("Illegal argument")> IllegalArgument = 5
        <cException.cDescriptionAttribute("Unknown error")> UnknownError = 6
        <cException.cDescriptionAttribute("Invalid input")> InvalidInput = 7
        <cException.cDescriptionAttribute("No content")> NoContent = 8
    End Enum
End Class

' Holds the property-grid helpers and the format version for cGraphAnnotation. The nested sorter
' fixes the order in which the annotation's properties are listed, and the class declaration in
' the other partial file names it as the TypeConverter. The nested attribute classes pass their
' text straight to the ZENLELIX.Common attributes of the same name. The annotation's properties
' use these attributes by their full cGraphAnnotation path.
Option Explicit On
Option Strict On

Imports System.Drawing

Partial Public Class cGraphAnnotation

    ''' <summary>
    ''' Read rejects any stream whose stored version is above this value, and Write stamps it on
    ''' every record, so raise it whenever the persisted field list changes.
    ''' </summary>
    Private Const s_ClassVersion As Integer = 1

#Region " Public Class: PropertyNameSorter "

    ''' <summary>
    ''' This class is used to reorder the on-screen display of PropertyGrid properties.
    ''' </summary>
    Public Class PropertyNameSorter
        Inherits cPropertyNameSorterBase

        ''' <summary>
        ''' SortOrder is set once here and is not changed afterwards by the shown code.
        ''' </summary>
        Public Sub New()

            MyBase.New()

            With Me
                ' The 21 names here match the 21 browsable public properties of cGraphAnnotation
                ' exactly. A renamed or added property must be changed here too, or it will not
                ' line up with this list. The hidden Saved rectangle properties are left out on
                ' purpose.
                .SortOrder = New String() {"Text", _
                                           "AttachLineAnchorLocation", _
                                           "Font", _
                                           "Visible", _
                                           "BackColor", _
                                           "Alignment", _
                                           "TextColor", _
                                           "TextMaxWidth", _
                                           "TextAnchorLocation", _
                                           "TextAnchorHorizontalCoordinate", _
                                           "TextAnchorVerticalCoordinate", _
                                           "AttachLineAnchorHorizontalOffset", _
                                           "AttachLineAnchorVerticalOffset", _
                                           "AttachLineVisible", _
                                           "AttachLineColor", _
                                           "AttachLineWidth", _
                                           "AttachLineFreeEndHorizontalCoordinate", _
                                           "AttachLineFreeEndVerticalCoordinate", _
                                           "BorderLineVisible", _
                                           "BorderLineColor", _
                                           "BorderLineWidth"}
            End With

        End Sub

    End Class

#End Region ' Public Class "PropertyNameSorter"

    ''' <summary>
    ''' These nested attribute classes shadow the ZENLELIX.Common ones of the same name inside this
    ''' class, and the properties name them by their full cGraphAnnotation path.
    ''' </summary>
    Public Class cDescriptionAttribute

        Inherits ZENLELIX.Common.cDescriptionAttribute

        ''' <summary>
        ''' The Description is handed to the base attribute unchanged.
        ''' </summary>
        Public Sub New(ByVal Description As String)

            MyBase.New(Description)

        End Sub

        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property


    End Class 'cDescriptionAttribute

    Public Class cCategoryAttribute

        Inherits ZENLELIX.Common.cCategoryAttribute

        ''' <summary>
        ''' The CategoryData string is the group heading the grid shows, such as "Border Line" or
        ''' "Attachment Line", and it is passed to the base attribute unchanged.
        ''' </summary>
        Public Sub New(ByVal CategoryData As String)

            MyBase.New(CategoryData)


        End Sub

        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property


    End Class 'cCategoryAttribute

    Public Class cDisplayNameAttribute

        Inherits ZENLELIX.Common.cDisplayNameAttribute


        ''' <summary>
        ''' The DisplayText is the label shown in the grid in place of the property name, and it is
        ''' passed on unchanged.
        ''' </summary>
        Public Sub New(ByVal DisplayText As String)
            MyBase.New(DisplayText)
        End Sub

        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property

    End Class 'cDisplayNameAttribute

    Public Class cTableAttribute

        Inherits ZENLELIX.Common.cTableAttribute

        ''' <summary>
        ''' RepeatFieldAtTableBreaks defaults to False, and both arguments go to the base attribute
        ''' as given.
        ''' </summary>
        Public Sub New(ByVal DefaultUserFieldName As String, Optional ByVal RepeatFieldAtTableBreaks As Boolean = False)
            MyBase.New(DefaultUserFieldName, RepeatFieldAtTableBreaks)

        End Sub

        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property

    End Class 'cTableAttribute

End Class 'CLASS

' Holds the top-level values of one LandXML file: the file's date, version, language, read-only
' flag and integer identifiers, its Units and Project, and lists of applications, alignment groups
' and point groups. The Units object and the three lists are created up front, while Project is
' not.
Imports SAPImport.LandXML.Helper

Namespace LandXML
    Public Class LandXML

#Region "Properties"

        Private m_DateTime As Date
        ''' <summary>
        ''' The property is named DateTimeInFile while its field is m_DateTime; it is a plain Date,
        ''' so an unset value is Date.MinValue.
        ''' </summary>
        Public Property DateTimeInFile() As Date
            Get
                Return m_DateTime
            End Get
            Set(ByVal value As Date)
                m_DateTime = value
            End Set
        End Property

        Private m_Version As String
        Public Property Version() As String
            Get
                Return m_Version
            End Get
            Set(ByVal value As String)
                m_Version = value
            End Set
        End Property

        Private m_Language As String
        Public Property Language() As String
            Get
                Return m_Language
            End Get
            Set(ByVal value As String)
                m_Language = value
            End Set
        End Property

        Private m_ReadOnlyFile As Boolean
        ''' <summary>
        ''' ReadOnlyFile, LandXMLId and Crc start at False, 0 and 0 and keep those values until a
        ''' setter is called.
        ''' </summary>
        Public Property ReadOnlyFile() As Boolean
            Get
                Return m_ReadOnlyFile
            End Get
            Set(ByVal value As Boolean)
                m_ReadOnlyFile = value
            End Set
        End Property

        Private m_LandXMLId As Integer
        Public Property LandXMLId() As Integer
            Get
                Return m_LandXMLId
            End Get
            Set(ByVal value As Integer)
                m_LandXMLId = value
            End Set
        End Property

        Private m_Crc As Integer
        Public Property Crc() As Integer
            Get
                Return m_Crc
            End Get
            Set(ByVal value As Integer)
                m_Crc = value
            End Set
        End Property

        ''' <summary>
        ''' Because Units and the lists are built with the instance, callers can add to them at once
        ''' without first checking for Nothing.
        ''' </summary>
        Private m_Units As New Units
        Public Property Units() As Units
            Get
                Return m_Units
            End Get
            Set(ByVal value As Units)
                m_Units = value
            End Set
        End Property

        ''' <summary>
        ''' Project starts as Nothing, so code that reads Project.Name must check for Nothing first.
        ''' </summary>
        Private m_Project As Project
        Public Property Project() As Project
            Get
                Return m_Project
            End Get
            Set(ByVal value As Project)
                m_Project = value
            End Set
        End Property

        Private m_Applications As New List(Of Application)
        ''' <summary>
        ''' The list setters swap in the given list object, so references obtained earlier from the
        ''' getter keep pointing at the old list.
        ''' </summary>
        Public Property Applications() As List(Of Application)
            Get
                Return m_Applications
            End Get
            Set(ByVal value As List(Of Application))
                m_Applications = value
            End Set
        End Property

        Private m_AlignmentGroups As New List(Of AlignmentGroup)
        Public Property AlignmentGroups() As List(Of AlignmentGroup)
            Get
                Return m_AlignmentGroups
            End Get
            Set(ByVal value As List(Of AlignmentGroup))
                m_AlignmentGroups = value
            End Set
        End Property

        Private m_CgPointGroups As New List(Of CgPointGroup)
        Public Property CgPointGroups() As List(Of CgPointGroup)
            Get
                Return m_CgPointGroups
            End Get
            Set(ByVal value As List(Of CgPointGroup))
                m_CgPointGroups = value
            End Set
        End Property

#End Region

#Region "Sub-routines"

        Public Sub ReadLandXML(ByVal reader As System.Xml.XmlReader)

        End Sub

#End Region


    End Class
End Namespace

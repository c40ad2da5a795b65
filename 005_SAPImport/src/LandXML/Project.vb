' Holds a project's name, desc and state, read from the attributes of the reader's current
' element.
Imports SAPImport.LandXML.Helper

Namespace LandXML
    Public Class Project

#Region "Properties"
        Private m_Name As String
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        Private m_Desc As String
        Public Property Desc() As String
            Get
                Return m_Desc
            End Get
            Set(ByVal value As String)
                m_Desc = value
            End Set
        End Property

        Private m_State As StateType
        Public Property State() As StateType
            Get
                Return m_State
            End Get
            Set(ByVal value As StateType)
                m_State = value
            End Set
        End Property
#End Region

#Region "Sub-routines"
        ''' <summary>
        ''' Only reads attributes and never calls Read, so the reader stays on the Project start
        ''' element and any children are left for the caller's loop; the state text goes through
        ''' Helper.GetStateType.
        ''' </summary>
        Public Sub ReadProject(ByVal reader As System.Xml.XmlReader)
            Me.m_Name = reader.GetAttribute("name", "")
            Me.m_Desc = reader.GetAttribute("desc", "")
            Me.m_State = Helper.GetStateType(reader.GetAttribute("state", ""))
        End Sub
#End Region

    End Class
End Namespace

' Loads one AlignPI element of a LandXML alignment into a station, a PI point and up to five
' optional spiral and curve pieces. ReadAlignPI starts with the reader on the AlignPI start tag
' and walks forward node by node, choosing what to do by child element name. Each wrapper element
' (InSpiral, Curve1, ConnSpiral, Curve2, OutSpiral) gets its own inner loop. That loop hands the
' wrapped Spiral or Curve element to the matching object's reader and stops at the wrapper's end
' tag. The import log is passed unchanged to the Spiral and Curve readers, and reading ends on the
' AlignPI end tag so the caller's loop can carry on from there.
Imports System.Xml
Imports System.Windows.Forms

Namespace LandXML
Public Class AlignPI
    Private m_Station As Double
    ''' <summary>
    ''' Created with the object, so PI is non-null from construction even when the element has no PI
    ''' child; ReadPoint fills this same instance.
    ''' </summary>
    Private m_PI As New Point
    ''' <summary>
    ''' The spiral and curve fields stay Nothing until their wrapper element is met, so a caller can
    ''' test them to see which pieces this AlignPI had.
    ''' </summary>
    Private m_InSpiral As Spiral
    Private m_OutSpiral As Spiral
    Private m_Curve1 As Curve
    Private m_Curve2 As Curve
    Private m_ConnSpiral As Spiral

#Region "Properties"
    Public Property Station() As Double
        Get
            Return m_Station
        End Get
        Set(ByVal value As Double)
            m_Station = value
        End Set
    End Property

    Public Property PI() As Point
        Get
            Return m_PI
        End Get
        Set(ByVal value As Point)
            m_PI = value
        End Set
    End Property

    Public Property InSpiral() As Spiral
        Get
            Return m_InSpiral
        End Get
        Set(ByVal value As Spiral)
            m_InSpiral = value
        End Set
    End Property

    Public Property OutSpiral() As Spiral
        Get
            Return m_OutSpiral
        End Get
        Set(ByVal value As Spiral)
            m_OutSpiral = value
        End Set
    End Property

    Public Property Curve1() As Curve
        Get
            Return m_Curve1
        End Get
        Set(ByVal value As Curve)
            m_Curve1 = value
        End Set
    End Property

    Public Property Curve2() As Curve
        Get
            Return m_Curve2
        End Get
        Set(ByVal value As Curve)
            m_Curve2 = value
        End Set
    End Property

    Public Property ConnSpiral() As Spiral
        Get
            Return m_ConnSpiral
        End Get
        Set(ByVal value As Spiral)
            m_ConnSpiral = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Expects the reader on the AlignPI start tag. Elements not named in the Select Case are
    ''' passed over, but this loop still visits their inner nodes one at a time.
    ''' </summary>
    Public Sub ReadAlignPI(ByVal reader As XmlReader, ByRef log As ImportLog)
        While reader.Read
            If reader.NodeType = XmlNodeType.Element Then
                Select Case reader.Name
                    Case "Station"
                        ' Reads the text and leaves the reader on the Station end tag.
                        m_Station = XmlConvert.ToDouble(reader.ReadString)
                    Case "PI"
                        m_PI.ReadPoint(reader)
                    Case "InSpiral"
                        ' A fresh Spiral is made for each wrapper, so a second InSpiral replaces
                        ' the first. Every Spiral element inside the wrapper is read into this
                        ' same object.
                        m_InSpiral = New Spiral
                        While reader.Read
                            If reader.NodeType = XmlNodeType.Element And reader.Name = "Spiral" Then
                                m_InSpiral.ReadSpiral(reader, log)
                            ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "InSpiral" Then
                                ' Stopping on the wrapper's own end tag keeps the outer loop from
                                ' seeing it; the other four wrappers follow the same pattern.
                                Exit While
                            End If
                        End While
                    Case "Curve1"
                        m_Curve1 = New Curve
                        While reader.Read
                            If reader.NodeType = XmlNodeType.Element And reader.Name = "Curve" Then
                                m_Curve1.ReadCurve(reader, log)
                            ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "Curve1" Then
                                Exit While
                            End If
                        End While
                    Case "ConnSpiral"
                        m_ConnSpiral = New Spiral
                        While reader.Read
                            If reader.NodeType = XmlNodeType.Element And reader.Name = "Spiral" Then
                                m_ConnSpiral.ReadSpiral(reader, log)
                            ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "ConnSpiral" Then
                                Exit While
                            End If
                        End While
                    Case "Curve2"
                        m_Curve2 = New Curve
                        While reader.Read
                            If reader.NodeType = XmlNodeType.Element And reader.Name = "Curve" Then
                                m_Curve2.ReadCurve(reader, log)
                            ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "Curve2" Then
                                Exit While
                            End If
                        End While
                    Case "OutSpiral"
                        m_OutSpiral = New Spiral
                        While reader.Read
                            If reader.NodeType = XmlNodeType.Element And reader.Name = "Spiral" Then
                                m_OutSpiral.ReadSpiral(reader, log)
                            ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "OutSpiral" Then
                                Exit While
                            End If
                        End While
                End Select
            ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "AlignPI" Then
                ' Stops on this element's end tag so the caller's loop resumes just after the
                ' AlignPI.
                Exit While
            End If
        End While
    End Sub
End Class
End Namespace

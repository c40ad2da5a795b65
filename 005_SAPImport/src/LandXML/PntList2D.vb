' Parses a whitespace-separated list of station and elevation pairs from an element's text into a
' list of Point2D values.
Namespace LandXML
    Public Class PntList2D
        Private m_Points As New List(Of Point2D)
        Public Property Points() As List(Of Point2D)
            Get
                Return m_Points
            End Get
            Set(ByVal value As List(Of Point2D))
                m_Points = value
            End Set
        End Property

        ''' <summary>
        ''' One parsed pair; both values are 0 until ReadPntList2D sets them.
        ''' </summary>
        Public Class Point2D
            Private m_Station As Double
            Public Property Station() As Double
                Get
                    Return m_Station
                End Get
                Set(ByVal value As Double)
                    m_Station = value
                End Set
            End Property

            Private m_Elevation As Double
            Public Property Elevation() As Double
                Get
                    Return m_Elevation
                End Get
                Set(ByVal value As Double)
                    m_Elevation = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Reads values two at a time, so "0 100 50 102" gives (0, 100) and (50, 102). An odd
        ''' number of values makes aCoord(i + 1) throw on the last pair. Leaves the reader on
        ''' the end tag.
        ''' </summary>
        Public Sub ReadPntList2D(ByVal reader As System.Xml.XmlReader)
            Dim coords As String = reader.ReadString
            ' Splitting on space, tab, CR and LF with RemoveEmptyEntries lets values wrap over
            ' lines or be padded with several blanks, which the single-space split in
            ' Point.ReadPoint does not allow.
            Dim aCoord() As String = coords.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, System.StringSplitOptions.RemoveEmptyEntries)
            ' With no values Count - 1 is -1, so the loop does not run and the list stays as it
            ' was.
            For i As Integer = 0 To aCoord.Count - 1 Step 2
                Dim newPoint As New Point2D
                newPoint.Station = Convert.ToDouble(aCoord(i), Globalization.CultureInfo.InvariantCulture)
                newPoint.Elevation = Convert.ToDouble(aCoord(i + 1), Globalization.CultureInfo.InvariantCulture)
                ' Points are appended, so calling ReadPntList2D twice on the same object keeps the
                ' first call's points too.
                m_Points.Add(newPoint)
            Next
        End Sub
    End Class
End Namespace

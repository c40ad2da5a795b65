' Parses whitespace-separated northing, easting and elevation triples from an element's text into
' a list of Point3D values, the three-value counterpart of PntList2D.
Namespace LandXML
    Public Class PntList3D
        Private m_Points As New List(Of Point3D)
        Public Property Points() As List(Of Point3D)
            Get
                Return m_Points
            End Get
            Set(ByVal value As List(Of Point3D))
                m_Points = value
            End Set
        End Property

        ''' <summary>
        ''' One parsed triple, in the order the text gives them; each value is 0 until set.
        ''' </summary>
        Public Class Point3D
            Private m_Northing As Double
            Public Property Northing() As Double
                Get
                    Return m_Northing
                End Get
                Set(ByVal value As Double)
                    m_Northing = value
                End Set
            End Property

            Private m_Easting As Double
            Public Property Easting() As Double
                Get
                    Return m_Easting
                End Get
                Set(ByVal value As Double)
                    m_Easting = value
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
        ''' Reads values three at a time in northing, easting, elevation order, so "10 20 5 11 21 6"
        ''' gives (10, 20, 5) and (11, 21, 6). A count that is not a multiple of three throws on the
        ''' last group. Leaves the reader on the end tag.
        ''' </summary>
        Public Sub ReadPntList3D(ByVal reader As System.Xml.XmlReader)
            Dim coords As String = reader.ReadString
            ' Any run of spaces, tabs or line breaks separates values, so "10 20 5" written with
            ' one value per line parses the same as on one line.
            Dim aCoord() As String = coords.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, System.StringSplitOptions.RemoveEmptyEntries)
            ' Step 3 walks the start of each triple: for six values i takes 0 and 3; with none the
            ' loop body never runs.
            For i As Integer = 0 To aCoord.Count - 1 Step 3
                Dim newPoint As New Point3D
                ' Text that is not a number throws FormatException, leaving the points parsed so
                ' far in the list.
                newPoint.Northing = Convert.ToDouble(aCoord(i), Globalization.CultureInfo.InvariantCulture)
                newPoint.Easting = Convert.ToDouble(aCoord(i + 1), Globalization.CultureInfo.InvariantCulture)
                newPoint.Elevation = Convert.ToDouble(aCoord(i + 2), Globalization.CultureInfo.InvariantCulture)
                ' Appends to the existing list rather than replacing it.
                m_Points.Add(newPoint)
            Next
        End Sub
    End Class
End Namespace

' Reads a ParaCurve element into a ProfilePart: the length and desc attributes, then a station and
' elevation from the element's text, as PVI does but with the added length.
Imports SAPImport.LandXML.Helper

Namespace LandXML
    Public Class ParaCurve
        Inherits ProfilePart

#Region "Properties"
        Private m_Length As Double
        Public Property Length() As Double
            Get
                Return m_Length
            End Get
            Set(ByVal value As Double)
                m_Length = value
            End Set
        End Property
#End Region

#Region "Sub-routines"
        Public Sub New()
            Me.PartType = ProfilePartType.ParabolicCurve
        End Sub

        ''' <summary>
        ''' Length and desc are read first because ReadString moves onto the element's end
        ''' tag. For example, the text "1200 85.4" gives Station 1200 and Elevation 85.4.
        ''' </summary>
        Public Sub ReadParaCurve(ByVal reader As System.Xml.XmlReader)
            Me.m_Length = Convert.ToDouble(reader.GetAttribute("length", ""), Globalization.CultureInfo.InvariantCulture)
            Me.Desc = reader.GetAttribute("desc", "")

            Dim coords As String = reader.ReadString
            ' The split is on single spaces, so a doubled space or a missing elevation makes the
            ' second conversion throw.
            Dim aCoords() As String = coords.Split(" ")
            Me.Station = Convert.ToDouble(aCoords(0), Globalization.CultureInfo.InvariantCulture)
            Me.Elevation = Convert.ToDouble(aCoords(1), Globalization.CultureInfo.InvariantCulture)
        End Sub

#End Region

    End Class
End Namespace

' Reads a PVI element: its desc attribute, then a station and an elevation from its text.
Imports SAPImport.LandXML.Helper

Namespace LandXML
    Public Class PVI
        Inherits ProfilePart

#Region "Sub-routines"
        Public Sub New()
            Me.PartType = ProfilePartType.PVI
        End Sub

        Public Sub ReadPVI(ByVal reader As System.Xml.XmlReader)
            Me.Desc = reader.GetAttribute("desc", "")

            Dim coords As String = reader.ReadString
            ' Splits on single spaces only, so "1200 85.4" works, but a doubled space or a single
            ' value throws on the second entry.
            Dim aCoords() As String = coords.Split(" ")
            Me.Station = Convert.ToDouble(aCoords(0), Globalization.CultureInfo.InvariantCulture)
            Me.Elevation = Convert.ToDouble(aCoords(1), Globalization.CultureInfo.InvariantCulture)
        End Sub
#End Region
    End Class
End Namespace

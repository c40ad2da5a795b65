''' <summary>
''' Serializes primitive values, arrays, model and utility objects, fonts and colors through reader
''' and writer pairs, with one binary and one XML back end. The abstract cStream.cReader and cWriter
''' build arrays and objects from the primitive Read and Write overloads that each back end
''' overrides, so both formats share one layout: a count before array items, a type name before
''' object fields, and marker values for Nothing. The binary back end ignores tags and is purely
''' positional, so every read must follow the exact order and types of the matching writes. The XML
''' reader also does not check element names. Writers built without a file name collect output in
''' memory, which is exposed through Data.
''' </summary>
Public Class cBinaryStream
    ''' <summary>
    ''' Reads values in the order the binary writer emitted them. The tag argument is never
    ''' consulted, so a call sequence that differs from the writes misreads the stream without any
    ''' error until the data runs out.
    ''' </summary>
    Public Class cReader
        Inherits cStream.cReader
        Protected m_Reader As IO.BinaryReader
        'Interface Implementation IStreamRead
        Public Overrides Property Reader() As IO.BinaryReader
            Get
                Return m_Reader
            End Get
            Set(ByVal Value As IO.BinaryReader)
                m_Reader = Value
            End Set
        End Property
        'Overloaded New
        Sub New(ByVal value As System.IO.MemoryStream)
            ' The reader starts at the memory stream's current position. The writer's Data
            ' property rewinds its stream to zero before handing it out.
            m_Reader = New IO.BinaryReader(value)
        End Sub
        Sub New(ByVal filename As String)
            ' FileMode.Open requires the file to exist. Close releases it.
            m_Reader = New IO.BinaryReader(IO.File.Open(filename, IO.FileMode.Open))
        End Sub
        'Interface Implementation
        Public Overrides Sub Close()
            ' Closing the BinaryReader also closes the memory stream or file beneath it.
            m_Reader.Close()
        End Sub
        ''' <summary>
        ''' Binary data has no element boundaries, so the start and end markers do nothing.
        ''' </summary>
        Public Overrides Sub ReadStart()
        End Sub
        Public Overrides Sub ReadEnd()
        End Sub
        Public Overrides Sub Read(ByVal itag As String, ByRef value As Boolean)
            value = m_Reader.ReadBoolean
        End Sub
        Public Overrides Sub Read(ByVal itag As String, ByRef value As Double)
            value = m_Reader.ReadDouble
        End Sub
        Public Overrides Sub Read(ByVal itag As String, ByRef value As Single)
            value = m_Reader.ReadSingle
        End Sub
        Public Overrides Sub Read(ByVal itag As String, ByRef value As Integer)
            value = m_Reader.ReadInt32
        End Sub
        Public Overrides Sub Read(ByVal itag As String, ByRef value As String)
            ' ReadString expects the length-prefixed form that BinaryWriter.Write(String)
            ' produces.
            value = m_Reader.ReadString
            ' Turns the null marker back into Nothing. A real string equal to the marker text also
            ' comes back as Nothing.
            If value.CompareTo(m_NothingString) = 0 Then
                value = Nothing
            End If
        End Sub
    End Class
    Public Class cWriter
        Inherits cStream.cWriter

        Private m_Writer As IO.BinaryWriter

        ''' <summary>
        ''' Only the parameterless constructor sets this, so Data is meaningful only for in-memory
        ''' writers.
        ''' </summary>
        Private m_Stream As System.IO.MemoryStream
        Public Overrides Property Writer() As IO.BinaryWriter
            Get
                Return m_Writer
            End Get
            Set(ByVal Value As IO.BinaryWriter)
                m_Writer = Value
            End Set
        End Property
        Public ReadOnly Property Data() As System.IO.MemoryStream
            Get
                ' Rewinding also moves the writer's position, so writes made after reading Data
                ' would overwrite from the start. Fetch Data once writing is finished.
                m_Stream.Seek(0, System.IO.SeekOrigin.Begin)
                Return m_Stream
            End Get
        End Property
        Sub New()
            MyBase.New()
            m_Stream = New IO.MemoryStream
            m_Writer = New IO.BinaryWriter(m_Stream)
        End Sub
        Sub New(ByVal filename As String)
            ' FileMode.Create truncates an existing file.
            m_Writer = New IO.BinaryWriter(IO.File.Open(filename, IO.FileMode.Create))
        End Sub
        Public Overrides Sub Close()
            m_Writer.Close()
        End Sub
        Public Overrides Sub Write(ByVal itemTag As String, ByVal value As Boolean)
            m_Writer.Write(value)
        End Sub
        Public Overrides Sub Write(ByVal itemTag As String, ByVal value As Double)
            m_Writer.Write(value)
        End Sub
        Public Overrides Sub Write(ByVal itemTag As String, ByVal value As Single)
            m_Writer.Write(value)
        End Sub
        Public Overrides Sub Write(ByVal itemTag As String, ByVal value As Integer)
            m_Writer.Write(value)
        End Sub
        Public Overrides Sub Write(ByVal itemTag As String, ByVal value As String)
            ' Nothing cannot be length-prefixed, so the marker string is written instead and the
            ' reader maps it back.
            If value Is Nothing Then
                m_Writer.Write(m_NothingString)
            Else
                m_Writer.Write(value)
            End If
        End Sub
        ''' <summary>
        ''' No element structure exists in binary output, so the start and end calls are no-ops.
        ''' </summary>
        Public Overrides Sub WriteEnd()
        End Sub
        Public Overrides Sub WriteStart(ByVal value As String)
        End Sub
    End Class
End Class

''' <summary>
''' The constants here define the marker values both back ends put on the stream. Changing them
''' means data already stored no longer reads back as Nothing.
''' </summary>
Public MustInherit Class cStream
    'International Tags
    Protected Const m_NothingString As String = "~NothingString~"
    Protected Const m_NothingObject As String = "~NothingObject~"
    Protected Const m_ItemText As String = "Item"
    ''' <summary>
    ''' As a count, -1 marks a Nothing array. An empty array is written with count 0, so the two
    ''' stay distinct.
    ''' </summary>
    Protected Const m_NothingInt As Integer = -1
    Public MustOverride Sub Close()
    Public MustInherit Class cReader
        Inherits cStream
        Implements IStreamRead
        Public MustOverride Property Reader() As IO.BinaryReader
        Public MustOverride Sub ReadStart() Implements IStreamRead.ReadStart
        Public MustOverride Sub ReadEnd() Implements IStreamRead.ReadEnd
        Public MustOverride Sub Read(ByVal itemTag As String, ByRef value As Boolean) Implements IStreamRead.Read
        Public MustOverride Sub Read(ByVal itemTag As String, ByRef value As Double) Implements IStreamRead.Read
        Public MustOverride Sub Read(ByVal itemTag As String, ByRef value As Single) Implements IStreamRead.Read
        Public MustOverride Sub Read(ByVal itemTag As String, ByRef value As Integer) Implements IStreamRead.Read
        Public MustOverride Sub Read(ByVal itemTag As String, ByRef value As String) Implements IStreamRead.Read
        Public ReadOnly Property NothingString() As String Implements IStreamRead.NothingString
            Get
                Return m_NothingString
            End Get
        End Property
        Public ReadOnly Property NothingObject() As String Implements IStreamRead.NothingObject
            Get
                Return m_NothingObject
            End Get
        End Property
        Public ReadOnly Property ItemText() As String Implements IStreamRead.ItemText
            Get
                Return m_ItemText
            End Get
        End Property
        Public ReadOnly Property NothingInt() As Integer Implements IStreamRead.NothingInt
            Get
                Return m_NothingInt
            End Get
        End Property
        'Arrays
        Public Overridable Sub Read(ByVal itemTag As String, ByRef value As Boolean()) Implements IStreamRead.Read
            Dim cnt As Integer
            ' The count comes first through the back end's Integer read. NothingInt restores
            ' Nothing. Count 0 gives ReDim value(-1), an empty array. Count 3 gives ReDim value(2)
            ' followed by three element reads.
            Read(itemTag, cnt)
            If cnt = NothingInt Then
                value = Nothing
                Exit Sub
            End If
            ReDim value(cnt - 1)
            For i As Integer = 0 To cnt - 1
                Read(itemTag, value(i))
            Next
        End Sub
        Public Overridable Sub Read(ByVal itemTag As String, ByRef value As Double()) Implements IStreamRead.Read
            Dim cnt As Integer
            Read(itemTag, cnt)
            If cnt = NothingInt Then
                value = Nothing
                Exit Sub
            End If
            ReDim value(cnt - 1)
            For i As Integer = 0 To cnt - 1
                Read(itemTag, value(i))
            Next
        End Sub
        ''' <summary>
        ''' The second count is present only when the first is not the marker, matching what the
        ''' writer emits.
        ''' </summary>
        Public Overridable Sub Read(ByVal itemTag As String, ByRef value As Double(,)) Implements IStreamRead.Read
            Dim cnt1 As Integer
            Dim cnt2 As Integer
            Read(itemTag, cnt1)
            If cnt1 = NothingInt Then
                value = Nothing
                Exit Sub
            Else
                Read(itemTag, cnt2)
                ' Counts 2 and 3 give value(1, 2), filled row by row with six reads.
                ReDim value(cnt1 - 1, cnt2 - 1)
                For i As Integer = 0 To cnt1 - 1
                    For j As Integer = 0 To cnt2 - 1
                        Read(itemTag, value(i, j))
                    Next
                Next
            End If
        End Sub
        Public Overridable Sub Read(ByVal itemtag As String, ByRef value As Integer()) Implements IStreamRead.Read
            Dim cnt As Integer
            Read(itemtag, cnt)
            If cnt = NothingInt Then
                value = Nothing
                Exit Sub
            End If
            ReDim value(cnt - 1)
            For i As Integer = 0 To cnt - 1
                Read(itemtag, value(i))
            Next
        End Sub
        'Custom Objects
        Public Sub Read(Of T As cModelBase)(ByVal itemtag As String, ByRef value As T) Implements IStreamRead.Read
            Dim type As String
            Read(itemtag, type)
            ' The string readers convert only NothingString to Nothing, so the object marker
            ' arrives as text and can be compared here.
            If type = NothingObject Then
                value = Nothing
            Else
                cObjectFactory.NewModelObject(type, value)
                value.Read(Me)
            End If
        End Sub
        Public Sub ReadUtilityObject(Of T As cUtilityBase)(ByVal itemtag As String, ByRef value As T) Implements IStreamRead.ReadUtilityObject
            Dim type As String
            Read(itemtag, type)
            If type = NothingObject Then
                value = Nothing
            Else
                cObjectFactory.NewUtilityObject(type, value)
                value.Read(Me)
            End If
        End Sub
        'Special Objects
        Public Sub Read(ByVal itemtag As String, ByRef value As System.Drawing.Font) Implements IStreamRead.Read
            Dim type As String
            Read(itemtag, type)
            If type = NothingObject Then
                value = Nothing
            Else
                Dim fstyle As FontStyle
                Dim ffamily As String
                Dim fsize As Single
                Dim fbold As Boolean
                Dim fitalic As Boolean
                Dim funder As Boolean
                Dim fstrike As Boolean
                Read("FontFamily", ffamily)
                Read("Size", fsize)
                Read("Bold", fbold)
                Read("Italic", fitalic)
                Read("Underline", funder)
                Read("Strikeout", fstrike)

                ' Style flags are OR-ed onto Regular (zero). For example, Bold and Underline true
                ' give Bold Or Underline.
                fstyle = FontStyle.Regular
                If fbold = True Then
                    fstyle = fstyle Or FontStyle.Bold
                End If
                If fitalic = True Then
                    fstyle = fstyle Or FontStyle.Italic
                End If
                If funder = True Then
                    fstyle = fstyle Or FontStyle.Underline
                End If
                If fstrike = True Then
                    fstyle = fstyle Or FontStyle.Strikeout
                End If

                ' This constructor interprets the size in points, so a font written in another
                ' unit comes back with the same number in points.
                value = New System.Drawing.Font(ffamily, fsize, fstyle)
            End If
        End Sub
        Public Sub Read(ByVal itemtag As String, ByRef value As System.Drawing.Color) Implements IStreamRead.Read
            Dim val As Integer
            Read(itemtag, val)

            ' FromArgb restores alpha and all channels from the stored integer. The result is an
            ' unnamed color even if a named color was written.
            value = System.Drawing.Color.FromArgb(val)
        End Sub
    End Class
    Public MustInherit Class cWriter
        Inherits cStream
        Implements IStreamWrite
        Public MustOverride Property Writer() As IO.BinaryWriter
        Public MustOverride Sub WriteStart(ByVal value As String) Implements IStreamWrite.WriteStart
        Public MustOverride Sub WriteEnd() Implements IStreamWrite.WriteEnd
        Public MustOverride Sub Write(ByVal itemTag As String, ByVal value As Boolean) Implements IStreamWrite.Write
        Public MustOverride Sub Write(ByVal itemTag As String, ByVal value As Double) Implements IStreamWrite.Write
        Public MustOverride Sub Write(ByVal itemTag As String, ByVal value As Single) Implements IStreamWrite.Write
        Public MustOverride Sub Write(ByVal itemTag As String, ByVal value As Integer) Implements IStreamWrite.Write
        Public MustOverride Sub Write(ByVal itemTag As String, ByVal value As String) Implements IStreamWrite.Write
        Public ReadOnly Property NothingString() As String Implements IStreamWrite.NothingString
            Get
                Return m_NothingString
            End Get
        End Property
        Public ReadOnly Property NothingObject() As String Implements IStreamWrite.NothingObject
            Get
                Return m_NothingObject
            End Get
        End Property
        Public ReadOnly Property ItemText() As String Implements IStreamWrite.ItemText
            Get
                Return m_ItemText
            End Get
        End Property
        Public ReadOnly Property NothingInt() As Integer Implements IStreamWrite.NothingInt
            Get
                Return m_NothingInt
            End Get
        End Property
        'Arrays
        Public Overridable Sub Write(ByVal itemtag As String, ByVal value As Integer()) Implements IStreamWrite.Write
            If value Is Nothing Then
                ' A Nothing array is written as the single count NothingInt with no items.
                Write(itemtag, NothingInt)
            Else
                ' Items are tagged with ItemText instead of the array's tag. In XML this gives one
                ' Item element per value after the count element.
                Write(itemtag, value.Count)
                For i As Integer = 0 To value.Count - 1
                    Write(ItemText, value(i))
                Next
            End If
        End Sub
        Public Overridable Sub Write(ByVal itemTag As String, ByVal value As Double()) Implements IStreamWrite.Write
            If value Is Nothing Then
                Write(itemTag, NothingInt)
            Else
                Write(itemTag, value.Count)
                For i As Integer = 0 To value.Count - 1
                    Write(ItemText, value(i))
                Next
            End If
        End Sub
        Public Overridable Sub Write(ByVal itemTag As String, ByVal value As Double(,)) Implements IStreamWrite.Write
            If value Is Nothing Then
                Write(itemTag, NothingInt)
            Else
                ' Writes two counts, each UBound + 1 for its dimension, then the items row by row.
                ' A 2 by 3 array writes 2, 3 and then six values.
                Write(itemTag, UBound(value, 1) + 1)
                Write(itemTag, UBound(value, 2) + 1)
                For i As Integer = 0 To UBound(value, 1)
                    For j As Integer = 0 To UBound(value, 2)
                        Write(ItemText, value(i, j))
                    Next
                Next
            End If
        End Sub
        Public Overridable Sub Write(ByVal itemTag As String, ByVal value As Boolean()) Implements IStreamWrite.Write
            If value Is Nothing Then
                Write(itemTag, NothingInt)
            Else
                Write(itemTag, value.Count)
                For i As Integer = 0 To value.Count - 1
                    Write(ItemText, value(i))
                Next
            End If
        End Sub
        'Custom Objects
        Public Sub Write(ByVal itemtag As String, ByVal value As cModelBase) Implements IStreamWrite.Write
            If value Is Nothing Then
                Write(itemtag, m_NothingObject)
            Else
                ' GetType.ToString gives the full type name that the reader passes to
                ' cObjectFactory. A renamed or moved class no longer matches names already stored.
                Write(itemtag, value.GetType.ToString)
                value.Write(Me)
            End If
        End Sub
        Public Sub WriteUtilityObject(ByVal itemtag As String, ByVal value As cUtilityBase) Implements IStreamWrite.WriteUtilityObject
            If value Is Nothing Then
                Write(itemtag, m_NothingObject)
            Else
                Write(itemtag, value.GetType.ToString)
                value.Write(Me)
            End If
        End Sub
        'Special Objects
        Public Sub Write(ByVal itemtag As String, ByVal value As System.Drawing.Font) Implements IStreamWrite.Write
            If value Is Nothing Then
                Write(itemtag, m_NothingObject)
            Else
                ' The full type name only marks the font as present. The reader does not use it to
                ' build the font.
                Write(itemtag, value.GetType.ToString)
                Write("FontFamily", value.FontFamily.Name)
                Write("Size", value.Size)
                Write("Bold", value.Bold)
                Write("Italic", value.Italic)
                Write("Underline", value.Underline)
                Write("Strikeout", value.Strikeout)
            End If
        End Sub
        ''' <summary>
        ''' ToArgb keeps alpha in the high byte: opaque red gives &amp;HFFFF0000 and Transparent
        ''' gives &amp;HFFFFFF.
        ''' </summary>
        Public Sub Write(ByVal itemtag As String, ByVal value As System.Drawing.Color) Implements IStreamWrite.Write

            'sent color as ARGB numeric
            Write(itemtag, value.ToArgb())
        End Sub
    End Class
End Class
Public Class cXMLStream
    ''' <summary>
    ''' Walks elements in document order. Each value read consumes the current element's text and
    ''' then skips whitespace to the next element. Element names are not compared with the tag.
    ''' </summary>
    Public Class cReader
        Inherits cStream.cReader
        Private m_Reader As Xml.XmlReader
        'Interface Implementation IStreamRead
        Public Overrides Property Reader() As IO.BinaryReader
            Get
            End Get
            Set(ByVal Value As IO.BinaryReader)
            End Set
        End Property
        'Overloaded New
        Sub New(ByVal value As System.IO.MemoryStream)
            ' XmlReader.Create with default settings prohibits DTDs, the same setting the file
            ' constructor applies explicitly.
            m_Reader = System.Xml.XmlReader.Create(value)
        End Sub
        Sub New(ByVal filename As String)
            Dim r As New Xml.XmlTextReader(filename)
            r.DtdProcessing = Xml.DtdProcessing.Prohibit
            m_Reader = r
        End Sub
        'Interface Implementation
        Public Overrides Sub Close()
            m_Reader.Close()
        End Sub
        Public Overrides Sub ReadStart()
            ' ReadStartElement enters the wrapper element that WriteStart produced. MoveToContent
            ' then skips whitespace so the next value read starts on an element.
            m_Reader.ReadStartElement()
            m_Reader.MoveToContent()
        End Sub
        Public Overrides Sub ReadEnd()
            ' Read steps over the wrapper's end tag, so each ReadEnd must pair with an earlier
            ' ReadStart.
            m_Reader.Read()
            m_Reader.MoveToContent()
        End Sub
        Public Overrides Sub Read(ByVal itemTag As String, ByRef value As Boolean)
            ' ReadElementContentAsString leaves the reader past the end tag. MoveToContent then
            ' skips the indentation whitespace that the file writer adds.
            value = Xml.XmlConvert.ToBoolean(m_Reader.ReadElementContentAsString())
            m_Reader.MoveToContent()
        End Sub
        Public Overrides Sub Read(ByVal itemTag As String, ByRef value As Double)
            value = Xml.XmlConvert.ToDouble(m_Reader.ReadElementContentAsString())
            m_Reader.MoveToContent()
        End Sub
        Public Overrides Sub Read(ByVal itemTag As String, ByRef value As Single)
            value = Xml.XmlConvert.ToSingle(m_Reader.ReadElementContentAsString())
            m_Reader.MoveToContent()
        End Sub
        Public Overrides Sub Read(ByVal itemTag As String, ByRef value As Integer)
            value = Xml.XmlConvert.ToInt32(m_Reader.ReadElementContentAsString())
            m_Reader.MoveToContent()
        End Sub
        Public Overrides Sub Read(ByVal itemTag As String, ByRef value As String)
            value = m_Reader.ReadElementContentAsString()
            m_Reader.MoveToContent()
            ' The string marker text becomes Nothing here; the object marker is left for the object
            ' readers to compare.
            If value.CompareTo(NothingString) = 0 Then
                value = Nothing
            End If
        End Sub
    End Class
    Public Class cWriter
        Inherits cStream.cWriter

        Private m_Writer As Xml.XmlWriter
        Private m_Stream As System.IO.MemoryStream
        Public Overrides Property Writer() As IO.BinaryWriter
            Get
            End Get
            Set(ByVal Value As IO.BinaryWriter)
            End Set
        End Property
        Public ReadOnly Property Data() As System.IO.MemoryStream
            Get
                ' XmlWriter buffers its output, so it is flushed before the stream is rewound and
                ' handed out.
                m_Writer.Flush()
                m_Stream.Seek(0, System.IO.SeekOrigin.Begin)
                Return m_Stream
            End Get
        End Property
        Sub New()
            m_Stream = New IO.MemoryStream
            m_Writer = Xml.XmlWriter.Create(m_Stream)
        End Sub
        Sub New(ByVal filename As String)
            Dim w As New System.Xml.XmlTextWriter(filename, Nothing)
            ' Indented formatting adds whitespace between elements, which the reader skips with
            ' MoveToContent.
            w.Formatting = Xml.Formatting.Indented
            m_Writer = w
        End Sub
        Public Overrides Sub Close()
            m_Writer.Close()
        End Sub
        Public Overrides Sub WriteStart(ByVal value As String)
            ' Each WriteStart must be balanced by a WriteEnd. They open and close the element that
            ' the reader's ReadStart and ReadEnd step through.
            m_Writer.WriteStartElement(value)
        End Sub
        Public Overrides Sub WriteEnd()
            m_Writer.WriteEndElement()
        End Sub
        Public Overrides Sub Write(ByVal itemTag As String, ByVal value As Boolean)
            ' Lower-casing Boolean.ToString gives true or false, the forms XmlConvert.ToBoolean
            ' accepts when reading.
            m_Writer.WriteElementString(itemTag, value.ToString.ToLower)
        End Sub
        Public Overrides Sub Write(ByVal itemTag As String, ByVal value As Double)
            m_Writer.WriteElementString(itemTag, Xml.XmlConvert.ToString(value))
        End Sub
        Public Overrides Sub Write(ByVal itemTag As String, ByVal value As Single)
            m_Writer.WriteElementString(itemTag, Xml.XmlConvert.ToString(value))
        End Sub
        Public Overrides Sub Write(ByVal itemTag As String, ByVal value As Integer)
            m_Writer.WriteElementString(itemTag, value.ToString)
        End Sub
        Public Overrides Sub Write(ByVal itemTag As String, ByVal value As String)
            m_Writer.WriteElementString(itemTag, value)
        End Sub
    End Class
End Class

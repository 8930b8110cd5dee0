' Stand-in for UPLib (which can't be had): reads or writes the numbers of a package, one call
' serving both ways, so that each layout in map-format.md is written down only once.
Friend Class Archive
    Friend Delegate Sub Item(Of T)(ByRef value As T)

    Public ReadOnly Loading As Boolean
    Private ReadOnly Stream As IO.MemoryStream
    Private ReadOnly Reader As IO.BinaryReader
    Private ReadOnly Writer As IO.BinaryWriter
    Private Shared ReadOnly Latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)

    ' Reads data from position
    Public Sub New(data As Byte(), Optional position As Integer = 0)
        Loading = True
        Stream = New IO.MemoryStream(data, False)
        Stream.Position = position
        Reader = New IO.BinaryReader(Stream)
    End Sub

    ' Writes into a new buffer
    Public Sub New()
        Stream = New IO.MemoryStream()
        Writer = New IO.BinaryWriter(Stream)
    End Sub

    Public Property Position As Integer
        Get
            Return CInt(Stream.Position)
        End Get
        Set(value As Integer)
            Stream.Position = value
        End Set
    End Property

    Public Function ToArray() As Byte()
        Return Stream.ToArray()
    End Function

    ' Compact signed integer
    Public Sub Idx(ByRef v As Integer)
        If Loading Then
            Dim first As Byte = Reader.ReadByte()
            Dim value As Integer = first And &H3F
            Dim shift As Integer = 6
            Dim more As Boolean = (first And &H40) <> 0
            While more
                Dim b As Byte = Reader.ReadByte()
                value = value Or ((b And &H7F) << shift)
                shift += 7
                more = (b And &H80) <> 0
            End While
            v = If((first And &H80) <> 0, -value, value)
        Else
            Dim m As Integer = Math.Abs(v)
            Writer.Write(CByte(If(v < 0, &H80, 0) Or (m And &H3F) Or If(m >= &H40, &H40, 0)))
            m >>= 6
            While m > 0
                Writer.Write(CByte((m And &H7F) Or If(m >= &H80, &H80, 0)))
                m >>= 7
            End While
        End If
    End Sub

    Public Sub I32(ByRef v As Integer)
        If Loading Then v = Reader.ReadInt32() Else Writer.Write(v)
    End Sub

    Public Sub U32(ByRef v As UInteger)
        If Loading Then v = Reader.ReadUInt32() Else Writer.Write(v)
    End Sub

    Public Sub I16(ByRef v As Short)
        If Loading Then v = Reader.ReadInt16() Else Writer.Write(v)
    End Sub

    Public Sub U16(ByRef v As UShort)
        If Loading Then v = Reader.ReadUInt16() Else Writer.Write(v)
    End Sub

    Public Sub U64(ByRef v As ULong)
        If Loading Then v = Reader.ReadUInt64() Else Writer.Write(v)
    End Sub

    Public Sub B(ByRef v As Byte)
        If Loading Then v = Reader.ReadByte() Else Writer.Write(v)
    End Sub

    Public Sub F(ByRef v As Single)
        If Loading Then v = Reader.ReadSingle() Else Writer.Write(v)
    End Sub

    Public Sub Vec(ByRef v As Vector)
        F(v.X) : F(v.Y) : F(v.Z)
    End Sub

    Public Sub Box(ByRef v As BoundingBox)
        Vec(v.Min) : Vec(v.Max) : B(v.IsValid)
    End Sub

    Public Sub Bytes(ByRef v As Byte(), count As Integer)
        If Loading Then v = Reader.ReadBytes(count) Else Writer.Write(v, 0, count)
    End Sub

    ' Copies part of data as it is
    Public Sub Raw(data As Byte(), start As Integer, count As Integer)
        Writer.Write(data, start, count)
    End Sub

    ' A string: with a length (INDEX, counting the closing 0; 0 = empty), else up to a 0 byte
    Public Sub Str(ByRef v As String, withLength As Boolean)
        If Loading Then
            Dim text As New List(Of Byte)
            Dim length As Integer = -1
            If withLength Then Idx(length)
            If length <> 0 Then
                Dim c As Byte = Reader.ReadByte()
                While c <> 0
                    text.Add(c)
                    c = Reader.ReadByte()
                End While
            End If
            v = Latin1.GetString(text.ToArray())
        Else
            Dim text As Byte() = Latin1.GetBytes(v)
            If withLength Then Idx(text.Length + 1)
            Writer.Write(text)
            Writer.Write(CByte(0))
        End If
    End Sub

    ' A count (INDEX, or int32 where int32Count), then the items
    Public Sub Items(Of T As New)(list As List(Of T), item As Item(Of T), Optional int32Count As Boolean = False)
        Dim count As Integer = list.Count
        If int32Count Then I32(count) Else Idx(count)
        If Loading Then list.Clear()
        For i As Integer = 0 To count - 1
            Dim value As T = If(Loading, New T, list(i))
            item(value)
            If Loading Then list.Add(value)
        Next
    End Sub
End Class

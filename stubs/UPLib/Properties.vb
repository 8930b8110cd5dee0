' Stand-in for UPLib's Properties (UPLib can't be had): the tagged properties at the start of an
' object's data, read as map-format.md lays them out.
Imports UPLib.PackageClasses

Namespace Types
    Public Class Properties
        Private ReadOnly Values As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)
        ' Where the object's data goes on after the properties
        Friend ReadOnly EndOffset As Integer

        Friend Sub New(export As ExportEntry)
            Dim a As New Archive(export.Data)
            Dim value As Integer
            If (export.ObjectFlags And &H2000000UI) <> 0 Then ' state frame
                Dim node As Integer, probeMask As ULong
                a.Idx(node) : a.Idx(value) : a.U64(probeMask) : a.I32(value)
                If node <> 0 Then a.Idx(value)
            End If
            Do
                a.Idx(value)
                Dim name As String = export.Owner.NameTable(value).Name
                If name.Equals("None", StringComparison.OrdinalIgnoreCase) Then Exit Do
                Dim info As Byte, type As Integer, size As Integer, b As Byte, s As UShort
                a.B(info)
                type = info And &HF
                If type = 10 Then a.Idx(value) ' struct name
                Select Case (info >> 4) And 7
                    Case 5 : a.B(b) : size = b
                    Case 6 : a.U16(s) : size = s
                    Case 7 : a.I32(size)
                    Case Else : size = {1, 2, 4, 12, 16}((info >> 4) And 7)
                End Select
                If (info And &H80) <> 0 AndAlso type <> 3 Then ' array index
                    a.B(b)
                    If b >= &HC0 Then a.Position += 3 Else If b >= &H80 Then a.Position += 1
                End If
                If type = 3 Then size = 0 ' a bool's value is bit 7 of info
                Dim bytes As Byte() = Nothing
                a.Bytes(bytes, size)
                If Not Values.ContainsKey(name) Then Values.Add(name, bytes)
            Loop
            EndOffset = a.Position
        End Sub

        Public Function GetInt(name As String, defaultValue As Integer) As Integer
            Dim bytes As Byte() = Nothing
            If Values.TryGetValue(name, bytes) AndAlso bytes.Length = 4 Then Return BitConverter.ToInt32(bytes, 0)
            Return defaultValue
        End Function
    End Class
End Namespace

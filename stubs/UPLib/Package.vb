' Stand-in for UPLib's Package (UPLib can't be had): reads a level package in the layout of
' map-format.md and writes it back with its names, imports and exports.
Imports UPLib.PackageClasses

Public Class Package
    Public NameTable As New List(Of NameEntry)
    Public ImportTable As New List(Of ImportEntry)
    Public ExportTable As New List(Of ExportEntry)

    Private Signature As UInteger
    Friend Version As UShort
    Private Licensee As UShort
    Private PackageFlags As UInteger
    Private Guid As Byte()
    Private GenerationCount As Integer
    Private Generations As Byte()
    Private Heritage As Byte()

    Public Sub New(file As String)
        Dim data As Byte() = IO.File.ReadAllBytes(file)
        Dim a As New Archive(data)
        Dim table(7) As Integer
        Header(a, table)
        a.Position = table(1)
        Items(a, NameTable, table(0))
        a.Position = table(5)
        Items(a, ImportTable, table(4))
        a.Position = table(3)
        Items(a, ExportTable, table(2))
        For Each export As ExportEntry In ExportTable
            export.Owner = Me
            a.Position = export.SerialOffset
            a.Bytes(export.Data, export.SerialSize)
        Next
        If Version < 68 Then
            a.Position = table(7)
            a.Bytes(Heritage, 16 * table(6))
        End If
    End Sub

    Public Sub Save(file As String)
        Dim a As New Archive()
        Dim table(7) As Integer
        ' The header is written again at the end, once the tables' places are known
        Header(a, table)
        table(1) = a.Position
        Items(a, NameTable, table(0))
        table(5) = a.Position
        Items(a, ImportTable, table(4))
        For Each export As ExportEntry In ExportTable
            export.SerialSize = export.Data.Length
            export.SerialOffset = a.Position
            a.Raw(export.Data, 0, export.SerialSize)
        Next
        If Version < 68 Then
            table(6) = Heritage.Length \ 16
            table(7) = a.Position
            a.Raw(Heritage, 0, Heritage.Length)
        End If
        table(3) = a.Position
        Items(a, ExportTable, table(2))
        a.Position = 0
        Header(a, table)
        IO.File.WriteAllBytes(file, a.ToArray())
    End Sub

    ' table: NameCount, NameOffset, ExportCount, ExportOffset, ImportCount, ImportOffset,
    ' HeritageCount, HeritageOffset
    Private Sub Header(a As Archive, table As Integer())
        a.U32(Signature) : a.U16(Version) : a.U16(Licensee) : a.U32(PackageFlags)
        For i As Integer = 0 To 5
            a.I32(table(i))
        Next
        If Version < 68 Then
            a.I32(table(6)) : a.I32(table(7))
        Else
            a.Bytes(Guid, 16) : a.I32(GenerationCount) : a.Bytes(Generations, 8 * GenerationCount)
        End If
    End Sub

    Private Sub Items(Of T As {New, TableEntry})(a As Archive, list As List(Of T), ByRef count As Integer)
        If a.Loading Then
            For i As Integer = 1 To count
                list.Add(New T)
            Next
        End If
        count = list.Count
        For Each entry As T In list
            entry.Serialize(a, Me)
        Next
    End Sub

    ' Index of the name, -1 where absent
    Public Function FindName(name As String) As Integer
        Return NameTable.FindIndex(Function(entry) String.Equals(entry.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    ' Name of an object reference: n > 0 export n-1, n < 0 import -n-1, 0 none
    Public Function GetShortObjectName(objRef As Integer) As String
        If objRef > 0 Then Return NameTable(ExportTable(objRef - 1).ObjectName).Name
        If objRef < 0 Then Return NameTable(ImportTable(-objRef - 1).ObjectName).Name
        Return "None"
    End Function
End Class

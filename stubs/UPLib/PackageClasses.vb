' Stand-in for UPLib's package tables (UPLib can't be had): the entries of the name, import and
' export tables, in the layout of map-format.md.
Imports UPLib.Types

Namespace PackageClasses
    Public MustInherit Class TableEntry
        Friend MustOverride Sub Serialize(a As Archive, package As Package)
    End Class

    Public Class NameEntry
        Inherits TableEntry
        Public Name As String
        Public Flags As UInteger

        Friend Overrides Sub Serialize(a As Archive, package As Package)
            a.Str(Name, package.Version >= 64)
            a.U32(Flags)
        End Sub
    End Class

    Public Class ImportEntry
        Inherits TableEntry
        Public ClassPackage As Integer
        Public ClassName As Integer
        Public PackageRef As Integer
        Public ObjectName As Integer

        Friend Overrides Sub Serialize(a As Archive, package As Package)
            a.Idx(ClassPackage) : a.Idx(ClassName) : a.I32(PackageRef) : a.Idx(ObjectName)
        End Sub
    End Class

    Public Class ExportEntry
        Inherits TableEntry
        Public ClassRef As Integer
        Public SuperRef As Integer
        Public PackageRef As Integer
        Public ObjectName As Integer
        Public ObjectFlags As UInteger
        Public Data As Byte()
        Friend SerialSize As Integer
        Friend SerialOffset As Integer
        Friend Owner As Package

        Friend Overrides Sub Serialize(a As Archive, package As Package)
            a.Idx(ClassRef) : a.Idx(SuperRef) : a.I32(PackageRef) : a.Idx(ObjectName) : a.U32(ObjectFlags)
            a.Idx(SerialSize)
            If SerialSize > 0 Then a.Idx(SerialOffset)
        End Sub

        Public Function GetProperties() As Properties
            Return New Properties(Me)
        End Function
    End Class
End Namespace

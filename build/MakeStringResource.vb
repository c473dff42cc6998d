' Build task of App.vbproj: writes a .res file holding one Win32 resource (type 0x0EBB, name 101, language 0) whose data are the bytes of Source.
Public Class MakeStringResource
    Inherits Microsoft.Build.Utilities.Task

    Public Property Source As String
    Public Property ResFile As String

    Public Overrides Function Execute() As Boolean
        Dim data As Byte() = System.IO.File.ReadAllBytes(Source)
        Using w As New System.IO.BinaryWriter(System.IO.File.Create(ResFile))
            For Each v As Integer In New Integer() {0, 32, &HFFFF, &HFFFF, 0, 0, 0, 0, data.Length, 32, &HEBBFFFF, &H65FFFF, 0, 0, 0, 0}
                w.Write(v)
            Next
            w.Write(data)
            w.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
        End Using
        Return True
    End Function
End Class

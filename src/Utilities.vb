''' <summary>
''' Copies a .NET string into a newly allocated unmanaged block as null-terminated UTF-16, returning
''' zero for a null string.
''' </summary>
Public Class Utilities
    Public Shared Function StringToHLocalUni(ByVal s As String) As IntPtr
        If s Is Nothing Then Return IntPtr.Zero

        Dim cm As Integer
        Dim nchars As Integer
        Dim hLocal As IntPtr

        nchars = s.Length
        ' Two bytes per character plus two for the terminator, so "abc" needs 8 bytes.
        cm = (1 + nchars) * 2
        hLocal = Memory.LocalAlloc(Memory.LMEM_FIXED, cm)
        If hLocal.ToInt32() = IntPtr.Zero.ToInt32() Then
            Throw New OutOfMemoryException
        End If
        System.Runtime.InteropServices.Marshal.Copy(s.ToCharArray(), 0, hLocal, s.Length)
        ' Writes the two-byte null terminator right after the copied characters, at byte offset 6
        ' for "abc".
        System.Runtime.InteropServices.Marshal.WriteInt16(hLocal, nchars * 2, 0S)
        Return hLocal
    End Function
End Class

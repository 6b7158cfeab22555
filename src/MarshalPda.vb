Imports System.Runtime.InteropServices
Imports System.ComponentModel


''' <summary>
''' Class Memory
''' </summary>
''' <remarks></remarks>
Public Class Memory
    Public Const LMEM_FIXED As Integer = &H0
    Public Const LMEM_ZEROINIT As Integer = &H40
    Public Const LMEM_MOVEABLE As Integer = &H2
    Public Const LMEM_MODIFY As Integer = &H80

    <DllImport("coredll.dll")> _
    Public Shared Function LocalAlloc(ByVal uFlags As Integer, _
                                      ByVal uBytes As Integer) As IntPtr
    End Function
    <DllImport("coredll.dll")> _
    Public Shared Function LocalFree(ByVal hMem As IntPtr) As IntPtr
    End Function
    <DllImport("coredll.dll")> _
    Public Shared Function LocalReAlloc(ByVal hMem As IntPtr, _
                                        ByVal uBytes As Integer, _
                                        ByVal fuFlags As Integer) As IntPtr
    End Function

    Public Shared Sub TestProc(ByRef showLine As String)
        Dim hMem As IntPtr = IntPtr.Zero
        Dim i As Integer

        showLine = "Allocating 1KB..."
        ' Try allocating 1KB of data.
        hMem = LocalAlloc(LMEM_FIXED, 1024)

        If hMem.ToInt32 <> IntPtr.Zero.ToInt32 Then
            showLine = "Marshalling bytes to pointer..."
            For i = 0 To 1023
                Marshal.WriteByte(hMem, i, &HF0)
            Next

            showLine = "Testing marshalled bytes..."

            ' Test the marshalled bytes from the IntPtr
            For i = 0 To 1023
                If Marshal.ReadByte(hMem, i) <> &HF0 Then
                    showLine = "FAILURE: Data not marshalled properly"
                    Exit For
                End If
            Next

            showLine = "Freeing allocated pointer..."

            ' Test deallocating the memory
            hMem = LocalFree(hMem)
            If hMem.ToInt32 = IntPtr.Zero.ToInt32 Then
                showLine = "Freed successfully"
            Else
                showLine = "FAILURE: Failed to free memory"
            End If
        Else
            showLine = "FAILURE: Allocation of 1KB failed"
        End If
    End Sub
End Class
''' <summary>
''' This class MarshalPda
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class MarshalPda

#Region " M e m b e r s   F o r   W i n A p i "

    ' ********************
    '   FOR WinApi 
    ' ********************

    ''' <summary>
    ''' Class WinApi
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WinApi


        Public Const LMEM_FIXED As Long = &H0
        Public Const LMEM_MOVEABLE As Long = &H2
        Public Const LMEM_ZEROINIT As Long = &H40
        ''' <summary>
        ''' Combines a fixed block with zero fill. StringToHLocalUni relies on the fill for its
        ''' terminator.
        ''' </summary>
        Public Const LPTR As Long = (LMEM_FIXED + LMEM_ZEROINIT)

        <DllImport("coredll.dll", EntryPoint:="LocalAlloc", SetLastError:=True)> _
        Public Shared Function LocalAlloc(ByVal uFlags As Integer, ByVal uBytes As Integer) As IntPtr
        End Function

        <DllImport("coredll.dll", EntryPoint:="LocalFree", SetLastError:=True)> _
        Public Shared Function LocalFree(ByVal hMem As IntPtr) As IntPtr        ' 0 if it works
        End Function

        Public Declare Function LocalReAlloc Lib "coredll.dll" ( _
                        ByVal hMem As IntPtr, ByVal uBytes As Integer, ByVal fuFlags As Integer) _
                        As IntPtr

        Private Sub New()
            ' No instances of this class can be created.
        End Sub
    End Class

#End Region

#Region " P u b l i c "

    ''' <summary>
    ''' Returns a zero-filled fixed block, or IntPtr.Zero when the native call throws, because the
    ''' exception is caught. Release the block with FreeHLocal.
    ''' </summary>
    Public Shared Function AllocHLocal(ByVal cb As Integer) As IntPtr
        ' Allocates to the given size in bytes. Must use LocalFree to
        ' return block to the system.
        Dim hg As IntPtr

        Try
            hg = WinApi.LocalAlloc(WinApi.LPTR, cb)
        Catch e As Exception
            Dim focus As Exception = e ' debugger vangvet
        End Try

        Return hg

    End Function

    ''' <summary>
    ''' A zero handle is a no-op. On failure it throws with the error code recorded through
    ''' SetLastError.
    ''' </summary>
    Public Shared Sub FreeHLocal(ByVal hlocal As IntPtr)
        Dim hgRet As IntPtr

        ' Only free if the handle is not 0
        If hlocal.ToInt32 = 0 Then Return

        ' LocalFree returns 0 if it works, else handle of local block
        hgRet = WinApi.LocalFree(hlocal)
        If hgRet.ToInt32 <> 0 Then
            Throw New Win32Exception(Marshal.GetLastWin32Error)
        End If

        hlocal = System.IntPtr.Zero
    End Sub

    Public Shared Function ReAllocHLocal(ByVal pv As IntPtr, ByVal cb As Integer) As IntPtr
        Dim hLocal As IntPtr
        ' LMEM_MOVEABLE lets the block move, so the returned pointer replaces pv. On a zero result
        ' pv is still the live block.
        hLocal = WinApi.LocalReAlloc(pv, cb, WinApi.LMEM_MOVEABLE)
        If hLocal.ToInt32 = 0 Then Throw New OutOfMemoryException

        Return hLocal
    End Function

    Public Shared Function StringToHLocalUni(ByVal s As String) As IntPtr
        Dim cc As Integer
        Dim cb As Integer
        Dim hg As IntPtr

        If s Is Nothing Then Return IntPtr.Zero

        ' 1 wchar_t null terminator
        cc = s.Length
        ' "abc" gives cc = 3 and cb = 8: six bytes of characters plus a two-byte terminator.
        cb = 2 * (1 + cc)

        ' Create global memory pointer
        hg = AllocHLocal(cb)
        If hg.ToInt32 = 0 Then Throw New OutOfMemoryException

        ' Copy the string's characters into the block
        Marshal.Copy(s.ToCharArray(), 0, hg, s.Length)

        Return hg
    End Function

    Public Shared Function IntToHLocalUni(ByVal s As Integer) As IntPtr
        Dim cc As Integer
        Dim cb As Integer
        Dim hg As IntPtr

        ' For an Integer, Nothing is 0, so a zero argument returns IntPtr.Zero.
        If s = Nothing Then Return IntPtr.Zero

        ' 1 wchar_t null terminator
        cc = Marshal.SizeOf(s)
        ' Marshal.SizeOf of an Integer is 4, so cb is always 10. The block comes back zero-filled.
        cb = 2 * (1 + cc)

        ' Create global memory pointer
        hg = AllocHLocal(cb)
        If hg.ToInt32 = 0 Then Throw New OutOfMemoryException

        ' Copy the integer into the block
        Marshal.WriteInt32(hg, s)

        Return hg
    End Function

#End Region

#Region " P r i v a t e "

    ''' <summary>
    ''' The class has only Shared members and cannot be instantiated.
    ''' </summary>
    Private Sub New()
        ' No creation from the outside, only static methods.
    End Sub

#End Region

End Class

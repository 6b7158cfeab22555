' Stand-in for OpenNETCF.Diagnostics.Process of the device library: it hands the start on to
' System.Diagnostics.Process, with UseShellExecute off so that PATH finds the program.
Namespace Diagnostics
    Public Class Process
        Public Shared Function Start(ByVal FileName As String, ByVal Arguments As String) As System.Diagnostics.Process
            Dim Info As New System.Diagnostics.ProcessStartInfo(FileName, Arguments)
            Info.UseShellExecute = False
            Return System.Diagnostics.Process.Start(Info)
        End Function
    End Class
End Namespace

' Stand-in for System.Diagnostics.Process.Start(fileName), which Mono 6.8 on Linux fails for every
' address: it hands the address on to the desktop's opener, xdg-open (xdg-utils). BrinoRex.vbproj
' compiles it in only where the platform has no OleDb, as it does the OleDb stand-in.
Namespace Global.System.Diagnostics

    Public Class Process
        Public Shared Function Start(ByVal fileName As String) As Object
            Dim oStartInfo As New ProcessStartInfo("xdg-open", fileName)
            oStartInfo.UseShellExecute = False
            ' This class hides the framework's Process from the program, so that one is reached by name.
            Return GetType(ProcessStartInfo).Assembly.GetType("System.Diagnostics.Process").GetMethod("Start", New Type() {GetType(ProcessStartInfo)}).Invoke(Nothing, New Object() {oStartInfo})
        End Function
    End Class
End Namespace

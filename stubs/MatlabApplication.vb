' Stand-in for the MATLAB automation server that CreateObject("Matlab.Application") starts: records each call and echoes commands; it computes nothing.
<System.Runtime.InteropServices.ProgId("Matlab.Application")>
Public Class MatlabApplication
    Public Property Visible As Boolean = True

    Public Sub MinimizeCommandWindow()
        Record("MinimizeCommandWindow")
    End Sub

    ''' Answers a command by echoing it after MATLAB's prompt.
    Public Function Execute(ByVal command As String) As String
        Record("Execute " & command)
        Return ">> " & command
    End Function

    Public Sub Quit()
        Record("Quit")
    End Sub

    ''' Appends one line to the stand-ins' log ($STANDIN_LOG, else standins.log in the temp folder).
    Private Shared Sub Record(ByVal s As String)
        Dim f As String = Environment.GetEnvironmentVariable("STANDIN_LOG")
        If String.IsNullOrEmpty(f) Then f = IO.Path.Combine(IO.Path.GetTempPath(), "standins.log")
        IO.File.AppendAllText(f, "Matlab.Application " & s & vbLf)
    End Sub
End Class

Imports System.IO

Namespace Global.DLL_Error_Log
    ''' <summary>
    ''' Error log of the host program: each error is appended, with its time and the caller's
    ''' extra text, to ErrorLog.txt beside the program.
    ''' </summary>
    Public Class clsErrorLog
        Private Shared ReadOnly sLogFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ErrorLog.txt")

        Public Sub errLog(ByVal ex As Exception, ByVal psText As String)
            File.AppendAllText(sLogFile, String.Format("[{0:yyyy/MM/dd HH:mm:ss}] {1}{2}{3}{2}", Now, psText, Environment.NewLine, ex))
        End Sub
    End Class
End Namespace

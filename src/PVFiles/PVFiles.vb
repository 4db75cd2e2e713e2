Imports System
Imports System.Reflection

Namespace PVFiles

Module PVFiles

    ''' <summary>
    ''' Appends the time, the exception's message and the stack trace to ErrorLog.txt beside the
    ''' program.
    ''' </summary>
    Public Sub LogExceptionError(ByVal exceptionMsg As System.Exception, ByVal strStackTrace As String)
        Dim logFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "ErrorLog.txt")
        IO.File.AppendAllText(logFile, Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & exceptionMsg.Message & Environment.NewLine & strStackTrace & Environment.NewLine)
    End Sub


End Module

End Namespace

Imports System
Imports System.Reflection

Namespace PVFiles

Module PVFiles

    ''' <summary>
    ''' Takes an exception and stack trace; the body does nothing with either.
    ''' </summary>
    Public Sub LogExceptionError(ByVal exceptionMsg As System.Exception, ByVal strStackTrace As String)

    End Sub


End Module

End Namespace

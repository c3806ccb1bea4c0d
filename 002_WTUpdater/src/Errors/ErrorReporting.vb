Namespace Errors

    ''' <summary>
    ''' Keeps every error that the dialogs catch, for the host program to read.
    ''' </summary>
    Public Class ErrorReporting
        Private _ErrorLogs As New List(Of ErrorLog)

        Public ReadOnly Property ErrorLogs() As List(Of ErrorLog)
            Get
                Return _ErrorLogs
            End Get
        End Property

        Public Sub AddError(ByVal vError As String, ByVal vSourceName As String)
            _ErrorLogs.Add(New ErrorLog(vError, Now, vSourceName))
        End Sub
    End Class
End Namespace

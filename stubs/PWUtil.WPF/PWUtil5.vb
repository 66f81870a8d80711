' Stands in for the host's library PWUtil5: messages, tracing, guids and languages. No WPF types here.

Namespace PWUtil5

    Public Class AsyncActionHelper
        Public Shared Function ShowMessageBox(kernel As IPWUiKernel, source As Object, caption As String, text As String, messagetype As PACTwareEnumMessageTypes) As PACTwareEnumMessageReturn
            Return kernel.ShowMessageBox(source, caption, text, messagetype)
        End Function
    End Class

    Public Class PWDebug
        Public Shared Sub TraceIn(<CallerMemberName> Optional name As String = "")
            Call Trace.WriteLine("In " & name)
        End Sub

        Public Shared Sub TraceOut(<CallerMemberName> Optional name As String = "")
            Call Trace.WriteLine("Out " & name)
        End Sub

        Public Shared Sub ShowException(ex As Exception)
            Call Trace.WriteLine(ex.ToString())
        End Sub
    End Class

    Public Class clsGuid
        Public Shared Function GetGuid() As Guid
            Return Guid.NewGuid()
        End Function
    End Class

    ''' <summary>
    ''' Texts of one language. No translation is loaded here, so each text is its default.
    ''' </summary>
    Public Class clsLanguage
        Public Function GetString(section As String, key As String, defaulttext As String) As String
            Return defaulttext
        End Function
    End Class

End Namespace

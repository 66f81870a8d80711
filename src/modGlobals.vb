''' <summary>
''' Globals of the plug-in: the languages, the kernel that the host hands in, and the messages.
''' </summary>
Public Module modGlobals

    Public MainLanguage As New clsLanguage
    Public MainWPFLanguage As New clsLanguage
    Public PWPOUiKernel As IPWUiKernel

    ''' <summary>
    ''' The text of message 1001 to 1005.
    ''' </summary>
    Public Function GetMessage(id As Integer) As String
        Dim text As String = ""
        Select Case id
            Case 1001
                text = "The administrator's initial password may not be empty."
            Case 1002
                text = "The two entries differ."
            Case 1003
                text = "The password is wrong."
            Case 1004
                text = "Deactivate administrator"
            Case 1005
                text = "Deactivating the administrator deletes all passwords. Do you want to go on?"
        End Select
        Return MainLanguage.GetString("Messages", CStr(id), text)
    End Function

    Public Sub ShowMessage(id As Integer, messagetype As PACTwareEnumMessageTypes)
        Call AsyncActionHelper.ShowMessageBox(PWPOUiKernel, Nothing, "User administration", GetMessage(id), messagetype)
    End Sub

End Module

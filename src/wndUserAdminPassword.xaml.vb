''' <summary>
''' Dialog that asks for the administrator's password before the panel opens.
''' </summary>
Class wndUserAdminPassword

    ''' <summary>
    ''' True when the administrator's password was entered.
    ''' </summary>
    Public Shared Function FactoryShowDialog(owner As Window) As Boolean
        Dim wnd As New wndUserAdminPassword With {.Owner = owner}
        Return wnd.ShowDialog() = True
    End Function

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs)
        ' A wrong password shows message 1003 and the dialog stays open.
        If clsHash.ValidatePassword(4, pbPassword.Password) Then
            DialogResult = True
        Else
            Call ShowMessage(1003, PACTwareEnumMessageTypes.MsgInformation)
        End If
    End Sub

End Class

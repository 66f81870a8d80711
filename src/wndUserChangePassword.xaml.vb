''' <summary>
''' Dialog that asks twice for a role's new password.
''' </summary>
Class wndUserChangePassword

    Private m_Viewmodel As clsVMUserChangePassword

    ''' <summary>
    ''' True when the entries were confirmed; password then holds the new password.
    ''' </summary>
    Public Shared Function FactoryShowDialog(owner As Window, userrolename As String, ByRef password As String, isadministratorinitialpassword As Boolean) As Boolean
        Dim wnd As New wndUserChangePassword With {.Owner = owner}
        wnd.m_Viewmodel = New clsVMUserChangePassword(userrolename, isadministratorinitialpassword)
        wnd.DataContext = wnd.m_Viewmodel
        Dim confirmed As Boolean = wnd.ShowDialog() = True
        If confirmed Then
            password = wnd.m_Viewmodel.NewPassword
        End If
        Return confirmed
    End Function

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs)
        ' Rejected entries leave the dialog open; the view model has shown its message.
        If m_Viewmodel.SaveNewPassword(pbPassword1.Password, pbPassword2.Password) Then
            DialogResult = True
        End If
    End Sub

End Class

''' <summary>
''' Does the host's part for the tests: records the messages that reach the kernel.
''' </summary>
Class clsRecordingKernel
    Implements IPWUiKernel

    ''' <summary>
    ''' Each text that reaches the kernel, in arrival order; the tests compare it with GetMessage,
    ''' so they follow any change to a message's text.
    ''' </summary>
    Public Messages As New List(Of String)

    ''' <summary>
    ''' Returns MsgOk for every message type, MsgYesNo included, so code that waits for MsgYes never
    ''' gets it here.
    ''' </summary>
    Public Function ShowMessageBox(source As Object, caption As String, text As String, messagetype As PACTwareEnumMessageTypes) As PACTwareEnumMessageReturn Implements IPWUiKernel.ShowMessageBox
        Call Messages.Add(text)
        Return PACTwareEnumMessageReturn.MsgOk
    End Function

End Class

Public Class clsHashTests

    Public Sub New()
        ' Each test keeps the password file in a new temporary folder, never the user's own.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        ' On Unix, .NET resolves ApplicationData from XDG_CONFIG_HOME. The assertion below makes a
        ' test fail, rather than write to the real file, where that variable is ignored.
        Call Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder)
        Call Assert.Equal(folder, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
    End Sub

    <Fact>
    Public Sub SavedPasswordIsKeptAsHashUntilDeleted()
        Assert.False(clsHash.PasswordAvailable(1))
        ' With nothing stored, only the empty password validates.
        Assert.True(clsHash.ValidatePassword(1, ""))
        Call clsHash.SavePassword(1, "secret")
        ' Slot 4 is filled as well, so that the last assertion proves deleting slot 1 leaves other
        ' slots untouched.
        Call clsHash.SavePassword(4, "admin")
        Assert.True(clsHash.PasswordAvailable(1))
        Assert.True(clsHash.ValidatePassword(1, "secret"))
        Assert.False(clsHash.ValidatePassword(1, "admin"))
        Assert.False(clsHash.ValidatePassword(1, ""))
        ' Single() demands exactly one file under the temporary folder, and that file must not
        ' hold the plain password.
        Assert.DoesNotContain("secret", File.ReadAllText(Directory.GetFiles(Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), "*", SearchOption.AllDirectories).Single()))
        Call clsHash.DeletePassword(1)
        Assert.False(clsHash.PasswordAvailable(1))
        Assert.True(clsHash.ValidatePassword(1, ""))
        Assert.False(clsHash.ValidatePassword(1, "secret"))
        Assert.True(clsHash.ValidatePassword(4, "admin"))
    End Sub

    <Fact>
    Public Sub StoredEmptyPasswordIsAvailable()
        ' The hash of "" is a non-empty line, so the slot counts as available and "" is no longer
        ' the default.
        Call clsHash.SavePassword(4, "")
        Assert.True(clsHash.PasswordAvailable(4))
        Assert.True(clsHash.ValidatePassword(4, ""))
        Assert.False(clsHash.ValidatePassword(4, "admin"))
    End Sub

End Class

Public Class clsVMUserChangePasswordTests

    Private m_Kernel As New clsRecordingKernel

    Public Sub New()
        ' PWPOUiKernel is module-wide; each test's constructor points it at its own fresh
        ' recorder.
        PWPOUiKernel = m_Kernel
    End Sub

    <Fact>
    Public Sub EqualEntriesAreSaved()
        Dim viewmodel As New clsVMUserChangePassword("Operator", False)
        Assert.True(viewmodel.SaveNewPassword("abc", "abc"))
        Assert.Equal("abc", viewmodel.NewPassword)
        Assert.Empty(m_Kernel.Messages)
    End Sub

    <Fact>
    Public Sub DifferentEntriesShowMessage1002()
        Dim viewmodel As New clsVMUserChangePassword("Operator", False)
        Assert.False(viewmodel.SaveNewPassword("abc", "abd"))
        Assert.Equal("", viewmodel.NewPassword)
        Assert.Equal({GetMessage(1002)}, m_Kernel.Messages)
    End Sub

    <Fact>
    Public Sub EmptyPasswordIsRefusedOnlyAsInitialAdministratorPassword()
        Dim initial As New clsVMUserChangePassword("Administrator", True)
        Assert.False(initial.SaveNewPassword("", ""))
        Assert.Equal({GetMessage(1001)}, m_Kernel.Messages)
        Dim later As New clsVMUserChangePassword("Administrator", False)
        Assert.True(later.SaveNewPassword("", ""))
        ' The count stays 1, so the non-initial save of "" showed no message.
        Assert.Equal(1, m_Kernel.Messages.Count)
    End Sub

End Class

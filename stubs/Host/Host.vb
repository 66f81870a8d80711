' Stands in for the host frame application: it creates the panel in a window, hands it a kernel
' and a window, initialises it and shows it.
Module modHost

    <STAThread>
    Sub Main()
        PWPOUiKernel = New clsHostKernel
        Dim window As New Window With {.Width = 400, .Height = 300}
        Dim ui As New ctrlUIWPFOptions
        window.Content = ui
        Call ui.Initialise(New clsHostWindow(window), Nothing)
        Call New Application().Run(window)
    End Sub

End Module

''' <summary>
''' Shows the panel's messages in a message box and returns the answer.
''' </summary>
Class clsHostKernel
    Implements IPWUiKernel

    Public Function ShowMessageBox(source As Object, caption As String, text As String, messagetype As PACTwareEnumMessageTypes) As PACTwareEnumMessageReturn Implements IPWUiKernel.ShowMessageBox
        Dim answer As PACTwareEnumMessageReturn = PACTwareEnumMessageReturn.MsgOk
        If messagetype = PACTwareEnumMessageTypes.MsgYesNo Then
            answer = If(MessageBox.Show(text, caption, MessageBoxButton.YesNo) = MessageBoxResult.Yes, PACTwareEnumMessageReturn.MsgYes, PACTwareEnumMessageReturn.MsgNo)
        Else
            Call MessageBox.Show(text, caption)
        End If
        Return answer
    End Function

End Class

''' <summary>
''' The window around the panel: the caption is its title, and unloading closes it later.
''' </summary>
Class clsHostWindow
    Implements IPWWindow

    Private m_Window As Window

    Public Sub New(window As Window)
        m_Window = window
    End Sub

    Public Sub BeginSetCaption(guid As Guid, caption As String, callback As AsyncCallback, state As Object) Implements IPWWindow.BeginSetCaption
        m_Window.Title = caption
    End Sub

    Public Sub BeginUnload(guid As Guid, callback As AsyncCallback, state As Object) Implements IPWWindow.BeginUnload
        Call m_Window.Dispatcher.BeginInvoke(New Action(AddressOf m_Window.Close))
    End Sub

End Class

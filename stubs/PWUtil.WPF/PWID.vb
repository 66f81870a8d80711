' Stands in for the host's library PWID: the enumerations and interfaces that the panel uses. No WPF types here.
Namespace PWID.Enumerations

    Public Enum PACTwareEnumUserRole
        Observer = 1
        [Operator] = 2
        Maintenance = 3
        Planning = 4
        Administrator = 5
    End Enum

    Public Enum PACTwareEnumMessageTypes
        MsgInformation
        MsgYesNo
    End Enum

    Public Enum PACTwareEnumMessageReturn
        MsgOk
        MsgYes
        MsgNo
    End Enum

End Namespace

Namespace PWID.Interfaces

    ''' <summary>
    ''' The host's UI kernel: shows a message box and returns the answer.
    ''' </summary>
    Public Interface IPWUiKernel
        Function ShowMessageBox(source As Object, caption As String, text As String, messagetype As PACTwareEnumMessageTypes) As PACTwareEnumMessageReturn
    End Interface

    ''' <summary>
    ''' The host's window around a panel.
    ''' </summary>
    Public Interface IPWWindow
        Sub BeginSetCaption(guid As Guid, caption As String, callback As AsyncCallback, state As Object)
        Sub BeginUnload(guid As Guid, callback As AsyncCallback, state As Object)
    End Interface

End Namespace

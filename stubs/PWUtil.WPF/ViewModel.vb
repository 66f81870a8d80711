' Stands in for the host's library PWUtil.WPF: view-model base classes and the command.

Namespace PWUtil.WPF.Classes.ViewModel

    Public Class clsVMBase
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub OnPropertyChanged(name As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
        End Sub
    End Class

    Public Class clsVMGridRowItemBase
        Inherits clsVMBase
    End Class

    ''' <summary>
    ''' A command that runs the action it is built with.
    ''' </summary>
    Public Class clsCommand
        Implements ICommand

        Private m_Action As Action(Of Object)

        Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

        Public Sub New(action As Action(Of Object))
            m_Action = action
        End Sub

        Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            Return True
        End Function

        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            Call m_Action(parameter)
        End Sub
    End Class

End Namespace

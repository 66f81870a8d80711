''' <summary>
''' View model of the panel: one row per user role, Observer to Administrator, and the selected one.
''' </summary>
Class clsVMOptions
    Inherits clsVMBase

    Private m_UserRoles As New List(Of clsVMUserRole)
    Private m_SelectedUserRole As clsVMUserRole = Nothing

    Public Sub New(ui As ctrlUIWPFOptions)
        For Each userrole As PACTwareEnumUserRole In [Enum].GetValues(GetType(PACTwareEnumUserRole))
            Call m_UserRoles.Add(New clsVMUserRole(userrole, ui))
        Next
    End Sub

#Region "Properties"

    Public ReadOnly Property UserRoles As List(Of clsVMUserRole)
        Get
            Return m_UserRoles
        End Get
    End Property

    Public Property SelectedUserRole As clsVMUserRole
        Get
            Return m_SelectedUserRole
        End Get
        Set(value As clsVMUserRole)
            m_SelectedUserRole = value
            OnPropertyChanged("SelectedUserRole")
        End Set
    End Property

#End Region

End Class

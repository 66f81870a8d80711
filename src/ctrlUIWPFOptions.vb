' Provides the user-administration panel, where each role's password can be set, changed or
' removed. ctrlUIWPFOptions makes a clsVMOptions its DataContext. A one-shot timer started in
' OnControlInitialise then requires either an initial administrator password or entry of the
' existing administrator password before the grid is used. Each grid row is a clsVMUserRole whose
' IsActive toggle, driven by Ctrl+click or Space, deletes or creates that role's stored password
' through clsHash. clsVMUserChangePassword checks a typed password against its repeat and refuses
' an empty one when it is the initial administrator password.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows
Imports PWUtil5
Imports PWID.Enumerations
Imports PWID.Interfaces
Imports PWUtil.WPF.Classes.ViewModel
Imports PWUtil.WPF.Classes.General
Imports PWUtil.WPF.Classes.GridControl
Imports System.ComponentModel
Imports PWID
Imports System.Windows.Threading
Imports PWUtil.WPF.Controls
''' <summary>
''' Row view model for one role; its active state mirrors whether clsHash holds a password for the
''' role's slot.
''' </summary>
Class clsVMUserRole
    Inherits clsVMGridRowItemBase

    Private m_IsActive As Boolean
    Private m_UserRole As PACTwareEnumUserRole
    Private m_UserRoleId As Integer
    Private m_UserRoleName As String
    ''' <summary>
    ''' The owning control, used as the parent of the password dialog and to close the panel after
    ''' an administrator reset.
    ''' </summary>
    Private m_Ui As ctrlUIWPFOptions
    Private m_CommandChangePassword As clsCommand

    Public Sub New(userrole As PACTwareEnumUserRole, ui As ctrlUIWPFOptions)
        m_UserRole = userrole
        m_Ui = ui
        Select Case userrole
            Case PACTwareEnumUserRole.Observer
                m_UserRoleName = MainLanguage.GetString("clsPWUA", "Observer", "Beobachter")
            Case PACTwareEnumUserRole.Operator
                m_UserRoleName = MainLanguage.GetString("clsPWUA", "Operator", "Bediener")
            Case PACTwareEnumUserRole.Maintenance
                m_UserRoleName = MainLanguage.GetString("clsPWUA", "Maintenance", "Wartungs-Personal")
            Case PACTwareEnumUserRole.Planning
                m_UserRoleName = MainLanguage.GetString("clsPWUA", "Planning", "Planungs Ingenieur")
            Case PACTwareEnumUserRole.Administrator
                m_UserRoleName = MainLanguage.GetString("clsPWUA", "Administrator", "Administrator")
        End Select
        ' Password slots are numbered one below the role's enum value, so every clsHash call uses
        ' this id rather than the role itself.
        m_UserRoleId = userrole - 1
        m_IsActive = clsHash.PasswordAvailable(m_UserRoleId)
        m_CommandChangePassword = New clsCommand(AddressOf CommandChangePassword_Action)
    End Sub

#Region "Properties"

    Public ReadOnly Property CommandChangePassword As clsCommand
        Get
            Return m_CommandChangePassword
        End Get
    End Property

    Public Property IsActive As Boolean
        Get
            Return m_IsActive
        End Get
        Set(value As Boolean)
            ' Only a real change acts; assigning the current value does nothing.
            If value <> m_IsActive Then
                Dim noactivation As Boolean = False
                If value = False Then
                    ' Deactivating the administrator asks for confirmation, then clears slots 0
                    ' through 3, stores an empty string in the administrator slot and closes the
                    ' panel.
                    If m_UserRole = PACTwareEnumUserRole.Administrator Then
                        If PWUtil5.AsyncActionHelper.ShowMessageBox(PWPOUiKernel, m_Ui.SourceObject, GetMessage(1004), GetMessage(1005), PWID.Enumerations.PACTwareEnumMessageTypes.MsgYesNo) = PACTwareEnumMessageReturn.MsgYes Then
                            For i = 0 To 3
                                clsHash.DeletePassword(i)
                            Next
                            clsHash.SavePassword(m_UserRoleId, "")
                            m_Ui.CloseUi()
                        End If
                        ' For the administrator the row's own state is never changed here,
                        ' confirmed or not; on confirmation the panel closes instead.
                        noactivation = True
                    End If
                    If Not noactivation Then
                        clsHash.DeletePassword(m_UserRoleId)
                    End If
                Else
                    ' Activating a role means entering a new password; cancelling the dialog
                    ' leaves the role inactive.
                    noactivation = Not ChangePassword
                End If
                If Not noactivation Then
                    m_IsActive = value
                    OnPropertyChanged("IsActive")
                    OnPropertyChanged("IsActiveImage")
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when inactive, so the grid cell shows no image.
    ''' </summary>
    Public ReadOnly Property IsActiveImage As Viewbox
        Get
            Dim activeimage As Viewbox = Nothing
            If m_IsActive Then
                activeimage = clsWpfHelper.GetImage("ImageActive")
            End If
            Return activeimage
        End Get
    End Property

    Public ReadOnly Property UserRole As PACTwareEnumUserRole
        Get
            Return m_UserRole
        End Get
    End Property

    Public ReadOnly Property UserRoleName As String
        Get
            Return m_UserRoleName
        End Get
    End Property

#End Region

#Region "Public function"

    ''' <summary>
    ''' Returns True only when the dialog is confirmed; the password is then saved to this role's
    ''' slot. The flag is passed to the dialog for the initial administrator password case. Called
    ''' by the command, by IsActive and by the control's start-up check.
    ''' </summary>
    Public Function ChangePassword(Optional ByVal isadministratorinitialpassword As Boolean = False) As Boolean
        Dim passwordsaved As Boolean = False
        Dim password As String = ""
        If wndUserChangePassword.FactoryShowDialog(clsFormsParentWrapper.GetParentWindow(m_Ui), m_UserRoleName, password, isadministratorinitialpassword) Then
            clsHash.SavePassword(m_UserRoleId, password)
            ' The role is active from now on, whichever caller stored the password.
            m_IsActive = True
            OnPropertyChanged("IsActive")
            OnPropertyChanged("IsActiveImage")
            passwordsaved = True
        End If
        Return passwordsaved
    End Function

#End Region

#Region "Command Actions"

    ''' <summary>
    ''' Exceptions are reported through PWDebug rather than escaping from the command.
    ''' </summary>
    Private Sub CommandChangePassword_Action(parameter As Object)
        Try
            Call PWUtil5.PWDebug.TraceIn()
            Call ChangePassword()
            Call PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            Call PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

#End Region

End Class

''' <summary>
''' Holds the dialog title, whether this is the initial administrator password, and the password
''' once accepted.
''' </summary>
Class clsVMUserChangePassword
    Inherits clsVMBase

    Private m_IsInitialAdminPassword As Boolean
    Private m_Title As String
    Private m_NewPassword As String = ""

    Public Sub New(userrolename As String, initialadminpassword As Boolean)
        m_Title = "Change password for " & userrolename
        m_IsInitialAdminPassword = initialadminpassword
    End Sub

    Public ReadOnly Property IsInitialAdminPassword As Boolean
        Get
            Return m_IsInitialAdminPassword
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return m_Title
        End Get
    End Property

    Public ReadOnly Property NewPassword As String
        Get
            Return m_NewPassword
        End Get
    End Property

    ''' <summary>
    ''' Stores password1 only when both entries match. For example, "abc" and "abd" shows message
    ''' 1002 and returns False; "" and "" returns True with an empty NewPassword, unless this is the
    ''' initial administrator password, in which case message 1001 is shown and False is returned.
    ''' </summary>
    Public Function SaveNewPassword(password1 As String, password2 As String) As Boolean
        Dim savedflag As Boolean = False
        If password1 = password2 Then
            If m_IsInitialAdminPassword AndAlso password1 = "" Then
                Call ShowMessage(1001, PACTwareEnumMessageTypes.MsgInformation)
            Else
                m_NewPassword = password1
                savedflag = True
            End If
        Else
            Call ShowMessage(1002, PACTwareEnumMessageTypes.MsgInformation)
        End If
        Return savedflag
    End Function

End Class

''' <summary>
''' Hosts the role grid and the OK button, and gates access to them behind the start-up password
''' check.
''' </summary>
Public Class ctrlUIWPFOptions
    Inherits ctrlPWBaseWPFControl

    Private m_Timer As DispatcherTimer = Nothing
    Private m_Viewmodel As clsVMOptions = Nothing

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Call MyBase.AddTranslateControl(gridData)
        Call MyBase.AddTranslateControl(btOK)

        Call Me.SetLanguage(MainWPFLanguage)

        ' The view model receives this control so its rows can parent dialogs on it and close it.
        m_Viewmodel = New clsVMOptions(Me)
        Me.DataContext = m_Viewmodel

    End Sub

#Region "Initialise Control"

    Protected Overrides Function OnControlInitialise() As Boolean
        MyBase.Wnd.BeginSetCaption(clsGuid.GetGuid, MainLanguage.GetString(Me.Name, Me.Name, "User administration"), Nothing, Nothing)
        ' A 10 ms timer defers the password check until after initialisation has returned; it runs
        ' only once because Timer_Tick stops it first.
        m_Timer = New DispatcherTimer()
        m_Timer.Interval = TimeSpan.FromMilliseconds(10)
        AddHandler m_Timer.Tick, AddressOf Timer_Tick
        m_Timer.Start()
        Return MyBase.OnControlInitialise()
    End Function

    Protected Overrides Sub OnLanguage()
        MyBase.OnLanguage()
        Call Me.SetLanguage(MainWPFLanguage)
    End Sub

#End Region

#Region "Check/Set passwords"

    Private Sub Timer_Tick(sender As Object, e As EventArgs)
        m_Timer.Stop()
        Dim cancelled As Boolean = False
        ' If slot 4 accepts an empty password, the administrator row is asked to set an initial
        ' password; otherwise the administrator password dialog must be passed.
        If clsHash.ValidatePassword(4, "") Then
            ' Rows are looked up by role value minus one, the same offset used for slot ids.
            Dim useradmin As clsVMUserRole = m_Viewmodel.UserRoles(PACTwareEnumUserRole.Administrator - 1)
            cancelled = Not useradmin.ChangePassword(True)
        Else
            cancelled = Not wndUserAdminPassword.FactoryShowDialog(clsFormsParentWrapper.GetParentWindow(Me))
        End If
        ' Cancelling either dialog closes the panel without giving the grid focus.
        If cancelled Then
            CloseUi()
            Exit Sub
        End If
        Keyboard.Focus(gridData)
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs)
        CloseUi()
    End Sub

    ''' <summary>
    ''' Shared by the OK button, a cancelled start-up check and the administrator reset in
    ''' clsVMUserRole.
    ''' </summary>
    Public Sub CloseUi()
        Call MyBase.Wnd.BeginUnload(clsGuid.GetGuid, Nothing, Nothing)
    End Sub

#End Region

#Region "Event Actions"

    ''' <summary>
    ''' Ctrl with a left click toggles the row under the pointer, which need not be the selected
    ''' row; a plain click only selects.
    ''' </summary>
    Private Sub gridData_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.LeftButton = MouseButtonState.Pressed Then
            Dim grid As DataGrid = TryCast(sender, DataGrid)
            If grid IsNot Nothing Then
                Dim row As DataGridRow = DataGridUtil.GetSelectedRow(grid, e)
                If row IsNot Nothing AndAlso (Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.RightCtrl)) Then
                    Dim userrole As clsVMUserRole = TryCast(row.DataContext, clsVMUserRole)
                    If userrole IsNot Nothing Then
                        userrole.IsActive = Not userrole.IsActive
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Space toggles the selected row; other keys pass through untouched, and the event is not
    ''' marked handled.
    ''' </summary>
    Private Sub gridData_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        Select Case e.Key
            Case Key.Space
                Dim userrole As clsVMUserRole = Me.m_Viewmodel.SelectedUserRole
                If userrole IsNot Nothing Then
                    userrole.IsActive = Not userrole.IsActive
                End If
        End Select
    End Sub

#End Region

End Class

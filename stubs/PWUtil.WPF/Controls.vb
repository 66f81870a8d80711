' Stands in for the host's library PWUtil.WPF: the base panel, the grid classes and the helpers.

Namespace PWUtil.WPF.Controls

    ''' <summary>
    ''' Base of a panel that the host loads: it keeps the host's window and source object and
    ''' translates the registered controls.
    ''' </summary>
    Public Class ctrlPWBaseWPFControl
        Inherits UserControl

        Private m_TranslateControls As New List(Of FrameworkElement)
        Private m_Wnd As IPWWindow
        Private m_SourceObject As Object

        Public ReadOnly Property Wnd As IPWWindow
            Get
                Return m_Wnd
            End Get
        End Property

        Public ReadOnly Property SourceObject As Object
            Get
                Return m_SourceObject
            End Get
        End Property

        ''' <summary>
        ''' The host hands in its window and source object and initialises the panel.
        ''' </summary>
        Public Function Initialise(wnd As IPWWindow, sourceobject As Object) As Boolean
            m_Wnd = wnd
            m_SourceObject = sourceobject
            Return OnControlInitialise()
        End Function

        Protected Overridable Function OnControlInitialise() As Boolean
            Return True
        End Function

        Protected Overridable Sub OnLanguage()
        End Sub

        Public Sub AddTranslateControl(control As FrameworkElement)
            Call m_TranslateControls.Add(control)
        End Sub

        ''' <summary>
        ''' Translates the registered controls: a grid's template columns by their HeaderTranKey,
        ''' any other content control by its name.
        ''' </summary>
        Public Sub SetLanguage(language As clsLanguage)
            For Each control As FrameworkElement In m_TranslateControls
                If TypeOf control Is DataGrid Then
                    For Each column As clsTemplateColumn In CType(control, DataGrid).Columns.OfType(Of clsTemplateColumn)()
                        If column.HeaderTranKey <> "" Then
                            column.Header = language.GetString(Me.Name, column.HeaderTranKey, column.HeaderTranKey)
                        End If
                    Next
                ElseIf TypeOf control Is ContentControl Then
                    CType(control, ContentControl).Content = language.GetString(Me.Name, control.Name, CType(control, ContentControl).Content)
                End If
            Next
        End Sub

    End Class

End Namespace

Namespace PWUtil.WPF.Classes.GridControl

    ''' <summary>
    ''' A DataGrid whose columns are all declared in XAML.
    ''' </summary>
    Public Class EnhancedDataGrid
        Inherits DataGrid

        Public Sub New()
            AutoGenerateColumns = False
        End Sub
    End Class

    Public Class clsTemplateColumn
        Inherits DataGridTemplateColumn

        Public Property HeaderTranKey As String = ""
        Public Property ToolTip As String = ""

        Public Property CellEditTemplate As DataTemplate
            Get
                Return CellEditingTemplate
            End Get
            Set(value As DataTemplate)
                CellEditingTemplate = value
            End Set
        End Property
    End Class

    Public Class DataGridUtil
        ''' <summary>
        ''' The row under the pointer, or Nothing.
        ''' </summary>
        Public Shared Function GetSelectedRow(grid As DataGrid, e As MouseEventArgs) As DataGridRow
            Dim element As DependencyObject = Nothing
            Dim hit As HitTestResult = VisualTreeHelper.HitTest(grid, e.GetPosition(grid))
            If hit IsNot Nothing Then element = hit.VisualHit
            While element IsNot Nothing AndAlso Not TypeOf element Is DataGridRow
                element = VisualTreeHelper.GetParent(element)
            End While
            Return element
        End Function
    End Class

End Namespace

Namespace PWUtil.WPF.Classes.General

    Public Class clsWpfHelper
        ''' <summary>
        ''' The Viewbox resource of that key, Nothing where there is none.
        ''' </summary>
        Public Shared Function GetImage(key As String) As Viewbox
            Return TryCast(Application.Current?.TryFindResource(key), Viewbox)
        End Function
    End Class

    Public Class clsFormsParentWrapper
        Public Shared Function GetParentWindow(element As DependencyObject) As Window
            Return Window.GetWindow(element)
        End Function
    End Class

End Namespace

Imports Microsoft.Practices.CompositeUI

Namespace Global.TALMEBEX.Infrastructure.Interface

    ''' <summary>
    ''' The parts of the shell window that a presenter uses: its Tasks menu, its workspace and
    ''' its message panel. The shell registers itself under this service.
    ''' </summary>
    Public Interface IShellService
        Sub AddTask(ByVal task As ToolStripItem)
        Sub RemoveTask(ByVal task As ToolStripItem)
        Sub CloseSmartPart(ByVal smartPart As Object)
        Sub ShowSystemMessages(ByVal visible As Boolean)
    End Interface

    ''' <summary>
    ''' Base of the module's presenters: holds the view and the WorkItem, and joins the
    ''' presenter to the shell's Save task, message panel and workspace.
    ''' </summary>
    Public MustInherit Class Presenter(Of TView)
        Implements IDisposable

        Private _saveTask As ToolStripMenuItem

        <ServiceDependency()> _
        Public Property WorkItem() As WorkItem

        Public Property View() As TView

        Private ReadOnly Property Shell() As IShellService
            Get
                Return WorkItem.Services.Get(Of IShellService)(True)
            End Get
        End Property

        Public Overridable Sub OnViewReady()
        End Sub

        ''' <summary>
        ''' Puts a Save command in the shell's Tasks menu; it runs EndSave(Save()).
        ''' </summary>
        Protected Sub AddSaveTask(ByVal name As String, ByVal text As String)
            RemoveSaveTask()
            _saveTask = New ToolStripMenuItem(text) With {.Name = name}
            AddHandler _saveTask.Click, Sub(sender As Object, e As System.EventArgs) EndSave(Save())
            Shell.AddTask(_saveTask)
        End Sub

        Protected Sub RemoveSaveTask()
            If _saveTask IsNot Nothing Then
                Shell.RemoveTask(_saveTask)
                _saveTask = Nothing
            End If
        End Sub

        Protected Sub ShowSystemMessage()
            Shell.ShowSystemMessages(True)
        End Sub

        Protected Sub RemoveSystemMessage()
            Shell.ShowSystemMessages(False)
        End Sub

        ''' <summary>
        ''' Lets the presenter and view release their data, then takes the view out of the workspace.
        ''' </summary>
        Protected Sub CloseView()
            PrepareToClose()
            Shell.CloseSmartPart(View)
        End Sub

        Protected Overridable Function Save() As Boolean
            Return True
        End Function

        Protected Overridable Sub EndSave(ByVal isDone As Boolean)
        End Sub

        Protected Overridable Sub PrepareToClose()
        End Sub

        ''' <summary>
        ''' Ends the presenter's event subscriptions.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If WorkItem IsNot Nothing Then WorkItem.Teardown(Me)
        End Sub

    End Class

End Namespace

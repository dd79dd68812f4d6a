Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services

''' <summary>
''' The start: the root WorkItem with the services, the Food Rules module's WorkItem, and the shell.
''' </summary>
Public Module Program

    ''' <summary>
    ''' Windows Forms needs a single-threaded COM apartment on the UI thread.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.Run(CreateShell())
    End Sub

    Public Function CreateShell() As ShellForm
        ' Services are registered under their interface types on the root, where consumers marked
        ' ServiceDependency resolve them.
        Dim root As New WorkItem()
        ' Stand-ins for the wider system's servers (stubs/), working on the data file.
        root.Services.Add(Of TALMEBEX.FoodManagementProxyService.IFoodManagementProxyService)(New TALMEBEX.FoodManagementProxyService.Services.FoodManagementProxyService())
        root.Services.Add(Of TALMEBEX.ErrorMessageController.Interface.Services.IErrorMessageService)(New TALMEBEX.ErrorMessageController.Services.ErrorMessageService())
        root.Services.Add(Of TALMEBEX.CodeController.Interface.Services.ICodeService)(New TALMEBEX.CodeController.Services.CodeService())
        root.Services.Add(Of TALMEBEX.SystemParameterController.Interface.Services.ISystemParameterService)(New TALMEBEX.SystemParameterController.Services.SystemParameterService())
        root.Services.Add(Of TALMEBEX.FoodRuleController.Interface.Services.IFoodRuleService)(New TALMEBEX.FoodRuleController.Services.FoodRuleService())
        root.Services.Add(Of TALMEBEX.SecurityController.Interface.Services.ISecurityService)(New TALMEBEX.SecurityController.Services.SecurityService())
        root.Services.Add(Of TALMEBEX.CacheConfigController.Interface.Services.ICacheConfigService)(New TALMEBEX.CacheConfigController.Services.CacheConfigService())
        root.Services.Add(Of TALMEBEX.LoginController.Interface.Services.ILoginService)(New TALMEBEX.LoginController.Services.LoginService())
        root.Services.Add(Of IEntityTranslatorService)(New EntityTranslatorService())

        ' The shell is built only after the services exist, so its WorkItem dependency and event
        ' subscriptions can be wired. It is then registered as IShellService for the views built
        ' later.
        Dim shell As ShellForm = root.BuildNew(Of ShellForm)()
        root.Services.Add(Of IShellService)(shell)
        ' ShowView builds views through this child WorkItem, so it must be set before
        ' Application.Run triggers OnLoad. As a child of root, it resolves the root's services.
        shell.ModuleWorkItem = New WorkItem(root)
        Return shell
    End Function

End Module

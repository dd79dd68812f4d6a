' These are the interfaces and entities of other parts of the wider WIC system (error messages,
' codes, system parameters, products, security, cache configuration and login), which are not
' part of this module. The module calls them; stand-ins for them are in ServerStandIns.vb.

Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface

Namespace Global.TALMEBEX.ErrorMessageController.Interface.BusinessEntities

    ''' <summary>
    ''' A numbered message; the text may be a format string with placeholders.
    ''' </summary>
    Public Class cErrorMessage
        Public Property ErrorNr() As Integer
        Public Property PublicErrorDc() As String
    End Class

End Namespace

Namespace Global.TALMEBEX.ErrorMessageController.Interface.Services

    ''' <summary>
    ''' Looks up messages by number.
    ''' </summary>
    Public Interface IErrorMessageService
        Function GetErrorMessage(ByVal errorNumber As Integer) As TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage
    End Interface

End Namespace

Namespace Global.TALMEBEX.CodeController.Interface.Services

    ''' <summary>
    ''' Looks up the description of a code in a numbered code table.
    ''' </summary>
    Public Interface ICodeService
        Function GetCodeDescription(ByVal tableNumber As Integer, ByVal code As String) As String
    End Interface

End Namespace

Namespace Global.TALMEBEX.SystemParameterController.Interface.BusinessEntities

    ''' <summary>
    ''' A named system setting.
    ''' </summary>
    Public Class cSystemParameter
        Public Property Name() As String
        Public Property CharacterValue() As String
    End Class

End Namespace

Namespace Global.TALMEBEX.SystemParameterController.Interface.Services

    ''' <summary>
    ''' Looks up system settings by name.
    ''' </summary>
    Public Interface ISystemParameterService
        Function GetSystemParameter(ByVal name As String) As TALMEBEX.SystemParameterController.Interface.BusinessEntities.cSystemParameter
    End Interface

End Namespace

Namespace Global.TALMEBEX.FoodRuleController.Interface.Services

    ''' <summary>
    ''' Lists the products (food subcategories).
    ''' </summary>
    Public Interface IFoodRuleService
        Function GetProducts(ByVal includeLocal As Boolean, ByVal includeStatewide As Boolean) As ClientList(Of cProductReadOnly)
        Function GetProducts(ByVal effectiveDt As Date, ByVal includeLocal As Boolean, ByVal includeStatewide As Boolean) As ClientList(Of cProductReadOnly)
    End Interface

End Namespace

Namespace Global.TALMEBEX.SecurityController.Interface.Services

    ''' <summary>
    ''' Tells the signed-in staff member's rights on a view.
    ''' </summary>
    Public Interface ISecurityService
        Function GetUnitPermission(ByVal viewName As String) As IUnitAccess
    End Interface

End Namespace

Namespace Global.TALMEBEX.CacheConfigController.Interface.Services

    ''' <summary>
    ''' Tells the cache server which cached data has changed.
    ''' </summary>
    Public Interface ICacheConfigService
        Sub UpdateFoodRule()
    End Interface

End Namespace

Namespace Global.TALMEBEX.LoginController.Interface.Services

    ''' <summary>
    ''' The signed-in staff member, the session, and the staff names.
    ''' </summary>
    Public Interface ILoginService
        Function GetStfpID() As Guid
        Function GetSessionID() As Guid
        Function GetUserNames() As Dictionary(Of Guid, String)
    End Interface

End Namespace

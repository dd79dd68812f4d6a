' Stand-ins for the wider system's servers, which cannot be had here. Each is a small working
' replacement that computes its answers from the seed data file (FoodManagementData.Load, read
' afresh on every call) and the call's arguments.

Imports TALMEBEX.CacheConfigController.Interface.Services
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.FoodManagementProxyService
Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities
Imports TALMEBEX.FoodRuleController.Interface.Services
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.Services.FoodManagement.BusinessObjects
Imports TALMEBEX.StandIns
Imports TALMEBEX.SystemParameterController.Interface.BusinessEntities
Imports TALMEBEX.SystemParameterController.Interface.Services

Namespace Global.TALMEBEX.FoodManagementProxyService.Services

    ''' <summary>
    ''' Stands for the food-management server (its Food Rules calls): reads the rules, products
    ''' and profiles, and applies the changed rule rows to the data file.
    ''' </summary>
    Public Class FoodManagementProxyService
        Implements IFoodManagementProxyService

        ''' <summary>
        ''' All stored rules (with foods and profile links), one category per product, and all
        ''' profiles; every row Unchanged, as read.
        ''' </summary>
        Public Function GetFoodRules() As FoodRulesDatasetEntity Implements IFoodManagementProxyService.GetFoodRules
            Dim store As FoodManagementData = FoodManagementData.Load()
            Dim result As New FoodRulesDatasetEntity
            result.FoodRules.AddRange(store.FoodRules)
            For Each product As ProductRow In store.Products
                result.ProductCategories.Add(New ProductCategoryRow With {.ID = product.ID, .Name = product.Name})
            Next
            result.ParticipantProfiles.AddRange(store.ParticipantProfiles)
            Return result
        End Function

        ''' <summary>
        ''' Applies the sent rule rows and their child rows by State, stamps each changed rule,
        ''' saves the file and returns the whole stored dataset.
        ''' </summary>
        Public Function SaveFoodRules(ByVal data As FoodRulesDatasetEntity) As FoodRulesDatasetEntity Implements IFoodManagementProxyService.SaveFoodRules
            Dim store As FoodManagementData = FoodManagementData.Load()

            For Each sent As FoodRuleRow In data.FoodRules
                Dim stored As FoodRuleRow = store.FoodRules.FirstOrDefault(Function(r) r.ID = sent.ID)
                Select Case sent.State
                    Case DataRowState.Deleted
                        store.FoodRules.Remove(stored)
                        Continue For
                    Case DataRowState.Added
                        stored = New FoodRuleRow With {.ID = sent.ID}
                        store.FoodRules.Add(stored)
                        CopyRuleFields(sent, stored)
                    Case DataRowState.Modified
                        CopyRuleFields(sent, stored)
                End Select

                ' The rule's changed foods and profile links.
                For Each food As FoodRuleProdRow In sent.Prods.Where(Function(p) p.State <> DataRowState.Unchanged)
                    stored.Prods.RemoveAll(Function(p) p.ID = food.ID)
                    If food.State <> DataRowState.Deleted Then
                        stored.Prods.Add(New FoodRuleProdRow With {.ID = food.ID, .FoodRuleID = stored.ID, .ProdID = food.ProdID, .NutritionalEqNr = food.NutritionalEqNr})
                    End If
                Next
                For Each link As FoodRulePartProfileRow In sent.PartProfiles.Where(Function(l) l.State <> DataRowState.Unchanged)
                    stored.PartProfiles.RemoveAll(Function(l) l.PProID = link.PProID)
                    If link.State <> DataRowState.Deleted Then
                        stored.PartProfiles.Add(New FoodRulePartProfileRow With {.FoodRuleID = stored.ID, .PProID = link.PProID})
                    End If
                Next

                If sent.State <> DataRowState.Unchanged OrElse sent.Prods.Any(Function(p) p.State <> DataRowState.Unchanged) OrElse sent.PartProfiles.Any(Function(l) l.State <> DataRowState.Unchanged) Then
                    stored.LatestModifyDate = Now
                    stored.LatestModifyStfpID = sent.LatestModifyStfpID
                End If
            Next

            FoodManagementData.Save(store)
            Return GetFoodRules()
        End Function

        Private Shared Sub CopyRuleFields(ByVal source As FoodRuleRow, ByVal target As FoodRuleRow)
            target.Name = source.Name
            target.MaxConstraintNr = source.MaxConstraintNr
            target.Partial1ConstraintNr = source.Partial1ConstraintNr
            target.Partial2ConstraintNr = source.Partial2ConstraintNr
            target.EffectiveDt = source.EffectiveDt
            target.EndDt = source.EndDt
        End Sub

    End Class

End Namespace

Namespace Global.TALMEBEX.ErrorMessageController.Services

    ''' <summary>
    ''' Stands for the error-message server: the stored message texts by number.
    ''' </summary>
    Public Class ErrorMessageService
        Implements IErrorMessageService

        ''' <summary>
        ''' A new copy of the stored message, since callers format its text in place.
        ''' </summary>
        Public Function GetErrorMessage(ByVal errorNumber As Integer) As cErrorMessage Implements IErrorMessageService.GetErrorMessage
            Dim stored As cErrorMessage = FoodManagementData.Load().ErrorMessages.FirstOrDefault(Function(m) m.ErrorNr = errorNumber)
            If stored Is Nothing Then
                Throw New InvalidOperationException("Error message " & errorNumber.ToString() & " is not in the seed data file.")
            End If
            Return New cErrorMessage With {.ErrorNr = stored.ErrorNr, .PublicErrorDc = stored.PublicErrorDc}
        End Function

    End Class

End Namespace

Namespace Global.TALMEBEX.CodeController.Services

    ''' <summary>
    ''' Stands for the code-table server: code descriptions by table number and code.
    ''' </summary>
    Public Class CodeService
        Implements ICodeService

        Public Function GetCodeDescription(ByVal tableNumber As Integer, ByVal code As String) As String Implements ICodeService.GetCodeDescription
            Dim row As CodeRow = FoodManagementData.Load().Codes.FirstOrDefault(Function(c) c.TableNr = tableNumber AndAlso c.Code = code)
            Return If(row Is Nothing, String.Empty, row.Description)
        End Function

    End Class

End Namespace

Namespace Global.TALMEBEX.SystemParameterController.Services

    ''' <summary>
    ''' Stands for the system-parameter server: settings by name.
    ''' </summary>
    Public Class SystemParameterService
        Implements ISystemParameterService

        Public Function GetSystemParameter(ByVal name As String) As cSystemParameter Implements ISystemParameterService.GetSystemParameter
            Dim stored As cSystemParameter = FoodManagementData.Load().SystemParameters.FirstOrDefault(Function(p) p.Name = name)
            If stored Is Nothing Then Return Nothing
            Return New cSystemParameter With {.Name = stored.Name, .CharacterValue = stored.CharacterValue}
        End Function

    End Class

End Namespace

Namespace Global.TALMEBEX.FoodRuleController.Services

    ''' <summary>
    ''' Stands for the food-rule controller's product server: the products by scope and date.
    ''' </summary>
    Public Class FoodRuleService
        Implements IFoodRuleService

        ''' <summary>
        ''' Every product of a requested scope (local, statewide).
        ''' </summary>
        Public Function GetProducts(ByVal includeLocal As Boolean, ByVal includeStatewide As Boolean) As ClientList(Of cProductReadOnly) Implements IFoodRuleService.GetProducts
            Return New ClientList(Of cProductReadOnly)(From p As ProductRow In FoodManagementData.Load().Products
                                                       Where (p.Statewide AndAlso includeStatewide) OrElse (Not p.Statewide AndAlso includeLocal)
                                                       Select New cProductReadOnly With {.ID = p.ID, .Name = p.Name, .EffectiveDt = p.EffectiveDt, .EndDt = p.EndDt})
        End Function

        ''' <summary>
        ''' As above, less the products that ended before effectiveDt.
        ''' </summary>
        Public Function GetProducts(ByVal effectiveDt As Date, ByVal includeLocal As Boolean, ByVal includeStatewide As Boolean) As ClientList(Of cProductReadOnly) Implements IFoodRuleService.GetProducts
            Return New ClientList(Of cProductReadOnly)(From p As cProductReadOnly In GetProducts(includeLocal, includeStatewide)
                                                       Where p.EndDt.Date >= effectiveDt.Date)
        End Function

    End Class

End Namespace

Namespace Global.TALMEBEX.SecurityController.Services

    ''' <summary>
    ''' Stands for the security server: the rights on a view by its name.
    ''' </summary>
    Public Class SecurityService
        Implements ISecurityService

        Public Function GetUnitPermission(ByVal viewName As String) As IUnitAccess Implements ISecurityService.GetUnitPermission
            Return FoodManagementData.Load().Permissions.FirstOrDefault(Function(p) p.ViewName = viewName)
        End Function

    End Class

End Namespace

Namespace Global.TALMEBEX.CacheConfigController.Services

    ''' <summary>
    ''' Stands for the cache-configuration server. A plain stand-in: the real cache server is not
    ''' rebuilt, so the notice that the food-rule cache is stale goes nowhere.
    ''' </summary>
    Public Class CacheConfigService
        Implements ICacheConfigService

        Public Sub UpdateFoodRule() Implements ICacheConfigService.UpdateFoodRule
        End Sub

    End Class

End Namespace

Namespace Global.TALMEBEX.LoginController.Services

    ''' <summary>
    ''' Stands for the login server. A plain stand-in: sign-in is not rebuilt; the signed-in
    ''' staff member is the one marked SignedIn in the data file.
    ''' </summary>
    Public Class LoginService
        Implements ILoginService

        Private ReadOnly _sessionID As Guid = Guid.NewGuid()

        ''' <summary>
        ''' The signed-in staff member's ID; Guid.Empty when none is signed in.
        ''' </summary>
        Public Function GetStfpID() As Guid Implements ILoginService.GetStfpID
            Dim signedIn As StaffRow = FoodManagementData.Load().Staff.FirstOrDefault(Function(s) s.SignedIn)
            Return If(signedIn Is Nothing, Guid.Empty, signedIn.StfpID)
        End Function

        ''' <summary>
        ''' This instance's session ID, made once.
        ''' </summary>
        Public Function GetSessionID() As Guid Implements ILoginService.GetSessionID
            Return _sessionID
        End Function

        Public Function GetUserNames() As Dictionary(Of Guid, String) Implements ILoginService.GetUserNames
            Return FoodManagementData.Load().Staff.ToDictionary(Function(s) s.StfpID, Function(s) s.Name)
        End Function

    End Class

End Namespace

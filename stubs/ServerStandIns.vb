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

        Public Sub New()
        End Sub

        ''' <summary>
        ''' All stored rules (with foods and profile links), one category per product, and all
        ''' profiles; every row Unchanged.
        ''' </summary>
        Public Function GetFoodRules() As FoodRulesDatasetEntity Implements IFoodManagementProxyService.GetFoodRules
            Dim store As FoodManagementData = FoodManagementData.Load()
            Dim result As New FoodRulesDatasetEntity
            For Each rule As FoodRuleRow In store.FoodRules
                rule.State = DataRowState.Unchanged
                For Each food As FoodRuleProdRow In rule.Prods
                    food.State = DataRowState.Unchanged
                Next
                For Each link As FoodRulePartProfileRow In rule.PartProfiles
                    link.State = DataRowState.Unchanged
                Next
                result.FoodRules.Add(rule)
            Next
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
                Dim changed As Boolean = False

                Select Case sent.State
                    Case DataRowState.Added
                        If stored IsNot Nothing Then
                            Throw New InvalidOperationException("Food rule " & sent.ID.ToString() & " already exists.")
                        End If
                        stored = New FoodRuleRow With {.ID = If(sent.ID = Guid.Empty, Guid.NewGuid(), sent.ID)}
                        CopyRuleFields(sent, stored)
                        For Each food As FoodRuleProdRow In sent.Prods.Where(Function(p) p.State <> DataRowState.Deleted)
                            InsertFood(stored, food)
                        Next
                        For Each link As FoodRulePartProfileRow In sent.PartProfiles.Where(Function(l) l.State <> DataRowState.Deleted)
                            InsertLink(stored, link)
                        Next
                        store.FoodRules.Add(stored)
                        Stamp(stored, sent)
                        Continue For

                    Case DataRowState.Deleted
                        store.FoodRules.RemoveAll(Function(r) r.ID = sent.ID)
                        Continue For

                    Case DataRowState.Modified
                        RequireStored(stored, sent.ID)
                        CopyRuleFields(sent, stored)
                        changed = True
                End Select

                ' Unchanged or modified rule: apply its changed child rows.
                For Each food As FoodRuleProdRow In sent.Prods
                    Select Case food.State
                        Case DataRowState.Added
                            RequireStored(stored, sent.ID)
                            InsertFood(stored, food)
                            changed = True
                        Case DataRowState.Modified
                            RequireStored(stored, sent.ID)
                            Dim storedFood As FoodRuleProdRow = stored.Prods.FirstOrDefault(Function(p) p.ID = food.ID)
                            If storedFood Is Nothing Then
                                Throw New InvalidOperationException("Food item " & food.ID.ToString() & " of food rule " & sent.ID.ToString() & " is not stored.")
                            End If
                            storedFood.ProdID = food.ProdID
                            storedFood.NutritionalEqNr = food.NutritionalEqNr
                            changed = True
                        Case DataRowState.Deleted
                            RequireStored(stored, sent.ID)
                            stored.Prods.RemoveAll(Function(p) p.ID = food.ID)
                            changed = True
                    End Select
                Next
                For Each link As FoodRulePartProfileRow In sent.PartProfiles
                    Select Case link.State
                        Case DataRowState.Added
                            RequireStored(stored, sent.ID)
                            InsertLink(stored, link)
                            changed = True
                        Case DataRowState.Modified
                            changed = True
                        Case DataRowState.Deleted
                            RequireStored(stored, sent.ID)
                            stored.PartProfiles.RemoveAll(Function(l) l.PProID = link.PProID)
                            changed = True
                    End Select
                Next

                If changed Then Stamp(stored, sent)
            Next

            FoodManagementData.Save(store)
            Return GetFoodRules()
        End Function

        Private Shared Sub RequireStored(ByVal stored As FoodRuleRow, ByVal ruleID As Guid)
            If stored Is Nothing Then
                Throw New InvalidOperationException("Food rule " & ruleID.ToString() & " is not stored.")
            End If
        End Sub

        Private Shared Sub CopyRuleFields(ByVal source As FoodRuleRow, ByVal target As FoodRuleRow)
            target.Name = source.Name
            target.MaxConstraintNr = source.MaxConstraintNr
            target.Partial1ConstraintNr = source.Partial1ConstraintNr
            target.Partial2ConstraintNr = source.Partial2ConstraintNr
            target.EffectiveDt = source.EffectiveDt
            target.EndDt = source.EndDt
        End Sub

        ''' <summary>
        ''' Adds a copy of the food row to the rule; its ID must be new.
        ''' </summary>
        Private Shared Sub InsertFood(ByVal rule As FoodRuleRow, ByVal food As FoodRuleProdRow)
            Dim id As Guid = If(food.ID = Guid.Empty, Guid.NewGuid(), food.ID)
            If rule.Prods.Any(Function(p) p.ID = id) Then
                Throw New InvalidOperationException("Food item " & id.ToString() & " already exists.")
            End If
            rule.Prods.Add(New FoodRuleProdRow With {.ID = id, .FoodRuleID = rule.ID, .ProdID = food.ProdID, .NutritionalEqNr = food.NutritionalEqNr})
        End Sub

        ''' <summary>
        ''' Links the profile to the rule unless it is linked already.
        ''' </summary>
        Private Shared Sub InsertLink(ByVal rule As FoodRuleRow, ByVal link As FoodRulePartProfileRow)
            If Not rule.PartProfiles.Any(Function(l) l.PProID = link.PProID) Then
                rule.PartProfiles.Add(New FoodRulePartProfileRow With {.FoodRuleID = rule.ID, .PProID = link.PProID})
            End If
        End Sub

        Private Shared Sub Stamp(ByVal stored As FoodRuleRow, ByVal sent As FoodRuleRow)
            stored.LatestModifyDate = Now
            stored.LatestModifyStfpID = sent.LatestModifyStfpID
        End Sub

    End Class

End Namespace

Namespace Global.TALMEBEX.ErrorMessageController.Services

    ''' <summary>
    ''' Stands for the error-message server: the stored message texts by number.
    ''' </summary>
    Public Class ErrorMessageService
        Implements IErrorMessageService

        Public Sub New()
        End Sub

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

        Public Sub New()
        End Sub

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

        Public Sub New()
        End Sub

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

        Public Sub New()
        End Sub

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

        Public Sub New()
        End Sub

        Public Function GetUnitPermission(ByVal viewName As String) As IUnitAccess Implements ISecurityService.GetUnitPermission
            Return FoodManagementData.Load().Permissions.FirstOrDefault(Function(p) p.ViewName = viewName)
        End Function

    End Class

End Namespace

Namespace Global.TALMEBEX.CacheConfigController.Services

    ''' <summary>
    ''' Stands for the cache-configuration server. A plain stand-in: the real cache server is not
    ''' rebuilt; it only counts the notices that the food-rule cache is stale.
    ''' </summary>
    Public Class CacheConfigService
        Implements ICacheConfigService

        Private _foodRuleUpdates As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' How many times UpdateFoodRule was called.
        ''' </summary>
        Public ReadOnly Property FoodRuleUpdates() As Integer
            Get
                Return _foodRuleUpdates
            End Get
        End Property

        Public Sub UpdateFoodRule() Implements ICacheConfigService.UpdateFoodRule
            _foodRuleUpdates += 1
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

        Public Sub New()
        End Sub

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

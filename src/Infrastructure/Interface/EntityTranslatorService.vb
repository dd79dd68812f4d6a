Namespace Global.TALMEBEX.Infrastructure.Interface.Services

    ''' <summary>
    ''' Translates one business entity type to one service entity type and back.
    ''' </summary>
    Public Interface IEntityTranslator
        Function CanTranslate(ByVal targetType As Type, ByVal sourceType As Type) As Boolean
        Function Translate(ByVal service As IEntityTranslatorService, ByVal targetType As Type, ByVal source As Object) As Object
    End Interface

    ''' <summary>
    ''' Holds the registered translators and hands each translation to the one that can do it.
    ''' </summary>
    Public Interface IEntityTranslatorService
        Sub RegisterEntityTranslator(ByVal translator As IEntityTranslator)
        Sub RemoveEntityTranslator(ByVal translator As IEntityTranslator)
        Function Translate(Of T)(ByVal source As Object) As T
        Function Translate(ByVal targetType As Type, ByVal source As Object) As Object
    End Interface

    Public Class EntityTranslatorService
        Implements IEntityTranslatorService

        Private ReadOnly _translators As New List(Of IEntityTranslator)

        Public Sub RegisterEntityTranslator(ByVal translator As IEntityTranslator) Implements IEntityTranslatorService.RegisterEntityTranslator
            _translators.Add(translator)
        End Sub

        Public Sub RemoveEntityTranslator(ByVal translator As IEntityTranslator) Implements IEntityTranslatorService.RemoveEntityTranslator
            ' List.Remove drops only the first occurrence, so a translator registered twice stays
            ' registered once.
            _translators.Remove(translator)
        End Sub

        Public Function Translate(Of T)(ByVal source As Object) As T Implements IEntityTranslatorService.Translate
            ' DirectCast throws InvalidCastException if the chosen translator returns an object
            ' that is not a T.
            Return DirectCast(Translate(GetType(T), source), T)
        End Function

        Public Function Translate(ByVal targetType As Type, ByVal source As Object) As Object Implements IEntityTranslatorService.Translate
            ' A null source has no runtime type to match on, so it translates to Nothing without
            ' asking any translator.
            If source Is Nothing Then Return Nothing
            ' Translators are asked in registration order and the first whose CanTranslate accepts
            ' the pair wins, so an earlier registration shadows any later one for the same pair.
            ' The source's runtime type is passed, not a declared type.
            Dim translator As IEntityTranslator = _translators.FirstOrDefault(Function(x) x.CanTranslate(targetType, source.GetType()))
            If translator Is Nothing Then
                Throw New InvalidOperationException("No translator is registered from " & source.GetType().FullName & " to " & targetType.FullName & ".")
            End If
            ' The service passes itself so a translator can translate nested entities through the
            ' same registered set.
            Return translator.Translate(Me, targetType, source)
        End Function

    End Class

    ''' <summary>
    ''' Base of a translator between a business entity and a service entity.
    ''' </summary>
    Public MustInherit Class EntityMapperTranslator(Of TBusinessEntity, TServiceEntity)
        Implements IEntityTranslator

        Public Function CanTranslate(ByVal targetType As Type, ByVal sourceType As Type) As Boolean Implements IEntityTranslator.CanTranslate
            ' Type identity, not assignability, is compared, so a type derived from either generic
            ' argument is never accepted. Only the two directions between the pair return True.
            Return (targetType Is GetType(TBusinessEntity) AndAlso sourceType Is GetType(TServiceEntity)) OrElse
                   (targetType Is GetType(TServiceEntity) AndAlso sourceType Is GetType(TBusinessEntity))
        End Function

        Public Function Translate(ByVal service As IEntityTranslatorService, ByVal targetType As Type, ByVal source As Object) As Object Implements IEntityTranslator.Translate
            ' The direction is chosen by target type alone; any other target falls through to
            ' BusinessToService. This assumes the service checked CanTranslate first, or the
            ' DirectCast below throws on a source of the wrong type.
            If targetType Is GetType(TBusinessEntity) Then
                Return ServiceToBusiness(service, DirectCast(source, TServiceEntity))
            End If
            Return BusinessToService(service, DirectCast(source, TBusinessEntity))
        End Function

        Protected MustOverride Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As TBusinessEntity) As TServiceEntity

        Protected MustOverride Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As TServiceEntity) As TBusinessEntity

    End Class

End Namespace

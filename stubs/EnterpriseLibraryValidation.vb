' Stand-in for the Enterprise Library Validation Application Block, which no package registry
' serves here: a small working replacement written from this module's calls (validation results
' and self-validation of the business entities).

Imports System.Reflection

Namespace Global.Microsoft.Practices.EnterpriseLibrary.Validation

    ''' <summary>
    ''' One validation failure: its message and the member it is about.
    ''' </summary>
    Public Class ValidationResult

        Private ReadOnly _message As String
        Private ReadOnly _key As String

        Public Sub New(ByVal message As String, ByVal target As Object, ByVal key As String, ByVal tag As String, ByVal validator As Object)
            _message = message
            _key = key
        End Sub

        Public ReadOnly Property Message() As String
            Get
                Return _message
            End Get
        End Property

        Public ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The results of a validation, in the order they were added.
    ''' </summary>
    Public Class ValidationResults
        Implements IEnumerable(Of ValidationResult)

        Private ReadOnly _results As New List(Of ValidationResult)

        Public Sub New()
        End Sub

        Public Sub AddResult(ByVal result As ValidationResult)
            _results.Add(result)
        End Sub

        Public Sub AddAllResults(ByVal results As IEnumerable(Of ValidationResult))
            If results IsNot Nothing Then _results.AddRange(results)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ValidationResult) Implements IEnumerable(Of ValidationResult).GetEnumerator
            Return _results.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _results.GetEnumerator()
        End Function

    End Class

    ''' <summary>
    ''' Marks a class whose SelfValidation methods hold its validation rules.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class)> _
    Public Class HasSelfValidationAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Marks a method (results As ValidationResults) that adds the object's validation failures.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Method)> _
    Public Class SelfValidationAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Runs an object's self-validation rules.
    ''' </summary>
    Public NotInheritable Class Validation

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Calls every SelfValidation method of the target (public or not, also those of its base
        ''' classes) when its class has HasSelfValidation, and returns the results they added.
        ''' </summary>
        Public Shared Function Validate(Of T)(ByVal target As T) As ValidationResults
            Dim results As New ValidationResults
            If target Is Nothing Then Return results
            Dim type As Type = target.GetType()
            If Not Attribute.IsDefined(type, GetType(HasSelfValidationAttribute), True) Then Return results

            ' An overridden method is called once, through its most derived declaration.
            Dim called As New List(Of MethodInfo)
            While type IsNot Nothing
                For Each method As MethodInfo In type.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                    If Attribute.IsDefined(method, GetType(SelfValidationAttribute), False) AndAlso Not called.Contains(method.GetBaseDefinition()) Then
                        called.Add(method.GetBaseDefinition())
                        Try
                            method.Invoke(target, New Object() {results})
                        Catch ex As TargetInvocationException
                            Global.System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                        End Try
                    End If
                Next
                type = type.BaseType
            End While
            Return results
        End Function

    End Class

End Namespace

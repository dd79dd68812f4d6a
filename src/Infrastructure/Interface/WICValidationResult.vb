Imports Microsoft.Practices.EnterpriseLibrary.Validation

Namespace Global.TALMEBEX.Infrastructure.Interface.BusinessEntities

    ''' <summary>
    ''' A validation result whose Message is an error message number and whose Parameters fill
    ''' the placeholders of that message's text.
    ''' </summary>
    Public Class WICValidationResult
        Inherits ValidationResult

        Private ReadOnly _parameters As List(Of String)

        Public Sub New(ByVal parameters As List(Of String), ByVal message As String, ByVal target As Object, ByVal key As String, ByVal tag As String, ByVal validator As Object)
            MyBase.New(message, target, key, tag, validator)
            _parameters = If(parameters, New List(Of String))
        End Sub

        Public ReadOnly Property Parameters() As Object()
            Get
                Return _parameters.ToArray()
            End Get
        End Property

    End Class

End Namespace

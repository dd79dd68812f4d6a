Namespace Global.TALMEBEX.Infrastructure.Control

    ''' <summary>
    ''' Holds per-control input settings set by the designers: required labels show red, and a
    ''' TextBox whose value type is Int32c accepts only a number.
    ''' </summary>
    Public Class WICExtender
        Inherits System.ComponentModel.Component

        ''' <summary>
        ''' The settings of one control.
        ''' </summary>
        Private Class Settings
            Public CanBeNegative As Boolean
            Public IntegerLength As Byte
            Public ValueType As AcceptedType = AcceptedType.GenericString
            Public KeyPressHooked As Boolean
        End Class

        Private ReadOnly _settings As New Dictionary(Of System.Windows.Forms.Control, Settings)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            MyBase.New()
            If Not container Is Nothing Then
                container.Add(Me)
            End If
        End Sub

        Private Function GetSettings(ByVal control As System.Windows.Forms.Control) As Settings
            Dim result As Settings = Nothing
            If Not _settings.TryGetValue(control, result) Then
                result = New Settings()
                _settings.Add(control, result)
            End If
            Return result
        End Function

        ''' <summary>
        ''' A required label is shown in red, any other in the normal text color.
        ''' </summary>
        Public Sub SetRequired(ByVal control As System.Windows.Forms.Control, ByVal value As Boolean)
            If TypeOf control Is Label Then
                control.ForeColor = If(value, Color.Red, SystemColors.ControlText)
            End If
        End Sub

        ''' <summary>
        ''' The views' layout is fixed, so this setting changes nothing.
        ''' </summary>
        Public Sub SetNeverResize(ByVal control As System.Windows.Forms.Control, ByVal value As Boolean)
        End Sub

        ''' <summary>
        ''' Whether an Int32c text box accepts a leading '-'.
        ''' </summary>
        Public Sub SetCanBeNegative(ByVal control As System.Windows.Forms.Control, ByVal value As Boolean)
            GetSettings(control).CanBeNegative = value
        End Sub

        ''' <summary>
        ''' The most digits an Int32c text box accepts before the decimal point; 0 means no limit.
        ''' </summary>
        Public Sub SetIntegerLength(ByVal control As System.Windows.Forms.Control, ByVal value As Byte)
            GetSettings(control).IntegerLength = value
        End Sub

        Public Sub SetValueType(ByVal control As System.Windows.Forms.Control, ByVal value As AcceptedType)
            Dim aSettings As Settings = GetSettings(control)
            aSettings.ValueType = value
            If TypeOf control Is TextBox AndAlso Not aSettings.KeyPressHooked Then
                AddHandler control.KeyPress, AddressOf OnTextBoxKeyPress
                aSettings.KeyPressHooked = True
            End If
        End Sub

        ''' <summary>
        ''' No view reads this setting, so it changes nothing.
        ''' </summary>
        Public Sub SetToggle(ByVal control As System.Windows.Forms.Control, ByVal value As Boolean)
        End Sub

        ''' <summary>
        ''' Refuses keys that would not leave a number in an Int32c text box.
        ''' </summary>
        Private Sub OnTextBoxKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            Dim aTextBox As TextBox = TryCast(sender, TextBox)
            Dim aSettings As Settings = Nothing
            If aTextBox Is Nothing OrElse Not _settings.TryGetValue(aTextBox, aSettings) Then Return
            If aSettings.ValueType <> AcceptedType.Int32c Then Return

            Dim key As Char = e.KeyChar
            If Char.IsControl(key) Then Return

            ' The text as it would be with the key typed over the selection.
            Dim start As Integer = Math.Min(aTextBox.SelectionStart, aTextBox.TextLength)
            Dim length As Integer = Math.Min(aTextBox.SelectionLength, aTextBox.TextLength - start)
            Dim rest As String = aTextBox.Text.Remove(start, length)
            Dim newText As String = rest.Insert(start, key.ToString())

            Dim accepted As Boolean
            If Char.IsDigit(key) Then
                accepted = True
                ' Only a digit typed before the decimal point can lengthen the integer part.
                Dim restPoint As Integer = rest.IndexOf("."c)
                If aSettings.IntegerLength > 0 AndAlso (restPoint < 0 OrElse start <= restPoint) Then
                    Dim point As Integer = newText.IndexOf("."c)
                    Dim integerPart As String = If(point >= 0, newText.Substring(0, point), newText)
                    accepted = integerPart.Count(Function(c) Char.IsDigit(c)) <= aSettings.IntegerLength
                End If
            ElseIf key = "."c Then
                accepted = Not rest.Contains(".")
            ElseIf key = "-"c Then
                accepted = aSettings.CanBeNegative AndAlso start = 0 AndAlso Not rest.Contains("-")
            End If

            e.Handled = Not accepted
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                For Each pair As KeyValuePair(Of System.Windows.Forms.Control, Settings) In _settings
                    If pair.Value.KeyPressHooked Then
                        RemoveHandler pair.Key.KeyPress, AddressOf OnTextBoxKeyPress
                    End If
                Next
                _settings.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace

Public Class SmokeTests
    <Fact()> Public Sub Starts()
        Dim shell As ShellForm = TALMEBEX.FoodRules.Program.CreateShell()
        shell.Show()
        Application.DoEvents()
        Dim view As FoodRuleView = DirectCast(shell.CurrentView, FoodRuleView)
        Console.WriteLine("rows=" & view.grdFoods.Rows.Count & " bsProd=" & view.bsProduct.Count & " list=" & view.bsProduct.List.GetType().Name)
        For Each r As DataGridViewRow In view.grdFoods.Rows
            Console.WriteLine("row: " & String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.FormattedValue & "/" & CStr(c.Value.ToString()))))
        Next
        view.baseNavigatorUserControl.btnNext.PerformClick()
        Application.DoEvents()
        Console.WriteLine("after next: " & view.CurrentFoodRule.Name & " rows=" & view.grdFoods.Rows.Count)
        For Each r As DataGridViewRow In view.grdFoods.Rows
            Console.WriteLine("row: " & String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.FormattedValue & "/" & CStr(c.Value.ToString()))))
        Next
    End Sub
End Class

''' <summary>
''' Closes each dialog that opens over the program while an action runs, as a user's Cancel or
''' close box would, and gives their titles.
''' </summary>
Public Module Dialogs

    Public Function Closed(action As Action) As List(Of String)
        Dim titles As New List(Of String)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                       titles.Add(dialog.GetType().Name & ":" & dialog.Text)
                                       dialog.Close()
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return titles
    End Function

End Module

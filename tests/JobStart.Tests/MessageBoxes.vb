''' <summary>
''' Closes the message boxes that the code under test shows, and keeps their titles. A Windows
''' Forms timer started before the call ticks inside the message box's own loop.
''' </summary>
Friend NotInheritable Class MessageBoxes
    Implements IDisposable

    Private WithEvents _Timer As New Timer With {.Interval = 50}
    Public ReadOnly Titles As New List(Of String)

    Public Sub New()
        _Timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _Timer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Titles.Add(box.Text)
            box.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Timer.Stop()
        _Timer.Dispose()
    End Sub

End Class

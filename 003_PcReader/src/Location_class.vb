Public Class Location_class
    ''' <summary>
    ''' The class has no members; constructing it does nothing.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
